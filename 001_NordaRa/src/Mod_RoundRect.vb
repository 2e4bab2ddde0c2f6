' Builds a closed rounded-rectangle outline and strokes it. The path runs clockwise from the top
' edge, adding each straight side and then a quarter arc whose bounding square has side 2*radius;
' CloseFigure joins the last arc to the start. The drawing overloads build the path, draw it and
' dispose it.
Imports System.Drawing.Drawing2D

Public Module Mod_RoundRect

    Public Function RoundRectPath(ByVal x As Single, ByVal y As Single, _
        ByVal width As Single, ByVal height As Single, ByVal radius As Single) _
        As GraphicsPath
        Dim path As New GraphicsPath()
        path.AddLine(x + radius, y, x + width - _
            radius * 2, y)
        ' Example: x=0, y=0, width=100, height=50, radius=10 puts this arc in the square
        ' (80,0,20,20), sweeping 90 degrees from the top (270) to the right side.
        path.AddArc(x + width - radius * 2, y, radius * 2, _
            radius * 2, 270, 90)
        path.AddLine(x + width, y + radius, x + width, y + _
            height - radius * 2)
        path.AddArc(x + width - radius * 2, y + height - radius _
            * 2, radius * 2, radius * 2, 0, 90)
        path.AddLine(x + width - radius * 2, y + height, x + _
            radius, y + height)
        path.AddArc(x, y + height - radius * 2, radius * 2, radius _
            * 2, 90, 90)
        path.AddLine(x, y + height - radius * 2, x, y + radius)
        path.AddArc(x, y, radius * 2, radius * 2, 180, 90)
        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' The Double radius is narrowed to Single when passed on.
    ''' </summary>
    Public Function RoundRectPath(ByVal rect As RectangleF, ByVal radius As Double) _
        As GraphicsPath
        Return RoundRectPath(rect.X, rect.Y, rect.Width, rect.Height, radius)
    End Function


    Public Sub DrawRoundRect(ByVal g As Graphics, ByVal p As Pen, ByVal x As Double, ByVal y As Double, _
        ByVal width As Double, ByVal height As Double, ByVal radius As Double)
        Using path As GraphicsPath = RoundRectPath(x, y, width, height, radius)
            g.DrawPath(p, path)
        End Using
    End Sub


    Public Sub DrawRoundRect(ByVal g As Graphics, ByVal p As Pen, ByVal rect As RectangleF, ByVal radius As Double)
        Using path As GraphicsPath = RoundRectPath(rect.X, rect.Y, rect.Width, rect.Height, radius)
            g.DrawPath(p, path)
        End Using
    End Sub


End Module
