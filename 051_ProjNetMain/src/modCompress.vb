''' <summary>
''' Compacts a Jet database file in place using the JRO.JetEngine COM object, created late-bound
''' from its ProgID. The file is renamed to name.mdb and compacted into name.mdb.mdb, and the result
''' is moved back to the original name. If compaction produces no file, the renamed original is
''' moved back instead. Nothing happens when fProg is empty or missing, or when System\prog.ldb
''' exists under appPath, and errors are swallowed after the original file is restored where
''' possible.
''' </summary>
Module modCompress

    Friend Sub compressProg(ByVal appPath As String, ByVal fProg As String)
        Try
            If fProg <> "" Then
                If IO.File.Exists(fProg) Then
                    ' Jet keeps a .ldb lock file while a database is open, so when this file
                    ' exists the database is treated as in use and compaction is skipped.
                    If Not IO.File.Exists(appPath & "\System\prog.ldb") Then
                        ' Client has no declared type, so CompactDatabase below is resolved at run
                        ' time through late binding.
                        Dim Client
                        Try
                            Client = Activator.CreateInstance(Type.GetTypeFromProgID("JRO.JetEngine"))
                            If Not Client Is Nothing Then
                                ' A leftover name.mdb is removed first so the Move cannot fail on
                                ' an existing target.
                                If IO.File.Exists(fProg & ".mdb") Then IO.File.Delete(fProg & ".mdb")
                                IO.File.Move(fProg, fProg & ".mdb")
                                ' Compaction goes ahead only if the rename took effect. For
                                ' example, fProg "D:\App\prog.dat" becomes "prog.dat.mdb", is
                                ' compacted into "prog.dat.mdb.mdb", and is then moved back to
                                ' "prog.dat".
                                If Not IO.File.Exists(fProg) Then
                                    Dim DBSource As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fProg & ".mdb"

                                    Dim DBDest As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fProg & ".mdb.mdb;"

                                    ' Compress the Db
                                    Client.CompactDatabase(DBSource, DBDest)
                                    ' The compacted copy replaces the file, and the renamed
                                    ' original is deleted first so the Move has a free target.
                                    If IO.File.Exists(fProg & ".mdb.mdb") Then
                                        If IO.File.Exists(fProg) Then IO.File.Delete(fProg)
                                        If IO.File.Exists(fProg & ".mdb") Then IO.File.Delete(fProg & ".mdb")
                                        IO.File.Move(fProg & ".mdb.mdb", fProg)
                                    Else
                                        If IO.File.Exists(fProg & ".mdb") Then
                                            If IO.File.Exists(fProg) Then IO.File.Delete(fProg)
                                            IO.File.Move(fProg & ".mdb", fProg)
                                        End If
                                    End If
                                End If
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(Client)
                                Client = Nothing
                            End If
                        Catch ex As Exception
                            ' If an error occurs after the rename, the original name is restored
                            ' so the database is not left under its .mdb name.
                            If Not IO.File.Exists(fProg) AndAlso IO.File.Exists(fProg & ".mdb") Then
                                IO.File.Move(fProg & ".mdb", fProg)
                            End If
                            If Not Client Is Nothing Then
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(Client)
                                Client = Nothing
                            End If
                        End Try
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

End Module
