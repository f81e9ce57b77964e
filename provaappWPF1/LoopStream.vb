' Wraps a wave stream so that reads continue from its start whenever its end is reached, which
' gives endless playback. Position, length and format are taken straight from the wrapped stream.
Imports NAudio.Wave
Public Class LoopStream
    Inherits WaveStream

    Private ReadOnly sourceStream As WaveStream

    Public Sub New(sourceStream As WaveStream)
        Me.sourceStream = sourceStream
    End Sub

    Public Overrides Function Read(buffer As Byte(), offset As Integer, count As Integer) As Integer
        Dim totalBytesRead As Integer = 0
        While totalBytesRead < count
            ' For example, a request for 4096 bytes with 1000 bytes left reads those 1000 bytes,
            ' rewinds, and then reads the other 3096 bytes from the start.
            Dim bytesRead = sourceStream.Read(buffer, offset + totalBytesRead, count - totalBytesRead)
            If bytesRead = 0 Then
                ' A read that returns nothing while already at position 0 means the source is
                ' empty, so the loop stops instead of spinning forever.
                If sourceStream.Position = 0 Then
                    Exit While
                End If
                sourceStream.Position = 0
            End If
            totalBytesRead += bytesRead
        End While
        Return totalBytesRead
    End Function

    Public Overrides Property Position As Long
        Get
            Return sourceStream.Position
        End Get
        Set(value As Long)
            sourceStream.Position = value
        End Set
    End Property

    Public Overrides ReadOnly Property Length As Long
        Get
            Return sourceStream.Length
        End Get
    End Property

    Public Overrides ReadOnly Property WaveFormat As WaveFormat
        Get
            Return sourceStream.WaveFormat
        End Get
    End Property
End Class
