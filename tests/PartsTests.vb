' The rules that the jobs rest on, in the parts that Form1 joins.
Public Class PartsTests

    ' Job 8: the bar rises from the bottom to the level, and the line sits at the threshold.
    <Fact> Sub LevelMeterShowsLevelAndThreshold()
        Dim pBox As New PictureBox With {.Size = New Size(16, 379)}
        Call New VuMeter().Draw(pBox, 0.5, 0.25)
        Dim bmp As Bitmap = CType(pBox.Image, Bitmap)
        Assert.InRange(BarHeight(pBox), 0.49, 0.51)
        Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(8, CInt(378 * 0.75)).ToArgb)
    End Sub

    ' WaveReader: the level is near 0 on silence and well above 0.2 on speech; the phrase's
    ' milliseconds and bytes agree with the audio played since the start point, and the prestart.
    <Fact> Sub WaveReaderFollowsTheAudioPlayed()
        SetInputs(Speech("", "quiet"), Speech("my friend", "friend"))
        Dim wr As New WaveNative.WaveReader
        Try
            wr.StartRecording(0)
            Threading.Thread.Sleep(1000)
            Assert.InRange(wr.VuMeterLog, 0, 0.05)
            wr.StartRecording(1)
            wr.SetStartPoint()
            Dim watch As Stopwatch = Stopwatch.StartNew
            Dim peak As Double = 0
            Do While watch.ElapsedMilliseconds < 2000
                peak = Math.Max(peak, wr.VuMeterLog)
                Threading.Thread.Sleep(10)
            Loop
            Dim ms As Integer = wr.GetMillisecFromStartPoint()
            Dim bytes As Byte() = wr.GetBufferAsByteArray_FromStartPoint(50)
            Assert.InRange(peak, 0.5, 1)
            Assert.InRange(ms, 1800, 2050)
            Assert.InRange(bytes.Length, (ms + 50) * 88, (ms + 70) * 89)
        Finally
            wr.StopRecording()
        End Try
    End Sub

    ' The WAV header that WriteWaveArray puts before the samples.
    <Fact> Sub WaveArrayHeaderDescribesItsSamples()
        WriteWaveArray(New Byte(99) {}, 44100, 16, 1)
        Dim b As Byte() = WaveBytes
        Assert.Equal(144, b.Length)
        Assert.Equal("RIFF|WAVEfmt |data", Text.Encoding.ASCII.GetString(b, 0, 4) & "|" & Text.Encoding.ASCII.GetString(b, 8, 8) & "|" & Text.Encoding.ASCII.GetString(b, 36, 4))
        Assert.Equal({136, 16, 44100, 88200, 100}, {BitConverter.ToInt32(b, 4), BitConverter.ToInt32(b, 16), BitConverter.ToInt32(b, 24), BitConverter.ToInt32(b, 28), BitConverter.ToInt32(b, 40)})
        Assert.Equal(New Short() {1, 1, 2, 16}, {BitConverter.ToInt16(b, 20), BitConverter.ToInt16(b, 22), BitConverter.ToInt16(b, 32), BitConverter.ToInt16(b, 34)})
    End Sub

End Class
