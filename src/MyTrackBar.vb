''' <summary>
''' An owner-drawn slider: a rounded border, the track with ticks on the side TickStyle names, a
''' rounded thumb at Value and its Text with the value. Only the horizontal layout is drawn.
''' </summary>
Public Class MyTrackBar
    Inherits Control

    Dim _Minimum As Integer = 0
    Dim _Maximum As Integer = 100
    Dim _Value As Integer = 0
    Dim MouseIsOver As Boolean

    ''' <summary>
    ''' Both corner sizes are the ellipse sizes RoundRect gives each arc; the thumb's also sets its
    ''' width and height.
    ''' </summary>
    Public Property BorderRoundRectSize As New Size(8, 8)
    Public Property ThumbRoundRectSize As New Size(12, 12)
    Public Property ColorRectangleBorder As Color = Color.LightGray
    Public Property TextColor As Color = Color.DimGray
    Public Property DefaultValue As Integer
    ''' <summary>
    ''' SmallChange is the step of the arrow keys and the wheel; LargeChange is the step of Page Up
    ''' and Page Down and the spacing of the ticks.
    ''' </summary>
    Public Property SmallChange As UInteger = 1
    Public Property LargeChange As UInteger = 5
    ' 1 is linear; a larger value gives the low end more room on the track.
    Public Property Logaritmicity As Single = 1
    Public Property Orientation As Orientation = Orientation.Horizontal
    Public Property TickStyle As TickStyle = TickStyle.BottomRight
    Public Property ShowTextAlways As Boolean

    Public Sub New()
        ' OnPaint does all the painting, double-buffered. ResizeRedraw repaints on resize because
        ' every position depends on Width, and Selectable lets OnMouseDown take the focus for the
        ' keys.
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or _
                 ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
    End Sub

    Public Property Minimum() As Integer
        Get
            Return _Minimum
        End Get
        Set(ByVal v As Integer)
            _Minimum = v
            ' Reassigning Value clamps the current value into the new range: Value 80 becomes 50
            ' when Maximum is set to 50. If Minimum ends up above Maximum, Minimum wins.
            Value = _Value
        End Set
    End Property

    Public Property Maximum() As Integer
        Get
            Return _Maximum
        End Get
        Set(ByVal v As Integer)
            _Maximum = v
            Value = _Value
        End Set
    End Property

    ' Always within Minimum..Maximum.
    Public Property Value() As Integer
        Get
            Return _Value
        End Get
        Set(ByVal v As Integer)
            _Value = Math.Max(_Minimum, Math.Min(_Maximum, v))
            Invalidate()
        End Set
    End Property

    ' ===========================================================================================================
    '   VALUE <-> POSITION
    ' ===========================================================================================================
    Private Function TrackLeft() As Integer
        ' The track is inset by half the thumb plus 3 pixels, so a thumb at either end stays
        ' inside the control.
        Return ThumbRoundRectSize.Width \ 2 + 3
    End Function
    Private Function TrackWidth() As Integer
        ' At least 1, so XToValue never divides by zero on a narrow control.
        Return Math.Max(Width - 2 * TrackLeft(), 1)
    End Function
    Private Function ValueToX(ByVal v As Integer) As Integer
        ' An empty or inverted range puts every value at the left end.
        If _Maximum <= _Minimum Then Return TrackLeft()
        ' The fraction of the range is raised to 1/Logaritmicity: with 0..100 and Logaritmicity 2,
        ' value 25 gives 0.25^0.5 = 0.5, the middle of the track.
        Return TrackLeft() + CInt(TrackWidth() * ((v - _Minimum) / (_Maximum - _Minimum)) ^ (1 / Logaritmicity))
    End Function
    Private Function XToValue(ByVal x As Integer) As Integer
        ' This is the inverse of ValueToX. Positions off the track clamp to 0 or 1, so a drag past
        ' an end gives Minimum or Maximum, and the middle gives 0.5^2, value 25 in the example
        ' above.
        Dim f As Double = Math.Max(0, Math.Min(1, (x - TrackLeft()) / TrackWidth()))
        Return _Minimum + CInt((_Maximum - _Minimum) * f ^ Logaritmicity)
    End Function

    ' ===========================================================================================================
    '   PAINT
    ' ===========================================================================================================
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Using pen As New Pen(ColorRectangleBorder)
            ' Width - 1 and Height - 1 keep the right and bottom edges of the border inside the
            ' control.
            g.DrawPath(pen, RoundRect(New Rectangle(0, 0, Width - 1, Height - 1), BorderRoundRectSize))
        End Using
        Dim y As Integer = Height \ 2
        Using pen As New Pen(ForeColor)
            g.DrawLine(pen, TrackLeft, y, TrackLeft() + TrackWidth(), y)
            ' There is a tick at Minimum and at every LargeChange after it; Maximum gets one only
            ' if the range is a multiple of LargeChange.
            For v As Integer = _Minimum To _Maximum Step CInt(LargeChange)
                Dim x As Integer = ValueToX(v)
                If TickStyle = TickStyle.TopLeft Or TickStyle = TickStyle.Both Then g.DrawLine(pen, x, 2, x, 5)
                If TickStyle = TickStyle.BottomRight Or TickStyle = TickStyle.Both Then g.DrawLine(pen, x, Height - 6, x, Height - 3)
            Next
        End Using
        If ShowTextAlways Or MouseIsOver Then
            ' The text is drawn before the thumb, so the thumb covers it where they meet.
            TextRenderer.DrawText(g, Text & " " & _Value, Font, ClientRectangle, TextColor, _
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End If
        Dim thumb As New Rectangle(ValueToX(_Value) - ThumbRoundRectSize.Width \ 2, y - ThumbRoundRectSize.Height \ 2, _
                                   ThumbRoundRectSize.Width, ThumbRoundRectSize.Height)
        ' A corner as large as the thumb rounds its ends fully.
        Using path As Drawing2D.GraphicsPath = RoundRect(thumb, ThumbRoundRectSize), brush As New SolidBrush(ForeColor)
            g.FillPath(brush, path)
            g.DrawPath(Pens.Gray, path)
        End Using
    End Sub

    Private Shared Function RoundRect(ByVal r As Rectangle, ByVal corner As Size) As Drawing2D.GraphicsPath
        Dim path As New Drawing2D.GraphicsPath
        ' The arcs run clockwise from the top-left corner; the path joins them with straight
        ' sides, and CloseFigure adds the last side.
        path.AddArc(r.Left, r.Top, corner.Width, corner.Height, 180, 90)
        path.AddArc(r.Right - corner.Width, r.Top, corner.Width, corner.Height, 270, 90)
        path.AddArc(r.Right - corner.Width, r.Bottom - corner.Height, corner.Width, corner.Height, 0, 90)
        path.AddArc(r.Left, r.Bottom - corner.Height, corner.Width, corner.Height, 90, 90)
        path.CloseFigure()
        Return path
    End Function

    ' ===========================================================================================================
    '   MOUSE AND KEYS
    ' ===========================================================================================================
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Taking the focus lets the arrow and page keys reach OnKeyDown after a click.
        Focus()
        If e.Button = MouseButtons.Left Then Value = XToValue(e.X)
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' Value follows the mouse only while the left button is held, which makes a drag.
        If e.Button = MouseButtons.Left Then Value = XToValue(e.X)
    End Sub
    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        MouseIsOver = True
        Invalidate()
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        MouseIsOver = False
        Invalidate()
    End Sub
    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        ' Only the sign of Delta counts: each wheel event moves one SmallChange.
        Value += Math.Sign(e.Delta) * CInt(SmallChange)
    End Sub
    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        MyBase.OnDoubleClick(e)
        Value = DefaultValue
    End Sub

    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        Select Case keyData
            ' Arrow keys would otherwise move the focus; claiming them sends them to OnKeyDown.
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down : Return True
        End Select
        Return MyBase.IsInputKey(keyData)
    End Function
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        Select Case e.KeyCode
            ' Down lowers and Up raises like Left and Right; the Value setter clamps each step.
            Case Keys.Left, Keys.Down : Value -= CInt(SmallChange)
            Case Keys.Right, Keys.Up : Value += CInt(SmallChange)
            Case Keys.PageDown : Value -= CInt(LargeChange)
            Case Keys.PageUp : Value += CInt(LargeChange)
        End Select
    End Sub

End Class
