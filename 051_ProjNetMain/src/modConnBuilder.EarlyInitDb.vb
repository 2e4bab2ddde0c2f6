' Holds startup and database helpers for the main program. A first-chance exception filter decides
' which exceptions are written to the Windows event log or shown in a box. Two init routines read
' project settings to register external applications and to create late-bound COM objects. OLE DB
' helpers give a data adapter an update command and read or create saved queries, and a last
' routine builds the application's folder tree. Settings flow from projSettings into module
' globals, colExternMaschName and colObj, and the SettingsSaved handler reruns both init routines
' so a saved change takes effect; most steps catch their own errors so one failure does not stop
' the rest.
Imports System.IO
Imports System.Data.OleDb

Partial Module modConnBuilder

    ''' <summary>
    ''' Its signature matches AppDomain.FirstChanceException, so it sees exceptions before any Catch
    ''' runs. Jumping to cnt logs the exception and jumping to cont skips it.
    ''' </summary>
    Public Sub FirstChanceHandler(ByVal source As Object, ByVal e As System.Runtime.ExceptionServices.FirstChanceExceptionEventArgs)
        ' Static keeps the flag between calls. An exception thrown inside this handler raises a
        ' first-chance event of its own, and the flag makes that nested call return at once
        ' instead of recursing.
        Static fNest As Boolean

        If fNest Then Exit Sub
        ' While flagGetStackDetail is set, nothing is logged.
        If flagGetStackDetail Then Exit Sub


        fNest = True


        Dim tex As String = ""
        Dim tHd As String = ""

        Try

            ' Level 3 or above logs every exception, bypassing both the on/off switch and the
            ' per-source filters below.
            If exceptionLogging >= 3 Then GoTo cnt

            ' If cLog is Nothing the property access throws, the empty Catch swallows it and
            ' filtering goes on, so the switch only applies once cLog exists.
            Try
                If cLog.firstChangeLogOnOff = False Then
                    GoTo cont
                End If
            Catch ex As Exception

            End Try

            ' A Case that takes neither jump falls out of the Select into cnt and is logged.
            ' Example: a TwinCAT.ADS exception is logged at level 2 and skipped at level 1.
            Select Case e.Exception.Source.ToString.ToUpper
                Case "TWINCAT.ADS"
                    If exceptionLogging <= 1 Then GoTo cont
                Case "MICROSOFT.VISUALBASIC"
                    If e.Exception.Message().Contains("DBNull") Then
                        GoTo cont
                    Else
                        GoTo cnt
                    End If
                Case "DAO.PROPERTIES"
                    GoTo cont
                    'this is a known error-message -> ingnore it!
                Case "C1.WIN.C1TRUEDBGRID.4"
                    If e.Exception.Message().Contains("DataField or Caption not found") Then
                        GoTo cont
                    Else
                        GoTo cnt
                    End If

                Case Else
                    ' -1 must be tested before the "<= 0" check, or it would be skipped too. For
                    ' other sources, -1 logs, 0 and below skip, and 1 and 2 fall through and log.
                    If exceptionLogging = -1 Then GoTo cnt
                    If exceptionLogging <= 0 Then GoTo cont
            End Select

