' Stand-in for the speech recognition service that GoogleSR calls. An HTTP server on 127.0.0.1 at
' the port it is given (SpeechService.exe PORT); it takes the POST of 16-bit PCM at the rate that
' its Content-Type names, converts it with sox for Debian's pocketsphinx_continuous, and answers in
' the service's reply format, the confidence being the mean of pocketsphinx's word posteriors.
Public Module SpeechService

    Sub Main(ByVal args As String())
        Serve(CInt(args(0)))
    End Sub

    Public Sub Serve(ByVal port As Integer)
        Dim listener As New Net.HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Do
            Dim context As Net.HttpListenerContext = listener.GetContext()
            Dim rate As String = Text.RegularExpressions.Regex.Match(context.Request.ContentType, "rate=(\d+)").Groups(1).Value
            Dim raw As String = IO.Path.GetTempFileName()
            Using f As IO.Stream = IO.File.Create(raw)
                context.Request.InputStream.CopyTo(f)
            End Using
            Run("sox", "-t raw -e signed -b 16 -c 1 -r " & rate & " " & raw & " -r 16000 " & raw & ".wav")
            Dim transcript As String = ""
            Dim posteriors As New List(Of Double)
            For Each line As String In Run("pocketsphinx_continuous", "-infile " & raw & ".wav -time yes -logfn /dev/null").Split(ChrW(10))
                Dim words As String() = line.Trim.Split(" "c)
                Dim posterior As Double
                If words.Length = 4 AndAlso Double.TryParse(words(3), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, posterior) Then
                    If Not "<[(".Contains(words(0)(0)) Then posteriors.Add(posterior)
                ElseIf line.Trim <> "" Then
                    transcript = (transcript & " " & line.Trim).Trim
                End If
            Next
            IO.File.Delete(raw)
            IO.File.Delete(raw & ".wav")
            Dim reply As String = "{""result"":[]}" & vbLf
            If transcript <> "" Then
                reply &= "{""result"":[{""alternative"":[{""transcript"":""" & transcript & """,""confidence"":" & _
                    If(posteriors.Count > 0, posteriors.Average, 0).ToString("0.0#####", Globalization.CultureInfo.InvariantCulture) & _
                    "}],""final"":true}],""result_index"":0}" & vbLf
            End If
            Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(reply)
            context.Response.ContentType = "application/json; charset=utf-8"
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub

    ' Runs a program and gives back what it printed.
    Private Function Run(ByVal program As String, ByVal arguments As String) As String
        Dim info As New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd
            p.WaitForExit()
            Return output
        End Using
    End Function

End Module
