' Plays audio files with NAudio on two channels held by the shared Instance: a background channel
' that loops and an effect channel that plays once. Each Play method first calls its own Stop
' method, so starting a sound ends whatever that channel was playing. The volume setters only act
' on a channel that has been started and not stopped.
Imports NAudio.Wave
Public Class AudioManager
    ' Singleton
    Public Shared ReadOnly Property Instance As New AudioManager()

    Private backgroundWaveOut As IWavePlayer
    Private backgroundReader As WaveStream
    Private backgroundLoopStream As LoopStream
    Private effectWaveOut As IWavePlayer
    Private effectReader As WaveStream
    Private effectLoopStream As LoopStream

    ' Metodo per la musica di sottofondo
    Public Sub PlayBackgroundMusic(filePath As String, volume As Double)
        StopBackgroundMusic()

        backgroundReader = New AudioFileReader(filePath)
        ' Wrapping the reader in LoopStream makes the music start over from the beginning each
        ' time the file ends.
        backgroundLoopStream = New LoopStream(backgroundReader)
        backgroundWaveOut = New WaveOutEvent()
        backgroundWaveOut.Init(backgroundLoopStream)
        ' The player volume is a Single, normally from 0 to 1, so a Double such as 0.5 becomes
        ' 0.5F.
        backgroundWaveOut.Volume = CSng(volume)
        backgroundWaveOut.Play()
    End Sub

    Public Sub StopBackgroundMusic()
        backgroundWaveOut?.Stop()
        backgroundWaveOut?.Dispose()
        backgroundWaveOut = Nothing
        backgroundLoopStream?.Dispose()
        backgroundReader?.Dispose()
    End Sub

    ' Metodo per gli effetti sonori
    Public Sub PlayEffectSound(filePath As String, volume As Single)
        StopEffectSound()

        effectReader = New AudioFileReader(filePath)
        effectWaveOut = New WaveOutEvent()
        effectWaveOut.Init(effectReader)
        effectWaveOut.Volume = volume
        effectWaveOut.Play()
    End Sub

    Public Sub StopEffectSound()
        effectWaveOut?.Stop()
        effectWaveOut?.Dispose()
        effectWaveOut = Nothing
        effectLoopStream?.Dispose()
        effectReader?.Dispose()
    End Sub

    ' Controllo volume
    Public Sub SetBackgroundVolume(volume As Double)
        ' With no music started, or after StopBackgroundMusic, there is no player: this does nothing.
        If backgroundWaveOut IsNot Nothing Then
            backgroundWaveOut.Volume = CSng(volume)
        End If
    End Sub

    Public Sub SetEffectVolume(volume As Single)
        If effectWaveOut IsNot Nothing Then
            effectWaveOut.Volume = volume
        End If
    End Sub
End Class
