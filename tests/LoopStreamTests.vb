''' <summary>
''' Feeds LoopStream an in-memory 8-bit mono source and checks that reads wrap back to the start to
''' fill the request, but return zero when the source is empty.
''' </summary>
Public Class LoopStreamTests
    Private Shared Function Sorgente(bytes As Byte()) As WaveStream
        Return New RawSourceWaveStream(New MemoryStream(bytes), New WaveFormat(8000, 8, 1))
    End Function

    <Fact>
    Public Sub ReadPastTheEndStartsOverFromTheBeginning()
        Dim loopStream As New LoopStream(Sorgente({1, 2, 3, 4}))
        Dim buffer(9) As Byte
        Assert.Equal(10, loopStream.Read(buffer, 0, 10))
        Assert.Equal(New Byte() {1, 2, 3, 4, 1, 2, 3, 4, 1, 2}, buffer)
        ' The ten bytes are two full passes of four plus two bytes of a third, so Position ends at
        ' 2.
        Assert.Equal(2, loopStream.Position)
    End Sub

    <Fact>
    Public Sub ReadOnAnEmptySourceStops()
        Dim loopStream As New LoopStream(Sorgente({}))
        Dim buffer(9) As Byte
        Assert.Equal(0, loopStream.Read(buffer, 0, 10))
    End Sub
End Class
