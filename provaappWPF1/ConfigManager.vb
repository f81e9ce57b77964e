' Reads and writes named user settings as strings, saving them at once after each write. A value
' is converted to the type of its setting, so "0.35" is stored in the Decimal MusicVolume.
Module ConfigManager
    Public Sub SaveSetting(key As String, value As String)
        My.MySettings.Default(key) = CTypeDynamic(value, My.MySettings.Default.Properties(key).PropertyType)
        My.MySettings.Default.Save()
    End Sub

    Public Function LoadSetting(key As String) As String
        Return My.MySettings.Default(key).ToString()
    End Function
End Module
