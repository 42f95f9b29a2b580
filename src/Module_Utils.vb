''' <summary>
''' Holds the helpers the whole program shares: flags, the speech service settings, window
''' placement, combo selection, timer precision and the settings file. Load_INI reads ValdeRix.ini
''' beside the executable into Form1 and the speech fields, and Save_INI writes the same names back,
''' so the two lists must agree. GCI makes number text the same in every culture, and GoogleSR
''' parses the confidence with it. SchedulerMaxPrecision and SchedulerDefaultPrecision work as a
''' pair.
''' </summary>
Module Module_Utils

    ' False until the end of Form1_Load, so the layout code there doesn't run LimitFormPosition.
    Friend EventsAreEnabled As Boolean = False

    ' Number formatting is the same in every culture.
    Friend GCI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ' The speech service that GoogleSR calls, kept in the settings.
    Friend SpeechServiceAddress As String = "https://www.google.com/speech-api/v2/recognize"
    Friend SpeechServiceLanguage As String = "en-us"
    Friend SpeechServiceKey As String = "YOUR_API_KEY"

    ''' <summary>
    ''' winmm's timer resolution calls; each timeBeginPeriod needs a timeEndPeriod with the same
    ''' period, which SchedulerDefaultPrecision supplies.
    ''' </summary>
    Private Declare Function timeBeginPeriod Lib "winmm.dll" (ByVal uPeriod As Integer) As Integer
    Private Declare Function timeEndPeriod Lib "winmm.dll" (ByVal uPeriod As Integer) As Integer

    ' ===========================================================================================================
    '   WINDOW
    ' ===========================================================================================================
    Friend Function AppTitleAndVersion(ByVal FullVersion As Boolean) As String
        Dim v As Version = My.Application.Info.Version
        If FullVersion Then Return My.Application.Info.Title & " " & v.ToString
        Return My.Application.Info.Title & " " & v.Major & "." & v.Minor
    End Function

    ' A form that lies outside every screen's working area is brought back onto the nearest screen.
    Friend Sub LimitFormPosition(ByVal f As Form)
        ' A maximized or minimized window is left alone, since only a normal window's Location is
        ' its place on screen.
        If f.WindowState <> FormWindowState.Normal Then Return
        For Each s As Screen In Screen.AllScreens
            ' Any overlap with a working area, even a partial one, counts as visible and leaves
            ' the form where it is.
            If s.WorkingArea.IntersectsWith(f.Bounds) Then Return
        Next
        Dim wa As Rectangle = Screen.FromRectangle(f.Bounds).WorkingArea
        ' Each axis is clamped into the working area: an 800x600 form at (-3000, 5000) on an area
        ' of 1920x1040 at the origin lands at (0, 440). A form larger than the area keeps its left
        ' or top edge inside.
        f.Location = New Point(Math.Max(wa.Left, Math.Min(f.Left, wa.Right - f.Width)), _
                               Math.Max(wa.Top, Math.Min(f.Top, wa.Bottom - f.Height)))
    End Sub

    Friend Sub Combo_SetIndex(ByVal cb As ComboBox, ByVal index As Integer)
        ' With 3 items, 7 becomes 2 and -1 becomes 0; with no items, an index of -1 or more
        ' becomes -1, which clears the selection.
        If index > cb.Items.Count - 1 Then index = cb.Items.Count - 1
        If index < 0 And cb.Items.Count > 0 Then index = 0
        cb.SelectedIndex = index
    End Sub

    ' ===========================================================================================================
    '   TIMER PRECISION
    ' ===========================================================================================================
    Friend Sub SchedulerMaxPrecision()
        timeBeginPeriod(1)
    End Sub
    Friend Sub SchedulerDefaultPrecision()
        timeEndPeriod(1)
    End Sub

    ' ===========================================================================================================
    '   SAVE/LOAD SETTINGS
    ' ===========================================================================================================
    Private Function IniFileName() As String
        Return IO.Path.Combine(Application.StartupPath, "ValdeRix.ini")
    End Function

    ' Lines "Name=Value"; a name that is missing keeps the designer's or the default value.
    Friend Sub Load_INI()
        If Not IO.File.Exists(IniFileName) Then Return
        Dim ini As New Dictionary(Of String, String)
        For Each line As String In IO.File.ReadAllLines(IniFileName)
            ' Only the first '=' splits, so values may contain '='. Lines with none, or starting
            ' with one, are skipped, and a repeated name keeps its last value.
            Dim i As Integer = line.IndexOf("="c)
            If i > 0 Then ini(line.Remove(i).Trim) = line.Substring(i + 1).Trim
        Next
        ' Every value comes back as a string, the default converted too; the assignments below
        ' rely on implicit conversion to Integer and Boolean.
        Dim Value = Function(name As String, def As Object) If(ini.ContainsKey(name), ini(name), def.ToString)
        With Form1
            .Bounds = New Rectangle(Value("Left", .Left), Value("Top", .Top), Value("Width", .Width), Value("Height", .Height))
            .SelectedAudioIn = Value("AudioIn", .SelectedAudioIn)
            Combo_SetIndex(.cbKeywords, Value("Keyword", .cbKeywords.SelectedIndex))
            ' 24 is the folded height of a panel; Save_INI writes a panel as open only when it is
            ' taller than that.
            If Not CBool(Value("Panel1Open", True)) Then .GroupBox1.Height = 24
            If Not CBool(Value("Panel2Open", True)) Then .GroupBox2.Height = 24
        End With
        SpeechServiceAddress = Value("SpeechService", SpeechServiceAddress)
        SpeechServiceLanguage = Value("SpeechLanguage", SpeechServiceLanguage)
        SpeechServiceKey = Value("SpeechKey", SpeechServiceKey)
    End Sub

    Friend Sub Save_INI()
        With Form1
            ' RestoreBounds keeps the normal-size rectangle while the window is maximized or
            ' minimized.
            Dim b As Rectangle = If(.WindowState = FormWindowState.Normal, .Bounds, .RestoreBounds)
            IO.File.WriteAllLines(IniFileName, New String() { _
                "Left=" & b.Left, "Top=" & b.Top, "Width=" & b.Width, "Height=" & b.Height, _
                "AudioIn=" & .SelectedAudioIn, _
                "Keyword=" & .cbKeywords.SelectedIndex, _
                "Panel1Open=" & (.GroupBox1.Height > 24), _
                "Panel2Open=" & (.GroupBox2.Height > 24), _
                "SpeechService=" & SpeechServiceAddress, _
                "SpeechLanguage=" & SpeechServiceLanguage, _
                "SpeechKey=" & SpeechServiceKey})
        End With
    End Sub

End Module
