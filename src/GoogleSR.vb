''' <summary>
''' Sends a phrase to the speech recognition service on a thread of its own. Form1 hands the audio
''' to GoogleSpeechRecogFromByteArray and sets Working = True to start the request; Working returns
''' to False when Transcript and Confidence hold the reply.
''' </summary>
Public Class GoogleSR

    Public Working As Boolean
    Public Transcript As String = ""
    Public Confidence As Double

    Dim Audio As Byte()
    Dim StopRequested As Boolean
    ReadOnly RecognitionThread As New Threading.Thread(AddressOf RecognitionLoop) With {.IsBackground = True}

    Public Sub New()
        RecognitionThread.Start()
    End Sub

    Public Sub GoogleSpeechRecogFromByteArray(ByVal bytes As Byte())
        Audio = bytes
    End Sub

    Public Sub StopThread()
        StopRequested = True
        RecognitionThread.Join()
    End Sub

    Private Sub RecognitionLoop()
        Do Until StopRequested
            If Working Then
                Recognize(Audio)
                Working = False
            End If
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ' Posts the audio as Module_GoogleSR posts its file. A reply without speech leaves Transcript
    ' empty; a failed request puts its message there.
    Private Sub Recognize(ByVal audiobytes As Byte())
        Try
            Dim gRequest As Net.HttpWebRequest = Net.WebRequest.Create(SpeechServiceAddress & "?output=json&client=chromium" & _
                                                                       "&lang=" & SpeechServiceLanguage & "&key=" & SpeechServiceKey)
            gRequest.Method = "POST"
            gRequest.ContentType = "audio/l16; rate=44100"
            gRequest.ContentLength = audiobytes.Length
            Using gDataStream As IO.Stream = gRequest.GetRequestStream()
                gDataStream.Write(audiobytes, 0, audiobytes.Length)
            End Using
            Using gReader As New IO.StreamReader(gRequest.GetResponse().GetResponseStream())
                Dim reply As String = gReader.ReadToEnd
                Dim t = Text.RegularExpressions.Regex.Match(reply, """transcript"":""((?:[^""\\]|\\.)*)""")
                Dim c = Text.RegularExpressions.Regex.Match(reply, """confidence"":([0-9.]+)")
                Confidence = If(c.Success, Double.Parse(c.Groups(1).Value, GCI), 0)
                Transcript = Text.RegularExpressions.Regex.Unescape(t.Groups(1).Value)
            End Using
        Catch ex As Exception
            Transcript = ex.Message
        End Try
    End Sub

End Class
