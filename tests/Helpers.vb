' What the tests share: the program's window as it starts, speech made with flite, and the stand-ins.
Module Helpers

    Const SpeechServicePort As Integer = 18071
    Dim SpeechServiceStarted As Boolean

    ' Starts Form1's default instance, as the program does, after writing its settings file: the
    ' speech service stand-in's address, then the given lines. With Nothing the file stays as it is.
    Function OpenForm1(Optional ByVal settings As String = "") As Form1
        If Not SpeechServiceStarted Then
            Dim t As New Threading.Thread(Sub() Global.SpeechService.SpeechService.Serve(SpeechServicePort)) With {.IsBackground = True}
            t.Start()
            SpeechServiceStarted = True
        End If
        If settings IsNot Nothing Then
            IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "ValdeRix.ini"), _
                "SpeechService=http://127.0.0.1:" & SpeechServicePort & "/speech-api/v2/recognize" & vbLf & settings)
        End If
        Dim f As Form1 = Global.ValdeRix.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

    ' Pumps the window's messages, so that its timer runs, until the condition holds or time is up.
    Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 10) As Boolean
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until condition() OrElse Now > limit
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Return condition()
    End Function

    ' Raises a control's event as the user would, through its protected On... method.
    Sub Raise(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        c.GetType.GetMethod("On" & name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, New Type() {e.GetType}, Nothing).Invoke(c, New Object() {e})
    End Sub

    ' The device stand-in's inputs.
    Sub SetInputs(ByVal ParamArray files As String())
        Environment.SetEnvironmentVariable("WINMM_INPUTS", String.Join(":", files))
    End Sub

    ' A WAV file (44100 Hz, 16 bit, mono) of flite's voice, half a second of silence before it and
    ' two after; with no text, three seconds of silence.
    Function Speech(ByVal text As String, ByVal name As String) As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), name & ".wav")
        If text = "" Then
            Run("sox", "-n -r 44100 -b 16 -c 1 " & path & " trim 0 3")
        Else
            Run("flite", "-voice slt -t """ & text & """ -o " & path & ".flite.wav")
            Run("sox", path & ".flite.wav -r 44100 -b 16 -c 1 " & path & " pad 0.5 2")
        End If
        Return path
    End Function

    Sub Run(ByVal program As String, ByVal arguments As String)
        Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False}).WaitForExit()
    End Sub

    ' How high the level bar in a VuMeter picture box reaches, from 0 (none) to 1, read at its left edge.
    Function BarHeight(ByVal pBox As PictureBox) As Double
        Dim bmp As Bitmap = CType(pBox.Image, Bitmap)
        Dim y As Integer = 0
        Do While y < bmp.Height AndAlso bmp.GetPixel(0, y).ToArgb <> Color.LimeGreen.ToArgb
            y += 1
        Loop
        Return (bmp.Height - y) / bmp.Height
    End Function

End Module
