' Scans a region folder and then its subfolders, turning each permitted Access database table and
' each XML data file into a clsConn entry that is registered in colData and reported to cConnData.
' For an .MDB file, one DataSet and one OleDbConnection are shared by all of its tables, and each
' table gets its schema, primary key, rows and key range. An .XML file is parsed by AddNode into a
' DataSet and a collection of tree nodes, and each node becomes a connection without a database
' link. Error-message files of the SPSFehler region are held back and passed to cConnData only
' after the current folder's subfolders have been processed. The class also has helpers that write
' HMI info, write machine data and then wait while cAds runs, and read the project title.
Imports FIPTYPE = PCOMM.PLCTyp

Imports System.IO
Imports System.Data.OleDb

Imports C1.Win.C1FlexGrid
Imports System.Xml
Imports System.Runtime.InteropServices

Imports ADODB

Imports projTpyParser.clsTypeParse

Imports DAO


Partial Public Class clsConnBuilder


    ''' <summary>
    ''' Handles the files of one folder, then calls itself for each subfolder, so loading is
    ''' depth-first. Each recursive call keeps its own FehlerFiles, FehlerDs and FehlerMsgIdWrite,
    ''' so a held-back error file is registered when the call that found it finishes. Errors in a
    ''' table, node or file are reported through cLog and the scan goes on.
    ''' </summary>
    Private Function addConnDir(ByVal Region As enumRegion, ByVal path As String) As Long
        Dim errRet As Long
        Dim allDir() As String
        Dim akDir As String = ""
        Dim allFiles() As String
        Dim akFiles As String = ""
        Dim ds As DataSet = Nothing
        Dim conn As OleDbConnection
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        ' One-element key array that is reused for every table. Assigning it to PrimaryKey gives
        ' the table a one-column key.
        Dim pKey(0) As DataColumn
        Dim catDat As DataColumn
        Dim c As clsConn
        Dim cmdStr As String = ""
        Dim tableName As String
        Dim FehlerFiles As String = ""
        Dim FehlerDs As DataSet = Nothing
        Dim FehlerMsgIdWrite As Boolean = False
        Dim notifyStr As String
        Dim flagTab As Boolean

        errRet = 1
        akFiles = ""

        Try
            ' GetFiles lists only this folder's files. Subfolders are handled after the file loop.
            allFiles = Directory.GetFiles(path)
            For Each akFiles In allFiles
                ' Mono joins the folder and file name with "/"; the names below are cut at "\".
                akFiles = path & "\" & System.IO.Path.GetFileName(akFiles)
                flagTab = True
                If UCase(System.IO.Path.GetExtension(akFiles)) = ".MDB" Then
                    ' MDB files are skipped unless flagMDBSupportOnOff is above 1. They are always
                    ' skipped in the Watch region, and in SPSHand when flagSPSHandOnOff is 0.
                    If flagMDBSupportOnOff <= 1 Then Continue For
                    If Region = enumRegion.Watch Then Continue For
                    If Region = enumRegion.SPSHand Then
                        If flagSPSHandOnOff = 0 Then Continue For
                    End If
                    ' All tables of this file fill the same DataSet and use the same connection.
                    ' Each clsConn built below holds a reference to both.
                    ds = New DataSet("dataentry")
                    ds.Tables.Clear()
                    conn = New OleDbConnection
                    conn.ConnectionString = getConnString(akFiles)
                    notifyStr = ""
                    cmdStr = ""
                    Try
                        conn.Open()
                        ' The schema rows from GetTables provide TABLE_NAME and also DESCRIPTION,
                        ' which is read further down for each table.
                        dt = GetTables(conn)
                        If Not dt Is Nothing Then
                            If dt.Rows.Count > 0 Then
                                For Each tablerow As DataRow In dt.Rows
                                    Try
                                        c = New clsConn
                                        If notify IsNot Nothing Then
                                            cmdStr = tablerow.Item("TABLE_NAME").ToString
                                            cmdStr = "Load: " & cmdStr & vbNewLine & "File: "
                                            notify.Visible = True
                                            ' Keeps the tray text at 63 characters or fewer by
                                            ' keeping only the end of the path. For example, a
                                            ' 20-character prefix ("Load: Orders", a newline,
                                            ' "File: ") leaves iii = 40, so the text becomes the
                                            ' prefix, "...", and the last 40 characters of an
                                            ' 80-character path, 63 in all. If the prefix alone is
                                            ' 60 or longer, the prefix is cut to 63 characters.
                                            If cmdStr.Length + akFiles.Length > 63 Then
                                                Dim iii As Integer
                                                iii = 60 - cmdStr.Length
                                                If iii > 0 AndAlso iii < akFiles.Length Then
                                                    notify.Text = cmdStr & "..." & akFiles.Substring(akFiles.Length - iii, iii)
                                                Else
                                                    notify.Text = cmdStr.Substring(0, Math.Min(cmdStr.Length, 63))
                                                End If
                                            Else
                                                notify.Text = cmdStr & akFiles
                                            End If
                                            ' The balloon tip always shows the full, uncut text.
                                            notify.ShowBalloonTip(1000, "ConnBuilder", cmdStr & akFiles, System.Windows.Forms.ToolTipIcon.Info)
                                        End If
                                        splash.info = "Load: " & tablerow.Item("TABLE_NAME").ToString & vbNewLine & "File: " & akFiles
                                        tableName = tablerow.Item("TABLE_NAME").ToString

                                        ' setTablename receives the file, the old name and the
                                        ' name without spaces. The rest of this run uses the name
                                        ' without spaces, and the message asks for a restart.
                                        If tableName.Contains(" ") Then
                                            setTablename(akFiles, tableName, tableName.Replace(" ", ""))
                                            tableName = tableName.Replace(" ", "")
                                            cLog.msgBoxComm("Space in table " & tableName & " removed! Pleace Restart the Application! " & vbNewLine &
                                                            " MDB: " & akFiles)
                                        End If


                                        ' Brackets let the query accept table names that contain
                                        ' reserved words or special characters.
                                        cmdStr = "Select * from [" & tableName & "]"
                                        da = New OleDbDataAdapter(cmdStr, conn)
                                        ' AcceptChangesDuringFill leaves loaded rows Unchanged, so
                                        ' only later edits count as changes.
                                        ' AcceptChangesDuringUpdate marks rows as accepted after a
                                        ' successful update, so they are not sent again.
                                        da.AcceptChangesDuringUpdate = True
                                        da.AcceptChangesDuringFill = True

                                        ' SchemaType.Source takes the columns and any primary key
                                        ' defined in the database. That is why the PrimaryKey
                                        ' check below can find an existing key.
                                        da.FillSchema(ds, System.Data.SchemaType.Source, tableName)
                                        Try
                                            ' Adds an auto-increment "index" column when the table
                                            ' has none. MappingType.Attribute makes the column be
                                            ' written as an XML attribute when the DataSet is
                                            ' serialized. Failures here are ignored.
                                            If ds.Tables(tableName).Columns.Contains("index") = False Then
                                                catDat = New DataColumn("index")
                                                catDat.AllowDBNull = True
                                                catDat.AutoIncrement = True
                                                catDat.ColumnMapping = System.Data.MappingType.Attribute
                                                ds.Tables(tableName).Columns.Add(catDat)
                                            End If
                                        Catch ex As Exception
                                        End Try


                                        ' When the database defines no key, "ID" is used first and
                                        ' "Ident" second. If neither exists, a message is shown
                                        ' and the table stays without a primary key, so the
                                        ' key-range step below does nothing.
                                        If ds.Tables(tableName).PrimaryKey.Count = 0 Then
                                            If ds.Tables(tableName).Columns.Contains("ID") Then
                                                catDat = ds.Tables(tableName).Columns("ID")
                                                pKey(0) = catDat
                                                ds.Tables(tableName).PrimaryKey = pKey
                                                c.PrimaryKey = catDat.ColumnName
                                            Else
                                                If ds.Tables(tableName).Columns.Contains("Ident") Then
                                                    catDat = ds.Tables(tableName).Columns("Ident")
                                                    pKey(0) = catDat
                                                    ds.Tables(tableName).PrimaryKey = pKey
                                                    c.PrimaryKey = catDat.ColumnName
                                                Else
                                                    cLog.msgBoxComm("No Primary Key found! Table:" & tableName & "!" & vbNewLine & akFiles)
                                                    catDat = ds.Tables(tableName).Columns(0)
                                                    pKey(0) = catDat
                                                End If

                                            End If

                                        Else
                                            Try
                                                ' An existing database key is taken as it is. Only
                                                ' its first column is recorded on the connection.
                                                c.PrimaryKey = ds.Tables(tableName).PrimaryKey(0).ColumnName
                                            Catch ex As Exception
                                            End Try
                                        End If


                                        Try
                                            ' A failed Fill is reported, but the connection is
                                            ' still built with whatever rows were loaded.
                                            da.Fill(ds, tableName)
                                        Catch ex As Exception
                                            cLog.msgBoxComm(ex, "MDB: " & akFiles & vbNewLine &
                                                             " Table: " & tableName & vbNewLine, True)
                                        End Try

                                        ' Compute gives the smallest and largest key value. On an
                                        ' empty table the result is DBNull and CInt throws, so
                                        ' maxKeyVal and minKeyVal keep the values clsConn already
                                        ' had.
                                        Try
                                            If ds.Tables(tableName).PrimaryKey.Count > 0 Then
                                                Dim pkeyname As String
                                                Dim max As Object
                                                Dim min As Object
                                                pkeyname = ds.Tables(tableName).PrimaryKey(0).ToString
                                                max = ds.Tables(tableName).Compute("Max(" & pkeyname & ")", "")
                                                min = ds.Tables(tableName).Compute("Min(" & pkeyname & ")", "")
                                                c.maxKeyVal = CInt(max)
                                                c.minKeyVal = CInt(min)
                                            End If
                                        Catch ex As Exception
                                        End Try

                                        ' With ContinueUpdateOnError, a later Update goes past
                                        ' failing rows and marks them with a RowError instead of
                                        ' stopping.
                                        da.ContinueUpdateOnError = True

                                        c.DbDataSet = ds
                                        c.DbConn = conn
                                        c.DbAdap = da
                                        ' The key combines the upper-case full path and the table
                                        ' name, for example "C:\APP\MASCHDAT\LINE1.MDB#ORDERS".
                                        ' The same table in two files therefore gives two
                                        ' different keys.
                                        c.id = akFiles.ToUpper & "#" & tableName.ToUpper
                                        c.DBtable = tableName
                                        c.FileName = akFiles
                                        c.region = Region
                                        c.regionStr = regionStr(Region)
                                        c.DBNameWithoutExt = System.IO.Path.GetFileNameWithoutExtension(akFiles)
                                        ' The region folder below appPath is removed without
                                        ' regard to case, and then the extension is removed. For
                                        ' example, "C:\App\Maschdat\Sub\Line1.mdb" becomes
                                        ' "Sub\Line1", which is stored in SubDir. Bereich then
                                        ' becomes "Sub\Line1\Orders".
                                        c.Bereich = Replace(akFiles, appPath() & "\" & c.regionStr & "\", "", 1, -1, CompareMethod.Text)
                                        c.Bereich = Replace(c.Bereich, ".MDB", "", 1, -1, CompareMethod.Text)
                                        c.SubDir = c.Bereich
                                        c.Bereich = c.Bereich & "\" & c.DBtable
                                        c.uBereich = c.Bereich.ToUpper
                                        c.viewType = clsConn.enumViewType.MDB
                                        c.gridResName = tableName
                                        c.rowCount = ds.Tables(tableName).Rows.Count

                                        cmdStr = ""

                                        cmdStr = tablerow.Item("DESCRIPTION").ToString

                                        ' Reports the table, its key columns, its rows and its key
                                        ' range to cConnData.
                                        cConnData.addConnRow(Region, akFiles, tableName, cmdStr, ds.Tables(tableName).PrimaryKey, ds.Tables(tableName).Rows,
                                                             c.minKeyVal, c.maxKeyVal, False, Nothing, 0)

                                        ' Gives the path relative to appPath. For
                                        ' "\Maschdat\Line1.mdb", addUserFkt receives
                                        ' "\Maschdat\Line1.mdb#Orders". After the 4-character
                                        ' extension is cut, the backslashes are replaced and the
                                        ' leading "#" is dropped, FileNameWithoutExt is
                                        ' "Maschdat#Line1".
                                        cmdStr = Replace(akFiles, appPath(), "", 1, -1, CompareMethod.Text)

                                        If cmdStr <> "" Then
                                            addUserFkt(c.regionStr, cmdStr & "#" & c.DBtable)
                                            cmdStr = cmdStr.Substring(0, cmdStr.Length - 4)
                                            cmdStr = cmdStr.Replace("\", "#")
                                            If cmdStr.Substring(0, 1) = "#" Then
                                                cmdStr = cmdStr.Substring(1)
                                            End If
                                            c.FileNameWithoutExt = cmdStr
                                        Else
                                            ' For an empty relative path, the full path is used
                                            ' instead. Backslashes become "#" and the drive colon
                                            ' becomes "-".
                                            cmdStr = akFiles.Substring(0, akFiles.Length - 4)
                                            cmdStr = cmdStr.Replace("\", "#")
                                            cmdStr = cmdStr.Replace(":", "-")
                                            c.FileNameWithoutExt = cmdStr
                                        End If

                                        ' Both calls come after every field of c has been set, so
                                        ' they see the finished connection.
                                        initPLCConn(c, "")
                                        addUpdateCommand(c)

                                        ' A duplicate key is reported and the new connection is
                                        ' dropped. addHand runs only for SPSHand connections that
                                        ' were actually added.
                                        If Not colData.Contains(c.id) Then
                                            colData.Add(c, c.id, Nothing, Nothing)
                                            If Region = enumRegion.SPSHand Then
                                                addHand(c)
                                            End If
                                        Else
                                            cLog.msgBoxComm("addConnDir:  Table: " & tableName & " exist's!    File: " & akFiles & "   Key: " & c.id)
                                        End If

                                    Catch ex As Exception
                                        cLog.msgBoxComm(ex, "Exception: " & cmdStr & " File:" & akFiles, True)
                                    End Try
                                Next
                            End If
                        End If
                        ' The shared connection is closed once all tables are loaded. A data
                        ' adapter opens a closed connection for its own Fill or Update and closes
                        ' it again afterwards.
                        conn.Close()
                    Catch ex As Exception
                        If notify IsNot Nothing Then
                            notify.Visible = False
                        End If
                        cLog.msgBoxComm(ex, "Exception: " & cmdStr & " File:" & akFiles, True)
                        conn.Close()
                    End Try

                End If

                ' XML files count only in the six listed regions. Files of any other region are
                ' ignored.
                If UCase(System.IO.Path.GetExtension(akFiles)) = ".XML" Then
                    If Region = enumRegion.Maschdat Or Region = enumRegion.Maschkonst Or Region = enumRegion.SPSHand _
                        Or Region = enumRegion.SPSFehler Or Region = enumRegion.SPSTexte Or Region = enumRegion.Watch Then

                        If Region = enumRegion.Watch Then
                            Dim path1 As String
                            path1 = System.IO.Path.GetDirectoryName(akFiles).ToUpper
                            ' Watch files in a folder whose name ends in "ARRAYS" are skipped.
                            If path1.Substring(path1.Length - 6) = "ARRAYS" Then
                                Continue For
                            End If
                        End If

                        ' The splash view is paused while an XML file loads. It is resumed after
                        ' the node loop, or right away if loading fails.
                        splash.PauseView = True
                        ds = New DataSet("dataentry")
                        ds.Tables.Clear()
                        Dim dom As New XmlDocument
                        Dim icol As New Collection   'Item's vom Typ clsTreeNode

                        ' Downloading is on by default. It is switched off only by a Download
                        ' attribute on a root element named "dataentry". A value that CBool cannot
                        ' read leaves it on.
                        Dim flagDownload As Boolean = True
                        Try
                            dom.Load(akFiles)

                        Catch ex As Exception
                            msgBoxComm(ex, "Error load File:" & akFiles)
                            splash.PauseView = False
                            Continue For
                        End Try

                        ds = New DataSet
                        ds.Tables.Clear()
                        Dim strMain As String = akFiles
                        Dim flagAktEinheit As Boolean
                        strMain = Replace(strMain, appPath() & "\" & Region.ToString, "", 1, -1, CompareMethod.Text)
                        If strMain.StartsWith("\") Then
                            strMain = strMain.Substring(1, strMain.Length - 1)
                        End If
                        strMain = strMain.Substring(0, strMain.Length - 4)
                        flagAktEinheit = True
                        ' This field is reset before AddNode and copied after it. The value saved
                        ' for an error file therefore comes from that file's own AddNode run.
                        flagInsMsgIdWrite = False
                        ' AddNode fills ds with the file's tables and fills icol with one tree
                        ' node for each table that should become a connection.
                        AddNode(akFiles, dom.DocumentElement, Region, ds, icol, -1, flagAktEinheit, True)

                        Dim flagToCreate As Boolean = False

                        Try
                            If dom.DocumentElement.Name = "dataentry" Then
                                Dim node As XmlNode
                                node = CType(dom.DocumentElement, XmlNode)
                                node = CType(node.SelectSingleNode("@Download"), XmlNode)
                                If node IsNot Nothing Then
                                    flagDownload = CBool(node.Value)
                                End If

                            End If
                        Catch ex As Exception
                        End Try
                        If flagDownload = True Then

                            ' The first SPSFehler file found while colData has no "~MSG~" entry is
                            ' only remembered here. It is registered at the end of this call. Once
                            ' the node loop adds "~MSG~", later files no longer replace these
                            ' values.
                            If Region = enumRegion.SPSFehler Then
                                If colData.Contains("~MSG~") = False Then
                                    FehlerFiles = akFiles
                                    FehlerDs = ds
                                    FehlerMsgIdWrite = flagInsMsgIdWrite
                                End If
                            Else
                                If Region = enumRegion.SPSTexte Then
                                    If colData.Contains("~LOC~") = False Then
                                        ' SPSTexte registers its "~LOC~" table once, as long as
                                        ' colData has no "~LOC~" entry yet.
                                        cConnData.addConnRow(Region, akFiles, "~LOC~", "", Nothing, ds.Tables("~LOC~").Rows, 0, 0, True, Nothing, 0)
                                    End If
                                Else
                                    If Region = enumRegion.Watch Then
                                    Else
                                        ' Watch files add no row. All other regions add one row
                                        ' for the file, with an empty table name.
                                        cConnData.addConnRow(Region, akFiles, "", "", Nothing, Nothing, 0, 0, False, Nothing, 0)
                                    End If
                                End If
                            End If
                        End If



                        For Each newconnNode As clsTreeNode In icol
                            Try
                                If Not newconnNode Is Nothing Then
                                    ' Nodes whose table is missing from their DataSet create no
                                    ' connection.
                                    If newconnNode.ds.Tables.Contains(newconnNode.tab) Then
                                        If Not notify Is Nothing Then
                                            cmdStr = System.IO.Path.GetFileName(akFiles)
                                            cmdStr = "Load: " & cmdStr & vbNewLine & "File: "
                                            notify.Visible = True
                                            If cmdStr.Length + akFiles.Length > 63 Then
                                                Dim iii As Integer
                                                iii = 60 - cmdStr.Length
                                                If iii > 0 AndAlso iii < akFiles.Length Then
                                                    notify.Text = cmdStr & "..." & akFiles.Substring(akFiles.Length - iii, iii)
                                                Else
                                                    notify.Text = cmdStr.Substring(0, Math.Min(cmdStr.Length, 63))
                                                End If
                                            Else
                                                notify.Text = cmdStr & akFiles
                                            End If
                                            notify.ShowBalloonTip(1000, "ConnBuilder", cmdStr & akFiles, System.Windows.Forms.ToolTipIcon.Info)
                                        End If
                                        splash.info = "Load: " & newconnNode.tab & vbNewLine & "File: " & akFiles

                                        tableName = newconnNode.tab
                                        Dim desc As String = newconnNode.desc
                                        If desc = "" Then
                                            desc = newconnNode.tab
                                        End If

                                        cmdStr = "Select * from [" & tableName & "]"
                                        catDat = New DataColumn("index")
                                        catDat.AllowDBNull = True
                                        catDat.AutoIncrement = True
                                        catDat.ColumnMapping = System.Data.MappingType.Attribute

                                        c = New clsConn
                                        c.DbDataSet = ds
                                        ' An XML connection has no database connection or adapter.
                                        ' Its data lives only in the shared DataSet of the file.
                                        c.DbConn = Nothing
                                        c.DbAdap = Nothing
                                        c.id = akFiles.ToUpper & "#" & tableName.ToUpper
                                        c.DBtable = tableName
                                        c.FileName = akFiles
                                        c.region = Region
                                        c.regionStr = regionStr(Region)
                                        c.DBNameWithoutExt = System.IO.Path.GetFileNameWithoutExtension(akFiles)
                                        c.Bereich = Replace(akFiles, appPath() & "\" & c.regionStr & "\", "", 1, -1, CompareMethod.Text)
                                        c.Bereich = Replace(c.Bereich, ".XML", "", 1, -1, CompareMethod.Text)
                                        c.SubDir = c.Bereich
                                        c.visibleRights = newconnNode.visibleRights
                                        c.visibleVar = newconnNode.visibleVar
                                        c.lockedRights = newconnNode.lockedRights
                                        c.updateType = newconnNode.updateType
                                        c.rowCount = ds.Tables(tableName).Rows.Count

                                        If Region = enumRegion.SPSFehler Then
                                            c.msgTask = True
                                        End If


                                        ' Bereich is replaced by the node description, or by the
                                        ' table name when the description is empty. SubDir keeps
                                        ' the value built from the path.
                                        c.Bereich = desc
                                        c.uBereich = c.Bereich.ToUpper
                                        c.viewType = clsConn.enumViewType.dom
                                        ' The grid resource name uses "#" in place of "\". When
                                        ' flagEinheitsprofilMaschdat is set, a non-empty name from
                                        ' the node replaces it.
                                        c.gridResName = tableName.Replace("\", "#")

                                        If flagEinheitsprofilMaschdat Then
                                            If newconnNode.gridResName <> "" Then
                                                c.gridResName = newconnNode.gridResName
                                            End If
                                        End If


                                        cmdStr = ""
                                        cmdStr = Replace(akFiles, appPath(), "", 1, -1, CompareMethod.Text)

                                        If cmdStr <> "" Then
                                            ' Unlike MDB tables, only Maschdat and Maschkonst
                                            ' connections are passed to addUserFkt.
                                            If Region = enumRegion.Maschdat Or Region = enumRegion.Maschkonst Then
                                                addUserFkt(c.regionStr, cmdStr & "#" & c.DBtable)
                                            End If

                                            cmdStr = cmdStr.Substring(0, cmdStr.Length - 4)
                                            cmdStr = cmdStr.Replace("\", "#")

                                            If cmdStr.Substring(0, 1) = "#" Then
                                                cmdStr = cmdStr.Substring(1)
                                            End If
                                            c.FileNameWithoutExt = cmdStr
                                        Else
                                            cmdStr = akFiles.Substring(0, akFiles.Length - 4)
                                            cmdStr = cmdStr.Replace("\", "#")
                                            cmdStr = cmdStr.Replace(":", "-")
                                            c.FileNameWithoutExt = cmdStr
                                        End If


                                        ' The watch symbol is the bare file name. For example,
                                        ' "C:\App\Watch\Axis1.xml" gives "Axis1".
                                        cmdStr = System.IO.Path.GetFileNameWithoutExtension(akFiles)
                                        c.watchSymbol = cmdStr
                                        c.Caption = newconnNode.Caption
                                        c.picture = newconnNode.picture
                                        c.icon = newconnNode.icon

                                        c.windowId = newconnNode.WindowID
                                        c.input = newconnNode.input
                                        c.flagDownload = flagDownload

                                        ' Window IDs must be unique. A duplicate is reported, and
                                        ' the entry already registered stays in colWindowID.
                                        If c.windowId <> "" Then
                                            If colWindowID.Contains(c.windowId) Then
                                                cLog.msgBoxComm("Add Connection with WindowID " & c.windowId & " is allready existing!")
                                            Else
                                                colWindowID.Add(c, c.windowId, Nothing, Nothing)
                                            End If
                                        End If
                                        Try
                                            ' The limit is checked before the add, so colData
                                            ' holds at most maxTreeEntrys entries. With a limit of
                                            ' 500, the 501st entry stops the loop. Exit For leaves
                                            ' only the node loop of this file; later files and
                                            ' folders are still loaded.
                                            If colData.Count >= maxTreeEntrys Then
                                                cLog.msgBoxComm("Max count of maschdat entrys reached !")
                                                Exit For
                                            End If
                                        Catch ex As Exception
                                        End Try
                                        ' SPSFehler and SPSTexte each keep a single entry under a
                                        ' fixed key, so only the first node found across all files
                                        ' is stored. Watch nodes are never added to colData. Other
                                        ' regions use c.id with no Contains check, so a failing
                                        ' Add ends up in the handler below.
                                        If Region = enumRegion.SPSFehler Then
                                            If colData.Contains("~MSG~") = False Then
                                                colData.Add(c, "~MSG~", Nothing, Nothing)
                                                If Not cErrorList Is Nothing Then
                                                    cErrorList.errorLangID = aktLanguage
                                                End If
                                            End If
                                        Else
                                            If Region = enumRegion.SPSTexte Then
                                                If colData.Contains("~LOC~") = False Then
                                                    colData.Add(c, "~LOC~", Nothing, Nothing)
                                                End If
                                            Else
                                                If Region = enumRegion.Watch Then
                                                Else
                                                    colData.Add(c, c.id, Nothing, Nothing)
                                                End If
                                            End If
                                        End If

                                    Else
                                        flagToCreate = True
                                    End If
                                End If


                            Catch ex As Exception
                                cLog.msgBoxComm(ex, "Exception: " & cmdStr & " File:" & akFiles, True)
                            End Try
                        Next
                        ' The node list is cleared after each file.
                        icol.Clear()

                        splash.PauseView = False
                    End If
                End If
            Next akFiles
        Catch ex As Exception
            ' An error here ends the file loop for this folder only. Subfolders are still scanned
            ' below.
            cLog.msgBoxComm(ex, "Error add connection " & Region.ToString & "  File:" & akFiles, True)
        End Try


        Dim akPath As String = ""
        Try
            ' Each subfolder path is rebuilt with "\" so that it matches the separator used for
            ' file paths.
            allDir = Directory.GetDirectories(path)
            If allDir.Count <> 0 Then
                For Each akDir In allDir
                    akPath = path & "\" & System.IO.Path.GetFileName(akDir)
                    addConnDir(Region, akPath)
                Next
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error add connection " & Region.ToString & "  Dir:" & akPath, True)
        End Try

        ' Every failure above is caught, so this line is always reached and the function returns
        ' 0.
        errRet = 0

        Try
            ' Registers the held-back error file only after this folder's subfolders are done. The
            ' last argument of addConnRow is 1 when AddNode set flagInsMsgIdWrite for that file,
            ' and 0 otherwise.
            If FehlerFiles <> "" Then
                If FehlerDs.Tables.Contains("~MSG~") Then
                    If FehlerMsgIdWrite Then
                        cConnData.addConnRow(Region, FehlerFiles, "~MSG~", "", Nothing, FehlerDs.Tables("~MSG~").Rows, 0, 0, True, Nothing, 1)
                    Else
                        cConnData.addConnRow(Region, FehlerFiles, "~MSG~", "", Nothing, FehlerDs.Tables("~MSG~").Rows, 0, 0, True, Nothing, 0)
                    End If

                    ' msgRows shares the "~MSG~" rows of the error file's DataSet.
                    msgRows = FehlerDs.Tables("~MSG~").Rows

                End If
            End If
        Catch ex As Exception

        End Try
        Return errRet
    End Function
    ''' <summary>
    ''' Passes the call to cUser and ignores any exception.
    ''' </summary>
    Public Sub writeHMIInfo()
        Try
            cUser.writeHMIInfo()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Writes the HMI info, then hands cConnData.dataSet to cWriteMaschdat. While cAds exists and
    ''' is running, and synchon is True, it then waits for the writer to stop being busy. The loop
    ''' ends when the writer is idle, cAds stops, synchon is False, or DateDiff counts more than 10
    ''' seconds. Errors are ignored, and the function always returns 0.
    ''' </summary>
    Public Overridable Function writeMaschdat(Optional ByVal synchon As Boolean = True) As Long
        Dim Ret As Long
        Dim starttime As DateTime
        Ret = 0

        Try
            writeHMIInfo()
        Catch ex As Exception

        End Try


        Try
            cWriteMaschdat.writeMaschdat(cConnData.dataSet)
        Catch ex As Exception
        End Try


        Try
            If Not cAds Is Nothing Then
                starttime = Now
                Do
                    If DateDiff(DateInterval.Second, starttime, Now) > 10 Then
                        Exit Do
                    End If
                    If cAds.isRunning Then
                        If synchon Then
                            If Not cWriteMaschdat.isBusy() Then
                                Exit Do
                            End If
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Loop
            End If
        Catch ex As Exception
        End Try


        Return Ret

    End Function


    ''' <summary>
    ''' Returns the "ProjectName" setting, or an empty string if reading it throws.
    ''' </summary>
    Public Function projectTitle() As String
        Dim ret As String

        ret = ""

        Try
            ret = projSettings.Item("ProjectName")
        Catch ex As Exception
        End Try

        Return ret
    End Function

End Class
