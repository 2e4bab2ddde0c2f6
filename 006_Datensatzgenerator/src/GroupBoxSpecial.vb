''' <summary>
''' Draws a group box frame with rounded corners and a caption. The frame's top edge sits at half
''' the caption's height, and the top-right corner is rounded more than the other three. The
''' background colour is then painted across the frame behind the caption, and the caption is drawn
''' over that gap.
''' </summary>
Public Class GroupBoxSpecial
    Inherits GroupBox
    ''' <summary>
    ''' Only the caption text uses this colour; the frame lines are drawn in ForeColor.
    ''' </summary>
    Public Schriftfarbe As Color = Color.Black

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim RadiusTopLeft As Single = 5
        Dim RadiusTopRight As Single = 15
        Dim RadiusBottomRight As Single = 5
        Dim RadiusBottomLeft As Single = 5
        Dim myPen As New Pen(Me.ForeColor, 1)

        ' A 14-pixel-high caption gives 7, so the top edge is drawn at y=7 and the left edge
        ' starts at y=12.
        Dim iTextMiddle As Integer = e.Graphics.MeasureString(Me.Text, Me.Font).Height / 2
        Dim iTextSizeX As Integer = e.Graphics.MeasureString(Me.Text, Me.Font).Width

        e.Graphics.DrawLine(myPen, 1, iTextMiddle + RadiusTopLeft, 1, Me.ClientRectangle.Height - 1 - RadiusBottomLeft)
        e.Graphics.DrawLine(myPen, Me.ClientRectangle.Width - 2, iTextMiddle + RadiusTopRight, Me.ClientRectangle.Width - 2, Me.ClientRectangle.Height - 1 - RadiusBottomRight)
        e.Graphics.DrawLine(myPen, 1 + RadiusTopLeft, iTextMiddle, Me.ClientRectangle.Width - 2 - RadiusTopRight, iTextMiddle)
        e.Graphics.DrawLine(myPen, 1 + RadiusBottomLeft, Me.ClientRectangle.Height - 1, Me.ClientRectangle.Width - 2 - RadiusBottomRight, Me.ClientRectangle.Height - 1)

        e.Graphics.DrawArc(myPen, 1, iTextMiddle, RadiusTopLeft * 2, RadiusTopLeft * 2, 180, 90)
        ' The arc's 30-pixel bounding square begins 30 pixels left of x=Width-2, so it meets the
        ' top line's end and the right line's start.
        e.Graphics.DrawArc(myPen, Me.ClientRectangle.Width - 2 - RadiusTopRight - RadiusTopRight, iTextMiddle, RadiusTopRight * 2, RadiusTopRight * 2, 270, 90)
        e.Graphics.DrawArc(myPen, Me.ClientRectangle.Width - 2 - RadiusBottomRight - RadiusBottomRight, Me.ClientRectangle.Height - 1 - RadiusBottomRight - RadiusBottomRight, RadiusBottomRight * 2, RadiusBottomRight * 2, 0, 90)
        e.Graphics.DrawArc(myPen, 1, Me.ClientRectangle.Height - 1 - RadiusBottomLeft - RadiusBottomLeft, RadiusBottomLeft * 2, RadiusBottomLeft * 2, 90, 90)
        myPen.Dispose()

        Using backBrush As New SolidBrush(Me.BackColor)
            ' This starts one pixel above the top edge so it hides the line between x=29 and the
            ' caption's end.
            e.Graphics.FillRectangle(backBrush, 29, iTextMiddle - 1, iTextSizeX, iTextMiddle)
        End Using

        Using textBrush As New SolidBrush(Schriftfarbe)
            e.Graphics.DrawString(Me.Text, Me.Font, textBrush, 30, 0)
        End Using
    End Sub

End Class
