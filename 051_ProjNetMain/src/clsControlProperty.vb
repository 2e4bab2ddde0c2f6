' Parses a #-separated property string for a form, menu item or grid caption into typed settings,
' and toString turns them back into that format. The constructor reads only the parts that belong
' to ctrlType and remembers the type, and toString uses it to choose what to write, so any other
' type gives an empty string.
Option Strict Off
Option Explicit On

Imports System.Data.SqlTypes
Imports System.Windows

Friend Class clsControlProperty
    Public maximized As Forms.FormWindowState = Windows.Forms.FormWindowState.Normal
    Public alignment As System.Windows.Forms.ToolStripItemAlignment = Windows.Forms.ToolStripItemAlignment.Left
    Public sAlignment As String = ""
    Public textWrap As Integer
    Public stringTrim As Integer
    Public displFormat As Integer
    Public PropDisplFmt() As Object = {"", "Date", "Date + Time", "dd.MM.yyyy hh:mm:ss", "yyyy.MM.dd hh:mm:ss", "00", "000", "0000", "0.00", "0.000", "0.0000"}

    Private sCType As String = ""

    Public Sub New(ByVal val As String, ByVal ctrlType As String)
        Try
            Dim values() As String = Split(val, "#")
            sCType = ctrlType
            If ctrlType = "Form" Then
                maximized = Windows.Forms.FormWindowState.Normal
                ' Only exactly "2" maximizes, which matches the integer value of
                ' FormWindowState.Maximized that toString writes back.
                If values(0) = "2" Then maximized = Windows.Forms.FormWindowState.Maximized
            End If
            If ctrlType = "Menu" Then
                alignment = Windows.Forms.ToolStripItemAlignment.Left
                Try
                    If values(0) <> "" Then
                        ' Any positive number right-aligns and is kept in sAlignment; zero,
                        ' negative or non-numeric text leaves Left, with the conversion error
                        ' swallowed.
                        If CInt(values(0)) > 0 Then
                            alignment = Windows.Forms.ToolStripItemAlignment.Right
                            sAlignment = values(0)
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
            If ctrlType = "GridCaption" Then
                ' textWrap and stringTrim fall back to -1 when their part is missing, empty,
                ' negative or not a number; displFormat falls back to 0 but accepts any integer.
                textWrap = -1
                Try
                    If values(0) <> "" Then
                        If CInt(values(0)) >= 0 Then
                            textWrap = CInt(values(0))
                        End If
                    End If
                Catch ex As Exception
                End Try
                stringTrim = -1
                Try
                    If values.Length > 1 Then
                        If values(1) <> "" Then
                            If CInt(values(1)) >= 0 Then
                                stringTrim = CInt(values(1))
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
                displFormat = 0
                Try
                    If values.Length > 2 Then
                        If values(2) <> "" Then
                            displFormat = CInt(values(2))
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Overrides Function toString() As String
        Try
            Dim s As String = ""
            If sCType = "Form" Then s = CStr(CInt(maximized))
            ' Writes the enum's integer, 0 or 1, so a menu value such as 5 comes back as 1.
            If sCType = "Menu" Then s = CStr(CInt(alignment))
            ' Example: textWrap 1, stringTrim -1 and displFormat 3 give 1#-1#3, which the
            ' constructor reads back to the same values.
            If sCType = "GridCaption" Then s = CStr(textWrap) & "#" & CStr(stringTrim) & "#" & CStr(displFormat)
            Return s
        Catch
        End Try
        Return MyBase.toString()
    End Function
End Class
