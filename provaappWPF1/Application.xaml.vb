' Empty code-behind for the application, whose markup opens MainWindow at startup.
Public Class Application

End Class
