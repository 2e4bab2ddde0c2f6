''' <summary>
''' Holds a backslash-separated area path split into segments and turns it into readable text.
''' Segments are looked up through res.resStr with a default text from clsResourceKeys.menueText and
''' joined with " / ". Variants give the full path, the path without lookup, or only the last
''' segment.
''' </summary>
Public Class clsBereichAnzeige
    Private v() As String

    Public Function clsObject() As clsBereichAnzeige
        Return Me
    End Function

    Public Sub New(ByVal Bereich As String)
        Try
            ' Stripping one leading backslash keeps the first segment from being empty:
            ' "\Plant\Pump" gives {"Plant", "Pump"}.
            If Bereich.StartsWith("\") Then Bereich = Bereich.Substring(1)
            v = Bereich.Split("\")

            Try
                ' Each segment is looked up once here with its menu-text default; the results are
                ' discarded.
                For Each x As String In v
                    res.resName = "System"
                    res.resStr(x, clsResourceKeys.menueText.ToString("frmMain", x))
                Next
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

    Public Overrides Function ToString() As String
        Dim strReturn As String = ""
        Try
            Dim strTmp As String = ""
            ' Starts at flagIgnoreBase instead of 0, so leading segments can be left out; any
            ' failure returns "".
            For i As Integer = flagIgnoreBase To v.GetUpperBound(0)
                Dim strCompare As String = v(i)
                res.resName = "System"
                strCompare = res.resStr(strCompare, clsResourceKeys.menueText.ToString("frmMain", strCompare))
                If strTmp <> "" Then
                    strTmp &= " / " & strCompare
                Else
                    strTmp = strCompare
                End If
            Next
            strReturn = strTmp
        Catch ex As Exception
        End Try
        Return strReturn
    End Function

    Public Overloads Function ToString(ByVal region As clsConnBuilder.enumRegion) As String
        Dim strReturn As String = ""
        Try
            Dim strTmp As String = ""
            ' For SPSHand only the last segment is translated and returned; other regions get the
            ' joined path as in ToString().
            If region = clsConnBuilder.enumRegion.SPSHand Then
                strTmp = v(v.GetUpperBound(0))
                res.resName = "System"
                strTmp = res.resStr(strTmp, clsResourceKeys.menueText.ToString("frmMain", strTmp))
            Else
                For i As Integer = flagIgnoreBase To v.GetUpperBound(0)
                    Dim strCompare As String = v(i)
                    res.resName = "System"
                    strCompare = res.resStr(strCompare, clsResourceKeys.menueText.ToString("frmMain", strCompare))
                    If strTmp <> "" Then
                        strTmp &= " / " & strCompare
                    Else
                        strTmp = strCompare
                    End If
                Next
            End If
            strReturn = strTmp
        Catch ex As Exception
        End Try
        Return strReturn
    End Function

    Public Function toStringOriginal() As String
        Dim strReturn As String = ""
        Try
            Dim strTmp As String = ""
            ' Joins every segment from index 0 with no lookup, e.g. "Plant / Pump".
            For Each strCompare As String In v
                If strTmp <> "" Then
                    strTmp &= " / " & strCompare
                Else
                    strTmp = strCompare
                End If
            Next
            strReturn = strTmp
        Catch ex As Exception
        End Try
        Return strReturn
    End Function

    Public Function toStringLast() As String
        Dim strReturn As String = ""
        Try
            Dim strTmp As String = ""
            strTmp = v(v.GetUpperBound(0))
            res.resName = "System"
            strTmp = res.resStr(strTmp, clsResourceKeys.menueText.ToString("frmMain", strTmp))
            strReturn = strTmp
        Catch ex As Exception
        End Try
        Return strReturn
    End Function

End Class
