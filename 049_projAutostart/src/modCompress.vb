' Validates, compacts, restores and prunes Jet .mdb database files, working through side files
' named after the database. Before most work the code looks for the matching .ldb lock file, opens
' and closes a connection so the provider can drop it, and then skips the work or deletes the lock
' file if it remains. Compaction runs on a copy (name & ".mdb") into name & ".mdb.mdb" and
' replaces the original only once that output exists. The copies name & ".cpy" and name & ".ok"
' serve as fallbacks: copyGoodMDB refreshes the .ok snapshot, and copyOK and testProgMdb restore
' from them when an MSysCompactError table or a broken schema is found. The pruning routines read
' a table, collect job keys whose date column is older than a day limit, delete them in a second
' pass on the same connection, and can then drop rows in other tables that name jobs no longer
' present.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.IO
Imports System.Data.Sql
Imports System.Threading
Imports projAutostart.modAutostart
Imports projAutostart.modMsg
Imports projAutostart.modAODB
Imports projAutostart.modStatus
Imports projAutostart.modDelete
Imports projAutostart.modServerAODB
Imports projAutostart.modZparam




Module modCompress
    ''' <summary>
    ''' Returns True when the file needs attention: the DAO open failed with error 3343, the schema
    ''' check failed, or an MSysCompactError table exists. It returns False for a missing file, a
    ''' missing DAO engine, a database that passes, or an open that failed with any other error
    ''' number. In the failing case it saves a timestamped copy under c:\EventExports. Unless
    ''' onlyTest is set, it deletes a file that could not be opened and puts dbName &amp; ".ok" back
    ''' in its place. copyGoodMDB calls it with onlyTest True.
    ''' </summary>
    Function testProgMdb(dbName As String, Optional onlyTest As Boolean = False) As Boolean
        ' Both variables are declared without a type, so they are late-bound Objects and every DAO
        ' call below is resolved at run time.
        Dim m_dataConnection    ' ------  old Connection
        Dim dbEngine

        testProgMdb = False
        ' ---------------- Prog.mdb Testing ---------------------------
        On Error Resume Next
        If Not File.Exists(dbName) Then
            Exit Function
        End If
        dbEngine = Nothing
        ' If the DAO.DBEngine.36 COM class cannot be created, the assignment fails silently and
        ' dbEngine stays Nothing. The function then returns False, so a missing engine reads the
        ' same as a passed test.
        dbEngine = CreateObject("DAO.DBEngine.36")
        If dbEngine Is Nothing Then
            Exit Function
        End If
        ' For dbName d:\data\prog.mdb this gives d:\data\prog.ldb, the lock file Jet keeps beside
        ' an open database.
        Dim ldbFile As String = Path.GetDirectoryName(dbName) & "\" & Path.GetFileNameWithoutExtension(dbName) & ".ldb"
        If File.Exists(ldbFile) Then
            m_dataConnection = Nothing
            ' Opening and closing the database once gives the engine a chance to remove a stale
            ' lock file. Whatever lock file remains is deleted; one that still survives is only
            ' reported, and the check goes on.
            m_dataConnection = dbEngine.OpenDatabase(dbName)
            m_dataConnection.close()
            m_dataConnection = Nothing
            If File.Exists(ldbFile) Then
                File.Delete(ldbFile)
            End If
            If File.Exists(ldbFile) Then
                msgboxComm("!*** => Prevent from checking mdb while .ldb exist! " & dbName, False)
            End If
            ' Clears errors left from the lock handling, so the Err.Number test after the real
            ' open below sees only that open.
            Err.Clear()
        End If
        ' testOpenProgMDB records that the open failed with error 3343. testOpenProgMDBfalse is
        ' the overall failure flag that triggers the copy-and-restore block at the end.
        Dim testOpenProgMDB As Boolean = False
        Dim testOpenProgMDBfalse As Boolean = False
        m_dataConnection = Nothing
        m_dataConnection = dbEngine.OpenDatabase(dbName)

        If Not Err.Number = 0 Then
            ' Only error 3343 makes the result True here. Any other open error is reported, but
            ' with m_dataConnection left Nothing it leads to no restore, and the function returns
            ' False.
            If Err.Number = 3343 Then
                testProgMdb = True
                testOpenProgMDB = True
            End If
            msgboxComm("!*** Error HEX(" & Hex(Err.Number) & ") open Database: " & dbName & vbNewLine & Err.Description, False)
        End If
        If m_dataConnection Is Nothing Then
            msgboxComm("!*** Error open Database: " & dbName, False)
            ' After error 3343 the file is deleted through the Scripting.FileSystemObject, unless
            ' onlyTest is set. Because the file is then gone, the final block skips the
            ' EventExports copy and copies dbName & ".ok" into place if that file exists.
            If testOpenProgMDB Then
                testProgMdb = True
                testOpenProgMDBfalse = True
                Dim objFSO
                objFSO = Activator.CreateInstance(Type.GetTypeFromProgID("Scripting.FileSystemObject"))
                If Not objFSO Is Nothing Then
                    Dim objF
                    objF = Nothing
                    Err.Clear()
                    objF = objFSO.GetFile(dbName)
                    If Not Err.Number = 0 Then
                        msgboxComm("!*** Error scripting runtime!  File:" & dbName & vbNewLine & Err.Description, False)
                    Else
                        If Not onlyTest Then objF.Delete()
                        If Not Err.Number = 0 Then
                            msgboxComm("!*** Error scripting runtime!  Delete File:" & dbName & vbNewLine & Err.Description, False)
                        End If
                    End If
                    objF = Nothing
                    objFSO = Nothing
                    Err.Clear()
                End If
                objFSO = Nothing
            End If

        Else
            ' i counts primary-key fields and t counts relation index fields, matched
            ' case-insensitively through UCase. The schema passes only when i comes to exactly 6
            ' and t to tSoll.
            Dim i As Integer = 0
            Dim t As Integer = 0
            Dim tSoll As Integer = 6
            Dim tb As Object = Nothing
            tb = m_dataConnection.TableDefs("Losnamen")
            If tb IsNot Nothing Then
                Dim rs As Object = Nothing
                ' Opening a recordset proves the table can actually be read, not just that its
                ' definition exists. A Nothing recordset or a pending error marks the file as
                ' failed.
                rs = m_dataConnection.OpenRecordset("SELECT * FROM LosNamen")
                If rs Is Nothing Then
                    msgboxComm("!*** Error open table LosNamen!  File:" & dbName & vbNewLine & Err.Description, False)
                    testOpenProgMDBfalse = True
                    If Not Err.Number = 0 Then
                        Err.Clear()
                    End If
                Else
                    rs.close()
                End If

                If Not Err.Number = 0 Then
                    msgboxComm("!*** Error open table LosNamen!  File:" & dbName & vbNewLine & Err.Description, False)
                    testOpenProgMDBfalse = True
                    Err.Clear()
                End If
                Dim idx As Object
                For Each idx In tb.Indexes
                    Select Case UCase(idx.name)
                        Case "PRIMARYKEY"
                            Dim attr As Object
                            For Each attr In idx.Fields
                                Select Case UCase(attr.name)
                                    Case "LOSNAME"
                                        i = i + 1
                                End Select
                            Next attr
                    End Select
                Next idx
            Else
                msgboxComm("!*** Error table LosNamen missing!  File:" & dbName & vbNewLine & Err.Description, False)
                testOpenProgMDBfalse = True
            End If
            tb = Nothing
            tb = m_dataConnection.TableDefs("StabDaten")
            If tb IsNot Nothing Then
                Dim idx As Object
                For Each idx In tb.Indexes
                    Select Case UCase(idx.name)
                        Case "PRIMARYKEY"
                            Dim attr As Object
                            For Each attr In idx.Fields
                                Select Case UCase(attr.name)
                                    Case "LOSNAME"
                                        i = i + 1
                                    Case "STABNR"
                                        i = i + 1
                                End Select
                            Next attr
                    End Select
                    ' The same index loop also collects t. LOSNAMENSTABDATEN adds 1 here,
                    ' STABDATENTEILEDATEN adds 2 in TeileDaten and TEILEDATENWERKZEUGDATEN adds 3
                    ' in WerkzeugDaten, which together make the base tSoll of 6.
                    Select Case UCase(idx.name)
                        Case "LOSNAMENSTABDATEN"
                            Dim attr As Object
                            For Each attr In idx.Fields
                                Select Case UCase(attr.name)
                                    Case "LOSNAME"
                                        t = t + 1
                                End Select
                            Next attr
                    End Select
                Next idx
            Else
                msgboxComm("!*** Error table StabDaten missing!  File:" & dbName & vbNewLine & Err.Description, False)
                testOpenProgMDBfalse = True
            End If

            tb = Nothing
            tb = m_dataConnection.TableDefs("TeileDaten")
            If tb IsNot Nothing Then
                Dim idx As Object
                For Each idx In tb.Indexes
                    Select Case UCase(idx.name)
                        Case "PRIMARYKEY"
                            Dim attr As Object
                            For Each attr In idx.Fields
                                Select Case UCase(attr.name)
                                    Case "LOSNAME"
                                        i = i + 1
                                    Case "STABNR"
                                        i = i + 1
                                    Case "TEILENR"
                                        i = i + 1
                                End Select
                            Next attr
                    End Select
                    Select Case UCase(idx.name)
                        Case "STABDATENTEILEDATEN"
                            Dim attr As Object
                            For Each attr In idx.Fields
                                Select Case UCase(attr.name)
                                    Case "LOSNAME"
                                        t = t + 1
                                    Case "STABNR"
                                        t = t + 1
                                End Select
                            Next attr
                    End Select
                Next idx
            Else
                msgboxComm("!*** Error table TeileDaten missing!  File:" & dbName & vbNewLine & Err.Description, False)
                testOpenProgMDBfalse = True
            End If
            tb = Nothing
            ' Bauteildaten is optional. Where it exists, its relation to TeileDaten adds 3 to the
            ' expected t.
            tb = m_dataConnection.TableDefs("Bauteildaten")
            If tb IsNot Nothing Then
                ' tSoll rises to 9 as soon as the table exists, even if its relation index is
                ' missing. A Bauteildaten table without TEILEDATENBAUTEILDATEN therefore leaves t
                ' at 6 against 9 and fails the check.
                tSoll = 9
                Dim idx As Object
                For Each idx In tb.Indexes
                    Select Case UCase(idx.name)
                        Case "TEILEDATENBAUTEILDATEN"
                            Dim attr As Object
                            For Each attr In idx.Fields
                                Select Case UCase(attr.name)
                                    Case "LOSNAME"
                                        t = t + 1
                                    Case "STABNR"
                                        t = t + 1
                                    Case "TEILENR"
                                        t = t + 1
                                End Select
                            Next attr
                    End Select
                Next idx
            End If
            tb = Nothing
            tb = m_dataConnection.TableDefs("WerkzeugDaten")
            If tb IsNot Nothing Then
                Dim idx As Object
                For Each idx In tb.Indexes
                    Select Case UCase(idx.name)
                        Case "TEILEDATENWERKZEUGDATEN"
                            Dim attr As Object
                            For Each attr In idx.Fields
                                Select Case UCase(attr.name)
                                    Case "LOSNAME"
                                        t = t + 1
                                    Case "STABNR"
                                        t = t + 1
                                    Case "TEILENR"
                                        t = t + 1
                                End Select
                            Next attr
                    End Select
                Next idx
            Else
                msgboxComm("!*** Error table WerkzeugDaten missing!  File:" & dbName & vbNewLine & Err.Description, False)
                testOpenProgMDBfalse = True
            End If
            ' With intact keys, i gets 1 from LosNamen, 2 from StabDaten (LOSNAME, STABNR) and 3
            ' from TeileDaten (LOSNAME, STABNR, TEILENR), giving 6. A missing TeileDaten, for
            ' example, leaves i at 3.
            If Not i = 6 Then
                testOpenProgMDBfalse = True
                msgboxComm("!*** Error PrimaryKey lost!  File:" & dbName & vbNewLine & Err.Description, False)
            End If
            ' Every counted relation field adds to t. Any extra or missing field makes the total
            ' differ from tSoll (6, or 9 with Bauteildaten), and the file is then treated as damaged.
            If Not t = tSoll Then
                msgboxComm("!*** Error Relations lost!  File:" & dbName & vbNewLine & Err.Description, False)
                testOpenProgMDBfalse = True
            End If
            tb = Nothing
            ' The mere presence of a table named MSYSCOMPACTERROR marks the file as failed.
            tb = m_dataConnection.TableDefs("MSYSCOMPACTERROR")
            If tb IsNot Nothing Then
                msgboxComm("!*** Error table MSYSCOMPACTERROR exist's!  File:" & dbName & vbNewLine & Err.Description, False)
                testOpenProgMDBfalse = True
            Else

            End If
            ' These repeated lookups report missing tables again, now including DruckDaten. Apart
            ' from the LosNamen case with no pending error, they do not change the failure flag.
            tb = Nothing
            tb = m_dataConnection.TableDefs("LosNamen")     ' ---  >  das soll es geben aber MSysCompactError gibts sicher nicht
            If tb Is Nothing Then
                If Not Err.Number = 0 Then
                    msgboxComm("!*** Error table LosNamen missing!  File:" & dbName & vbNewLine & Err.Description, False)
                Else
                    msgboxComm("!*** Error table LosNamen missing!  File:" & dbName, False)
                    testOpenProgMDBfalse = True
                End If
            Else

            End If
            tb = Nothing
            tb = m_dataConnection.TableDefs("StabDaten")     ' ---  >  das soll es geben aber MSysCompactError gibts sicher nicht
            If tb Is Nothing Then
                If Not Err.Number = 0 Then
                    msgboxComm("!*** Error table StabDaten missing!  File:" & dbName & vbNewLine & Err.Description, False)
                Else
                    msgboxComm("!*** Error table StabDaten missing!  File:" & dbName, False)
                End If
            End If
            tb = Nothing
            tb = m_dataConnection.TableDefs("TeileDaten")     ' ---  >  das soll es geben aber MSysCompactError gibts sicher nicht
            If tb Is Nothing Then
                If Not Err.Number = 0 Then
                    msgboxComm("!*** Error table TeileDaten missing!  File:" & dbName & vbNewLine & Err.Description, False)
                Else
                    msgboxComm("!*** Error table TeileDaten missing!  File:" & dbName, False)
                End If
            End If
            tb = Nothing
            tb = m_dataConnection.TableDefs("WerkzeugDaten")     ' ---  >  das soll es geben aber MSysCompactError gibts sicher nicht
            If tb Is Nothing Then
                If Not Err.Number = 0 Then
                    msgboxComm("!*** Error table WerkzeugDaten missing!  File:" & dbName & vbNewLine & Err.Description, False)
                Else
                    msgboxComm("!*** Error table WerkzeugDaten missing!  File:" & dbName, False)
                End If
            End If
            tb = Nothing
            tb = m_dataConnection.TableDefs("DruckDaten")     ' ---  >  das soll es geben aber MSysCompactError gibts sicher nicht
            If tb Is Nothing Then
                If Not Err.Number = 0 Then
                    msgboxComm("!*** Error table DruckDaten missing!  File:" & dbName & vbNewLine & Err.Description, False)
                Else
                    msgboxComm("!*** Error table DruckDaten missing!  File:" & dbName, False)
                End If
            End If

            m_dataConnection.Close()
            m_dataConnection = Nothing

        End If

        ' The failure flag forces a True result even when the open succeeded, so any schema fault
        ' found above ends in the copy and restore steps.
        If testOpenProgMDBfalse Then
            ' ----------------------- keep last OK copy  --------------
            testProgMdb = True
            Dim objFSO As Object
            objFSO = Activator.CreateInstance(Type.GetTypeFromProgID("Scripting.FileSystemObject"))
            If Not objFSO Is Nothing Then
                If File.Exists(dbName) Then
                    ' The name is progerr- plus the current time as yyyyMMdd-HHmmss, so each
                    ' failure gets its own file, and a second failure within the same second
                    ' overwrites the first. Under On Error Resume Next a failing copy, for example
                    ' to a missing folder, is skipped, and copyMdbData is still set to the path.
                    Dim newNameCpy As String = "progerr-" & Format(Now(), "yyyyMMdd-HHmmss") & ".mdb"
                    File.Copy(dbName, "c:\EventExports\" & newNameCpy, True)
                    copyMdbData = "c:\EventExports\" & newNameCpy
                End If
                Dim objF As Object
                objF = Nothing
                Err.Clear()
                ' GetFile raises an error when dbName & ".ok" does not exist; the empty branch
                ' means no restore happens then. Otherwise the last good copy overwrites dbName,
                ' unless onlyTest is set.
                objF = objFSO.GetFile(dbName & ".ok")
                If Not Err.Number = 0 Then
                Else
                    If Not onlyTest Then objF.copy(dbName, True)
                    If Not Err.Number = 0 Then
                        msgboxComm("!*** Error scripting runtime!  Copy File:" & dbName & vbNewLine & Err.Description, False)
                    Else
                        If Not onlyTest Then
                            msgboxComm("!***  > Copy Last good known File:" & dbName, False)
                        End If
                    End If
                End If
                objF = Nothing
                objFSO = Nothing
                Err.Clear()
            End If
            objFSO = Nothing
        End If
        ' --------------- End Prog.mdb Testing --------------------------------
        Return testProgMdb
    End Function

    ''' <summary>
    ''' Compacts fProg with the JRO Jet engine by working through copies. fProg &amp; ".cpy" is a
    ''' backup, fProg &amp; ".mdb" is the compaction source and fProg &amp; ".mdb.mdb" is the
    ''' output, so for x.mdb the files are x.mdb.cpy, x.mdb.mdb and x.mdb.mdb.mdb. The original is
    ''' replaced only after the output exists, and copyGoodMDB then refreshes the .ok snapshot. An
    ''' empty fProg does nothing. A missing file, or a lock file that survives, is reported and
    ''' compaction is skipped.
    ''' </summary>
    Friend Sub compressMDB(fProg As String)
        Try
            If Not fProg = "" Then
                If File.Exists(fProg) Then
                    Dim ldbExist As Boolean = False
                    Dim ldbFile As String = Path.GetDirectoryName(fProg) & "\" & Path.GetFileNameWithoutExtension(fProg) & ".ldb"
                    ' A lock file may be stale. Opening and closing a connection lets the provider
                    ' remove it, and the one-second pause gives it time to do so. If the open
                    ' throws an OleDbException, the lock file is deleted outright through delLDB.
                    If File.Exists(ldbFile) Then
                        Try
                            Dim dataConnectionLDB As OleDbConnection = New OleDbConnection(getConnString(fProg))
                            dataConnectionLDB.Open()
                            dataConnectionLDB.Close()
                            Thread.Sleep(1000)
                        Catch ex1 As OleDbException
                            Try
                                If ex1.ErrorCode = -2147467259 Then
                                End If
                            Catch ex2 As Exception

                            End Try
                            msgboxComm("!****  Error: Delete Termin: " & ex1.ToString, False)
                            Try
                                delLDB(fProg)
                            Catch ex As Exception

                            End Try
                        Catch ex As Exception

                        End Try
                    End If
                    ' The lock file is checked again after that attempt. Compaction runs only when
                    ' it is gone, because compacting needs exclusive access to the database.
                    If Not File.Exists(ldbFile) Then
                        ' If the file already carries an MSysCompactError table, copyGoodMDB sees
                        ' the same table and hands over to copyOK, which restores the .ok or .cpy
                        ' copy. No compaction is tried.
                        If testCompactError(fProg, "before compact") Then
                            copyGoodMDB(fProg)
                            Exit Sub
                        End If
                        Dim jet As Object = Nothing
                        Try
                            jet = CreateObject("JRO.JetEngine")
                            If Not jet Is Nothing Then
                                Try
                                    ' Leftovers from an earlier run are removed first. File.Copy
                                    ' without overwrite fails when the target exists, and a stale
                                    ' output file would make the check below skip compaction.
                                    If File.Exists(fProg & ".mdb.mdb") Then File.Delete(fProg & ".mdb.mdb")
                                    If File.Exists(fProg & ".mdb") Then File.Delete(fProg & ".mdb")
                                    If File.Exists(fProg & ".cpy") Then File.Delete(fProg & ".cpy")
                                    File.Copy(fProg, fProg & ".cpy")
                                    File.Copy(fProg, fProg & ".mdb")
                                Catch ex As Exception
                                    msgboxComm("!*** Error prepare Compress    " & ex.ToString & "    " & fProg, True)
                                End Try
                                ' All three conditions must hold: both copies were made and no
                                ' output is present. If preparing the copies failed, the block is
                                ' skipped and fProg stays untouched.
                                If (File.Exists(fProg & ".mdb") And File.Exists(fProg & ".cpy") And Not File.Exists(fProg & ".mdb.mdb")) Then
                                    Dim progMDb As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fProg & ".mdb"
                                    Dim progMDbOut As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fProg & ".mdb.mdb;"
                                    Try
                                        showStatus("Compact Database " & fProg, True)
                                    Catch ex3 As Exception

                                    End Try
                                    ' CompactDatabase takes two connection strings and writes the
                                    ' compacted result as a new file, so fProg itself is still
                                    ' intact at this point.
                                    jet.CompactDatabase(progMDb, progMDbOut)
                                    If File.Exists(fProg & ".mdb.mdb") Then
                                        Try
                                            If File.Exists(fProg & ".mdb") Then File.Delete(fProg & ".mdb")
                                        Catch ex As Exception
                                            msgboxComm("!*** Error delete prog.mdb.mdb    " & ex.ToString & "    " & fProg, True)
                                        End Try
                                        Try
                                            ' The output is tested silently before it replaces
                                            ' fProg. The result only decides whether
                                            ' cMsg.resetTimes is called for a path containing
                                            ' prog.mdb; the output is moved into place either way.
                                            If testCompactError(fProg & ".mdb.mdb", "after compact", True) Then
                                            Else
                                                If fProg.ToLower.Contains("prog.mdb") Then
                                                    Try
                                                        cMsg.resetTimes()
                                                    Catch ex As Exception

                                                    End Try
                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            ' fProg is deleted before the move because File.Move
                                            ' cannot overwrite. If the move then fails, the .cpy
                                            ' backup is moved back so that a file named fProg
                                            ' exists again.
                                            If File.Exists(fProg) Then File.Delete(fProg)
                                            Try
                                                File.Move(fProg & ".mdb.mdb", fProg)
                                            Catch ex As Exception
                                                msgboxComm("!*** Error move prog.mdb    " & ex.ToString & "    " & fProg, True)
                                                Try
                                                    File.Move(fProg & ".cpy", fProg)
                                                Catch ex2 As Exception

                                                End Try
                                            End Try
                                        Catch ex As Exception
                                            msgboxComm("!*** Error delete prog.mdb    " & ex.ToString & "    " & fProg, True)
                                        End Try
                                        Try
                                            ' With the compacted file in place, copyGoodMDB checks
                                            ' it and then either refreshes fProg & ".ok" from it
                                            ' or restores from the snapshots when the check fails.
                                            copyGoodMDB(fProg)
                                        Catch ex As Exception
                                        End Try

                                    Else
                                        ' No output was written, so fProg is replaced by the
                                        ' uncompacted .mdb copy if it is still present, and
                                        ' otherwise by the .cpy backup.
                                        msgboxComm("!*** Error compressing MDB! (0)", True)
                                        If File.Exists(fProg & ".mdb") Then
                                            If File.Exists(fProg) Then File.Delete(fProg)
                                            File.Move(fProg & ".mdb", fProg)
                                        Else
                                            File.Move(fProg & ".cpy", fProg)
                                        End If
                                    End If

                                End If
                                ' The COM reference is released explicitly, so the engine object
                                ' is let go now rather than at garbage collection.
                                If Marshal.IsComObject(jet) Then Marshal.ReleaseComObject(jet)
                                jet = Nothing
                            End If

                        Catch ex As Exception
                            ' Any exception in the compaction path, including a failing
                            ' CreateObject, ends in copyOK. copyOK saves the current file to
                            ' EventExports and restores fProg from .ok or .cpy.
                            msgboxComm("!**** Error Compress MDB (1)   " & ex.ToString & "    " & fProg, True)
                            Try
                                copyOK(fProg)
                            Catch ex3 As Exception

                            End Try
                        End Try
                    Else
                        msgboxComm("!*** => Prevent from compression while .ldb exist! " & fProg, False)
                    End If
                Else
                    msgboxComm("!***  => Prevent from compression while .mdb not found! " & fProg, False)
                End If
                Try
                    ' A last compact-error test runs for every non-empty fProg, also after a
                    ' skipped or failed compaction; its result is only logged.
                    If testCompactError(fProg, "after compact") Then
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            msgboxComm("!****  Error: Error Compress MDB (2)" & ex.ToString & "    " & fProg, True)
        End Try
    End Sub
    ''' <summary>
    ''' Guards delDatum: it runs only when the file exists and no lock file is left after trying to
    ''' release it. Unlike compressMDB, an OleDbException on the release attempt blocks the run even
    ''' when delLDB then removes the lock file.
    ''' </summary>
    Friend Sub delTermin(delTage As Integer, fprog As String, tbl As String, fJob As String, fDatum As String, delField As Boolean)
        Dim ldbReady As Boolean = True
        Dim ldbFile As String = ""
        Try
            If fprog = "" Then Exit Sub
            If Not File.Exists(fprog) Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            showStatus("Delete Date " & fDatum & "  Table: " & tbl, True)
        Catch ex As Exception

        End Try
        Try
            ldbFile = Path.GetDirectoryName(fprog) & "\" & Path.GetFileNameWithoutExtension(fprog) & ".ldb"
            If File.Exists(ldbFile) Then
                Try
                    Dim dataConnectionLDB As OleDbConnection = New OleDbConnection(getConnString(fprog))
                    dataConnectionLDB.Open()
                    dataConnectionLDB.Close()
                    Thread.Sleep(1000)
                Catch ex1 As OleDbException
                    ldbReady = False
                    Try
                        If ex1.ErrorCode = -2147467259 Then

                        End If
                    Catch
                    End Try
                    msgboxComm("!****  Error: Delete Termin: " & ex1.ToString, False)
                    Try
                        delLDB(fprog)
                    Catch

                    End Try
                Catch

                End Try
                Try
                    ' The lock file is looked up again; if it is still present, nothing is deleted
                    ' in this run.
                    ldbFile = Path.GetDirectoryName(fprog) & "\" & Path.GetFileNameWithoutExtension(fprog) & ".ldb"
                    If File.Exists(ldbFile) Then
                        ldbReady = False
                        msgboxComm("!*** => Prevent from delTermin " & tbl & "  while .ldb exist! " & fprog, False)
                    End If
                Catch
                    ldbReady = False
                End Try
            End If
        Catch

        End Try
        Try
            If ldbReady Then delDatum(delTage, fprog, tbl, fJob, fDatum, delField)

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Ages out jobs in table tbl by the date column fDatum. One pass over the rows collects job
    ''' keys (column fJob) that have an empty date or a date more than delTage days old. Then every
    ''' row of an old job is deleted and empty dates are stamped with the current time. If delField
    ''' is set, killField removes rows in other tables whose job no longer exists here. A missing
    ''' fDatum column is added as DATE first. Everything runs on one connection, which is closed and
    ''' reopened between phases.
    ''' </summary>
    Private Sub delDatum(delTage As Integer, fProg As String, tbl As String, fJob As String, fDatum As String, delField As Boolean)
        Dim testDelDatum As Boolean
        Dim countDelete As New Collection
        Dim countUpdate As New Collection
        Dim colTest As New Collection
        Dim sql As String = ""
        Dim count As Integer = 0

        Try
            If fProg = "" Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            ' dStart is only used in the log and status text. The real cutoff is the day count
            ' compared in the read loop below.
            Dim tSpan As New TimeSpan(delTage, 0, 0, 0)
            Dim dStart As DateTime = Now().Subtract(tSpan)
            Dim tmpSize As String = ""
            Try
                tmpSize = getFileSizeStr(fProg)
            Catch ex2 As Exception

            End Try
            msgboxComm("   > Delete Date: " & dStart.ToString & "   Table:" & tbl & "   " & fProg & tmpSize, False)
            showStatus("Delete Date: " & dStart.ToString & "   Table:" & tbl, True)


        Catch ex3 As Exception

        End Try
        Try
            Dim dataConnection As OleDbConnection
            Dim dataCommand As OleDbCommand
            Dim dataReader As OleDbDataReader = Nothing

            dataConnection = New OleDbConnection(getConnString(fProg))
            dataConnection.Open()
            dataCommand = New OleDbCommand("Select * from [" & tbl & "]", dataConnection)
            Try
                dataReader = dataCommand.ExecuteReader

                count = 0
                If dataReader.HasRows Then
                    Try
                        testDelDatum = False
                        For d As Integer = 0 To dataReader.FieldCount - 1
                            Try
                                If fDatum.ToUpper = dataReader.GetName(d).ToUpper Then
                                    testDelDatum = True
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception
                    End Try
                    Try
                        If Not testDelDatum Then
                            ' Closing the connection ends the reader still open on the table. The
                            ' table is then altered and read again, so the loop below uses a
                            ' reader that includes the new column, whose values are all empty.
                            dataConnection.Close()

                            dataConnection.Open()
                            ' The new column takes the name in fDatum and the type DATE, so the
                            ' update step below can store a # date literal in it.
                            dataCommand = New OleDbCommand("ALTER TABLE " & tbl & " ADD COLUMN " & fDatum & " DATE", dataConnection)
                            dataCommand.ExecuteNonQuery()

                            dataConnection.Close()
                            dataConnection.Open()
                            dataCommand = New OleDbCommand("Select * from [" & tbl & "]", dataConnection)
                            Try
                                dataReader = dataCommand.ExecuteReader
                                testDelDatum = False
                                For y As Integer = 0 To dataReader.FieldCount - 1
                                    Try
                                        If fDatum.ToUpper = dataReader.GetName(y).ToUpper Then
                                            testDelDatum = True
                                            Exit For
                                        End If
                                    Catch ex As Exception
                                        msgboxComm("!****  Error: Delete Datum: " & ex.ToString, False)
                                    End Try
                                Next
                            Catch ex As Exception
                                msgboxComm("!****  Error: Delete Datum: " & ex.ToString, False)
                            End Try
                        End If
                    Catch ex4 As Exception
                        msgboxComm("!****  Error: Delete Datum: " & ex4.ToString, False)
                    End Try
                End If

                ' A table with no rows skips both the column check and the read loop, so no column
                ' is ever added to an empty table.
                If dataReader.HasRows Then
                    Try
                        count = 0
                        If testDelDatum Then
                            While dataReader.Read
                                Try
                                    Dim tmpString As String
                                    Try
                                        tmpString = dataReader(fDatum).ToString
                                    Catch ex As Exception
                                        tmpString = ""
                                    End Try
                                    ' An empty date puts the job in countUpdate, so it gets a date
                                    ' in this run and starts aging from now.
                                    If tmpString = "" Then
                                        Try
                                            ' The job value is also the collection key, so a job
                                            ' with many rows is queued only once.
                                            If Not countUpdate.Contains(dataReader(fJob).ToString) Then countUpdate.Add(dataReader(fJob).ToString, dataReader(fJob).ToString)
                                        Catch ex As Exception
                                            msgboxComm("!****  Error: Delete Datum: " & ex.ToString, False)
                                        End Try
                                    Else
                                        Dim tmpElapsed As Integer = 0
                                        ' DateDiff counts day boundaries from the stored date to
                                        ' now. With delTage 30, a date 31 days back gives 31 and
                                        ' the job is queued, while one exactly 30 days back is
                                        ' kept. A delTage of 0 or less never queues a deletion.
                                        tmpElapsed = DateDiff("d", tmpString, Now())
                                        If tmpElapsed > delTage Then
                                            If delTage > 0 Then
                                                Try
                                                    If Not countDelete.Contains(dataReader(fJob).ToString) Then countDelete.Add(dataReader(fJob).ToString, dataReader(fJob).ToString)
                                                Catch ex As Exception
                                                    msgboxComm("!****  Error: Delete Datum: " & ex.ToString, False)
                                                End Try
                                            End If
                                        End If
                                    End If
                                    count = count + 1
                                    showStatus("Delete Date from " & fJob & "   No:" & count, False)
                                Catch ex As Exception
                                    msgboxComm("!****  Error: Delete Datum: " & ex.ToString, False)
                                End Try
                            End While
                        End If
                    Catch ex As Exception
                        msgboxComm("!****  Error: Delete Datum: " & ex.ToString, False)
                    End Try
                Else
                End If
                dataReader.Close()
            Catch ex6 As Exception
                Try
                    msgboxComm("!****  Error: Delete Datum: " & ex6.ToString, False)
                    dataReader.Close()
                Catch ex7 As Exception

                End Try
            End Try
            Try
                count = 0
                For Each s As String In countDelete
                    Try
                        ' The delete matches on the job alone, so one old row removes every row of
                        ' that job in tbl, including newer rows and rows with an empty date.
                        sql = "Delete * from " & tbl & " Where " & fJob & "=?"
                        dataCommand = New OleDbCommand(sql, dataConnection)
                        dataCommand.Parameters.AddWithValue("@p1", s)
                        dataCommand.ExecuteNonQuery()
                        count = count + 1
                        showStatus("Delete Date from " & fJob & "   No:" & count, False)
                    Catch ex As Exception
                        msgboxComm("!****  Error: Delete Datum: " & ex.ToString & "   " & sql, False)
                    End Try
                Next
            Catch ex As Exception
                msgboxComm("!****  Error: Delete Datum: " & ex.ToString, False)
            End Try
            Try
                ' The # delimiters make this a Jet date literal written into the SQL text. The job
                ' value goes in as the ? parameter, which OLE DB binds by position, so the name
                ' @p1 plays no part in matching.
                Dim tmpDt As String = Format(Now(), "#yyyy-MM-dd HH:mm:ss#")
                count = 0
                For Each s As String In countUpdate
                    Try
                        ' Every row of the job gets the current time, not only the rows that had
                        ' no date. A job that was deleted above matches no rows here.
                        dataCommand = New OleDbCommand("Update " & tbl & " Set " & fDatum & "=" & tmpDt & " Where " & fJob & "=?", dataConnection)
                        dataCommand.Parameters.AddWithValue("@p1", s)
                        dataCommand.ExecuteNonQuery()
                        count = count + 1
                        showStatus("Delete Date from " & fJob & "   No:" & count, False)
                    Catch ex As Exception
                        msgboxComm("!****  Error: Delete Datum: " & ex.ToString, False)
                    End Try
                Next
            Catch ex As Exception
                msgboxComm("!****  Error: Delete Datum: " & ex.ToString, False)
            End Try
            dataConnection.Close()
            dataConnection.Open()
            ' colTest is rebuilt from the rows left after the deletes, upper-cased, as the set of
            ' jobs that still exist in tbl.
            colTest = New Collection
            Try
                dataCommand = New OleDbCommand("Select * from [" & tbl & "]", dataConnection)
                dataReader = dataCommand.ExecuteReader

                count = 0
                If dataReader.HasRows Then
                    While dataReader.Read
                        Try
                            Dim test As String = dataReader(fJob).ToString.ToUpper
                            If Not colTest.Contains(test) Then
                                colTest.Add(test, test)
                            End If
                            count = count + 1
                            showStatus("Delete Date from " & fJob & "   No:" & count, False)
                        Catch ex As Exception
                            msgboxComm("!****  Error: Delete Datum: " & ex.ToString, False)
                        End Try
                    End While
                End If
                dataReader.Close()
            Catch ex6 As Exception
                msgboxComm("!****  Error: Delete Datum: " & ex6.ToString, False)
                Try
                    dataReader.Close()
                Catch ex7 As Exception

                End Try
                ' If the table cannot be read again, the jump skips killField, so no other table
                ' is cleaned against an incomplete job list.
                GoTo nextDB
            End Try
            dataConnection.Close()
            dataConnection.Open()
            Try
                ' killField is skipped when no job remains, so an emptied table never leads to
                ' removing every job from the other tables.
                If colTest.Count > 0 Then
                    If delField Then
                        killField(dataConnection, colTest, tbl, fJob)
                    End If
                End If
            Catch ex As Exception
                msgboxComm("!****  Error: Delete Datum: " & ex.ToString, False)
            End Try
nextDB:
            dataConnection.Close()
        Catch ex8 As OleDbException
            Try
                If ex8.ErrorCode = -2147467259 Then
                End If
            Catch
            End Try
            msgboxComm("!****  Error: Delete Datum: " & ex8.ToString, False)
            Try
                delLDB(fProg)
            Catch

            End Try
        Catch ex As Exception
            msgboxComm("!****  Error: Delete Datum: " & ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Removes rows whose Fertig date is older than delTage days from StabDaten and StahlStabDaten,
    ''' keyed by LosName and StabNr, then calls deleteLeereLose. The same lock-file rule as in
    ''' delTermin decides whether any of this runs.
    ''' </summary>
    Friend Sub delProgFertig(delTage As Integer, fprog As String)
        Dim ldbReady As Boolean = True
        Dim ldbFile As String = ""
        Try
            If fprog = "" Then Exit Sub
            If Not File.Exists(fprog) Then
                Exit Sub
            End If
            showStatus("Delete Ready ", True)
        Catch ex As Exception

        End Try

        Try
            ldbFile = Path.GetDirectoryName(fprog) & "\" & Path.GetFileNameWithoutExtension(fprog) & ".ldb"
            If File.Exists(ldbFile) Then
                Try
                    Dim dataConnectionLDB As OleDbConnection = New OleDbConnection(getConnString(fprog))
                    dataConnectionLDB.Open()
                    dataConnectionLDB.Close()
                    Thread.Sleep(1000)
                Catch ex1 As OleDbException
                    ldbReady = False
                    Try
                        If ex1.ErrorCode = -2147467259 Then

                        End If
                    Catch
                    End Try
                    msgboxComm("!****  Error: Delete ProgReady: " & ex1.ToString, False)
                    Try
                        delLDB(fprog)
                    Catch

                    End Try
                Catch

                End Try
                Try
                    ldbFile = Path.GetDirectoryName(fprog) & "\" & Path.GetFileNameWithoutExtension(fprog) & ".ldb"
                    If File.Exists(ldbFile) Then
                        ldbReady = False
                        msgboxComm("!*** => Prevent from delReady while .ldb exist! " & fprog, False)
                    End If
                Catch
                    ldbReady = False
                End Try
            End If
        Catch

        End Try

        Try
            If ldbReady Then
                delFertig(delTage, fprog, "StabDaten", "LosName", "StabNr", "Fertig")
                delFertig(delTage, fprog, "StahlStabDaten", "LosName", "StabNr", "Fertig")
                deleteLeereLose(fprog)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Unlike delDatum, this leaves a table without the fDatum column alone, keeps rows with an
    ''' empty date, and deletes one job and fStab pair at a time rather than the whole job. Keys are
    ''' stored as job &amp; "#" &amp; stab in a first pass and deleted in a second pass on the same
    ''' connection.
    ''' </summary>
    Private Sub delFertig(delTage As Integer, fProg As String, tbl As String, fJob As String, fStab As String, fDatum As String)
        Dim countDelete As New Collection
        Dim sql As String = ""
        Dim count As Integer = 0
        Try
            If fProg = "" Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            Dim dataConnection As OleDbConnection
            Dim dataCommand As OleDbCommand
            Dim dataReader As OleDbDataReader
            Dim testDelDatum As Boolean
            dataReader = Nothing
            dataConnection = New OleDbConnection(getConnString(fProg))

            dataConnection.Open()


            ' A table that cannot be read, for instance because this file has no such table, ends
            ' the routine quietly after the connection is closed.
            Try
                dataCommand = New OleDbCommand("Select * from [" & tbl & "]", dataConnection)
            Catch ex5 As Exception
                Try
                    dataConnection.Close()
                Catch

                End Try
                Exit Sub
            End Try
            Try
                dataReader = dataCommand.ExecuteReader
            Catch ex6 As Exception
                Try
                    dataConnection.Close()
                Catch

                End Try
                Exit Sub
            End Try
            Try
                count = 0
                If dataReader.HasRows Then
                    Try
                        testDelDatum = False
                        For i As Integer = 0 To dataReader.FieldCount - 1
                            Try
                                If fDatum.ToUpper = dataReader.GetName(i).ToUpper Then
                                    testDelDatum = True
                                    Exit For
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception
                    End Try
                    Try
                        ' Without the date column the routine exits. Closing the connection also
                        ' ends the open reader.
                        If Not testDelDatum Then
                            Try
                                dataConnection.Close()
                            Catch
                            End Try
                            Exit Sub
                        End If
                    Catch ex As Exception
                        msgboxComm("!****  Error: Delete Ready: " & ex.ToString, False)
                    End Try
                End If
                If dataReader.HasRows Then
                    Try
                        Dim ch As TimeSpan = New TimeSpan(delTage, 0, 0, 0)
                        Dim dLast As DateTime = Now.Subtract(ch)
                        msgboxComm("   > Delete " & tbl & " Ready: " & dLast.ToString & "   " & fProg, False)
                    Catch ex7 As Exception
                    End Try
                    Try
                        If testDelDatum Then
                            While dataReader.Read
                                Try
                                    Dim tmpString As String
                                    Try
                                        tmpString = dataReader(fDatum).ToString
                                    Catch ex As Exception
                                        tmpString = ""
                                    End Try
                                    ' A row with an empty date stays. For a filled date the same
                                    ' day rule applies as in delDatum: with delTage 10, 11 days
                                    ' elapsed deletes the row, 10 keeps it, and a delTage of 0
                                    ' disables deletion.
                                    If Not tmpString = "" Then
                                        Dim tmpElapsed As Integer = 0
                                        tmpElapsed = DateDiff("d", tmpString, Now())
                                        If tmpElapsed > delTage Then
                                            If delTage > 0 Then
                                                Try
                                                    ' No key is given, so a pair that is read twice is
                                                    ' queued twice; the second delete then matches
                                                    ' nothing.
                                                    countDelete.Add(dataReader(fJob).ToString & "#" & dataReader(fStab).ToString)
                                                Catch ex As Exception
                                                    msgboxComm("!****  Error: Delete Ready: " & ex.ToString, False)
                                                End Try
                                            End If
                                        End If
                                    End If
                                    count = count + 1
                                    showStatus("Delete Ready from " & fJob & "   No:" & count, False)
                                Catch ex As Exception
                                    msgboxComm("!****  Error: Delete Ready: " & ex.ToString, False)
                                End Try
                            End While
                        End If
                    Catch ex As Exception
                        msgboxComm("!****  Error: Delete Ready: " & ex.ToString, False)
                    End Try
                Else
                End If
                dataReader.Close()
            Catch ex6 As Exception
                Try
                    msgboxComm("!****  Error: Delete Ready: " & ex6.ToString, False)
                    dataReader.Close()
                Catch ex7 As Exception
                End Try
            End Try
            Try
                count = 0
                For Each s As String In countDelete
                    Try
                        ' Split on # must yield exactly two parts. "A1#7" gives A1 and 7 and
                        ' deletes where the job equals A1, passed as the parameter, and the stab
                        ' equals 7, placed unquoted in the SQL. A job value containing # yields
                        ' more parts, and that entry is skipped while still counted in the status
                        ' number.
                        Dim test As String() = s.Split("#")
                        If test.GetLength(0) = 2 Then
                            sql = "Delete * from " & tbl & " Where " & fJob & "=? And " & fStab & "=" & test(1)
                            dataCommand = New OleDbCommand(sql, dataConnection)
                            dataCommand.Parameters.AddWithValue("@p1", test(0))
                            dataCommand.ExecuteNonQuery()
                        End If
                        count = count + 1
                        showStatus("Delete Fields from " & fJob & "   No:" & count, False)
                    Catch ex As Exception
                        msgboxComm("!****  Error: Delete Ready: " & ex.ToString & "   " & sql, False)
                    End Try
                Next
            Catch ex As Exception
                msgboxComm("!****  Error: Delete Ready: " & ex.ToString & "   " & sql, False)
            End Try
            dataConnection.Close()

            dataConnection.Close()

        Catch ex8 As OleDbException
            Try
                If ex8.ErrorCode = -2147467259 Then
                End If
            Catch
            End Try
            msgboxComm("!****  Error: Delete Ready: " & ex8.ToString, False)
            Try
                delLDB(fProg)
            Catch

            End Try
        Catch ex As Exception
            msgboxComm("!****  Error: Delete Ready: " & ex.ToString, False)
        End Try
    End Sub
    ' --------------------------------------------------------------- Löschen eines Feldes aus Access mit Hilfe von SchemaTable
    Private Sub killField(conn As OleDbConnection, colTest As Collection, tbl As String, fJob As String)
        ' killField removes orphan rows. For every user table that has a column named fJob (case
        ' ignored), it deletes the rows whose job value is not among the upper-cased jobs in
        ' colTest. The source table is among the tables visited, but all of its jobs are in
        ' colTest, so nothing is deleted there.
        Dim dataTable As DataTable
        Dim dt As DataTable
        Dim bFound As Boolean = False
        Dim dataCommand As OleDbCommand
        Dim dataReader As OleDbDataReader = Nothing
        Dim query As String = ""
        Dim test As String
        Dim sql As String = ""
        Dim count As Integer = 0
        Try
            showStatus("Kill Fields ", True)
        Catch ex9 As Exception

        End Try
        Try
            dataTable = GetTables(conn)
            If Not dataTable Is Nothing Then
                If dataTable.Rows.Count > 0 Then
                    For Each r As DataRow In dataTable.Rows
                        Try
                            bFound = False
                            query = r("TABLE_NAME").ToString
                            ' The Columns schema is restricted to the current table name. bFound
                            ' is reset first, so a table whose schema cannot be read is skipped.
                            dt = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, query, Nothing})
                            For Each row In dt.Rows
                                If fJob.ToUpper = row("COLUMN_NAME").ToString.ToUpper Then
                                    bFound = True
                                Else
                                End If
                            Next row
                        Catch ex As Exception
                            msgboxComm("!****  Error: Delete Field: " & ex.ToString, False)
                        End Try
                        Try
                            If bFound Then
                                count = 0
                                Dim newField As Collection = New Collection
                                Try
                                    sql = "Select distinct " & fJob & " from [" & query & "]"
                                    dataCommand = New OleDbCommand(sql, conn)
                                    dataReader = dataCommand.ExecuteReader
                                    If dataReader.HasRows Then
                                        While dataReader.Read
                                            Try

                                                Dim recNo As Integer = 0
                                                ' Values are upper-cased to match colTest. Empty
                                                ' values are never queued, so rows without a job are
                                                ' kept.
                                                test = dataReader(fJob).ToString.ToUpper
                                                If Not test = "" Then
                                                    If Not colTest.Contains(test) Then
                                                        If Not newField.Contains(test) Then
                                                            newField.Add(test, test)
                                                        End If
                                                    End If
                                                End If
                                                count = count + 1
                                                showStatus("Delete Fields from " & query & "   No:" & count, False)
                                            Catch ex As Exception
                                                msgboxComm("!****  Error: Delete Field (Read): " & ex.ToString & "   " & sql, False)
                                            End Try
                                        End While
                                    End If
                                    dataReader.Close()
                                Catch ex As Exception
                                    msgboxComm("!****  Error: Delete Field (Select): " & ex.ToString & "   " & sql, False)
                                    Try
                                        dataReader.Close()
                                    Catch ex1 As Exception

                                    End Try
                                End Try
                                Try
                                    count = 0
                                    ' Each upper-cased value is passed as the parameter. Jet
                                    ' compares text without regard to case, so rows that store the
                                    ' job in any spelling are removed.
                                    For Each s As String In newField
                                        Try
                                            sql = "Delete * from " & query & " Where " & fJob & "=?"
                                            dataCommand = New OleDbCommand(sql, conn)
                                            dataCommand.Parameters.AddWithValue("@p1", s)
                                            dataCommand.ExecuteNonQuery()
                                            count = count + 1
                                            showStatus("Delete Fields from " & query & "   No:" & count, False)
                                        Catch ex As Exception
                                        End Try
                                    Next
                                Catch ex As Exception
                                    msgboxComm("!****  Error: Delete Field (Exec): " & ex.ToString & "   " & sql, False)
                                End Try
                            End If
                        Catch ex As Exception
                            msgboxComm("!****  Error: Delete Field: " & ex.ToString, False)
                        End Try
                    Next
                End If
            End If
        Catch ex As Exception

            msgboxComm("!****  Error: Delete Field: " & ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether fProg may become the new .ok snapshot. The file fails if it has an
    ''' MSysCompactError table, if opening it raises an OleDbException, or, for a path ending in
    ''' prog.mdb, if testProgMdb(fProg, True) reports a problem. A good file, or its .cpy backup
    ''' when fProg is missing, replaces fProg &amp; ".ok"; a bad one goes to copyOK. Any other
    ''' exception while reading the table list ends the routine without either step.
    ''' </summary>
    Private Sub copyGoodMDB(fProg As String)
        Dim conn As OleDbConnection
        Dim dt As DataTable
        Dim compactError As Boolean = False
        Dim tbl As String = ""
        If fProg = "" Then Exit Sub
        Try
            conn = New OleDbConnection(getConnString(fProg))
            conn.Open()
            ' GetSystemTables leaves the table type open, so the MSysCompactError system table is
            ' listed. GetTables would restrict the list to type TABLE.
            dt = GetSystemTables(conn)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    For Each r As DataRow In dt.Rows
                        Try
                            tbl = r("TABLE_NAME").ToString.ToUpper
                            If "MSYSCOMPACTERROR" = tbl Then
                                compactError = True

                            End If
                        Catch ex As Exception
                            msgboxComm("!****  Error: " & fProg & "   Copy Good MDB: " & ex.ToString, False)
                            Exit Sub
                        End Try
                    Next
                End If
            End If
            conn.Close()
        Catch ex1 As OleDbException
            compactError = True
            Try
                If ex1.ErrorCode = -2147467259 Then
                End If
            Catch
            End Try
            msgboxComm("!****  Error: " & fProg & "   Copy Good MDB: " & ex1.ToString, False)
            Try
                delLDB(fProg)
            Catch

            End Try
        Catch ex As Exception
            msgboxComm("!****  Error: " & fProg & "   Copy Good MDB: " & ex.ToString, False)
            Exit Sub
        End Try
        Try
            If fProg.ToLower.EndsWith("prog.mdb") Then
                ' onlyTest True keeps testProgMdb from deleting or replacing the file, but a
                ' failing check still writes a progerr- copy to c:\EventExports.
                If testProgMdb(fProg, True) Then compactError = True
            End If
        Catch
        End Try
        Try
            If Not compactError Then
                If File.Exists(fProg) Then
                    msgboxComm("   > Compact Database (Copy OK) :" & fProg, False)
                    ' The old snapshot is deleted first because File.Copy without the overwrite
                    ' flag fails when the target exists.
                    If File.Exists(fProg & ".ok") Then File.Delete(fProg & ".ok")
                    File.Copy(fProg, fProg & ".ok")
                Else
                    If File.Exists(fProg & ".cpy") Then
                        msgboxComm("!****  Error copy well formed MDB (Copy cpy)!  " & fProg, True)
                        If File.Exists(fProg & ".ok") Then File.Delete(fProg & ".ok")
                        File.Copy(fProg & ".cpy", fProg & ".ok")
                    Else
                        msgboxComm("!**** Error copy well formed MDB! (cpy not found) " & fProg, True)
                    End If
                End If
            Else
                copyOK(fProg)
            End If

        Catch ex As Exception

            msgboxComm("!****  Error: " & fProg & "  Copy Good MDB: " & ex.ToString, False)
        End Try

    End Sub

    ''' <summary>
    ''' Puts back a known copy of fProg. The lock file is removed, and the current file is saved as
    ''' c:\EventExports\progerror- plus a yyyyMMdd-HHmmss stamp. fProg is then deleted and replaced
    ''' by fProg &amp; ".ok", or by fProg &amp; ".cpy" when no snapshot exists. With neither copy
    ''' present, fProg stays deleted and only a message is written.
    ''' </summary>
    Private Sub copyOK(fProg As String)
        Try
            Dim ldbFile As String = Path.GetDirectoryName(fProg) & "\" & Path.GetFileNameWithoutExtension(fProg) & ".ldb"
            If File.Exists(ldbFile) Then
                Try
                    File.Delete(ldbFile)
                Catch e As Exception

                End Try

            End If
        Catch e As Exception
        End Try
        Try
            If File.Exists(fProg) Then
                ' The progerror- prefix differs from the progerr- copies written by testProgMdb,
                ' so the two kinds of saved file can be told apart. If c:\EventExports is missing,
                ' the copy throws, the error is ignored and copyMdbData keeps its previous value.
                Dim newNameCpy As String = "progerror-" & Format(Now(), "yyyyMMdd-HHmmss") & ".mdb"
                File.Copy(fProg, "c:\EventExports\" & newNameCpy, True)
                copyMdbData = "c:\EventExports\" & newNameCpy
            End If
        Catch ex3 As Exception

        End Try
        Try
            If File.Exists(fProg) Then File.Delete(fProg)
            If File.Exists(fProg & ".ok") Then
                msgboxComm("!****  Error Compact Database (MSYS...Copy OK..):" & fProg, False)
                File.Copy(fProg & ".ok", fProg)
            Else
                If File.Exists(fProg & ".cpy") Then
                    msgboxComm("!****  Error Compact Database (MSYS...Copy cpy..):" & fProg, False)
                    File.Copy(fProg & ".cpy", fProg)
                Else
                    msgboxComm("!****  Error Compact Database (MSYS... cpy or ok not found..):" & fProg, False)
                End If
            End If
        Catch ex As Exception
            msgboxComm("!****  Error: " & fProg & "  Copy OK MDB: " & ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the table list of fProg contains MSYSCOMPACTERROR (compared in upper
    ''' case), or when opening fails with an OleDbException whose ErrorCode is -2147467259. Any
    ''' OleDbException also deletes the lock file through delLDB. Other failures return the value
    ''' found so far. msg only labels the log lines. silent suppresses the final found or not-found
    ''' message, which includes the size from getFileSizeStr. The early returns on errors skip that
    ''' message too.
    ''' </summary>
    Private Function testCompactError(fProg As String, msg As String, Optional silent As Boolean = False) As Boolean
        Dim conn As OleDbConnection
        Dim dt As DataTable
        Dim compactError As Boolean = False
        Dim tbl As String = ""
        compactError = False
        ' An empty path returns False without opening anything.
        If fProg = "" Then
            Return compactError
        End If
        Try
            conn = New OleDbConnection(getConnString(fProg))
            conn.Open()
            dt = GetSystemTables(conn)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    For Each r As DataRow In dt.Rows
                        Try
                            tbl = r("TABLE_NAME").ToString.ToUpper
                            If "MSYSCOMPACTERROR" = tbl Then
                                compactError = True

                            End If
                        Catch ex As Exception
                            msgboxComm("!****  Error Test Compacterror: " & msg & vbCrLf & fProg & vbCrLf & ex.ToString, False)
                            Return compactError
                        End Try
                    Next
                End If
            End If
            conn.Close()
        Catch ex1 As OleDbException
            Try
                If ex1.ErrorCode = -2147467259 Then
                    compactError = True
                End If
                delLDB(fProg)
            Catch

            End Try
            msgboxComm("!****  Error Test Compacterror: " & msg & vbCrLf & fProg & vbCrLf & ex1.ToString, False)
            Return compactError

        Catch ex As Exception
            msgboxComm("!****  Error Test Compacterror: " & msg & vbCrLf & fProg & vbCrLf & ex.ToString, False)
            Return compactError
        End Try
        If Not silent Then
            Dim fl As String = ""
            Try
                fl = getFileSizeStr(fProg)
            Catch ex As Exception

            End Try
            If compactError Then
                msgboxComm("!****   Attention: Compact-Error found " & msg & "  in  " & fProg & fl, False)
            Else
                msgboxComm("   > No Compact-Error found " & msg & "  in  " & fProg & fl, False)
            End If

        End If

        Return compactError
    End Function
    ''' <summary>
    ''' Rebuilds fProg from fProgS table by table. Both files are copied to name &amp; ".mdb" work
    ''' files. copyFieldData then empties each listed table in fProg's work copy and refills it from
    ''' fProgS's copy, and the result overwrites fProg. The work files are not removed here; the
    ''' next call deletes them before copying again.
    ''' </summary>
    Friend Sub copyMDB(fProg As String, fProgS As String)
        Try
            Dim innerProg As String = fProg & ".mdb"
            Dim innerProgS As String = fProgS & ".mdb"
            If File.Exists(innerProg) Then File.Delete(innerProg)
            If File.Exists(innerProgS) Then File.Delete(innerProgS)
            File.Copy(fProg, innerProg)
            File.Copy(fProgS, innerProgS)
            ' Parent tables of the relations checked in testProgMdb come before the tables that
            ' refer to them, both for the plain and the Stahl tables.
            copyFieldData(innerProg, innerProgS, "LosNamen")
            copyFieldData(innerProg, innerProgS, "StabDaten")
            copyFieldData(innerProg, innerProgS, "Teiledaten")
            copyFieldData(innerProg, innerProgS, "Bauteildaten")
            copyFieldData(innerProg, innerProgS, "Werkzeugdaten")
            copyFieldData(innerProg, innerProgS, "StahlLosNamen")
            copyFieldData(innerProg, innerProgS, "StahlStabDaten")
            copyFieldData(innerProg, innerProgS, "StahlTeiledaten")
            copyFieldData(innerProg, innerProgS, "StahlWerkzeugdaten")
            copyFieldData(innerProg, innerProgS, "Druckdaten")
            If File.Exists(innerProg) Then
                If File.Exists(fProg) Then File.Delete(fProg)
                File.Copy(innerProg, fProg)
            End If
        Catch ex As Exception
            msgboxComm("!*** Error Copy MDB: " & ex.ToString & "    " & fProg, False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the rows of table tbl from the file fProgS into fProg, whose table is emptied first.
    ''' Columns come from the target table. For each source row, each target column is looked up by
    ''' name in the source row, and non-empty values are written as quoted text in an INSERT;
    ''' missing or empty columns are left out. Failed inserts are counted, and the first failure is
    ''' kept for a single summary message.
    ''' </summary>
    Private Sub copyFieldData(fProg As String, fProgS As String, tbl As String)
        Dim dataConnection As OleDbConnection
        Dim dataConnectionS As OleDbConnection
        Dim dataCommand As OleDbCommand
        Dim dataReader As OleDbDataReader = Nothing
        Dim dataReaderS As OleDbDataReader = Nothing
        Dim sql As String = ""
        Dim errNo As Integer = 0
        Dim errMsg As String = ""
        Dim recNo As Integer = 0
        Dim valueJob As String = ""
        Try
            showStatus("MDB Error! => Copy Fielddata from Table " & tbl, True)
        Catch ex As Exception

        End Try
        '
        Try
            dataConnection = New OleDbConnection(getConnString(fProg))
            dataConnection.Open()
            dataConnectionS = New OleDbConnection(getConnString(fProgS))
            dataConnectionS.Open()
            '------------------------------------------------------------#
            Try
                ' Only the target file is checked for the table. A target without it ends the
                ' routine with both connections closed.
                If Not DBTableExists(dataConnection, tbl) Then
                    dataConnection.Close()
                    dataConnectionS.Close()
                    Exit Sub
                End If
            Catch ex As Exception
            End Try

            Try
                ' The target rows are deleted before the source is read, so if reading the source
                ' fails, the target table is left empty.
                dataCommand = New OleDbCommand("Delete * from [" & tbl & "]", dataConnection)
                dataCommand.ExecuteNonQuery()
            Catch ex As Exception
                msgboxComm("!*** Error Copy delete Field: " & ex.ToString, False)
            End Try
            Try
                ' This reader on the target only supplies column names. It stays open while rows
                ' are inserted on the same connection.
                dataCommand = New OleDbCommand("Select * from [" & tbl & "]", dataConnection)
                dataReader = dataCommand.ExecuteReader
            Catch ex As Exception
                msgboxComm("!*** Error Copy Field Select: " & ex.ToString, False)
                dataConnection.Close()
                dataConnectionS.Close()
                Exit Sub
            End Try
            Try
                Dim colJob As Collection = New Collection
                Try
                    dataCommand = New OleDbCommand("Select * from [" & tbl & "]", dataConnectionS)
                    dataReaderS = dataCommand.ExecuteReader

                    If dataReaderS.HasRows Then
                        While dataReaderS.Read
                            Try
                                Dim sqlIns As String
                                Dim writeDatValueA As String = ""
                                Dim writeDatValueB As String = ""
                                valueJob = ""
                                For i As Integer = 0 To dataReader.FieldCount - 1
                                    Dim writeDatValue As String
                                    Try
                                        Dim tmpFld As String = dataReader.GetName(i)
                                        Try
                                            ' A target column that is missing in the source makes
                                            ' the name lookup throw, which leaves the value empty
                                            ' so the column is omitted. LosName is compared
                                            ' case-sensitively to pick up the job value.
                                            writeDatValue = dataReaderS(tmpFld).ToString
                                            If tmpFld = "LosName" Then
                                                valueJob = writeDatValue
                                            End If
                                        Catch ex6 As Exception
                                            writeDatValue = ""
                                        End Try
                                        If Not writeDatValue = "" Then
                                            If writeDatValueA = "" Then
                                                ' For example, target columns LosName, StabNr and
                                                ' Note with a source row of LosName A, StabNr 3 and
                                                ' an empty Note yield INSERT INTO [tbl]
                                                ' ([LosName],[StabNr]) VALUES ('A','3').
                                                writeDatValueA = "[" & tmpFld & "]"
                                                writeDatValueB = "'" & writeDatValue & "'"
                                            Else
                                                writeDatValueA = writeDatValueA & ",[" & dataReader.GetName(i) & "]"
                                                writeDatValueB = writeDatValueB & ",'" & writeDatValue & "'"
                                            End If
                                        End If
                                    Catch ex7 As Exception
                                        writeDatValue = ""
                                        msgboxComm("!*** Error Copy Field: " & ex7.ToString, False)
                                    End Try
                                Next
                                If Not writeDatValueA = "" Then
                                    sqlIns = "Insert into [" & tbl & "] (" & writeDatValueA & ") Values (" & writeDatValueB & ")"
                                    Try
                                        dataCommand = New OleDbCommand(sqlIns, dataConnection)
                                        dataCommand.ExecuteNonQuery()
                                    Catch ex As Exception
                                        ' Only the first failure's message and SQL are kept. errNo
                                        ' keeps counting, so the summary after the loop gives the
                                        ' total count with the first failure attached.
                                        If errNo = 0 Then errMsg = "!*** Error Copy Field's from " & tbl & vbCrLf & ex.Message & vbCrLf & sqlIns
                                        errNo = errNo + 1
                                        Try
                                            ' Each job whose row failed is added once to
                                            ' colCopyJob, keyed by its value.
                                            If Not colCopyJob.Contains(valueJob) Then colCopyJob.Add(valueJob, valueJob)
                                        Catch ex1 As Exception

                                        End Try
                                    End Try
                                    recNo = recNo + 1
                                    showStatus("MDB Error! => Copy " & tbl & "  Record No: " & recNo, False)
                                End If
                            Catch ex As Exception
                                msgboxComm("!*** Error Copy Field: " & ex.ToString, False)
                            End Try
                        End While
                    End If
                    dataReaderS.Close()
                    dataReader.Close()
                Catch ex As Exception
                    msgboxComm("Copy Field: " & ex.ToString, False)
                    Try
                        dataReaderS.Close()
                        dataReader.Close()
                    Catch
                    End Try
                End Try

            Catch ex As Exception
                msgboxComm("!*** Error Copy Field: " & ex.ToString, False)
            End Try
            Try
                dataConnection.Close()
            Catch e As Exception

            End Try
            Try
                dataConnectionS.Close()
            Catch e As Exception

            End Try
        Catch ex1 As OleDbException
            Try
                If ex1.ErrorCode = -2147467259 Then
                End If
            Catch
            End Try
            msgboxComm("!*** Error Copy Field: " & ex1.ToString, False)
            Try
                delLDB(fProg)
            Catch

            End Try
        Catch ex As Exception
            msgboxComm("!*** Error Copy Field: " & ex.ToString, False)
        End Try
        Try
            If Not errMsg = "" Then
                msgboxComm(errNo & " Error's found => " & errMsg, False)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a Jet 4.0 OLE DB connection string with the path in double quotes, so a path with
    ''' spaces or semicolons stays one value. For d:\data\prog.mdb it yields Data
    ''' Source="d:\data\prog.mdb";Provider="Microsoft.Jet.OLEDB.4.0".
    ''' </summary>
    Friend Function getConnString(path As String) As String
        Dim strConnString As String = ""
        strConnString = "Data Source=""" & path & """;Provider=""Microsoft.Jet.OLEDB.4.0"""
        Return strConnString
    End Function
#Region "Common Database Functions"

    Friend Function GetTables(conn As OleDbConnection) As DataTable
        ' The restriction array is catalog, schema, table name and table type. Only the type is
        ' set, so the result holds the tables of type TABLE.
        Dim dt As DataTable = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        Return dt

    End Function
    Friend Function DBTableExists(conn As OleDbConnection, tbl As String) As Boolean
        Dim dt As DataTable
        Dim bFound As Boolean = False
        ' Restricting on both the name and the type TABLE returns rows only when such a user table
        ' exists.
        dt = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, tbl, "TABLE"})
        If dt.Rows.Count > 0 Then
            bFound = True
        End If
        Return bFound
    End Function
    Friend Function GetQuerys(conn As OleDbConnection) As DataTable
        ' The Views schema takes three restrictions (catalog, schema, name), all left open here,
        ' so every view the provider reports is returned.
        Dim dt As DataTable = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Views, New Object() {Nothing, Nothing, Nothing})
        Return dt

    End Function

    Friend Function GetSystemTables(conn As OleDbConnection) As DataTable
        ' All four restrictions are open, so system tables are returned along with user tables.
        Dim dt As DataTable = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, Nothing})
        Return dt

    End Function
#End Region

    ''' <summary>
    ''' Cleans the logging tables. It removes rows without MsgDate or MsgTime from five tables,
    ''' drops PLCMsg entries in ProductionLog that have no duration, and folds ToolReadyList into
    ''' one row per shift, date, machine, area, tool and treatment. It does nothing when fProg is
    ''' empty or missing, or when its lock file cannot be released. Unlike the other routines, it
    ''' never deletes the lock file itself.
    ''' </summary>
    Public Sub delProductionLog(fProg As String)
        Dim countDelete As New Collection
        Dim countUpdate As New Collection
        Dim colTest As New Collection
        ' compressT (100 days) appears only in the logged Compress Date; no row is removed by age
        ' here.
        Dim compressT As Integer = 100
        Dim ldbFile As String = ""
        Dim ldbReady As Boolean = True
        Dim strPath As String = ""
        Try
            If fProg = "" Then
                Exit Sub
            End If
            If Not File.Exists(fProg) Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            ldbFile = Path.GetDirectoryName(fProg) & "\" & Path.GetFileNameWithoutExtension(fProg) & ".ldb"
            If File.Exists(ldbFile) Then
                Try
                    Dim dataConnectionLDB As OleDbConnection = New OleDbConnection(getConnString(fProg))
                    dataConnectionLDB.Open()
                    dataConnectionLDB.Close()
                    Thread.Sleep(1000)
                Catch ex2 As Exception
                End Try
                Try
                    ldbFile = Path.GetDirectoryName(fProg) & "\" & Path.GetFileNameWithoutExtension(fProg) & ".ldb"
                    If File.Exists(ldbFile) Then
                        ldbReady = False
                        msgboxComm("!*** Error Prevent from delProduction while .ldb exist! " & fProg, False)
                    End If
                Catch
                    ldbReady = False
                End Try
            End If
        Catch

        End Try
        Try
            If Not ldbReady Then
                Exit Sub
            End If
        Catch

        End Try
        Try
            Dim ch As TimeSpan = New TimeSpan(compressT, 0, 0, 0)
            Dim dLast As DateTime = Now.Subtract(ch)
            msgboxComm("   > Compress Date: " & dLast.ToString & "   " & fProg, False)
        Catch

        End Try
        Try
            Dim dataConnection As OleDbConnection
            Dim dataCommand As OleDbCommand
            Dim dataReader As OleDbDataReader
            Dim sql As String
            Dim sqlA As String
            Dim sqlB As String
            Dim fieldType As String
            Dim fieldValue As String
            dataConnection = New OleDbConnection(getConnString(fProg))
            dataConnection.Open()

            Try
                ' Each cleanup statement has its own Try, so a missing table in one does not stop
                ' the others. Only the BarReady and ProductionLog failures are reported.
                dataCommand = New OleDbCommand("Delete * from [BarReady] where MsgDate is null or MsgTime is null", dataConnection)
                dataCommand.ExecuteNonQuery()

            Catch ex4 As Exception
                Try
                    msgboxComm("!*** Error Delete Datum: " & ex4.ToString, False)
                Catch ex5 As Exception

                End Try

            End Try

            Try
                dataCommand = New OleDbCommand("Delete * from [PieceReady] where MsgDate is null or MsgTime is null", dataConnection)
                dataCommand.ExecuteNonQuery()

            Catch ex4 As Exception

            End Try
            Try
                dataCommand = New OleDbCommand("Delete * from [ProductionLog] where MsgDate is null or MsgTime is null", dataConnection)
                dataCommand.ExecuteNonQuery()

            Catch ex4 As Exception
                Try
                    msgboxComm("!*** Error Delete Datum: " & ex4.ToString, False)
                Catch ex5 As Exception

                End Try

            End Try
            Try
                dataCommand = New OleDbCommand("Delete * from [ToolReady] where MsgDate is null or MsgTime is null", dataConnection)
                dataCommand.ExecuteNonQuery()

            Catch ex4 As Exception

            End Try
            Try
                dataCommand = New OleDbCommand("Delete * from [ToolReadyList] where MsgDate is null or MsgTime is null", dataConnection)
                dataCommand.ExecuteNonQuery()

            Catch ex4 As Exception

            End Try

            Try
                dataCommand = New OleDbCommand("Delete * from [ProductionLog] where LogType='PLCMsg' and (Duration=0 or (Duration is Null))", dataConnection)
                dataCommand.ExecuteNonQuery()

            Catch ex4 As Exception

            End Try

            ' The grouping keeps the first UserName and MsgTime of each group and sums
            ' TreatmentCounter and TreatmentTime. Two rows of one group with counters 2 and 3 and
            ' times 10 and 5 become one row with 5 and 15. The ordering by date and first time is
            ' also the order of the inserts.
            Dim sqlUpDate As String = "SELECT First(ToolReadyList.UserName) AS UserName, ToolReadyList.ShiftNo, ToolReadyList.MsgDate, First(ToolReadyList.MsgTime) AS MsgTime, ToolReadyList.Machine, ToolReadyList.Area, ToolReadyList.ToolNo, ToolReadyList.ToolDescription, ToolReadyList.TreatmentNo, ToolReadyList.TreatmentDescription, Sum(ToolReadyList.TreatmentCounter) AS TreatmentCounter, Sum(ToolReadyList.TreatmentTime) AS TreatmentTime FROM ToolReadyList GROUP BY ToolReadyList.ShiftNo, ToolReadyList.MsgDate, ToolReadyList.Machine, ToolReadyList.Area, ToolReadyList.ToolNo, ToolReadyList.ToolDescription, ToolReadyList.TreatmentNo, ToolReadyList.TreatmentDescription ORDER BY ToolReadyList.MsgDate, First(ToolReadyList.MsgTime);"
            Try
                sql = sqlUpDate
                dataCommand = New OleDbCommand(sql, dataConnection)
                dataReader = dataCommand.ExecuteReader
                If dataReader.HasRows Then
                    Try
                        Dim insList As New Collection
                        ' All inserts are built in memory before anything is deleted, so an error
                        ' while reading leaves ToolReadyList untouched.
                        While dataReader.Read
                            sqlA = ""
                            sqlB = ""
                            For i As Integer = 0 To dataReader.FieldCount - 1
                                fieldValue = ""
                                Try
                                    ' Every value, whatever its type, is written as a quoted
                                    ' literal, and DateTime values are turned into text with the
                                    ' current culture. A DBNull makes the typed getter or the
                                    ' String conversion throw, and the catch leaves the value
                                    ' empty, so that column is left out.
                                    fieldType = dataReader.GetFieldType(i).Name
                                    Select Case fieldType
                                        Case "String"
                                            fieldValue = dataReader.GetString(i)
                                            If Not fieldValue = "" Then
                                                fieldValue = "'" & fieldValue & "'"
                                            End If
                                        Case "DateTime"
                                            fieldValue = dataReader.GetDateTime(i)
                                            If Not fieldValue = "" Then
                                                fieldValue = "'" & fieldValue & "'"
                                            End If
                                        Case Else
                                            fieldValue = dataReader.GetValue(i)
                                            If Not fieldValue = "" Then
                                                fieldValue = "'" & fieldValue & "'"
                                            End If
                                    End Select
                                Catch ex As Exception
                                    fieldValue = dataReader.GetName(i)
                                    fieldValue = ""
                                End Try
                                If Not fieldValue = "" Then
                                    If Not sqlA = "" Then
                                        sqlA = sqlA & ","
                                        sqlB = sqlB & ","
                                    End If
                                    ' Here sqlA holds the quoted values and sqlB the matching
                                    ' column names from the result. That is why sqlB is placed in
                                    ' the column list and sqlA in VALUES. A comma is added only
                                    ' after something has already been written.
                                    sqlA = sqlA & fieldValue
                                    sqlB = sqlB & dataReader.GetName(i)
                                End If
                            Next
                            sql = "Insert into ToolReadyList (" & sqlB & ") VALUES (" & sqlA & ")"
                            insList.Add(sql)
                        End While
                        ' The reader is closed before the delete and the inserts, which run on the
                        ' same connection.
                        dataReader.Close()
                        ' The whole table is emptied and refilled. An insert that fails is only
                        ' reported, so that group's totals are not put back.
                        sql = "Delete * from ToolReadyList"
                        dataCommand = New OleDbCommand(sql, dataConnection)
                        dataCommand.ExecuteNonQuery()
                        For Each sqlIns As String In insList
                            dataCommand = New OleDbCommand(sqlIns, dataConnection)
                            Try
                                dataCommand.ExecuteNonQuery()
                            Catch ex4 As Exception
                                strPath = ex4.ToString()
                                msgboxComm("!*** Error Compress ToolReadyList: " & strPath & "   " & sqlIns, False)
                            End Try
                        Next

                    Catch ex4 As Exception
                        strPath = ex4.ToString()
                        msgboxComm("!*** Error Compress ToolReadyList: " & strPath & "   " & sql, False)
                    End Try
                End If
            Catch ex7 As Exception
                strPath = ex7.ToString()
                msgboxComm("!*** Error Compress ToolReadyList: " & strPath, False)

            End Try
            Try
                dataConnection.Close()
            Catch

            End Try
        Catch ex8 As Exception
            msgboxComm("!*** Error Delete Datum: " & ex8.ToString, False)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the lock file that sits in fprog's directory under the same name with the extension
    ''' .ldb; d:\data\prog.mdb gives d:\data\prog.ldb. An empty argument does nothing, and any
    ''' failure, such as the file being held by another process, is ignored.
    ''' </summary>
    Public Sub delLDB(fprog As String)
        Dim ldbFile As String = ""
        If fprog = "" Then Exit Sub
        Try
            ldbFile = Path.GetDirectoryName(fprog) & "\" & Path.GetFileNameWithoutExtension(fprog) & ".ldb"
            If File.Exists(ldbFile) Then
                File.Delete(ldbFile)
            End If
        Catch ex3 As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only reports and deletes nothing. If a lock file exists, a connection is opened and closed
    ''' so the provider can remove it, and a lock file still present afterwards is logged.
    ''' </summary>
    Public Sub checkLDB(fProg As String)
        Dim ldbFile As String = ""
        If fProg = "" Then Exit Sub
        Try
            ldbFile = Path.GetDirectoryName(fProg) & "\" & Path.GetFileNameWithoutExtension(fProg) & ".ldb"
            If Not File.Exists(ldbFile) Then
                Exit Sub
            End If
        Catch ex3 As Exception

        End Try
        Try
            Dim dataConnectionLDB As OleDbConnection = New OleDbConnection(getConnString(fProg))
            dataConnectionLDB.Open()
            dataConnectionLDB.Close()
        Catch ex As Exception
        End Try
        Try
            ldbFile = Path.GetDirectoryName(fProg) & "\" & Path.GetFileNameWithoutExtension(fProg) & ".ldb"
            If File.Exists(ldbFile) Then
                msgboxComm("!*** Error mdb keeps open while closing: " & fProg, False)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A lighter compaction than compressMDB: it makes no .cpy backup and no .ok snapshot, and it
    ''' tests the original for a compact error before and after. A compact error found by either
    ''' test jumps straight to the cleanup at compactError. That cleanup also runs on success: it
    ''' deletes the .mdb and .mdb.mdb work files and calls closeStatusForm.
    ''' </summary>
    Friend Sub funcCompressMDB(fProg As String)
        Try
            If Not fProg = "" Then
                If File.Exists(fProg) Then
                    Dim ldbFile As String = Path.GetDirectoryName(fProg) & "\" & Path.GetFileNameWithoutExtension(fProg) & ".ldb"
                    If File.Exists(ldbFile) Then
                        Try
                            Dim dataConnectionLDB As OleDbConnection = New OleDbConnection(getConnString(fProg))
                            dataConnectionLDB.Open()
                            dataConnectionLDB.Close()
                            Thread.Sleep(1000)
                        Catch ex1 As OleDbException
                            Try
                                If ex1.ErrorCode = -2147467259 Then
                                End If
                            Catch
                            End Try
                            msgboxComm("!****  Error: Open MDB: " & fProg & vbNewLine & ex1.ToString, False)
                            Try
                                delLDB(fProg)
                            Catch

                            End Try
                        Catch

                        End Try
                    End If
                    If Not File.Exists(ldbFile) Then

                        Dim jet = Nothing
                        Try
                            msgboxComm("   => Compress database : " & fProg, False)
                            jet = CreateObject("JRO.JetEngine")
                            If Not jet Is Nothing Then
                                Try
                                    If File.Exists(fProg & ".mdb.mdb") Then File.Delete(fProg & ".mdb.mdb")
                                    If File.Exists(fProg & ".mdb") Then File.Delete(fProg & ".mdb")
                                    ' The work copy is made before the compact-error test. If that
                                    ' test finds an error, the cleanup deletes the copy again and
                                    ' fProg is left as it was.
                                    File.Copy(fProg, fProg & ".mdb")
                                Catch ex2 As Exception
                                    msgboxComm("!*** Error prepare Compress    " & ex2.ToString & "    " & fProg, True)
                                End Try
                                Try
                                    If testCompactError(fProg, "before compact") Then
                                        If Marshal.IsComObject(jet) Then Marshal.ReleaseComObject(jet)
                                        jet = Nothing
                                        GoTo compactError
                                    End If
                                Catch ex As Exception
                                End Try
                                ' Unlike compressMDB, there is no .cpy backup to fall back on, so
                                ' only the work copy and the output decide what happens next.
                                If File.Exists(fProg & ".mdb") And Not File.Exists(fProg & ".mdb.mdb") Then
                                    Dim progMDb As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fProg & ".mdb"
                                    Dim progMDbOut As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fProg & ".mdb.mdb;"
                                    Try
                                        showStatus("Compact Database " & fProg, True)
                                    Catch ex As Exception

                                    End Try
                                    ' Compaction reads the work copy, so if no output appears,
                                    ' fProg is still the untouched original and only a message is
                                    ' written.
                                    jet.CompactDatabase(progMDb, progMDbOut)
                                    If File.Exists(fProg & ".mdb.mdb") Then
                                        Try
                                            If File.Exists(fProg & ".mdb") Then File.Delete(fProg & ".mdb")
                                        Catch ex As Exception
                                            msgboxComm("!*** Error delete *.mdb.mdb    " & ex.ToString & "    " & fProg, True)
                                        End Try
                                        Try
                                            ' fProg is deleted before the move because File.Move
                                            ' cannot overwrite. A failed move is only reported,
                                            ' and there is no backup to move back here.
                                            If File.Exists(fProg) Then File.Delete(fProg)
                                            Try
                                                File.Move(fProg & ".mdb.mdb", fProg)
                                            Catch ex As Exception
                                                msgboxComm("!*** Error move prog.mdb    " & ex.ToString & "    " & fProg, True)
                                            End Try
                                        Catch ex As Exception
                                            msgboxComm("!*** Error delete prog.mdb    " & ex.ToString & "    " & fProg, True)
                                        End Try
                                        Try
                                            ' This test runs on the file that has already replaced
                                            ' fProg, so a compact error found here is logged and
                                            ' followed by the cleanup, but nothing is restored.
                                            If testCompactError(fProg, "after compact") Then
                                                If Marshal.IsComObject(jet) Then Marshal.ReleaseComObject(jet)
                                                jet = Nothing
                                                GoTo compactError
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    Else
                                        msgboxComm("!*** Error compressing MDB! (0)", True)
                                    End If
                                End If
                                If Marshal.IsComObject(jet) Then Marshal.ReleaseComObject(jet)
                                jet = Nothing
                            End If

                        Catch ex As Exception
                            msgboxComm("!**** Error Compress MDB (1)   " & ex.ToString & "    " & fProg, True)
                        End Try
                    Else
                        msgboxComm("!*** => Prevent from compression while .ldb exist! " & fProg, False)
                    End If
                Else
                    msgboxComm("!***  => Prevent from compression while .mdb not found! " & fProg, False)
                End If
            End If
        Catch ex As Exception
            msgboxComm("!****  Error: Error Compress MDB (2)" & ex.ToString & "    " & fProg, True)
        End Try
' Reached both by the two GoTo jumps and by normal flow. Each delete is guarded by File.Exists, so
' work files that are already gone are simply skipped.
compactError:
        Try
            If File.Exists(fProg & ".mdb") Then File.Delete(fProg & ".mdb")
        Catch ex As Exception
            msgboxComm("!*** Error delete *.mdb    " & ex.ToString & "    " & fProg, True)
        End Try
        Try
            If File.Exists(fProg & ".mdb.mdb") Then File.Delete(fProg & ".mdb.mdb")
        Catch ex As Exception
            msgboxComm("!*** Error delete *.mdb.mdb    " & ex.ToString & "    " & fProg, True)
        End Try
        Try
            closeStatusForm()
        Catch ex As Exception

        End Try
    End Sub
End Module
