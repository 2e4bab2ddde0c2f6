''' <summary>
''' Indexes every file under a folder tree in a Collection keyed case-insensitively, so a path can
''' be resolved even when its extension differs. Each file is stored under its upper-cased full path
''' and, unless a prior entry keeps it, under its upper-cased path without extension. The
''' constructor fills the index through add, find reads it, and Close empties it; any exception just
''' skips the affected entry.
''' </summary>
Class clsDirData


    Public col As New Collection
    Sub New(sPath As String)
        Try
            col = New Collection
            If sPath <> "" Then
                ' An empty path leaves the collection empty.
                add(System.IO.Directory.GetFiles(sPath, "*.*", IO.SearchOption.AllDirectories))
            End If
        Catch ex As Exception

        End Try


    End Sub

    Public Sub Close()
        Try
            col.Clear()
        Catch ex As Exception

        End Try

    End sub

    Public Sub add(fName As String())
        Try
            For i As Integer = 0 To fName.Count - 1
                Try
                    ' Adding an existing key throws, so a repeated full path keeps its first
                    ' entry.
                    col.Add(fName(i), fName(i).ToUpper)
                Catch ex As Exception

                End Try
                Try
                    ' For example, c:\a\x.dwg gives the key C:\A\X.
                    Dim key As String = System.IO.Path.GetDirectoryName(fName(i)).ToUpper & "\" & System.IO.Path.GetFileNameWithoutExtension(fName(i)).ToUpper
                    If col.Contains(key) Then
                        Try
                            Dim b As Boolean = True
                            Select Case System.IO.Path.GetExtension(fName(i)).ToUpper

                                Case ".WMF"
                                Case ".DXF"
                                Case ".BMP"
                                Case ".SLD"
                                Case ".DWG"

                                Case Else
                                    b = False
                            End Select

                            ' Only the listed extensions overwrite an existing extension-less
                            ' entry; otherwise the first file seen keeps it. X.TXT then X.DWG
                            ' leaves C:\A\X pointing at X.DWG.
                            If b = True Then
                                col.Remove(key)
                                col.Add(fName(i), key)
                            End If
                        Catch ex As Exception

                        End Try

                    Else
                        col.Add(fName(i), key)
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End sub

    Public Function find(fname As String) As String
        ' Returns "" when neither key matches or the lookup throws.
        find = ""
        Try
            Dim key As String = fname.ToUpper
            If col.Contains(key) Then
                find = CStr(col.Item(key))
            Else
                ' Any stored file with the same folder and base name answers, whatever extension
                ' was requested.
                key = System.IO.Path.GetDirectoryName(fname).ToUpper & "\" & System.IO.Path.GetFileNameWithoutExtension(fname).ToUpper
                If col.Contains(key) Then
                    find = CStr(col.Item(key))
                End If
            End If
        Catch ex As Exception

        End Try
    End Function



End Class
