' Reads and writes named user settings as strings, saving them at once after each write.
Module ConfigManager
    Public Sub SaveSetting(key As String, value As String)
        My.MySettings.Default(key) = value
        My.MySettings.Default.Save()
    End Sub

    Public Function LoadSetting(key As String) As String
        Return My.MySettings.Default(key).ToString()
    End Function
End Module
