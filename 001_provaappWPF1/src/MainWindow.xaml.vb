' Code-behind for the main window, with no members beyond its markup.
Imports NAudio.Wave
Public Class MainWindow
End Class
