' Renders marked-up text into a RichTextBox and converts strings between UTF-16 and a
' one-byte-per-character UTF-8 form. fillRTF splits the input into lines and "~"-separated
' segments. It reads a "bold:size:color" segment as the format for the segment after it and
' resolves the color through selColor. When flagUTF8 is set, fillRTF first runs the text through
' UTF8_Decode. It reads the zoom factor and color override from module-level fields.
Imports projNetSlide
Imports ProjNetMain

Module modNetAnzeige
    ''' <summary>
    ''' vZoomFaktor multiplies every font size given in fillRTF format segments.
    ''' </summary>
    Friend zoomFaktor, vZoomFaktor As Double
    Friend varRefListe, varListe, varZeileListe, varFirstZeileListe As String
    ''' <summary>
    ''' When positive and fillRTF is called with setdefColor, this color code replaces the colors
    ''' named in format segments.
    ''' </summary>
    Friend colorHistory As Integer
    Friend flagOhneZeilenNr, flagUrl, flagUTF8 As Short
    Friend varSelect As String
    Friend appPath As String
    Friend app As clsAppData
    Friend fExtAnzeige As frmExtAnzeige
    Friend WithEvents cBuild As clsConnBuilder

    ''' <summary>
    ''' Each input line becomes one output line. A segment that splits by ":" into exactly three
    ''' parts styles the next segment: a first part above 0 means bold, the second times vZoomFaktor
    ''' is the size, and the third goes to selColor. Example with vZoomFaktor 1.5: "1:12:28~Total"
    ''' appends only "Total", bold at size 18. Other segments use the control's font, regular and
    ''' black. A format segment that ends its line is printed as plain text.
    ''' </summary>
    Public Sub fillRTF(str As String, rtf As RichTextBox, Optional setdefColor As Boolean = False)
        Dim strara(), str2, str3() As String
        Dim stra(), strw As String
        Dim lx, w, lenx As Integer
        Dim fstyle As FontStyle
        Dim fsize As Integer
        Try
            rtf.Clear()
            If flagUTF8 > 0 Then
                str = UTF8_Decode(str)
            End If

            strara = str.Split(vbLf)
            For Each str2 In strara
                stra = str2.Split("~")
                w = stra.GetUpperBound(0)
                For lx = 0 To w
                    strw = stra(lx)
                    str3 = strw.Split(":")
                    If str3.GetUpperBound(0) = 2 Then
                        If stra.GetUpperBound(0) > lx Then
                            lenx = stra(lx + 1).Length()

                            rtf.AppendText(stra(lx + 1))

                            ' Selecting just the appended text makes the font and color below
                            ' apply to it alone.
                            rtf.SelectionStart() = rtf.TextLength - lenx
                            rtf.SelectionLength() = lenx
                            fstyle = FontStyle.Regular
                            fsize = rtf.Font.Size

                            Try
                                If Val(str3(0)) > 0 Then
                                    fstyle = FontStyle.Bold
                                End If
                            Catch
                                fstyle = FontStyle.Regular
                            End Try
                            Try
                                ' The product is rounded into an Integer; a size of 0 makes the
                                ' Font constructor throw, which the next Try swallows, leaving the
                                ' font unchanged.
                                fsize = Val(str3(1)) * vZoomFaktor
                            Catch
                                fsize = rtf.Font.Size()
                            End Try
                            Try
                                rtf.SelectionFont() = New System.Drawing.Font(rtf.Font.FontFamily, fsize, fstyle)
                            Catch
                            End Try
                            Try
                                If setdefColor Then
                                    If colorHistory > 0 Then
                                        rtf.SelectionColor = selColor(Color.Black, colorHistory.ToString)
                                    Else
                                        rtf.SelectionColor = selColor(Color.Black, str3(2))
                                    End If
                                Else
                                    rtf.SelectionColor = selColor(Color.Black, str3(2))
                                End If
                            Catch
                            End Try
                            ' Changing the For variable skips the segment just rendered, so it is
                            ' not appended a second time.
                            lx += 1
                            Continue For
                        End If
                    End If
                    rtf.AppendText(strw)
                    lenx = strw.Length()

                    rtf.SelectionStart() = rtf.TextLength - lenx
                    rtf.SelectionLength() = lenx
                    fsize = rtf.Font.Size()
                    fstyle = FontStyle.Regular
                    rtf.SelectionFont() = New System.Drawing.Font(rtf.Font.FontFamily, fsize, fstyle)
                    rtf.SelectionColor = Color.Black
                Next
                rtf.AppendText(vbCrLf)
            Next
        Catch ex As Exception
        End Try
        Try
            rtf.SelectionStart() = 0
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The string must convert to an unsigned number; values 28 to 167 are read as a KnownColor
    ''' value, any other as a 32-bit ARGB value. Non-numeric text, negatives or values above
    ''' Integer.MaxValue throw, and defColor is returned.
    ''' </summary>
    Public Function selColor(defColor As Color, farbe As String) As Color
        selColor = defColor
        Try
            Dim c As Color
            Dim clr As KnownColor
            Dim fln As UInteger

            fln = farbe
            If (fln >= 28) And (fln <= 167) Then
                clr = farbe
                c = System.Drawing.Color.FromKnownColor(clr)
                selColor = c
            Else
                c = System.Drawing.Color.FromArgb(CInt(fln))
                selColor = c
            End If

        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Builds a string in which each character carries one UTF-8 byte value made with Chr. Codes up
    ''' to 127 are copied, codes up to 2047 take two bytes, and the rest take three. Example: "é"
    ''' (code 233) becomes Chr(195) &amp; Chr(169), because 233 \ 64 = 3, Or 192 gives 195, and 233
    ''' And 63 = 41, Or 128 gives 169.
    ''' </summary>
    Friend Function UTF8_Encode(ByVal sStr As String) As String
        Dim UTFStr As String = ""
        Dim iLen As Long
        Dim i As Long
        Dim iCode As Long
        On Error Resume Next

        iLen = Len(sStr)

        For i = 1 To iLen
            iCode = AscW(Mid(sStr, i, 1))
            If iCode < 128 Then
                UTFStr = UTFStr + Mid(sStr, i, 1)
            Else
                If (iCode > 127) And (iCode < 2048) Then
                    UTFStr = UTFStr + Chr((iCode \ 64) Or 192)
                    UTFStr = UTFStr + Chr((iCode And 63) Or 128)
                Else
                    UTFStr = UTFStr + Chr(((iCode \ 4096) And 15) Or 224)
                    UTFStr = UTFStr + Chr(((iCode \ 64) And 63) Or 128)
                    UTFStr = UTFStr + Chr((iCode And 63) Or 128)
                End If
            End If
        Next ' i
        UTF8_Encode = UTFStr
    End Function

    ''' <summary>
    ''' Reverses UTF8_Encode: a character above 127 starts a two-byte sequence when bit 32 is clear,
    ''' otherwise a three-byte one. Example: 195 and 169 give (195 And 31) * 64 + (169 And 63) = 3 *
    ''' 64 + 41 = 233, "é". Asc reads back through the same code page that Chr wrote with.
    ''' </summary>
    Public Function UTF8_Decode(ByVal sStr As String) As String
        Dim i As Long
        Dim code1 As Integer
        Dim code2 As Integer
        Dim code3 As Integer
        Dim FinalStr As String = ""

        For i = 1 To Len(sStr)
            code1 = Asc(Mid(sStr, i, 1))
            If code1 > 127 Then
                If (Not code1) And 32 Then
                    code2 = Asc(Mid(sStr, i + 1, 1))
                    FinalStr = FinalStr + ChrW(((31 And code1) * 64) + (63 And code2))
                    ' The loop's own increment then moves past the continuation byte.
                    i = i + 1
                Else
                    code2 = Asc(Mid(sStr, i + 1, 1))
                    code3 = Asc(Mid(sStr, i + 2, 1))
                    FinalStr = FinalStr + ChrW(((15 And code1) * 16 * 256) + ((63 And code2) * 64) + (63 And code3))
                    i = i + 2
                End If

            Else
                FinalStr = FinalStr + Chr(code1)
            End If
        Next ' i
        UTF8_Decode = FinalStr
    End Function
End Module
