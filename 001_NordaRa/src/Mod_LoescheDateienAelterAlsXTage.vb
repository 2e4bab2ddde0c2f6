' Deletes files matching a pattern in one folder when their creation time lies more than
' MaximalAlter whole days from now; any error silently ends the run.
Imports System.IO

Module Mod_LoescheDateienAelterAlsXTage
    Public Sub LoescheDateienAelterAlsXTage(ByVal Pfad As String, ByVal FileMatchString As String, ByVal MaximalAlter As Int32)
        'ACHTUNG! Pfad, Files löschen
        Try
            Dim DirInfo As New DirectoryInfo(Pfad)
            If DirInfo.Exists Then
                Dim FileInfos As FileInfo() = DirInfo.GetFiles(FileMatchString)
                For Each FileInfo As FileInfo In FileInfos
                    Dim tsp As TimeSpan = Date.Now.Subtract(FileInfo.CreationTime)
                    ' Example: with 7, a file 8 days 2 hours old is deleted and one 7 days 23
                    ' hours old is kept.
                    If Math.Abs(tsp.Days) > MaximalAlter Then
                        FileInfo.Delete()
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
End Module
