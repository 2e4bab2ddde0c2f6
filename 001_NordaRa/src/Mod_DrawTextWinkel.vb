''' <summary>
''' Draws text rotated about an anchor point and reports its four corners, and draws centred text
''' inside a filled, outlined box. DrawTextWinkel saves the caller's transform and moves the origin
''' to the anchor. It then rotates, draws, and maps the box corners back to page coordinates before
''' restoring the transform, so the Graphics object is handed back as it came. PrintBoxText uses no
''' transform: it measures the text and builds the box around the anchor directly.
''' </summary>
Module Mod_DrawTextWinkel

    Public Function DrawTextWinkel(ByVal g As Graphics, ByVal Winkel As Double, ByVal Text As String, _
                        ByVal F As Font, ByVal B As Brush, ByVal P As PointF, ByVal SF As StringFormat) _
                        As PointF()
        Dim Pos(3) As PointF
        Dim Size As SizeF = g.MeasureString(Text, F, P, SF)

        ' Graphics.Transform returns a copy, so this snapshot survives the translate and rotate
        ' below and can be put back at the end.
        Dim AltMatrix As System.Drawing.Drawing2D.Matrix = g.Transform

        g.TranslateTransform(P.X, P.Y)
        g.RotateTransform(Winkel)
        If SF.Alignment = StringAlignment.Far Then
            g.DrawString(Text, F, B, New Point(0, 0), SF)
            Pos(0).X = -Size.Width
            Pos(1).X = -Size.Width
            Pos(2).X = 0
            Pos(3).X = 0
        ElseIf SF.Alignment = StringAlignment.Center Then
            g.DrawString(Text, F, B, New Point(0, 0), SF)
            Pos(0).X = -Size.Width / 2
            Pos(1).X = -Size.Width / 2
            Pos(2).X = Size.Width / 2
            Pos(3).X = Size.Width / 2
        ElseIf SF.Alignment = StringAlignment.Near Then
            g.DrawString(Text, F, B, New Point(0, 0), SF)
            Pos(0).X = 0
            Pos(1).X = 0
            Pos(2).X = Size.Width
            Pos(3).X = Size.Width
        End If

        ' Corners start on the anchor's side; for Near/Near they are top-left, bottom-left,
        ' bottom-right and top-right relative to the anchor.
        If SF.LineAlignment = StringAlignment.Far Then
            Pos(0).Y = 0
            Pos(1).Y = -Size.Height
            Pos(2).Y = -Size.Height
            Pos(3).Y = 0
        ElseIf SF.LineAlignment = StringAlignment.Center Then
            Pos(0).Y = -Size.Height / 2
            Pos(1).Y = Size.Height / 2
            Pos(2).Y = Size.Height / 2
            Pos(3).Y = -Size.Height / 2
        ElseIf SF.LineAlignment = StringAlignment.Near Then
            Pos(0).Y = 0
            Pos(1).Y = Size.Height
            Pos(2).Y = Size.Height
            Pos(3).Y = 0
        End If

        ' Example: Near/Near text of 40 by 10 at 90 degrees at (100,50) with no prior transform
        ' gives (100,50), (90,50), (90,90), (100,90).
        g.TransformPoints(Drawing2D.CoordinateSpace.Page, Drawing2D.CoordinateSpace.World, Pos)

        g.Transform = AltMatrix

        Return Pos
    End Function

    Public Sub PrintBoxText(ByVal g As Graphics, ByVal Text As String, ByVal F As Font, ByVal P As PointF, ByVal pen As Pen)
        Dim SF As New StringFormat
        SF.LineAlignment = StringAlignment.Center
        SF.Alignment = StringAlignment.Center
        Dim R As RectangleF
        R.Size = g.MeasureString(Text, F, P, SF)
        R.X = P.X - R.Width / 2
        R.Y = P.Y - R.Height / 2

        ' The box reaches 2 units past the measured text on the left and right; it is filled
        ' before the outline and text so both stay on top.
        g.FillRectangle(SystemBrushes.Control, R.Left - 2, R.Top, R.Width + 4, R.Height)
        g.DrawRectangle(pen, R.Left - 2, R.Top, R.Width + 4, R.Height)
        Using TextBrush As New SolidBrush(pen.Color)
            g.DrawString(Text, F, TextBrush, P, SF)
        End Using
        SF.Dispose()
    End Sub
End Module
