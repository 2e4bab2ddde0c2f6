Public Class GroupBoxSpecial
    Inherits GroupBox
    Public Schriftfarbe As Color = Color.Black

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim RadiusTopLeft As Single = 5
        Dim RadiusTopRight As Single = 15
        Dim RadiusBottomRight As Single = 5
        Dim RadiusBottomLeft As Single = 5
        Dim myPen As New Pen(Me.ForeColor, 1)

        Dim iTextMiddle As Integer = e.Graphics.MeasureString(Me.Text, Me.Font).Height / 2
        Dim iTextSizeX As Integer = e.Graphics.MeasureString(Me.Text, Me.Font).Width

        e.Graphics.DrawLine(myPen, 1, iTextMiddle + RadiusTopLeft, 1, e.ClipRectangle.Height - 1 - RadiusBottomLeft)
        e.Graphics.DrawLine(myPen, e.ClipRectangle.Width - 2, iTextMiddle + RadiusTopRight, e.ClipRectangle.Width - 2, e.ClipRectangle.Height - 1 - RadiusBottomRight)
        e.Graphics.DrawLine(myPen, 1 + RadiusTopLeft, iTextMiddle, e.ClipRectangle.Width - 2 - RadiusTopRight, iTextMiddle)
        e.Graphics.DrawLine(myPen, 1 + RadiusBottomLeft, e.ClipRectangle.Height - 1, e.ClipRectangle.Width - 2 - RadiusBottomRight, e.ClipRectangle.Height - 1)

        e.Graphics.DrawArc(myPen, 1, iTextMiddle, RadiusTopLeft * 2, RadiusTopLeft * 2, 180, 90)
        e.Graphics.DrawArc(myPen, e.ClipRectangle.Width - 2 - RadiusTopRight - RadiusTopRight, iTextMiddle, RadiusTopRight * 2, RadiusTopRight * 2, 270, 90)
        e.Graphics.DrawArc(myPen, e.ClipRectangle.Width - 2 - RadiusBottomRight - RadiusBottomRight, e.ClipRectangle.Height - 1 - RadiusBottomRight - RadiusBottomRight, RadiusBottomRight * 2, RadiusBottomRight * 2, 0, 90)
        e.Graphics.DrawArc(myPen, 1, e.ClipRectangle.Height - 1 - RadiusBottomLeft - RadiusBottomLeft, RadiusBottomLeft * 2, RadiusBottomLeft * 2, 90, 90)

        e.Graphics.FillRectangle(New SolidBrush(Me.BackColor), 29, iTextMiddle - 1, iTextSizeX, iTextMiddle)

        e.Graphics.DrawString(Me.Text, Me.Font, New SolidBrush(Schriftfarbe), 30, 0)
    End Sub

End Class
