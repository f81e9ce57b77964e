''' <summary>
''' Checks that ConfigManager.LoadSetting returns what SaveSetting stored, and a fixed default for a
''' key that was not saved.
''' </summary>
Public Class ConfigManagerTests
    <Fact>
    Public Sub SavedSettingReadsBack()
        ConfigManager.SaveSetting("MusicOnOff", "True")
        Assert.Equal("True", ConfigManager.LoadSetting("MusicOnOff"))

        ' As WindowImpostazioni saves and reads a volume.
        ConfigManager.SaveSetting("MusicVolume", CStr(0.35))
        Assert.Equal(0.35, CDbl(ConfigManager.LoadSetting("MusicVolume")))
    End Sub

    <Fact>
    Public Sub UnsavedSettingReadsItsDefault()
        ' This holds only while no test saves SoundFxFile first.
        Assert.Equal("..\..\..\soundfx.wav", ConfigManager.LoadSetting("SoundFxFile"))
    End Sub
End Class
