Imports System.Windows.Controls.Primitives

Public Class WindowImpostazioni


    Private _audioManager As AudioManager = AudioManager.Instance


    Private Sub WindowImpostazioni_Loaded(sender As Object, e As RoutedEventArgs)

        ' Any stored value other than "True", including a missing one, shows the switch as off.
        If ConfigManager.LoadSetting("MusicOnOff") = "True" Then
            OnOffButton.IsChecked = True
            ButtonImage.Source = New BitmapImage(New Uri("IconaON.png", UriKind.Relative))
        Else
            OnOffButton.IsChecked = False
            ButtonImage.Source = New BitmapImage(New Uri("IconaOFF.png", UriKind.Relative))
        End If

        ' Volumes are stored as fractions from 0 to 1 and shown as 0 to 100, so "0.35" becomes 35.
        ' CDbl here and CStr in the handlers both use the current culture.
        VolumeMusicaFader.Value = CDbl(ConfigManager.LoadSetting("MusicVolume")) * 100

        If ConfigManager.LoadSetting("SoundFxOnOff") = "True" Then
            SoundFxOnOffButton.IsChecked = True
            SoundFxButtonImage.Source = New BitmapImage(New Uri("IconaON.png", UriKind.Relative))
        Else
            SoundFxOnOffButton.IsChecked = False
            SoundFxButtonImage.Source = New BitmapImage(New Uri("IconaOFF.png", UriKind.Relative))
        End If

        VolumeSoundFxFader.Value = CDbl(ConfigManager.LoadSetting("SoundFxVolume")) * 100

        ' Setting the fader values above fires their ValueChanged handlers, which save the value
        ' back and may replay the effect, so this stops that sound as the window opens.
        _audioManager.StopEffectSound()


    End Sub

    Private Sub OnOffButton_Click(sender As Object, e As RoutedEventArgs)

        ' A click has already flipped IsChecked, so this reads the new state.
        If CType(sender, ToggleButton).IsChecked Then
            ButtonImage.Source = New BitmapImage(New Uri("IconaON.png", UriKind.Relative))
            ConfigManager.SaveSetting("MusicOnOff", "True")
            _audioManager.PlayBackgroundMusic(ConfigManager.LoadSetting("MusicFile"), CDbl(ConfigManager.LoadSetting("MusicVolume")))
        Else
            ButtonImage.Source = New BitmapImage(New Uri("IconaOFF.png", UriKind.Relative))
            ConfigManager.SaveSetting("MusicOnOff", "False")
            _audioManager.StopBackgroundMusic()
        End If

    End Sub

    Private Sub SoundFxOnOffButton_Click(sender As Object, e As RoutedEventArgs)

        If CType(sender, ToggleButton).IsChecked Then
            SoundFxButtonImage.Source = New BitmapImage(New Uri("IconaON.png", UriKind.Relative))
            ConfigManager.SaveSetting("SoundFxOnOff", "True")
            _audioManager.PlayEffectSound(ConfigManager.LoadSetting("SoundFxFile"), CSng(ConfigManager.LoadSetting("SoundFxVolume")))
        Else
            SoundFxButtonImage.Source = New BitmapImage(New Uri("IconaOFF.png", UriKind.Relative))
            ConfigManager.SaveSetting("SoundFxOnOff", "False")
            _audioManager.StopEffectSound()
        End If

    End Sub

    Private Sub VolumeMusicaFader_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles VolumeMusicaFader.ValueChanged
        LabelPercentualeVolumeMusica.Content = VolumeMusicaFader.Value & "%"

        ' The slider snaps to whole steps, so 35 saves "0.35".
        Dim VolumeMusica As Double = VolumeMusicaFader.Value / 100

        _audioManager.SetBackgroundVolume(VolumeMusica)

        ConfigManager.SaveSetting("MusicVolume", CStr(VolumeMusica))

    End Sub

    Private Sub VolumeSoundFxFader_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles VolumeSoundFxFader.ValueChanged
        LabelPercentualeVolumeSoundFx.Content = VolumeSoundFxFader.Value & "%"

        Dim VolumeSoundFx As Double = VolumeSoundFxFader.Value / 100

        _audioManager.SetEffectVolume(CSng(VolumeSoundFx))

        ConfigManager.SaveSetting("SoundFxVolume", CStr(VolumeSoundFx))

        'Testo il suono in tempo reale
        If ConfigManager.LoadSetting("SoundFxOnOff") = "True" Then
            ' Stops any effect still playing, then replays it at the volume just saved.
            _audioManager.StopEffectSound()
            _audioManager.PlayEffectSound(ConfigManager.LoadSetting("SoundFxFile"), CSng(ConfigManager.LoadSetting("SoundFxVolume")))
        End If


    End Sub

    Private Sub ChiudiFinestra_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub WindowImpostazioni_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.PreviewKeyDown
        If e.Key = Key.Escape Then
            Me.Close()

            e.Handled = True

            ' Only the Escape path returns focus to the main input. The close image only closes
            ' the window.
            CType(Application.Current.MainWindow, MainWindow).txtInput.Focus()

        End If
    End Sub
End Class
