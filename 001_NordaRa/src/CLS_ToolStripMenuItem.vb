' A menu item that paints itself instead of using the default look. It fills a gradient square as
' tall as the item at the left, and adds a full-width gradient and an outline when the item is
' selected. It then draws the image centred in that square, the text to its right, and a small
' triangle at the right edge when the item is checked. Colors come from a CustomColorTable
' instance held by each item.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing

Public Class CLS_ToolStripMenuItem
    Inherits System.Windows.Forms.ToolStripMenuItem

    Private _ColorTable As New CustomColorTable

    Public Sub New(ByVal T As String, ByVal I As Image)
        MyBase.New(T, I)
        ' With AutoSize off the item keeps whatever size the caller gives it; ImageScaling None
        ' draws the image at its own pixel size.
        MyBase.AutoSize = False
        MyBase.ImageScaling = ToolStripItemImageScaling.None
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim R As Rectangle
        Dim w As Integer
        Dim A() As Point
        Dim S As SizeF

        R = New Rectangle(0, 0, Me.Height, Me.Height)
        ' This is the text offset when there is no image; if there is one, the image width
        ' replaces it.
        w = 24
        ' Draw background
        Using BgBrush As New Drawing2D.LinearGradientBrush(R, _ColorTable.ToolStripContentPanelGradientBegin, _ColorTable.ToolStripContentPanelGradientEnd, Drawing2D.LinearGradientMode.Horizontal)
            e.Graphics.FillRectangle(BgBrush, R)
        End Using
        If Me.Selected Then
            R.Width = Me.Width - 1
            R.Height = Me.Height - 1
            ' Draw background
            Using SelBrush As New Drawing2D.LinearGradientBrush(R, _ColorTable.ToolStripPanelGradientBegin, _ColorTable.ToolStripPanelGradientEnd, Drawing2D.LinearGradientMode.Horizontal)
                e.Graphics.FillRectangle(SelBrush, R)
            End Using
            Using SelPen As New Pen(_ColorTable.Highlight)
                e.Graphics.DrawRectangle(SelPen, R)
            End Using
        End If
        ' Draw image
        If Not (Me.Image Is Nothing) Then
            ' Centres the image in the left square, using Height for both axes: a height of 24 and
            ' a 16-pixel image give an offset of 4.
            e.Graphics.DrawImage(MyBase.Image, CType(((Me.Height - Me.Image.Width) / 2), Integer), CType(((Me.Height - Me.Image.Height) / 2), Integer))
            w = Me.Image.Width
        End If

        ' Draw text
        If Not (String.IsNullOrEmpty(MyBase.Text)) Then
            S = e.Graphics.MeasureString(MyBase.Text, Me.Font)
            Using TextBrush As New SolidBrush(_ColorTable.ControlText)
                ' Text starts 4 pixels to the right of w and is centred vertically by its measured
                ' height.
                e.Graphics.DrawString(MyBase.Text, Me.Font, TextBrush, w + 4, (Me.Height - S.Height) / 2)
            End Using
        End If
        ' Draw check
        If Checked Then
            ReDim A(2)
            ' Builds a triangle that points right: for width 100 and height 22 its points are
            ' (97,11), (92,6) and (92,16).
            A(0).X = Me.Width - 3
            A(0).Y = CInt(Me.Height / 2)

            A(1).X = A(0).X - 5
            A(1).Y = A(0).Y - 5

            A(2).X = A(0).X - 5
            A(2).Y = A(0).Y + 5
            e.Graphics.FillPolygon(System.Drawing.Brushes.Black, A)
        End If
    End Sub
End Class
