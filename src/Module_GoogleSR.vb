' Reads a WAV file from the working directory into memory, posts its bytes to a speech recognition
' web endpoint as 16-bit linear audio at 44100 Hz, and shows the raw response text in a label on
' Form1. The steps run strictly in order: load the file, build the query string, write the request
' body, then read the response.
Imports System.IO
Imports System.Net

Module Module_GoogleSR

    Friend Sub GoogleSpeechRecog()

        Try
            ' Get the RAW audio data from the file
            Dim audioReq As FileStream = File.OpenRead("ita1.wav")
            ' Put into byte array for transmission
            Dim audio As MemoryStream = New MemoryStream
            ' SetLength sizes the underlying buffer so that Read can write straight into the array
            ' returned by GetBuffer.
            audio.SetLength(audioReq.Length)
            audioReq.Read(audio.GetBuffer, 0, audioReq.Length)
            audioReq.Close()
            Dim audiobytes As Byte() = audio.GetBuffer

            '' Prepare the query string and request
            Dim getString As String = "https://www.google.com/speech-api/v2/recognize"
            getString = getString & "?output=json"
            getString = getString & "&client=chromium"
            getString = getString & "&lang=it-it"
            getString = getString & "&key=YOUR_API_KEY"

            Dim gRequest As HttpWebRequest = WebRequest.Create(getString)
            gRequest.Credentials = CredentialCache.DefaultCredentials
            gRequest.Method = "POST"
            gRequest.ContentType = "audio/l16; rate=44100"
            ' The request body must match this declared length byte for byte.
            gRequest.ContentLength = audiobytes.Length

            '' Send the audio data through the request stream
            Dim gDataStream As Stream = gRequest.GetRequestStream()
            gDataStream.Write(audiobytes, 0, audiobytes.Length)
            ' Closing the request stream completes the body before GetResponse is called.
            gDataStream.Close()

            '' Receive Response and output
            Dim gResponse As HttpWebResponse = gRequest.GetResponse()
            ' A response that does not throw but is not OK leaves the label unchanged.
            If gResponse.StatusCode = HttpStatusCode.OK Then
                Dim gReader As StreamReader = New StreamReader(gResponse.GetResponseStream)
                Form1.Label1.Text = gReader.ReadToEnd
            End If
            gResponse.Close()

        Catch ex As Exception
            ' Any failure, such as a missing file, a network error or an HTTP error status, shows
            ' only the exception message.
            Form1.Label1.Text = ex.Message
        End Try
    End Sub

End Module