cnt:
            tex = "MyFirstChanceException: " & e.Exception.Source.ToString & " " & vbNewLine & e.Exception.Message.ToString

            ' Mode -1 is the interactive mode. Once cLog exists the text goes to cLog.msgBoxComm
            ' without stack detail; before that it goes to the event log plus a message box.
            If exceptionLogging = -1 Then

                If cLog Is Nothing Then

                    tex &= " " & getDetail()
                    ' Cuts the text to 30000 characters plus "..." so that one entry stays under
                    ' the event log's size limit for a single message.
                    If tex.Length > 30000 Then
                        tex = tex.Substring(0, 30000) & "..."
                    End If
                    ' Registers the application title as an event source under the Application log
                    ' on first use. Creating a source needs administrative rights; if it throws,
                    ' the outer Catch drops this entry.
                    If EventLog.SourceExists(My.Application.Info.Title) = False Then
                        EventLog.CreateEventSource(My.Application.Info.Title, "Application")
                    End If

                    EventLog.WriteEntry(My.Application.Info.Title, tex, EventLogEntryType.Error, 0, 0)

                    ' SystemModal keeps the box above other windows. Cancel ends the process with
                    ' exit code 11, so this path never reaches cont.
                    Dim result As MsgBoxResult = MsgBox(tex, MsgBoxStyle.SystemModal + MsgBoxStyle.OkCancel)

                    If result = MsgBoxResult.Cancel Then   'close the application
                        System.Environment.Exit(11)
                    End If

                Else
                    cLog.msgBoxComm(tex, True)
                End If
            Else
                ' Every other logging level writes silently to the event log, with the same detail
                ' and truncation but no box.
                tex &= " " & getDetail()
                If tex.Length > 30000 Then
                    tex = tex.Substring(0, 30000) & "..."
                End If
                If EventLog.SourceExists(My.Application.Info.Title) = False Then
                    EventLog.CreateEventSource(My.Application.Info.Title, "Application")
                End If

                EventLog.WriteEntry(My.Application.Info.Title, tex, EventLogEntryType.Error, 0, 0)

            End If
        Catch ex As Exception

        End Try
