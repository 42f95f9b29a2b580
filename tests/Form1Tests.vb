' The jobs, through Form1 as the program starts it. Each test closes its window, which saves the settings.
Public Class Form1Tests

    Private Shared Function Items(ByVal cb As ComboBox) As String()
        Return cb.Items.Cast(Of String).ToArray
    End Function

    ' Job 1: the window opens with its title, the input list is filled and recording runs on the
    ' selected input, whose speech reaches the level meter.
    <Fact> Sub StartShowsTitleInputsAndLevel()
        SetInputs(Speech("my friend", "friend"))
        Dim f As Form1 = OpenForm1()
        Try
            Assert.Equal("ValdeRix 1.0", f.Text)
            Assert.Equal({"Predefined Input", "friend.wav"}, Items(f.cmb_AudioInDevices))
            Assert.True(WaitFor(Function() f.pBox1.Image IsNot Nothing AndAlso BarHeight(f.pBox1) > 0.5))
        Finally
            f.Close()
        End Try
    End Sub

    ' Job 2: a spoken phrase within the keyword's window is sent, and its transcript is shown.
    <Fact> Sub SpokenPhraseIsTranscribed()
        SetInputs(Speech("my friend", "friend"))
        Dim f As Form1 = OpenForm1()
        Try
            Assert.True(WaitFor(Function() f.Label1.Text <> ""))
            Assert.Equal("my friend ", f.Label1.Text)
            Assert.Matches("^Confidence \d+%\r\n\r\n\d+ \(570-1950\)$", f.Txt_DebugInfo.Text)
        Finally
            f.Close()
        End Try
    End Sub

    ' Job 2: with no service listening, its error message is shown instead.
    <Fact> Sub UnreachableServiceShowsItsError()
        SetInputs(Speech("my friend", "friend"))
        Dim f As Form1 = OpenForm1("SpeechService=http://127.0.0.1:1/speech-api/v2/recognize")
        Try
            Assert.True(WaitFor(Function() f.Label1.Text <> ""))
            Assert.DoesNotContain("friend", f.Label1.Text)
        Finally
            f.Close()
        End Try
    End Sub

    ' Job 3: after STOP no phrase is sent; START clears the panel and phrases are sent again.
    <Fact> Sub StopPausesAndStartResumes()
        SetInputs(Speech("my friend", "friend"))
        Dim f As Form1 = OpenForm1()
        Try
            Raise(f.Chk_ControlsStop, "Click", EventArgs.Empty)
            WaitFor(Function() False, 3)
            Assert.Equal("", f.Label1.Text)
            Assert.Equal("", f.Txt_DebugInfo.Text)
            f.Label1.Text = "before "
            Raise(f.Chk_ControlsStart, "Click", EventArgs.Empty)
            Assert.Equal("", f.Label1.Text)
            f.cmb_AudioInDevices.SelectedIndex = 0 ' plays the input again
            Assert.True(WaitFor(Function() f.Label1.Text = "my friend "))
        Finally
            f.Close()
        End Try
    End Sub

    ' Job 4: the list names each input ("Predefined Input" first, " USB" added for USB devices), is
    ' refilled when it drops down, and choosing an input restarts recording on it.
    <Fact> Sub ChoosingAnInputRecordsFromIt()
        SetInputs(Speech("", "quiet"), Speech("my friend", "usbmic"))
        Dim f As Form1 = OpenForm1()
        Try
            Assert.Equal({"Predefined Input", "quiet.wav", "usbmic.wav USB"}, Items(f.cmb_AudioInDevices))
            WaitFor(Function() False, 1)
            Assert.Equal(0, BarHeight(f.pBox1))
            f.cmb_AudioInDevices.SelectedIndex = 2
            Assert.True(WaitFor(Function() BarHeight(f.pBox1) > 0.5))
            SetInputs(Speech("", "quiet"))
            Raise(f.cmb_AudioInDevices, "DropDown", EventArgs.Empty)
            Assert.Equal({"Predefined Input", "quiet.wav"}, Items(f.cmb_AudioInDevices))
        Finally
            f.Close()
        End Try
    End Sub

    ' Job 5: "Audio inputs" opens the recording-devices panel.
    <Fact> Sub AudioInputsButtonOpensTheRecordingPanel()
        Dim dir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "control-test")).FullName
        Dim asked As String = IO.Path.Combine(dir, "asked")
        IO.File.Delete(asked)
        IO.File.WriteAllText(IO.Path.Combine(dir, "control"), "#!/bin/sh" & vbLf & "echo ""$*"" > " & asked & vbLf)
        Run("chmod", "+x " & IO.Path.Combine(dir, "control"))
        Environment.SetEnvironmentVariable("PATH", dir & ":" & Environment.GetEnvironmentVariable("PATH"))
        SetInputs(Speech("", "quiet"))
        Dim f As Form1 = OpenForm1()
        Try
            Raise(f.Chk_AudioInputs, "Click", EventArgs.Empty)
            Assert.True(WaitFor(Function() IO.File.Exists(asked) AndAlso IO.File.ReadAllText(asked) <> ""))
            Assert.Equal("mmsys.cpl,,1", IO.File.ReadAllText(asked).Trim)
        Finally
            f.Close()
        End Try
    End Sub

    ' Job 6: the chosen keyword sets which phrase lengths are sent: this phrase is too long for
    ' MY FRIEND (570-1950 ms), and the phrase after it is still sent; it is sent for MY DEAR FRIEND (720-2700 ms).
    <Fact> Sub KeywordSetsWhichPhraseLengthsAreSent()
        Dim both As String = IO.Path.Combine(IO.Path.GetTempPath(), "both.wav")
        Dim longPhrase As String = Speech("my dear friend how are you doing today", "long")
        Run("sox", longPhrase & " " & Speech("my friend", "friend") & " " & both)
        SetInputs(both)
        Dim f As Form1 = OpenForm1()
        Try
            WaitFor(Function() False, 4)
            Assert.EndsWith("(570-1950)", f.Txt_DebugInfo.Text)
            Assert.Equal("", f.Label1.Text)
            Assert.True(WaitFor(Function() f.Label1.Text = "my friend "))
        Finally
            f.Close()
        End Try
        SetInputs(longPhrase)
        f = OpenForm1()
        Try
            f.cbKeywords.SelectedIndex = 0
            Raise(f.cbKeywords, "DropDownClosed", EventArgs.Empty)
            Assert.True(WaitFor(Function() f.Label1.Text <> ""))
            Assert.EndsWith("(720-2700)", f.Txt_DebugInfo.Text)
        Finally
            f.Close()
        End Try
    End Sub

    ' Job 7: a click on a panel's header strip folds it, hides its controls, moves the second panel
    ' up and lowers the window's minimum height; a second click unfolds it. Clicks below the strip don't.
    <Fact> Sub HeaderClickFoldsAndUnfoldsPanel()
        SetInputs(Speech("", "quiet"))
        Dim f As Form1 = OpenForm1()
        Try
            Dim height1 As Integer = f.GroupBox1.Height
            Dim top2 As Integer = f.GroupBox2.Top
            Dim minHeight As Integer = f.MinimumSize.Height
            Cursor.Position = f.GroupBox1.PointToScreen(New Point(50, 40))
            Raise(f.GroupBox1, "Click", EventArgs.Empty)
            Assert.Equal(height1, f.GroupBox1.Height)
            Cursor.Position = f.GroupBox1.PointToScreen(New Point(50, 5))
            Raise(f.GroupBox1, "Click", EventArgs.Empty)
            Assert.Equal(24, f.GroupBox1.Height)
            Assert.False(f.cmb_AudioInDevices.Visible)
            Assert.Equal(top2 - height1 + 24, f.GroupBox2.Top)
            Assert.Equal(minHeight - height1 + 24, f.MinimumSize.Height)
            Raise(f.GroupBox1, "Click", EventArgs.Empty)
            Assert.Equal(height1, f.GroupBox1.Height)
            Assert.True(f.cmb_AudioInDevices.Visible)
            Assert.Equal(top2, f.GroupBox2.Top)
        Finally
            f.Close()
        End Try
    End Sub

    ' Job 9: the confidence slider follows a drag, the wheel and the keys within Minimum..Maximum,
    ' and a double-click puts the default value back.
    <Fact> Sub ConfidenceSliderMovesWithinItsRange()
        SetInputs(Speech("", "quiet"))
        Dim f As Form1 = OpenForm1()
        Try
            Dim tk As MyTrackBar = f.tkConfidence
            Dim Mouse = Function(x As Integer, delta As Integer) New MouseEventArgs(MouseButtons.Left, 1, x, 10, delta)
            Raise(tk, "MouseDown", Mouse(tk.Width \ 2, 0))
            Assert.InRange(tk.Value, 71, 74)
            Raise(tk, "MouseMove", Mouse(tk.Width + 50, 0))
            Assert.Equal(95, tk.Value)
            Raise(tk, "KeyDown", New KeyEventArgs(Keys.Right))
            Assert.Equal(95, tk.Value)
            Raise(tk, "KeyDown", New KeyEventArgs(Keys.PageDown))
            Assert.Equal(90, tk.Value)
            Raise(tk, "MouseWheel", Mouse(0, -120))
            Assert.Equal(89, tk.Value)
            Raise(tk, "MouseMove", Mouse(-50, 0))
            Raise(tk, "KeyDown", New KeyEventArgs(Keys.Left))
            Assert.Equal(50, tk.Value)
            Raise(tk, "DoubleClick", EventArgs.Empty)
            Assert.Equal(90, tk.Value)
        Finally
            f.Close()
        End Try
    End Sub

    ' Job 10: the window bounds, input, keyword, panel state and speech service settings survive
    ' closing and a new start.
    <Fact> Sub SettingsSurviveClosingAndStarting()
        SetInputs(Speech("", "quiet"), Speech("", "quiet2"))
        Dim f As Form1 = OpenForm1("SpeechLanguage=it-it")
        f.cbKeywords.SelectedIndex = 3
        f.cmb_AudioInDevices.SelectedIndex = 2
        Cursor.Position = f.GroupBox2.PointToScreen(New Point(50, 5))
        Raise(f.GroupBox2, "Click", EventArgs.Empty)
        f.Bounds = New Rectangle(100, 120, 600, 500)
        f.Close()
        f = OpenForm1(Nothing)
        Try
            Assert.Equal(New Rectangle(100, 120, 600, 500), f.Bounds)
            Assert.Equal(2, f.cmb_AudioInDevices.SelectedIndex)
            Assert.Equal("MY DEAR ALEX", f.cbKeywords.Text)
            Assert.Equal(24, f.GroupBox2.Height)
            Assert.False(f.cbKeywords.Visible)
            Dim saved As String = IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "ValdeRix.ini"))
            Assert.Contains("SpeechService=http://127.0.0.1:18071/speech-api/v2/recognize", saved)
            Assert.Contains("SpeechLanguage=it-it", saved)
        Finally
            f.Close()
        End Try
    End Sub

    ' Job 11: a window moved off every screen comes back; one still partly on a screen stays.
    <Fact> Sub WindowMovedOffScreenComesBack()
        SetInputs(Speech("", "quiet"))
        Dim f As Form1 = OpenForm1()
        Try
            f.Location = New Point(-100, 10)
            Assert.Equal(New Point(-100, 10), f.Location)
            f.Location = New Point(-3000, 5000)
            Assert.True(Screen.AllScreens.Any(Function(s) s.WorkingArea.Contains(f.Bounds)))
        Finally
            f.Close()
        End Try
    End Sub

End Class
