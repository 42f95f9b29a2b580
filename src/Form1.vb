' Runs a keyword-spotting loop driven by a 20 ms timer, with collapsible panels around it. Each
' tick reads the audio level into FrameEnergy, draws it against an adaptive threshold, and passes
' it to a two-state detector. When the level rises above the threshold, the detector marks a start
' point. When it falls back below, the detector sends the audio captured since that point to the
' recognizer, but only if the duration fits a window derived from the keyword's length. Finished
' transcripts are collected on later ticks and appended to Label1, with a beep when one begins
' with the keyword.
Imports ValdeRix.WaveNative
Public Class Form1

    ''' <summary>
    ''' Indexed by the digit that ends a GroupBox name, so entries 1 and 2 hold the expanded heights
    ''' that InitPanels records.
    ''' </summary>
    ReadOnly PanelHeight(8) As Integer ' for now only two panels used
    Dim WR As New WaveReader
    ''' <summary>
    ''' Combo index minus one, so -1 stands for "Predefined Input" and 0 for the first listed
    ''' device.
    ''' </summary>
    Friend SelectedAudioIn As Integer = 0

    Dim GSR As New GoogleSR
    Dim VU As New VuMeter
    ''' <summary>
    ''' RecognitionEnabled gates RecognizeAudio on every tick; ValidAudio is the detector state,
    ''' False while waiting for an onset and True inside a sound.
    ''' </summary>
    Dim RecognitionEnabled As Boolean
    Dim ValidAudio As Boolean
    ''' <summary>
    ''' Weight of each 20 ms tick in the threshold's moving average; the starting threshold of 0.1
    ''' is lifted to at least 0.2 on the first waiting tick.
    ''' </summary>
    Dim AdaptationFactor As Double = 0.01
    Dim AdaptiveThreshold As Double = 0.1
    Dim FrameEnergy As Double
    Dim MainWord As String

    ''' <summary>
    ''' The two duration limits are overwritten by Initialize_KeywordMinMax during load;
    ''' MillisecPrestart is audio kept from before the start point.
    ''' </summary>
    Dim MillisecPrestart As Integer = 50
    Dim MillisecMin As Integer = 400
    Dim MillisecMax As Integer = 1350
    Dim Millisec As Integer

    ' ===========================================================================================================
    '   LOAD/CLOSE
    ' ===========================================================================================================

    Private Sub Form1_Load(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) Handles MyBase.Load
        '
        ' === Personal initializations (delete if not needed) ==================
        '
        ShowWindowTitle()

        ' Records the designer heights as expanded heights before UpdateAllPanels normalises the
        ' boxes.
        InitPanels()
        ' Needs at least eight keywords in the combo, and must run before Initialize_KeywordMinMax
        ' reads cbKeywords.Text.
        cbKeywords.SelectedIndex = 7
        Load_INI()

        ' Combo_SetIndex uses SelectedAudioIn + 1, so the list is filled after Load_INI.
        FillAudioDevicesCombo()
        Initialize_KeywordMinMax()
        UpdateAllPanels()

        Timer20ms.Interval = 20
        Timer20ms.Start()

        ' Set only after layout, so moves and resizes during setup skip LimitFormPosition.
        EventsAreEnabled = True

        SchedulerMaxPrecision()

        ' Recording and recognition start last, once the timer and the keyword limits are ready.
        WR.StartRecording(SelectedAudioIn)
        RecognitionEnabled = True

    End Sub
    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '
        ' === Personal closings (delete if not needed) =========================
        '
        Timer20ms.Stop()

        Save_INI()

        SchedulerDefaultPrecision()

        ' The timer was stopped first, so no tick touches the recognizer or the reader while they
        ' shut down.
        GSR.StopThread()
        WR.StopRecording()

    End Sub

    ' ===========================================================================================================
    '   SAVE/LOAD - LIMIT FORM POSITION
    ' ===========================================================================================================
    ' When other monitors are disconnected, some forms can be off-screen
    Private Sub Form1_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        If EventsAreEnabled = False Then Return
        LimitFormPosition(Me)
    End Sub
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If EventsAreEnabled = False Then Return
        LimitFormPosition(Me)
    End Sub

    ' ===========================================================================================================
    '   WINDOW
    ' ===========================================================================================================
    Friend Sub ShowWindowTitle()
        Me.Text = AppTitleAndVersion(False)
    End Sub

    ' ===========================================================================================================
    '   MOVABLE PANELS
    ' ===========================================================================================================
    Private Sub InitPanels()
        PanelHeight(1) = GroupBox1.Height
        PanelHeight(2) = GroupBox2.Height
    End Sub
    Private Sub GroupBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Click, GroupBox2.Click
        Dim gbox As GroupBox = DirectCast(sender, GroupBox)
        ' Only clicks in the top 20 pixels, the caption strip, toggle the box.
        If gbox.PointToClient(MousePosition).Y > 20 Then Return
        ToggleGboxHeight(gbox)
        UpdateAllPanels()
    End Sub
    Private Sub ToggleGboxHeight(ByVal gbox As GroupBox)
        ' Val of the last name character, for example "GroupBox2" gives 2; a name not ending in a
        ' digit gives 0.
        Dim ind As Integer = CInt(Val(gbox.Name.Substring(gbox.Name.Length - 1)))
        ' A height of 24 is the collapsed state; anything taller counts as expanded.
        If gbox.Height > 24 Then
            gbox.Height = 24
        Else
            gbox.Height = PanelHeight(ind)
        End If
    End Sub

    Private Sub OpenGbox(ByVal gbox As GroupBox)
        Dim n As Integer = CInt(Val(gbox.Name.Substring(gbox.Name.Length - 1)))
        gbox.Height = PanelHeight(n)
    End Sub
    Private Sub CloseGbox(ByVal gbox As GroupBox)
        gbox.Height = 24
    End Sub

    ' when Height changes forward visibility to children controls
    Private Sub SetGboxHeight(ByVal gbox As GroupBox)
        Dim n As Integer = CInt(Val(gbox.Name.Substring(gbox.Name.Length - 1)))
        ' Snaps any height at or below 24 to collapsed and hides the children; otherwise it
        ' restores the stored height and shows them.
        If gbox.Height <= 24 Then
            gbox.Height = 24
            SetChildControlsVisibility(gbox, False)
        Else
            gbox.Height = PanelHeight(n)
            SetChildControlsVisibility(gbox, True)
        End If
    End Sub
    Private Sub SetChildControlsVisibility(ByVal ctrl As Control, ByVal visible As Boolean)
        For Each c As Control In ctrl.Controls
            c.Visible = visible
        Next
    End Sub

    Private Sub UpdateAllPanels()
        SetGboxHeight(GroupBox1)
        SetGboxHeight(GroupBox2)
        ' Keeps GroupBox2 six pixels below GroupBox1, so collapsing the first box moves the second
        ' one up.
        GroupBox2.Top = GroupBox1.Bottom + 6
        If WindowState <> FormWindowState.Minimized Then
            Dim H_titlebar As Integer = Me.Size.Height - Me.ClientSize.Height
            ' For example, with a border and title difference of 39 and GroupBox2.Bottom at 150, H
            ' is 221 and is raised to 240; only the minimum height changes.
            Dim H As Integer = GroupBox2.Bottom + H_titlebar + 32
            If H < 240 Then H = 240
            Me.MinimumSize = New Size(Me.MinimumSize.Width, H)
        End If
    End Sub
    Private Sub GroupBoxes_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GroupBox1.Paint, GroupBox2.Paint
        Dim gbox As GroupBox = DirectCast(sender, GroupBox)

        ' background gradient
        Dim rect As New Rectangle(0, 0, gbox.Width, gbox.Height)
        ' LinearGradientBrush throws on an empty rectangle, so zero-sized boxes are skipped.
        If gbox.Width <= 0 Or gbox.Height <= 0 Then Return
        Dim brush = New Drawing2D.LinearGradientBrush(rect, Color.FromArgb(60, 255, 255, 255), Color.FromArgb(40, 0, 0, 0), Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(brush, rect)
        brush.Dispose()

        ' paint button UP
        Dim solidBrush = New SolidBrush(gbox.BackColor)
        Dim x As Integer = gbox.Width - 22
        ' The back-colour fill covers the previous arrow before the DOWN or UP icon is drawn 22
        ' pixels in from the right edge.
        If gbox.Height <= 24 Then
            e.Graphics.FillRectangle(solidBrush, x, 4, 16, 6)
            e.Graphics.DrawIcon(My.Resources.DOWN, x, 0)
        Else
            e.Graphics.FillRectangle(solidBrush, x, 0, 16, 10)
            e.Graphics.DrawIcon(My.Resources.UP, x, 0)
        End If
        solidBrush.Dispose()
    End Sub

    ' ===========================================================================================================
    '   CONTROLS / DEBUG INFO
    ' ===========================================================================================================
    Private Sub Chk_ControlsStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_ControlsStart.Click
        Label1.Text = ""
        RecognitionEnabled = True
    End Sub
    Private Sub Chk_ControlsStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_ControlsStop.Click
        RecognitionEnabled = False
    End Sub
    Private Sub Chk_AudioInputs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_AudioInputs.Click
        ' Sound recording control-panel
        Shell("control mmsys.cpl,,1", AppWinStyle.NormalFocus)
    End Sub

    Private Sub cmb_AudioInDevices_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_AudioInDevices.DropDown
        cmb_AudioInDevices.ItemHeight = 16
        FillAudioDevicesCombo()
    End Sub
    Private Sub cmb_AudioInDevices_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_AudioInDevices.DropDownClosed
        cmb_AudioInDevices.ItemHeight = 11
        Label1.Focus()
    End Sub
    Private Sub cmb_AudioInDevices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_AudioInDevices.SelectedIndexChanged
        ' set SelectedAudioIn
        SelectedAudioIn = cmb_AudioInDevices.SelectedIndex - 1
        ' Switches to the new device only if recording is already running.
        If WR.RecordingInputIsActive Then WR.StartRecording(SelectedAudioIn)
    End Sub

    Private Sub FillAudioDevicesCombo()
        Dim devNames() As String = WaveNative.WaveNative.GetDevNames
        ' With no devices, one blank entry is still added after "Predefined Input".
        If devNames.Length = 0 Then
            ReDim devNames(0)
            devNames(0) = ""
        End If
        cmb_AudioInDevices.Items.Clear()
        cmb_AudioInDevices.Items.Add("Predefined Input")
        For i As Integer = 0 To devNames.Length - 1
            cmb_AudioInDevices.Items.Add(ExtractDeviceName(devNames(i)))
        Next
        Combo_SetIndex(cmb_AudioInDevices, SelectedAudioIn + 1)
    End Sub
    Private Function ExtractDeviceName(ByVal s As String) As String
        ' In VB, comparing a string with Nothing using = is also True for an empty string.
        If s = Nothing Then Return ""
        ' InStr is 1-based, so i is the 0-based position of "(" or -1; names without a "(" past
        ' position 1 become empty, so "Microphone (USB Audio)" gives "Microphone USB".
        Dim i As Integer = InStr(s, "(") - 1
        Dim S2 As String = ""
        If i > 1 Then S2 = s.Remove(i)
        S2 = S2.Trim
        If s.ToLower.Contains("usb") Then S2 &= " USB"
        Return S2
    End Function


    Private Sub CbKeywords_DropDownClosed(sender As Object, e As EventArgs) Handles cbKeywords.DropDownClosed
        Label1.Focus()
        Initialize_KeywordMinMax()
    End Sub
    Private Sub Initialize_KeywordMinMax()
        MainWord = cbKeywords.Text.ToUpper
        ' For example, "HELLO" (5 letters) gives a window of 450 to 1350 ms.
        MillisecMin = MainWord.Length * 30 + 300
        MillisecMax = MainWord.Length * 150 + 600
    End Sub

    ' ===========================================================================================================
    '   TIMER - ADAPTIVE THRESHOLD AND SPEECH RECOGNITION
    ' ===========================================================================================================
    Private Sub Timer20ms_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer20ms.Tick
        'READ AMPLITUDE FROM AUDIO INPUT
        FrameEnergy = WR.VuMeterLog
        VU.Draw(pBox1, FrameEnergy, AdaptiveThreshold)
        ' A transcript is read only while the recognizer is idle, and it is cleared after
        ' appending so that each result is shown once.
        If GSR.Working = False Then
            Label1.BackColor = Color.FromArgb(250, 250, 250)
            If GSR.Transcript <> "" Then
                'TRANSCRIPT ARRIVED
                If GSR.Transcript.ToUpper.StartsWith(MainWord) Then Console.Beep(2800, 50)
                Label1.Text &= GSR.Transcript & " "
                GSR.Transcript = ""
            End If
        End If

        If RecognitionEnabled = True Then RecognizeAudio()
    End Sub

    Private Sub RecognizeAudio()

        If ValidAudio = True Then
            ' Update Adaptive Threshold
            AdaptiveThreshold += AdaptationFactor * (FrameEnergy * 0.7 - AdaptiveThreshold)
            If FrameEnergy < AdaptiveThreshold Then
                ' While the recognizer is busy, ValidAudio stays True, so the end of the sound is
                ' checked again on the next tick.
                If GSR.Working = False Then
                    Label1.BackColor = Color.FromArgb(255, 250, 220)
                    Millisec = WR.GetMillisecFromStartPoint()
                    Txt_DebugInfo.Text = "Confidence " & (GSR.Confidence * 100.0).ToString("0", GCI) & "%" & vbCrLf
                    Txt_DebugInfo.Text &= GSR.Transcript & vbCrLf
                    Txt_DebugInfo.Text &= Millisec.ToString & " (" & MillisecMin.ToString & "-" & MillisecMax.ToString & ")"
                    Txt_DebugInfo.Refresh()
                    ' Both bounds are exclusive, so durations equal to MillisecMin or MillisecMax
                    ' are not sent.
                    If Millisec > MillisecMin And Millisec < MillisecMax Then

                        ' Packs the buffer from 50 ms before the start point as 44100 Hz, 16-bit,
                        ' mono; WaveBytes is read on the next line, so this call must come first.
                        WriteWaveArray(WR.GetBufferAsByteArray_FromStartPoint(MillisecPrestart), 44100, 16, 1)

                        GSR.GoogleSpeechRecogFromByteArray(WaveBytes)
                        ' While Working is True, no further request starts and no transcript is
                        ' read.
                        GSR.Working = True
                    End If
                    ' Clearing ValidAudio returns to waiting for a new onset, whether the phrase was
                    ' sent or not.
                    ValidAudio = False
                End If
            End If
        Else
            ' While waiting, the threshold follows the full energy but never drops below 0.2; for
            ' example, 0.2 with energy 0.1 gives 0.199, which is clamped back to 0.2.
            AdaptiveThreshold = _
                 Math.Max(AdaptiveThreshold + AdaptationFactor * (FrameEnergy - AdaptiveThreshold), 0.2)
            If FrameEnergy > AdaptiveThreshold Then
                ValidAudio = True
                ' Marks the onset that GetMillisecFromStartPoint and the buffer read later measure
                ' from.
                WR.SetStartPoint()
            End If
        End If
    End Sub

End Class