' Every path except the exit above reaches here, including swallowed errors, and clears the guard
' so the next exception is handled.
cont:
        fNest = False
    End Sub


    ''' <summary>
    ''' Copies three project settings to PLC symbols through cAds; nothing happens while cAds is
    ''' Nothing. All three writes share one Try, so a failing write skips the ones after it.
    ''' </summary>
    Friend Sub writeProjectSettingsToPLC()

        Try
            If cAds Is Nothing Then Exit Sub
            cAds.WriteToPLC(".ProjectName", projSettings.Item("ProjectName"), True)
            cAds.WriteToPLC(".ProjectNr", projSettings.Item("ProjectNr"), True)
            cAds.WriteToPLC(".ProjectDescription", projSettings.Item("ProjectDescription"), True)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Registers up to five external applications and creates the early-init COM objects named in
    ''' the project settings. Returns i, which stays 1.
    ''' </summary>
    Friend Function initProjectSettingsEarlys() As Long
        Dim i As Long = 1
        Dim tmpStr As String = ""


        Try
            ' A fresh Collection on each call means a rerun after a settings save rebuilds the
            ' machine names rather than adding to old ones.
            colExternMaschName = New Collection
        Catch ex As Exception

        End Try

        Try

            ' Five slots follow, each in its own Try so one failure does not skip the others. A
            ' non-empty path is stored in ExternApplicationNPath, while an empty setting leaves
            ' that variable as it was. Example: slot 2 with path "C:\x.exe" and no help text
            ' registers "ShowError2Maschinenname2~C:\x.exe~Maschinenname2".
            Try
                tmpStr = ""
                tmpStr = projSettings.Item("ExternApplication1Path")
                If tmpStr <> "" Then
                    ExternApplication1Path = tmpStr
                    tmpStr = projSettings.Helptext("ExternApplication1Path")
                    If tmpStr = "" Then tmpStr = "Maschinenname1"
                    ' Collection.Contains checks keys, so two slots with the same machine name
                    ' give one entry, though both still register a user function.
                    If colExternMaschName.Contains(tmpStr) = False Then
                        colExternMaschName.Add(tmpStr, tmpStr)
                    End If
                    cBuild.addUserFkt("Extern", "ShowError1" & tmpStr & "~" & ExternApplication1Path & "~" & tmpStr)
                End If
            Catch ex As Exception
            End Try

            Try
                tmpStr = ""
                tmpStr = projSettings.Item("ExternApplication2Path")
                If tmpStr <> "" Then
                    ExternApplication2Path = tmpStr
                    tmpStr = projSettings.Helptext("ExternApplication2Path")
                    If tmpStr = "" Then tmpStr = "Maschinenname2"
                    If colExternMaschName.Contains(tmpStr) = False Then
                        colExternMaschName.Add(tmpStr, tmpStr)
                    End If
                    cBuild.addUserFkt("Extern", "ShowError2" & tmpStr & "~" & ExternApplication2Path & "~" & tmpStr)

                End If
            Catch ex As Exception
            End Try

            Try
                tmpStr = ""
                tmpStr = projSettings.Item("ExternApplication3Path")
                If tmpStr <> "" Then
                    ExternApplication3Path = tmpStr
                    tmpStr = projSettings.Helptext("ExternApplication3Path")
                    If tmpStr = "" Then tmpStr = "Maschinenname3"
                    If colExternMaschName.Contains(tmpStr) = False Then
                        colExternMaschName.Add(tmpStr, tmpStr)
                    End If
                    cBuild.addUserFkt("Extern", "ShowError3" & tmpStr & "~" & ExternApplication3Path & "~" & tmpStr)

                End If
            Catch ex As Exception
            End Try

            Try
                tmpStr = ""
                tmpStr = projSettings.Item("ExternApplication4Path")
                If tmpStr <> "" Then
                    ExternApplication4Path = tmpStr
                    tmpStr = projSettings.Helptext("ExternApplication4Path")
                    If tmpStr = "" Then tmpStr = "Maschinenname4"
                    If colExternMaschName.Contains(tmpStr) = False Then
                        colExternMaschName.Add(tmpStr, tmpStr)
                    End If
                    cBuild.addUserFkt("Extern", "ShowError4" & tmpStr & "~" & ExternApplication4Path & "~" & tmpStr)

                End If
            Catch ex As Exception
            End Try

            Try
                tmpStr = ""
                tmpStr = projSettings.Item("ExternApplication5Path")
                If tmpStr <> "" Then
                    ExternApplication5Path = tmpStr
                    tmpStr = projSettings.Helptext("ExternApplication5Path")
                    If tmpStr = "" Then tmpStr = "Maschinenname5"
                    If colExternMaschName.Contains(tmpStr) = False Then
                        colExternMaschName.Add(tmpStr, tmpStr)
                    End If
                    cBuild.addUserFkt("Extern", "ShowError5" & tmpStr & "~" & ExternApplication5Path & "~" & tmpStr)
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
        'create
        Try
            ' With earlyInitOff set, no objects are created at all.
            If earlyInitOff = False Then
                Try
                    tmpStr = ""
                    ' Six settings, three Class and three UserCtrl, hold ProgIDs and are handled
                    ' the same way. The uppercased ProgID is the collection key, so one already in
                    ' colObj, from an earlier slot or an earlier call, is not created again.
                    tmpStr = projSettings.Item("EarlyInit1Class")
                    If tmpStr <> "" Then
                        tmpStr = tmpStr.ToUpper
                        If Not colObj.Contains(tmpStr) Then
                            Dim tmNew As Object

                            ' An empty server name makes CreateObject create the object on the
                            ' local machine. On failure the Catch reports the ProgID and the next
                            ' slot still runs.
                            tmNew = CreateObject(tmpStr, "")
                            If Not tmNew Is Nothing Then
                                colObj.Add(tmNew, tmpStr)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    cLog.msgBoxComm(ex, "Error Create Object :" & tmpStr, True)
                End Try
                Try
                    tmpStr = ""
                    tmpStr = projSettings.Item("EarlyInit2Class")
                    If tmpStr <> "" Then
                        tmpStr = tmpStr.ToUpper
                        If Not colObj.Contains(tmpStr) Then
                            Dim tmNew As Object

                            tmNew = CreateObject(tmpStr, "")
                            If Not tmNew Is Nothing Then
                                colObj.Add(tmNew, tmpStr)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    cLog.msgBoxComm(ex, "Error Create Object :" & tmpStr, True)
                End Try

                Try
                    tmpStr = ""
                    tmpStr = projSettings.Item("EarlyInit3Class")
                    If tmpStr <> "" Then
                        tmpStr = tmpStr.ToUpper
                        If Not colObj.Contains(tmpStr) Then
                            Dim tmNew As Object

                            tmNew = CreateObject(tmpStr, "")
                            If Not tmNew Is Nothing Then
                                colObj.Add(tmNew, tmpStr)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    cLog.msgBoxComm(ex, "Error Create Object :" & tmpStr, True)
                End Try

                Try
                    tmpStr = ""
                    tmpStr = projSettings.Item("EarlyInit1UserCtrl")
                    If tmpStr <> "" Then
                        tmpStr = tmpStr.ToUpper
                        If Not colObj.Contains(tmpStr) Then
                            Dim tmNew As Object

                            tmNew = CreateObject(tmpStr, "")
                            If Not tmNew Is Nothing Then
                                colObj.Add(tmNew, tmpStr)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    cLog.msgBoxComm(ex, "Error Create Object :" & tmpStr, True)
                End Try

                Try
                    tmpStr = ""
                    tmpStr = projSettings.Item("EarlyInit2UserCtrl")
                    If tmpStr <> "" Then
                        tmpStr = tmpStr.ToUpper
                        If Not colObj.Contains(tmpStr) Then
                            Dim tmNew As Object

                            tmNew = CreateObject(tmpStr, "")
                            If Not tmNew Is Nothing Then
                                colObj.Add(tmNew, tmpStr)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    cLog.msgBoxComm(ex, "Error Create Object :" & tmpStr, True)
                End Try

                Try
                    tmpStr = ""
                    tmpStr = projSettings.Item("EarlyInit3UserCtrl")
                    If tmpStr <> "" Then
                        tmpStr = tmpStr.ToUpper
                        If Not colObj.Contains(tmpStr) Then
                            Dim tmNew As Object

                            tmNew = CreateObject(tmpStr, "")
                            If Not tmNew Is Nothing Then
                                colObj.Add(tmNew, tmpStr)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    cLog.msgBoxComm(ex, "Error Create Object :" & tmpStr, True)
                End Try

            End If

        Catch ex As Exception

        End Try


        Return i
    End Function

    ''' <summary>
    ''' Reruns both inits when projSettings raises SettingsSaved, initProjectSettings first. Each
    ''' sits in its own Try so a failure in the first does not block the second.
    ''' </summary>
    Private Sub projSettings_SettingsSaved() Handles projSettings.SettingsSaved
        Try
            initProjectSettings()
        Catch ex As Exception

        End Try
        Try
            initProjectSettingsEarlys()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Gives c.DbAdap an UpdateCommand, first through OleDbCommandBuilder and otherwise from SQL
    ''' built by getUpdateCommand. Returns iRet, which stays 0.
    ''' </summary>
    Friend Function addUpdateCommand(c As clsConn) As Integer

        Dim iRet As Integer = 0


        Try
            ' GetUpdateCommand throws when the select has no key column information, hence the
            ' message asking for a primary key. UpdateCommand then stays Nothing and the fallback
            ' below runs.
            Dim cb As New OleDbCommandBuilder(c.DbAdap)
            c.DbAdap.UpdateCommand = cb.GetUpdateCommand()
            ' This only warns; processing goes on.
            If c.DBtable.Contains(" ") Then
                cLog.msgBoxComm("No Space allowed in TableName: " & c.DBtable & "  see MDB:" & c.FileNameWithoutExt)
            End If

        Catch ex As Exception
            cLog.msgBoxComm(ex, "Please set Primary Key " & c.FileNameWithoutExt & "  Table:" & c.DBtable, True)
        End Try

        If c.DbAdap.UpdateCommand Is Nothing Then
            Try
                ' The command must be created and attached first, because getUpdateCommand adds
                ' its parameters straight to c.DbAdap.UpdateCommand.Parameters.
                c.DbAdap.UpdateCommand = c.DbConn.CreateCommand()

                c.DbAdap.UpdateCommand.CommandText = (getUpdateCommand(c))
            Catch ex As Exception
                cLog.msgBoxComm(ex, c.DbAdap.UpdateCommand.CommandText, True)
            End Try
        End If
        Return iRet

    End Function

    ''' <summary>
    ''' Builds an update that writes every column and finds the row by the original values of all
    ''' columns, so no primary key is needed. A row changed elsewhere no longer matches, so the
    ''' update touches no rows. It reads the schema from c.DbDataSet.Tables(c.DBtable), so that
    ''' table must already be filled.
    ''' </summary>
    Friend Function getUpdateCommand(c As clsConn) As String
        Dim sRet As String = ""
        Dim cmd As String = ""
        cmd = "Update " & c.DBtable & " Set "
        Dim wFirst As Boolean = True
        For Each column As DataColumn In c.DbDataSet.Tables(c.DBtable).Columns
            If wFirst Then

                cmd = cmd & column.ColumnName & "=?"


            Else
                cmd = cmd & ", " & column.ColumnName & "=?"

            End If
            wFirst = False
        Next
        cmd = cmd & " Where "
        wFirst = True
        For Each column As DataColumn In c.DbDataSet.Tables(c.DBtable).Columns
            If wFirst Then
                ' The "? = 1 AND col IS NULL" branch exists because "col = NULL" is never true in
                ' SQL. A null original value sets the indicator to 1 and matches through that
                ' branch instead.
                cmd = cmd & "((? = 1 AND " & column.ColumnName & " IS NULL) OR (" & column.ColumnName & " = ?)) "
            Else
                cmd = cmd & " And ((? = 1 AND " & column.ColumnName & " IS NULL) OR (" & column.ColumnName & " = ?)) "
            End If
            wFirst = False
        Next
        ' The SQL uses positional ? markers, so parameters bind by order, not by name. The first
        ' pass supplies current values for the SET list and the second pass supplies, per column,
        ' a null indicator and the Original value for the WHERE list, which is why both passes
        ' repeat the same names. Example: for table T with columns A and B the command is
        ' "Update T Set A=?, B=? Where ((? = 1 AND A IS NULL) OR (A = ?)) And ((? = 1 AND B IS NULL) OR (B = ?)) "
        ' and takes six parameters, A, B, IsNull_A, A(Original), IsNull_B, B(Original).
        For Each column As DataColumn In c.DbDataSet.Tables(c.DBtable).Columns

            ' These parameters feed the SET list. Without a SourceVersion they take the row's
            ' current values.
            Dim param As New OleDbParameter
            param.ParameterName = "@" & column.ColumnName
            param.SourceColumn = column.ColumnName
            param.SourceColumnNullMapping = False
            param.OleDbType = GetOleDbType(column.DataType)

            c.DbAdap.UpdateCommand.Parameters.Add(param)
        Next
        ' Add the Original column parameter.
        For Each column As DataColumn In c.DbDataSet.Tables(c.DBtable).Columns

            ' SourceColumnNullMapping True makes ADO.NET send 1 when the original value is DBNull
            ' and 0 otherwise, which feeds the "? = 1" test.
            Dim nullParam As New OleDbParameter
            nullParam.ParameterName = "@IsNull_" & column.ColumnName
            nullParam.SourceColumn = column.ColumnName
            nullParam.SourceColumnNullMapping = True
            nullParam.OleDbType = OleDbType.Integer
            nullParam.SourceVersion = DataRowVersion.Original
            c.DbAdap.UpdateCommand.Parameters.Add(nullParam)

            Dim param As New OleDbParameter
            param.ParameterName = "@" & column.ColumnName
            param.SourceColumn = column.ColumnName
            param.SourceColumnNullMapping = False
            param.OleDbType = GetOleDbType(column.DataType)
            param.SourceVersion = DataRowVersion.Original

            c.DbAdap.UpdateCommand.Parameters.Add(param)
        Next
        sRet = cmd
        Return sRet
    End Function


    Friend Function GetTables(conn As OleDbConnection) As DataTable
        ' The restriction array is catalog, schema, table name and table type. "TABLE" keeps user
        ' tables and leaves out system tables and views. The connection must already be open.
        Dim dt As DataTable = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables,
            New Object() {Nothing, Nothing, Nothing, "TABLE"})

        Return dt
    End Function

    Friend Function GetQuerys(conn As OleDbConnection) As DataTable
        ' Three null restrictions leave the list unfiltered. In an Access database, saved select
        ' queries are reported as views, with their SQL in VIEW_DEFINITION.
        Dim dt As DataTable = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Views, New Object(2) {})

        Return dt
    End Function


    ''' <summary>
    ''' Finds a saved query by name, ignoring case, and returns its SQL, or "" when none matches. If
    ''' none matches and a default select is given, the query is created, but the return value stays
    ''' "" in that case.
    ''' </summary>
    Friend Function getQueryText(conn As OleDbConnection, queryName As String, Optional defaultSelectString As String = "") As String
        getQueryText = ""
        Try
            Dim tCommand As String = ""
            Dim tm As DataTable
            Dim r As DataRow
            Dim tName As String = ""

            tName = queryName.ToLower

            tm = GetQuerys(conn)
            If Not tm Is Nothing Then
                If tm.Rows.Count > 0 Then
                    For Each r In tm.Rows
                        Try
                            tCommand = r("TABLE_NAME").ToString
                            If tCommand.ToLower = tName Then
                                getQueryText = r("VIEW_DEFINITION").ToString
                                Exit For
                            End If
                            ' Clearing after each non-matching row leaves tCommand empty exactly
                            ' when no row matched, which the create step below tests.
                            tCommand = ""
                        Catch ex As Exception
                            cBuild.msgBoxComm(ex, "Error read query " & queryName & "!")
                        End Try
                    Next
                End If
            End If
            If Not defaultSelectString = "" Then
                If tCommand = "" Then
                    ' In Access SQL, CREATE PROCEDURE stores the select as a saved query, and the
                    ' brackets allow names with spaces. Example: "qA" with "SELECT * FROM T" gives
                    ' "CREATE PROCEDURE [qA] AS SELECT * FROM T".
                    Dim tSql As String = "CREATE PROCEDURE [" & queryName & "] AS " & defaultSelectString
                    Dim oCmd As OleDbCommand = New OleDbCommand(tSql, conn)

                    Try
                        oCmd.ExecuteNonQuery()
                    Catch ex As Exception
                        cBuild.msgBoxComm(ex, "Error create query " & queryName & "!")
                    End Try
                End If
            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex, "Error get query " & queryName & "!")
        End Try

    End Function

    ''' <summary>
    ''' Maps a column's .NET type to the OleDb parameter type. An unlisted type, for example Int64,
    ''' brings a message and returns OleDbType.Error.
    ''' </summary>
    Private Function GetOleDbType(sysType As Type) As OleDbType
        Dim result As OleDbType = OleDbType.Error
        If sysType Is GetType(String) Then
            result = OleDbType.VarChar
        ElseIf sysType Is GetType(Integer) Then
            result = OleDbType.Integer
        ElseIf sysType Is GetType(Boolean) Then
            result = OleDbType.Boolean
        ElseIf sysType Is GetType(DateTime) Then
            result = OleDbType.Date
        ElseIf sysType Is GetType(Char) Then
            result = OleDbType.Char
        ElseIf sysType Is GetType(Decimal) Then
            result = OleDbType.Decimal
        ElseIf sysType Is GetType(Double) Then
            result = OleDbType.Double
        ElseIf sysType Is GetType(Single) Then
            result = OleDbType.Single
        ElseIf sysType Is GetType(Byte()) Then
            result = OleDbType.Binary
        ElseIf sysType Is GetType(Guid) Then
            result = OleDbType.Guid
        ElseIf sysType Is GetType(Int16) Then
            result = OleDbType.SmallInt
        Else
            cLog.msgBoxComm("SytemType " & sysType.FullName & " not converted !")
        End If

        Return result
    End Function

#Region "DirectoryServices"
    ''' <summary>
    ''' Builds the folder tree under appPath only for enumRegion.None; other regions do nothing.
    ''' Paths are joined with "\", so appPath should have no trailing separator. The first failure
    ''' goes to msgboxEx and stops the remaining steps, and the return stays 0.
    ''' </summary>
    Friend Function createDirs(appPath As String, reg As clsConnBuilder.enumRegion) As Integer
        createDirs = 0
        Dim tPath As String = ""
        Try

            ' The Exists checks leave existing folders alone, and parents come before their
            ' children in the order below.
            If reg = clsConnBuilder.enumRegion.None Then

                tPath = appPath & "\Shell"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If

                tPath = appPath & "\Help"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If

                tPath = appPath & "\System"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If

                tPath = appPath & "\LangRes"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If
                tPath = appPath & "\LangRes\Form"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If
                tPath = appPath & "\LangRes\Grid"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If
                tPath = appPath & "\LangRes\Grid\Layout"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If

                tPath = appPath & "\XML"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If
                tPath = appPath & "\XML\TPY-Propertys"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If

                tPath = appPath & "\Watch"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If

                tPath = appPath & "\Maschdat"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If

                tPath = appPath & "\MaschKonst"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If


                tPath = appPath & "\SPS-Fehler"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If

                tPath = appPath & "\SPS-Hand"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If

                tPath = appPath & "\SPS-Texte"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If

                tPath = appPath & "\Bilder"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If

                tPath = appPath & "\Bilder\Dynamic"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If

                tPath = appPath & "\DLL"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If

                tPath = appPath & "\DLL\Bilder"
                If Not Directory.Exists(tPath) Then
                    Directory.CreateDirectory(tPath)
                End If
                ' Only for button styles above 3, and only once fRefresh exists, are the PNG files
                ' from DLL\Bilder loaded as menu images.
                If fktButtonStyle > 3 Then
                    tPath = appPath & "\DLL\Bilder"
                    If Not Directory.Exists(tPath) Then
                        Directory.CreateDirectory(tPath)
                    End If
                    If Not fRefresh Is Nothing Then
                        If fktButtonStyle > 3 Then
                            Dim strfiles() As String = System.IO.Directory.GetFiles(tPath, "*.png")

                            If strfiles.Length > 0 Then
                                For Each tPath In strfiles
                                    Try


                                        ' The key always ends in lowercase ".png", so the file
                                        ' "Start.PNG" is stored under "Start.png".
                                        Dim tmKey As String = Path.GetFileNameWithoutExtension(tPath) & ".png"


                                        ' An existing key is removed and added again, so the image
                                        ' read from disk replaces the one held under that key.
                                        ' Each file has its own Try, so an unreadable image is
                                        ' skipped without stopping the loop.
                                        If Not fRefresh.imgMnu3.Images.ContainsKey(tmKey) Then
                                            fRefresh.imgMnu3.Images.Add(tmKey, Image.FromFile(tPath))
                                        Else
                                            fRefresh.imgMnu3.Images.RemoveByKey(tmKey)
                                            fRefresh.imgMnu3.Images.Add(tmKey, Image.FromFile(tPath))
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            msgboxEx(ex)
        End Try

    End Function
#End Region

End Module
