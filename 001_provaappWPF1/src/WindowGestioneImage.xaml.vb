' Empty code-behind for the window with the picture buttons and labels.
Public Class WindowGestioneImmagine
End Class
