''' <summary>
''' Draws the input level as a bar rising from the bottom of a picture box, and the threshold as a
''' line across it; both go from 0 (bottom) to 1 (top).
''' </summary>
Public Class VuMeter

    Public Sub Draw(ByVal pBox As PictureBox, ByVal level As Double, ByVal threshold As Double)
        Dim w As Integer = pBox.ClientSize.Width
        Dim h As Integer = pBox.ClientSize.Height
        If w <= 0 Or h <= 0 Then Return
        Dim bmp As New Bitmap(w, h)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.FromArgb(40, 40, 40))
            Dim top As Integer = CInt(h * (1 - level))
            g.FillRectangle(Brushes.LimeGreen, 0, top, w, h - top)
            Dim y As Integer = CInt((h - 1) * (1 - threshold))
            g.DrawLine(Pens.Red, 0, y, w, y)
        End Using
        Dim old As Image = pBox.Image
        pBox.Image = bmp
        If old IsNot Nothing Then old.Dispose()
    End Sub

End Class
