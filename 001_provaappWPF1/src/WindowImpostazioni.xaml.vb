' Empty code-behind for the window with the sound toggles and volume sliders.
Imports System.Windows.Media.Animation
Imports NAudio.Wave

Public Class WindowImpostazioni
End Class
