''' <summary>
''' Parses a "#"-separated text such as "12#14#2" into a grid font size, a caption font size and a
''' caption line count, and ToString writes the same three-part form back. Each part that is
''' missing, empty, not numeric or too small falls back to maxGridFontSize or maxGridCapFontSize
''' when that is positive, otherwise to 11, 13 and 1. The constructor also keeps the raw text of
''' each part it read. Because of these fallbacks, a constructed object always gives all three
''' parts: input "12" comes back as "12#13#1" when maxGridCapFontSize is not positive.
''' </summary>
Friend Class clsFontGridData
    Public fontGrid As Integer
    Public fontCap As Integer
    Public capLines As Int16
    ''' <summary>
    ''' Raw pieces as split from the input; each stays "" when its part is absent or when parsing
    ''' failed before it was read.
    ''' </summary>
    Public sFontGrid As String = ""
    Public sFontCap As String = ""
    Public sCapLines As String = ""

    Sub New(ByVal val As Object)
        Try
            Dim gfSplit() As String
            Try
                ' A Nothing argument makes ToString throw here, so every field takes its fallback
                ' and the constructor returns early.
                gfSplit = Split(val.ToString, "#")
            Catch ex As Exception
                If maxGridFontSize > 0 Then
                    fontGrid = maxGridFontSize
                Else
                    fontGrid = 11
                End If
                If maxGridCapFontSize > 0 Then
                    fontCap = maxGridCapFontSize
                Else
                    fontCap = 13
                End If
                capLines = 1
                Exit Sub
            End Try

            Try
                sFontGrid = gfSplit(0)
                If sFontGrid <> "" Then
                    ' CInt throws on text such as "abc", which sends it to the fallback below, and
                    ' rounds "12.6" to 13.
                    fontGrid = CInt(gfSplit(0))
                Else
                    If maxGridFontSize > 0 Then
                        fontGrid = maxGridFontSize
                    Else
                        fontGrid = 11
                    End If
                End If
            Catch ex As Exception
                If maxGridFontSize > 0 Then
                    fontGrid = maxGridFontSize
                Else
                    fontGrid = 11
                End If
            End Try
            ' Zero, negative and tiny sizes from the input are replaced, so "3" ends up as the
            ' fallback grid size.
            If fontGrid < 4 Then
                If maxGridFontSize > 0 Then
                    fontGrid = maxGridFontSize
                Else
                    fontGrid = 11
                End If
            End If
            ' GetUpperBound above 0 means a second "#" piece exists; without it the caption size
            ' takes its fallback directly.
            If gfSplit.GetUpperBound(0) > 0 Then
                Try
                    sFontCap = gfSplit(1)
                    If sFontCap <> "" Then
                        fontCap = CInt(gfSplit(1))
                    Else
                        If maxGridCapFontSize > 0 Then
                            fontCap = maxGridCapFontSize
                        Else
                            fontCap = 13
                        End If
                    End If
                Catch ex As Exception
                    If maxGridCapFontSize > 0 Then
                        fontCap = maxGridCapFontSize
                    Else
                        fontCap = 13
                    End If
                End Try
                If fontCap < 4 Then
                    If maxGridCapFontSize > 0 Then
                        fontCap = maxGridCapFontSize
                    Else
                        fontCap = 13
                    End If
                End If
            Else
                If maxGridCapFontSize > 0 Then
                    fontCap = maxGridCapFontSize
                Else
                    fontCap = 13
                End If
            End If
            ' Without a third piece capLines keeps its initial 0, which the check below turns into
            ' 1.
            If gfSplit.GetUpperBound(0) > 1 Then
                Try
                    sCapLines = gfSplit(2)
                    If sCapLines <> "" Then
                        ' CShort throws for values outside Int16, such as "40000", and the catch
                        ' sets 1.
                        capLines = CShort(gfSplit(2))
                    Else
                        capLines = 1
                    End If
                Catch ex As Exception
                    capLines = 1
                End Try
            End If
            If Not (capLines > 0) Then
                capLines = 1
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Overrides Function ToString() As String
        ' Each part is written only while positive, and a missing caption size leaves an empty
        ' slot, so values 0, 0, 2 give "##2".
        ToString = ""
        Try
            If fontGrid > 0 Then
                ToString = fontGrid.ToString
            End If
            If fontCap > 0 Then
                ToString += "#" & fontCap
                If capLines > 0 Then
                    ToString += "#" & capLines
                End If
            Else
                If capLines > 0 Then
                    ToString += "##" & capLines
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
End Class
