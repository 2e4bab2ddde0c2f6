' Removes stale records from a job database and old files from several folders. deleteLeereLose
' drives the database cleanup. It first drops PVC jobs in LosNamen that have no bars in StabDaten,
' then steel bars that have no parts, then steel jobs that have no bars, and finally renumbers the
' ID columns of the job and bar tables from 1. Each delete helper opens its own connection from
' getConnString(fProg), so the scanning routines keep their reader open while rows are removed
' over a second connection. The kill routines prune the backup, event-export, CAD image and NC
' folders, either by last-write age or by whether a matching job still exists, and every routine
' catches and ignores its own errors, reporting progress only through showStatus.
Imports System.IO

Module modDelete

    ''' <summary>
    ''' A PVC job counts as empty when StabDaten has no row with its LosName, and such jobs are
    ''' passed to deleteLos. After the scan, the steel cleanup and the renumbering run in a fixed
    ''' order, so the new IDs are based on the rows that remain after all deletions.
    ''' </summary>
    Sub deleteLeereLose(ByVal fProg As String)
        Dim s_SQL As String
        Dim losname As String
        Dim cn1 As OleDb.OleDbConnection = Nothing
        Dim cn2 As OleDb.OleDbConnection = Nothing
        Dim dr1 As OleDb.OleDbDataReader = Nothing
        Dim dr2 As OleDb.OleDbDataReader = Nothing
        Dim cmd As OleDb.OleDbCommand = Nothing

        Dim i As Integer = 0

        ' Any failure while opening the connections or running the scan lands in the empty Catch
        ' below. The closing steps and the steel cleanup after it still run.
        Try
            showStatus("Delete empty PVC job's!", True)
            s_SQL = "SELECT * from LosNamen"
            cn1 = New OleDb.OleDbConnection(getConnString(fProg))
            cn2 = New OleDb.OleDbConnection(getConnString(fProg))
            cn1.Open()
            cn2.Open()
            cmd = New OleDb.OleDbCommand(s_SQL, cn1)
            dr1 = cmd.ExecuteReader()
            If dr1.HasRows = True Then
                Do While dr1.Read()
                    Try
                        ' If the LosName column is missing or unreadable, the name becomes empty
                        ' and the row is skipped below, instead of being treated as an empty job.
                        losname = dr1("LosName").ToString
                    Catch ex As Exception
                        losname = ""
                    End Try

                    Try
                        If losname <> "" Then
                            ' i counts only jobs that have a name and is used just for the
                            ' progress text; for example, the third named job shows "Delete empty
                            ' PVC job 3".
                            i += 1
                            showStatus("Delete empty PVC job " & i, False)
                            s_SQL = "SELECT * from StabDaten where LosName=?"
                            cmd = New OleDb.OleDbCommand(s_SQL, cn1)
                            cmd.Parameters.AddWithValue("@LosName", losname)
                            ' Only HasRows is checked here; no row of the bar query is actually
                            ' read.
                            dr2 = cmd.ExecuteReader()
                            If dr2.HasRows = False Then
                                ' deleteLos works on its own connection and also removes the print
                                ' data and any steel job that has the same name.
                                deleteLos(fProg, losname)
                            End If
                            dr2.Close()
                        End If
                    Catch ex As Exception
                        ' After a failure for one job, the bar reader is closed and the loop moves
                        ' on to the next job. dr2 may still be Nothing or already closed at this
                        ' point, and that error is ignored.
                        Try
                            dr2.Close()
                        Catch ex2 As Exception
                        End Try
                    End Try
                Loop
            End If
        Catch ex As Exception
        End Try

        ' Each close sits in its own Try, so an object left as Nothing by an early failure does
        ' not stop the remaining objects from being closed.
        Try
            dr1.Close()
        Catch ex As Exception
        End Try
        Try
            cn1.Close()
        Catch ex As Exception
        End Try
        Try
            cn2.Close()
        Catch ex As Exception
        End Try

        ' Bars are removed before steel jobs are checked. A steel job that loses its last bar in
        ' deleteLeereStahlStaebe is therefore found empty by deleteLeereStahlLose in the same run.
        Try
            deleteLeereStahlStaebe(fProg)
            deleteLeereStahlLose(fProg)
        Catch ex As Exception
        End Try

        ' Renumbering comes after every deletion, so the new sequences close the gaps that the
        ' deletions left.
        Try
            reorgenizeID(fProg)
            reorgenizeStahlID(fProg)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same scan as deleteLeereLose, but for steel jobs. A StahlLosNamen entry with no
    ''' StahlStabDaten row of the same LosName is removed through deleteStahlLos, which only touches
    ''' StahlLosNamen.
    ''' </summary>
    Sub deleteLeereStahlLose(ByVal fProg As String)
        Dim s_SQL As String
        Dim losname As String
        Dim cn1 As OleDb.OleDbConnection = Nothing
        Dim cn2 As OleDb.OleDbConnection = Nothing
        Dim dr1 As OleDb.OleDbDataReader = Nothing
        Dim dr2 As OleDb.OleDbDataReader = Nothing
        Dim cmd As OleDb.OleDbCommand = Nothing

        Dim i As Integer = 0

        Try
            showStatus("Delete empty Steel job's!", True)
            s_SQL = "SELECT * from StahlLosNamen"
            ' If the connection cannot even be built, the routine returns at once; no reader or
            ' connection has been opened by then.
            Try
                cn1 = New OleDb.OleDbConnection(getConnString(fProg))
            Catch ex As Exception
                Exit Sub
            End Try
            cn2 = New OleDb.OleDbConnection(getConnString(fProg))
            cn1.Open()
            cn2.Open()
            cmd = New OleDb.OleDbCommand(s_SQL, cn1)
            dr1 = cmd.ExecuteReader()
            If dr1.HasRows = True Then
                Do While dr1.Read()
                    Try
                        losname = dr1("LosName").ToString
                    Catch ex As Exception
                        losname = ""
                    End Try

                    Try
                        If losname <> "" Then
                            i += 1
                            showStatus("Delete empty Steel job " & i, False)
                            s_SQL = "SELECT * from StahlStabDaten where LosName=?"
                            cmd = New OleDb.OleDbCommand(s_SQL, cn1)
                            cmd.Parameters.AddWithValue("@LosName", losname)
                            dr2 = cmd.ExecuteReader()
                            If dr2.HasRows = False Then
                                deleteStahlLos(fProg, losname)
                            End If
                            dr2.Close()
                        End If
                    Catch ex As Exception
                        Try
                            dr2.Close()
                        Catch ex2 As Exception
                        End Try
                    End Try
                Loop
            End If
        Catch ex As Exception
        End Try

        Try
            dr1.Close()
        Catch ex As Exception
        End Try
        Try
            cn1.Close()
        Catch ex As Exception
        End Try
        Try
            cn2.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A steel bar is identified by LosName together with StabNr. It counts as empty when
    ''' StahlTeiledaten has no part with both values, and it is then deleted through
    ''' deleteStahlSTab.
    ''' </summary>
    Sub deleteLeereStahlStaebe(ByVal fProg As String)
        Dim s_SQL As String
        Dim losname As String
        Dim stab As Integer
        Dim cn1 As OleDb.OleDbConnection = Nothing
        Dim cn2 As OleDb.OleDbConnection = Nothing
        Dim dr1 As OleDb.OleDbDataReader = Nothing
        Dim dr2 As OleDb.OleDbDataReader = Nothing
        Dim cmd As OleDb.OleDbCommand = Nothing

        Dim i As Integer = 0

        Try
            showStatus("Delete empty Steel bar's!", True)
            s_SQL = "SELECT * from StahlStabDaten"
            Try
                cn1 = New OleDb.OleDbConnection(getConnString(fProg))
            Catch ex As Exception
                Exit Sub
            End Try
            cn2 = New OleDb.OleDbConnection(getConnString(fProg))
            cn1.Open()
            cn2.Open()
            cmd = New OleDb.OleDbCommand(s_SQL, cn1)
            dr1 = cmd.ExecuteReader()
            If dr1.HasRows = True Then
                Do While dr1.Read()
                    Try
                        losname = dr1("LosName").ToString
                    Catch ex As Exception
                        losname = ""
                    End Try
                    Try
                        ' The field text is converted implicitly to Integer. A null or non-numeric
                        ' StabNr throws, becomes 0, and the row is then skipped, so this scan
                        ' never checks or deletes bar number 0.
                        stab = dr1("StabNr").ToString
                    Catch ex As Exception
                        stab = 0
                    End Try


                    Try
                        If losname <> "" And stab <> 0 Then
                            i += 1
                            showStatus("Delete empty Steel bar " & i, False)
                            ' LosName is passed as an OleDb positional parameter, while the bar
                            ' number is written into the query text; for example, job "A" with bar
                            ' 3 gives "... where LosName=? and StabNr=3".
                            s_SQL = "SELECT * from StahlTeiledaten where LosName=? and StabNr=" & stab
                            cmd = New OleDb.OleDbCommand(s_SQL, cn1)
                            cmd.Parameters.AddWithValue("@LosName", losname)
                            dr2 = cmd.ExecuteReader()
                            If dr2.HasRows = False Then
                                deleteStahlSTab(fProg, losname, stab)
                            End If
                            dr2.Close()
                        End If
                    Catch ex As Exception
                        Try
                            dr2.Close()
                        Catch ex2 As Exception
                        End Try
                    End Try

                Loop
            End If
        Catch ex As Exception
        End Try

        Try
            dr1.Close()
        Catch ex As Exception
        End Try
        Try
            cn1.Close()
        Catch ex As Exception
        End Try
        Try
            cn2.Close()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Removes a job name from three tables in turn: the PVC job list, its print data and the steel
    ''' job list. Each DELETE has its own Try, so if one table fails the others are still tried.
    ''' Bars in StabDaten are not touched; deleteLeereLose only passes jobs that have none.
    ''' </summary>
    Sub deleteLos(ByVal fProg As String, ByVal los As String)

        Dim s_SQL As String
        Dim cn As OleDb.OleDbConnection = Nothing
        Dim cmd As OleDb.OleDbCommand = Nothing

        Try
            showStatus("Delete PVC job " & los, True)
            Try
                ' If the connection object cannot be created, nothing has been opened yet, so the
                ' routine simply returns.
                cn = New OleDb.OleDbConnection(getConnString(fProg))
            Catch ex As Exception
                Exit Sub
            End Try
            cn.Open()

            Try
                s_SQL = "DELETE * from LosNamen WHERE (([LosName]=?));"
                cmd = New OleDb.OleDbCommand(s_SQL, cn)
                ' OleDb binds "?" placeholders by position, so the parameter name "@LosName" only
                ' serves as a label.
                cmd.Parameters.AddWithValue("@LosName", los)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try

            Try
                s_SQL = "DELETE * from Druckdaten WHERE (([LosName]=?));"
                cmd = New OleDb.OleDbCommand(s_SQL, cn)
                cmd.Parameters.AddWithValue("@LosName", los)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try

            Try
                s_SQL = "DELETE * from StahlLosNamen WHERE (([LosName]=?));"
                cmd = New OleDb.OleDbCommand(s_SQL, cn)
                cmd.Parameters.AddWithValue("@LosName", los)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

        Try
            cn.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes only the steel job entry and leaves StahlStabDaten alone. deleteLeereStahlLose calls
    ''' it only for jobs that have no bars left.
    ''' </summary>
    Sub deleteStahlLos(ByVal fProg As String, ByVal los As String)

        Dim s_SQL As String
        Dim cn As OleDb.OleDbConnection = Nothing
        Dim cmd As OleDb.OleDbCommand = Nothing

        Try
            showStatus("Delete Steel job " & los, True)
            Try
                cn = New OleDb.OleDbConnection(getConnString(fProg))
            Catch ex As Exception
                Exit Sub
            End Try
            cn.Open()

            Try
                s_SQL = "DELETE * from StahlLosNamen WHERE (([LosName]=?));"
                cmd = New OleDb.OleDbCommand(s_SQL, cn)
                cmd.Parameters.AddWithValue("@LosName", los)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

        Try
            cn.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every StahlStabdaten row that matches both the job name and the bar number; other
    ''' bars of the same job stay in place.
    ''' </summary>
    Sub deleteStahlSTab(ByVal fProg As String, ByVal los As String, ByVal stab As Integer)

        Dim s_SQL As String
        Dim cn As OleDb.OleDbConnection = Nothing
        Dim cmd As OleDb.OleDbCommand = Nothing

        Try
            Try
                cn = New OleDb.OleDbConnection(getConnString(fProg))
            Catch ex As Exception
                Exit Sub
            End Try
            cn.Open()
            Try
                ' The status text joins job and bar with a slash, for example "Delete Steel bar
                ' A/3".
                showStatus("Delete Steel bar " & los & "/" & stab, True)
                s_SQL = "DELETE * from StahlStabdaten WHERE (([LosName]=?) and (StabNr=" & stab & "));"
                cmd = New OleDb.OleDbCommand(s_SQL, cn)
                cmd.Parameters.AddWithValue("@LosName", los)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

        Try
            cn.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Renumbers the ID column of Losnamen and then of Stabdaten to 1, 2, 3 and so on, following
    ''' the current ID order, so the gaps left by deletions disappear. Rows are matched by LosName
    ''' (and by StabNr for bars) rather than by their old ID. The updates run on the same connection
    ''' the reader is using.
    ''' </summary>
    Sub reorgenizeID(ByVal fProg As String)
        Dim s_SQL As String
        Dim nr As Integer
        Dim losname As String = ""
        Dim stabnr As Integer = 0
        Dim i As Integer = 1

        Dim cn As OleDb.OleDbConnection = Nothing
        Dim dr As OleDb.OleDbDataReader = Nothing
        Dim cmd As OleDb.OleDbCommand = Nothing

        Try
            Try
                cn = New OleDb.OleDbConnection(getConnString(fProg))
            Catch ex As Exception
                Exit Sub
            End Try
            cn.Open()
            Try
                showStatus("Reorganize PVC ID's!", True)
                ' Only rows with a positive ID take part; for example, IDs 2, 5 and 9 become 1, 2
                ' and 3, while a row with ID 0 keeps its 0.
                s_SQL = "Select id, LosName from Losnamen where id>0 order by id"
                cmd = New OleDb.OleDbCommand(s_SQL, cn)
                dr = cmd.ExecuteReader()
                If dr.HasRows = True Then
                    i = 1
                    While dr.Read
                        Try
                            ' The old ID only appears in the status text; an unreadable value is
                            ' shown as 0.
                            nr = dr("ID").ToString
                        Catch ex As Exception
                            nr = 0
                        End Try
                        Try
                            losname = dr("LosName").ToString
                        Catch ex As Exception
                            losname = ""
                        End Try
                        Try
                            If losname <> "" Then
                                showStatus("Reorganize PVC ID " & nr, False)
                                ' The update matches by name, so if two rows share a LosName, both
                                ' end up with the number given to the later of the two.
                                s_SQL = "Update Losnamen Set ID=" & i & " where LosName=?"
                                cmd = New OleDb.OleDbCommand(s_SQL, cn)
                                cmd.Parameters.AddWithValue("@LosName", losname)
                                cmd.ExecuteNonQuery()
                            End If
                        Catch ex As Exception
                        End Try
                        ' i also advances for rows that are skipped, so a row without a name
                        ' leaves a hole in the new sequence; for example, named rows at positions
                        ' 1 and 3 get IDs 1 and 3.
                        i += 1
                    End While
                End If

            Catch ex As Exception
            End Try

            Try
                dr.Close()
            Catch ex As Exception
            End Try

            Try
                ' Bars are ordered by ID and then by bar number, and they are numbered in one
                ' sequence across all jobs. Each bar row is addressed by LosName plus StabNr.
                s_SQL = "Select id, LosName, StabNr from Stabdaten where id > 0 order by id , StabNr"
                cmd = New OleDb.OleDbCommand(s_SQL, cn)
                dr = cmd.ExecuteReader()
                If dr.HasRows = True Then
                    i = 1
                    While dr.Read
                        Try
                            nr = dr("ID").ToString
                        Catch ex As Exception
                            nr = 0
                        End Try
                        Try
                            losname = dr("LosName").ToString
                        Catch ex As Exception
                            losname = ""
                        End Try
                        Try
                            stabnr = dr("StabNr").ToString
                        Catch ex As Exception
                            stabnr = 0
                        End Try
                        Try
                            ' Rows with bar number 0 or no name are skipped, but they still use up
                            ' a number in the sequence.
                            If stabnr <> 0 And losname <> "" Then
                                showStatus("Reorganize PVC ID " & nr, False)
                                s_SQL = "Update Stabdaten Set ID=" & i & " where LosName=? and StabNr=" & stabnr
                                cmd = New OleDb.OleDbCommand(s_SQL, cn)
                                cmd.Parameters.AddWithValue("@LosName", losname)
                                cmd.ExecuteNonQuery()
                            End If
                        Catch ex As Exception
                        End Try
                        i += 1
                    End While
                End If
            Catch ex As Exception
            End Try
            Try
                dr.Close()
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

        Try
            cn.Close()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Applies the same renumbering to StahlLosnamen and StahlStabdaten. Unlike reorgenizeID, these
    ''' queries have no id&gt;0 filter, so rows with an ID of 0 or below are renumbered too.
    ''' </summary>
    Sub reorgenizeStahlID(ByVal fProg As String)

        Dim s_SQL As String
        Dim nr As Integer
        Dim i As Integer = 1
        Dim losname As String = ""
        Dim stabnr As Integer = 0

        Dim cn As OleDb.OleDbConnection = Nothing
        Dim dr As OleDb.OleDbDataReader = Nothing
        Dim cmd As OleDb.OleDbCommand = Nothing

        Try
            Try
                cn = New OleDb.OleDbConnection(getConnString(fProg))
            Catch ex As Exception
                Exit Sub
            End Try
            cn.Open()
            Try
                showStatus("Reorganize Steel ID's!", True)
                s_SQL = "Select id, LosName from StahlLosnamen order by id"
                cmd = New OleDb.OleDbCommand(s_SQL, cn)
                dr = cmd.ExecuteReader()
                If dr.HasRows = True Then
                    i = 1
                    While dr.Read
                        Try
                            nr = dr("ID").ToString
                        Catch ex As Exception
                            nr = 0
                        End Try
                        Try
                            losname = dr("LosName").ToString
                        Catch ex As Exception
                            losname = ""
                        End Try
                        Try
                            If losname <> "" Then
                                showStatus("Reorganize Steel ID " & nr, False)
                                s_SQL = "Update StahlLosnamen Set ID=" & i & " where LosName=?"
                                cmd = New OleDb.OleDbCommand(s_SQL, cn)
                                cmd.Parameters.AddWithValue("@LosName", losname)
                                cmd.ExecuteNonQuery()
                            End If
                        Catch ex As Exception
                        End Try
                        i += 1
                    End While
                End If

            Catch ex As Exception
            End Try

            Try
                dr.Close()
            Catch ex As Exception
            End Try

            Try
                s_SQL = "Select id, LosName, StabNr from StahlStabdaten order by id , StabNr"
                cmd = New OleDb.OleDbCommand(s_SQL, cn)
                dr = cmd.ExecuteReader()
                If dr.HasRows = True Then
                    i = 1
                    While dr.Read
                        Try
                            nr = dr("ID").ToString
                        Catch ex As Exception
                            nr = 0
                        End Try
                        Try
                            losname = dr("LosName").ToString
                        Catch ex As Exception
                            losname = ""
                        End Try
                        Try
                            stabnr = dr("StabNr").ToString
                        Catch ex As Exception
                            stabnr = 0
                        End Try
                        Try
                            If stabnr <> 0 And losname <> "" Then
                                showStatus("Reorganize Steel ID " & nr, False)
                                s_SQL = "Update StahlStabdaten Set ID=" & i & " where LosName=? and StabNr=" & stabnr
                                cmd = New OleDb.OleDbCommand(s_SQL, cn)
                                cmd.Parameters.AddWithValue("@LosName", losname)
                                cmd.ExecuteNonQuery()
                            End If
                        Catch ex As Exception
                        End Try
                        i += 1
                    End While
                End If
            Catch ex As Exception
            End Try

            Try
                dr.Close()
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

        Try
            cn.Close()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Deletes files that sit directly in prodBakDir and whose last write lies more than
    ''' terminProgBak days back; subfolders are not searched. A limit of 0 turns the cleanup off,
    ''' and a missing folder means nothing is done.
    ''' </summary>
    Sub killOldBakFiles()
        Try
            If Not Directory.Exists(prodBakDir) Then Exit Sub
            If terminProgBak = 0 Then Exit Sub
            showStatus("Kill old bak files!", True)
            Dim verzeichnisse() As String = Directory.GetFiles(prodBakDir)
            Dim tage As Long

            For Each dirs As String In verzeichnisse
                Dim daten As DateTime = File.GetLastWriteTime(dirs)
                tage = DateDiff("d", daten, Now)
                ' The test is strictly greater; with terminProgBak = 30, a file with a day
                ' difference of 31 is deleted and one with 30 is kept.
                If tage > terminProgBak Then
                    ' Each delete has its own Try, so a locked or read-only file is simply kept
                    ' and the loop continues.
                    Try
                        File.Delete(dirs)
                    Catch ex As Exception
                    End Try
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Applies the same age rule as killOldBakFiles to the fixed folder C:\EventExports, using
    ''' terminEVBak as the limit; 0 turns it off.
    ''' </summary>
    Sub killOldEVFiles()
        Try
            If Not Directory.Exists("C:\EventExports") Then Exit Sub
            If terminEVBak = 0 Then Exit Sub
            showStatus("Kill old EventExports!", True)
            Dim verzeichnisse() As String = Directory.GetFiles("C:\EventExports")
            Dim tage As Long

            For Each dirs As String In verzeichnisse
                Dim daten As DateTime = File.GetLastWriteTime(dirs)
                tage = DateDiff("d", daten, Now)
                If tage > terminEVBak Then
                    Try
                        File.Delete(dirs)
                    Catch ex As Exception
                    End Try
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Prunes the CAD image folder. Old files of the listed types are removed from cadPath itself
    ''' and from each of its direct subfolders, and any subfolder left with no files is deleted.
    ''' Deeper levels are not visited.
    ''' </summary>
    Sub killOldImageFiles()
        Try
            If Not Directory.Exists(cadPath) Then Exit Sub
            If terminCADImages = 0 Then Exit Sub
            showStatus("Kill old image files!", True)
            delDir(cadPath)
            Dim verzeichnisse() As String = Directory.GetDirectories(cadPath)
            For Each dir As String In verzeichnisse
                delDir(dir)
                ' Only files are counted here. Directory.Delete without the recursive flag fails
                ' on a folder that still holds subfolders; that error is ignored and the folder
                ' stays.
                Dim files() As String = Directory.GetFiles(dir)
                If files.Length = 0 Then
                    Try
                        Directory.Delete(dir)
                    Catch ex As Exception
                    End Try
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Deletes files in one folder, but not in its subfolders, when they are older than
    ''' terminCADImages days and their extension is BMP, JPG, WMF, DB, EMF, ICO, HTM, HTML, DXF or
    ''' PDF. Files of other types stay regardless of age. This routine has no zero check of its own;
    ''' that check is in killOldImageFiles.
    ''' </summary>
    Friend Sub delDir(ByVal d As String)
        Try
            Dim files() As String = Directory.GetFiles(d)

            Dim tage As Long

            For Each dirs As String In files
                Dim daten As DateTime = File.GetLastWriteTime(dirs)
                tage = DateDiff("d", daten, Now)
                If tage > terminCADImages Then
                    ' Upper-casing makes the match case-insensitive; for example, "plan.Pdf" gives
                    ' ".PDF". A file with no extension gives an empty string and falls through to
                    ' Case Else.
                    Dim ext2 As String = Path.GetExtension(dirs).ToUpper
                    Try
                    Select Case ext2
                        Case ".BMP"
                            File.Delete(dirs)
                        Case ".JPG"
                            File.Delete(dirs)
                        Case ".WMF"
                            File.Delete(dirs)
                        Case ".DB"
                            File.Delete(dirs)
                        Case ".EMF"
                            File.Delete(dirs)
                        Case ".ICO"
                            File.Delete(dirs)
                        Case ".HTM"
                            File.Delete(dirs)
                        Case ".HTML"
                            File.Delete(dirs)
                        Case ".DXF"
                            File.Delete(dirs)
                        Case ".PDF"
                            File.Delete(dirs)
                        Case Else
                    End Select
                    Catch ex As Exception
                    End Try
                End If
            Next


        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Removes each subfolder of prodBakNCDir, together with all its contents, when its name no
    ''' longer appears as a LosName in Losnamen. Folders are tied to jobs by name alone, and a new
    ''' connection is opened and closed for each folder.
    ''' </summary>
    Sub killOldNCFiles(ByVal fprog As String)

        Dim verzeichnisse() As String
        Dim v As String
        Dim dateiname As String

        Dim s_SQL As String
        Dim cn As OleDb.OleDbConnection = Nothing
        Dim dr As OleDb.OleDbDataReader = Nothing
        Dim cmd As OleDb.OleDbCommand = Nothing

        Try
            ' An empty or missing NC backup path turns this routine off.
            If prodBakNCDir = "" Then Exit Sub
            If Not Directory.Exists(prodBakNCDir) Then Exit Sub
            showStatus("Kill old NC files!", True)
            verzeichnisse = Directory.GetDirectories(prodBakNCDir)
            For Each v In verzeichnisse
                Try
                    ' GetFileNameWithoutExtension drops everything from the last dot onward, so a
                    ' folder named "A.1" is looked up as job "A".
                    dateiname = Path.GetFileNameWithoutExtension(v)
                    Try
                        cn = New OleDb.OleDbConnection(getConnString(fprog))
                        cn.Open()
                        s_SQL = "Select * from Losnamen WHERE [LosName]=?;"
                        cmd = New OleDb.OleDbCommand(s_SQL, cn)
                        cmd.Parameters.AddWithValue("@LosName", dateiname)
                        dr = cmd.ExecuteReader()
                        If dr.HasRows = False Then
                            Try
                                ' The recursive flag removes the folder together with every file
                                ' and subfolder inside it.
                                Directory.Delete(v, True)
                            Catch ex As Exception

                            End Try
                        End If
                        dr.Close()
                        cn.Close()

                    Catch ex As Exception
                        ' If the lookup fails, the folder is kept, and the reader and connection
                        ' are closed before the next folder is processed.
                        Try
                            dr.Close()
                        Catch ex2 As Exception
                        End Try
                        Try
                            cn.Close()
                        Catch ex2 As Exception
                        End Try
                    End Try

                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

End Module
