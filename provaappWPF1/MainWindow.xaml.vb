' Code-behind for the main window: opens the settings and image windows, shows their hints on
' hover and starts the background music at start when it was left on.
Public Class MainWindow
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs)
        InfoImpostazioni.Visibility = Visibility.Hidden
        InfoImmagine.Visibility = Visibility.Hidden

        If ConfigManager.LoadSetting("MusicOnOff") = "True" Then
            AudioManager.Instance.PlayBackgroundMusic(ConfigManager.LoadSetting("MusicFile"), CDbl(ConfigManager.LoadSetting("MusicVolume")))
        End If
    End Sub

    Private Sub ImpostazioniButton_Click(sender As Object, e As RoutedEventArgs)
        Dim finestra As New WindowImpostazioni() With {.Owner = Me}
        finestra.ShowDialog()
    End Sub

    Private Sub ImpostazioniButton_MouseEnter(sender As Object, e As MouseEventArgs)
        InfoImpostazioni.Visibility = Visibility.Visible
    End Sub

    Private Sub ImpostazioniButton_MouseLeave(sender As Object, e As MouseEventArgs)
        InfoImpostazioni.Visibility = Visibility.Hidden
    End Sub

    ' WindowGestioneImmagine shows the chosen, pasted or removed image in this window's Immagine.
    Private Sub BordoImmagine_Click(sender As Object, e As MouseButtonEventArgs)
        Dim finestra As New WindowGestioneImmagine() With {.Owner = Me}
        finestra.ShowDialog()
    End Sub

    Private Sub BordoImmagine_MouseEnter(sender As Object, e As MouseEventArgs)
        InfoImmagine.Visibility = Visibility.Visible
    End Sub

    Private Sub BordoImmagine_MouseLeave(sender As Object, e As MouseEventArgs)
        InfoImmagine.Visibility = Visibility.Hidden
    End Sub
End Class
