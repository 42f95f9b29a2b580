''' <summary>
''' Wraps raw PCM samples in a RIFF header with a 16-byte fmt chunk and a data chunk, and leaves the
''' file in WaveBytes.
''' </summary>
Module Module_WaveFile

    Friend WaveBytes As Byte()

    ' WaveBytes becomes a WAV file (RIFF header and PCM data) of the given samples.
    Friend Sub WriteWaveArray(ByVal samples As Byte(), ByVal SampleRate As Integer, ByVal BitsPerSample As Integer, ByVal Channels As Integer)
        Dim BlockAlign As Integer = Channels * BitsPerSample \ 8
        Dim ms As New IO.MemoryStream
        Dim w As New IO.BinaryWriter(ms)
        ' 36 counts the header bytes after this field, so 88200 sample bytes give 88236.
        w.Write("RIFF".ToCharArray) : w.Write(36 + samples.Length)
        w.Write("WAVEfmt ".ToCharArray) : w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(Channels))
        w.Write(SampleRate) : w.Write(SampleRate * BlockAlign) : w.Write(CShort(BlockAlign)) : w.Write(CShort(BitsPerSample))
        w.Write("data".ToCharArray) : w.Write(samples.Length) : w.Write(samples)
        WaveBytes = ms.ToArray
    End Sub

End Module
