''' <summary>
''' Colour table of the drawing: Draw_ACAD picks the pen of a DXF element by its colour number
''' (group code 62) from Variablen._ACADColour.
''' </summary>
Public Class Settings

    ''' <summary>
    ''' Fills _ACADColour with the RGB values of the AutoCAD colour index: 1 to 9 are the named
    ''' colours, 10 to 249 run through 24 hues in steps of 15° (even numbers full colour, odd ones
    ''' pale, five brightness steps each), 250 to 255 are greys, 0 (by block) and 256 (by layer)
    ''' draw black.
    ''' </summary>
    Public Sub _ACADColourLesen()
        Dim Grundfarben(,) As Integer = {{0, 0, 0}, {255, 0, 0}, {255, 255, 0}, {0, 255, 0}, {0, 255, 255},
                                         {0, 0, 255}, {255, 0, 255}, {255, 255, 255}, {128, 128, 128}, {192, 192, 192}}
        Dim Grautoene() As Integer = {51, 80, 105, 130, 190, 255}
        Dim Helligkeit() As Double = {1.0, 0.8, 0.6, 0.5, 0.3}

        For i As Integer = 0 To 256
            Select Case i
                Case 0 To 9
                    For k As Integer = 0 To 2
                        _ACADColour(i, k) = Grundfarben(i, k)
                    Next
                Case 10 To 249
                    Dim Farbton As Double = ((i \ 10) - 1) * 15
                    Dim Wert As Double = Helligkeit((i Mod 10) \ 2)
                    Dim Saettigung As Double = If(i Mod 2 = 0, 1.0, 0.5)
                    Dim C As Double = Wert * Saettigung
                    Dim X As Double = C * (1 - Math.Abs((Farbton / 60) Mod 2 - 1))
                    Dim m As Double = Wert - C
                    Dim rgb() As Double
                    Select Case CInt(Math.Floor(Farbton / 60))
                        Case 0 : rgb = {C, X, 0}
                        Case 1 : rgb = {X, C, 0}
                        Case 2 : rgb = {0, C, X}
                        Case 3 : rgb = {0, X, C}
                        Case 4 : rgb = {X, 0, C}
                        Case Else : rgb = {C, 0, X}
                    End Select
                    For k As Integer = 0 To 2
                        _ACADColour(i, k) = CInt(Math.Round((rgb(k) + m) * 255))
                    Next
                Case 250 To 255
                    For k As Integer = 0 To 2
                        _ACADColour(i, k) = Grautoene(i - 250)
                    Next
                Case Else
                    For k As Integer = 0 To 2
                        _ACADColour(i, k) = 0
                    Next
            End Select
        Next
    End Sub

End Class
