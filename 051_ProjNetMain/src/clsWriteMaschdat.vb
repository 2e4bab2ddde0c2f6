' Keeps a queue of DataRow entries in colMasch and empties it on a BackgroundWorker, turning each
' row into XML that is either passed to cXMLDataSvr.WriteXmlToSymbol or written element by element
' through cAds. The writeMaschdat overloads pick rows by their Region value and pass them to add,
' and a 200 ms Forms timer restarts the worker whenever rows are waiting. Once the queue is empty,
' the timer completes a handshake over the reqVar/respVar symbols and reacts to flagWriteMaschdat,
' which updateCallback or the timer's own poll sets when reqVar reads false. Every sixth tick the
' timer also polls reqVarRead and, when it and reqVar are both true, has cAds write symbol data
' into MData.xml and CData.xml before it acknowledges through respVarRead. State shared between
' the timer, the worker and the callers is the colMasch queue, whose add and remove run under
' SyncLock, together with the flags and isMaschInit; add starts the worker only after the first
' tick has set isMaschInit.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports ADODB
Imports TwinCAT.Ads
Imports projTpyParser
Imports ProjStyleIcons

''' <summary>
''' One instance owns one ADS client and one XML data server. Both are released by close, after
''' which every write path returns early because the references are Nothing.
''' </summary>
Friend Class clsWriteMaschdat
    ''' <summary>
    ''' Runs writeQueuedMaschdat off the calling thread. Because cancellation is enabled, close can
    ''' stop the drain loop between two rows.
    ''' </summary>
    Private WithEvents work As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Because this is a Forms timer, Tick runs on the thread that created this object and never
    ''' overlaps itself. It drives both the worker restarts and the PLC polling.
    ''' </summary>
    Private WithEvents tmr As New System.Windows.Forms.Timer
    ''' <summary>
    ''' First-in, first-out queue of DataRows. A VB Collection is 1-based, so Item(1) is always the
    ''' oldest row. add and doMasch change it under SyncLock on the collection itself, while Count
    ''' is read without the lock.
    ''' </summary>
    Private colMasch As Collection
    Private WithEvents cAds As clsADS
    ''' <summary>
    ''' These symbol names are passed unchanged to cAds for reading and writing handshake flags.
    ''' reqVarDataChanged is written only through the cellDataChanged property.
    ''' </summary>
    Const reqVarDataChanged As String = ".GlobalDataChanged"
    ''' <summary>
    ''' Subscribed in New with user id 1, so updateCallback sees its changes. Tick also reads it
    ''' every sixth tick and writes it True after a full-table write has drained.
    ''' </summary>
    Const reqVar As String = ".GlobalDataRequest"
    ''' <summary>
    ''' Set True by writeQueuedMaschdat after a worker run has attempted at least one row.
    ''' </summary>
    Const respVar As String = ".GlobalDataResponse"
    ''' <summary>
    ''' When this reads true together with reqVar, Tick reads the symbol data back into files. The
    ''' request is then cleared here and acknowledged on respVarRead.
    ''' </summary>
    Const reqVarRead As String = ".GlobalDataReadRequest"
    Const respVarRead As String = ".GlobalDataReadResponse"
    ''' <summary>
    ''' Set only by writeMaschdat(DataTable) after queueing. Tick consumes it once colMasch is
    ''' empty, which makes the reqVar write follow the last queued row.
    ''' </summary>
    Dim flagWriteReq As Boolean
    ''' <summary>
    ''' Set when reqVar is seen false, either by updateCallback or by the Tick poll with an empty
    ''' queue. Tick reacts by queueing cConnData.dataSet again.
    ''' </summary>
    Dim flagWriteMaschdat As Boolean
    ''' <summary>
    ''' Holds the lazily built ConnTable used by the string overload of writeMaschdat.
    ''' </summary>
    Dim dsTmp As New DataSet
    ''' <summary>
    ''' When this is Nothing, doMasch, write, writeDS, writeXML and writeXMLStr all return without
    ''' sending anything.
    ''' </summary>
    Dim cXMLDataSvr As clsXMLDataSvr

    ''' <summary>
    ''' Each assignment is written straight to reqVarDataChanged with the third argument False. Any
    ''' exception is swallowed, so the caller never learns whether the write reached the PLC.
    ''' </summary>
    Public WriteOnly Property cellDataChanged As Boolean
        Set(ByVal value As Boolean)
            Try
                Try
                    cAds.WriteToPLC(reqVarDataChanged, value, False)
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The timer starts here at 200 ms, before the ADS client exists, so the first tick may already
    ''' run while setup continues. ADS setup errors are silent. A failure creating the XML server is
    ''' reported through cLog and leaves cXMLDataSvr as Nothing.
    ''' </summary>
    Sub New()
        Try
            colMasch = New Collection
            tmr.Interval = 200
            tmr.Enabled = True
            work.WorkerSupportsCancellation = True
            work.WorkerReportsProgress = True
            cAds = New clsADS("", 0, "WriteMaschdat", False)
            ' User id 1 given here is the value that updateCallback matches in Case 1.
            cAds.addConnect(reqVar, reqVar, 1, reqVar, AddressOf updateCallback)
        Catch ex As Exception
        End Try
        Try
            If cXMLDataSvr Is Nothing Then
                cXMLDataSvr = New clsXMLDataSvr
            End If
        Catch ex As Exception
            ' If construction fails here, the field stays Nothing, so queued rows are never
            ' written and writeQueuedMaschdat leaves them waiting.
            cLog.msgBoxComm(ex, "Error create Maschdat TCXMLDataSvr:", True)
        End Try

    End Sub

    ''' <summary>
    ''' Called by cAds with the subscription's user id and the new value. Only id 1, which is
    ''' reqVar, is handled. A false value sets flagWriteMaschdat, and the next tick with an empty
    ''' queue then queues the full table again. The result is always 0.
    ''' </summary>
    Function updateCallback(ByVal userId As Integer, _
                          ByVal data As Object) As Integer
        Dim result = 0

        Try

            Select Case userId

                Case 1
                    Dim boolData As Boolean = False
                    ' Convert.ToBoolean throws on values it cannot convert, for example the string
                    ' "abc". The Catch ignores that, so such a change is dropped.
                    boolData = Convert.ToBoolean(data)
                    If Not boolData Then
                        flagWriteMaschdat = True
                    End If

            End Select


        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' The order matters. The timer stops first so Tick can no longer restart the worker or touch
    ''' cAds, then ADS is closed, the worker is cancelled, and the XML server is released last. Each
    ''' step has its own Try, so one failure does not skip the rest.
    ''' </summary>
    Sub close()
        Try
            tmr.Enabled = False
        Catch ex As Exception
        End Try
        Try

            If cAds IsNot Nothing Then
                cAds.close()
                cAds = Nothing
            End If

        Catch ex As Exception
        End Try
        Try
            ' CancelAsync only sets CancellationPending. The worker notices it after the row it is
            ' currently processing.
            work.CancelAsync()
            work.Dispose()
        Catch ex As Exception
        End Try
        Try
            ' While the worker is still running, the queue is left untouched because doMasch may
            ' still be reading Item(1).
            If Not work.IsBusy Then
                colMasch.Clear()
            End If
        Catch ex As Exception
        End Try
        Try
            If cXMLDataSvr IsNot Nothing Then
                cXMLDataSvr.close()
                cXMLDataSvr = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The row is queued under the lock, and nothing is queued when office is set. Until the first
    ''' timer tick sets isMaschInit, the worker is not started here, so rows added during startup
    ''' wait for Tick to start it.
    ''' </summary>
    Public Sub add(r As DataRow)
        If office Then
            Exit Sub
        End If
        Try
            SyncLock colMasch
                colMasch.Add(r)
            End SyncLock
            If isMaschInit Then
                ' RunWorkerAsync throws InvalidOperationException on a worker that is already
                ' running. A running worker picks up this row anyway, because its loop rereads
                ' Count.
                If Not work.IsBusy Then
                    work.RunWorkerAsync()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' RunWorkerAsync is called without an argument, so e.Argument is Nothing. The result stored in
    ''' e.Result is always 0.
    ''' </summary>
    Private Sub work_DoWork(ByVal sender As System.Object, _
        ByVal e As System.ComponentModel.DoWorkEventArgs) _
        Handles work.DoWork
        Try
            Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

            e.Result = writeQueuedMaschdat(e.Argument, _
                worker, e)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub work_ProgressChanged(ByVal sender As Object, _
                           ByVal e As  _
                           System.ComponentModel.ProgressChangedEventArgs) _
                           Handles work.ProgressChanged
    End Sub

    ''' <summary>
    ''' Only an exception that escaped DoWork is shown to the user. Cancelled and normal completions
    ''' take no action.
    ''' </summary>
    Private Sub work_RunWorkerCompleted(ByVal sender As Object, _
        ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles work.RunWorkerCompleted
        Try

            If (e.Error IsNot Nothing) Then
                MessageBox.Show(e.Error.Message)
            ElseIf e.Cancelled Then
            Else
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Processes colMasch head-first through doMasch and checks for cancellation after each row.
    ''' When cAds, cXMLDataSvr or the ADS connection is unavailable, the loop stops and the rows
    ''' stay queued for a later tick. The return value, first, stays 0.
    ''' </summary>
    Function writeQueuedMaschdat(ByVal Arg As Object, ByVal worker As BackgroundWorker, ByVal e As DoWorkEventArgs) As Long
        Dim first As Long
        ' This is set before doMasch runs, so a row whose write failed inside doMasch still counts
        ' toward the respVar acknowledgement.
        Dim isWriteDone = False
        first = 0

        writeQueuedMaschdat = 0

        Try
            If (worker.CancellationPending) Then
                e.Cancel = True
            Else
                ' Count is reread on each pass, so rows that add appends during the run are
                ' handled in the same run.
                Do While (colMasch.Count > 0)
                    ' doMasch leaves the row queued while ADS or the XML server is unavailable, so
                    ' the run ends here and a later timer tick starts the worker again.
                    If cAds Is Nothing OrElse cXMLDataSvr Is Nothing OrElse Not cAds.isRunning Then
                        Exit Do
                    End If
                    isWriteDone = True
                    Try
                        doMasch()
                    Catch ex As Exception
                    End Try
                    If (worker.CancellationPending) Then
                        e.Cancel = True
                        ' Leaving here skips the respVar write below, so a cancelled run is never
                        ' acknowledged.
                        Exit Function
                    End If
                Loop
                Try
                    If isWriteDone Then
                        ' For example, with three queued rows the loop calls doMasch three times
                        ' and respVar is written True once, after the third row.
                        cAds.WriteToPLC(respVar, True, False)
                    End If
                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception
        End Try
        writeQueuedMaschdat = first
    End Function

    ''' <summary>
    ''' Handles only the oldest row, Item(1), and removes it at the end, or in the outer Catch if
    ''' anything escapes. The early exits leave the row queued. Each row is dispatched either to a
    ''' whole-file write, a string write, or a per-variable database export chosen from its Region
    ''' and PLCVar columns.
    ''' </summary>
    Sub doMasch()
        Try
            Dim dr As DataRow
            If cAds Is Nothing Then
                Exit Sub
            End If
            If cXMLDataSvr Is Nothing Then
                Exit Sub
            End If

            If Not cAds.isRunning Then
                Exit Sub
            End If

            If colMasch.Count > 0 Then
                SyncLock colMasch
                    ' The row is read under the lock but stays in the queue until processing ends.
                    ' Only this method removes entries, so Item(1) still refers to this row when
                    ' it is removed at the end.
                    dr = colMasch.Item(1)
                End SyncLock
                Try
                    Dim xmlDoc As XmlDocument
                    Dim docPath = ""
                    ' The XMLDocument column carries a document attached by writeMaschdat(DataRow,
                    ' XmlDocument). It is saved to the row's Path first, then cleared so the row
                    ' will not save it again. A DBNull value fails the cast, and the Catch clears
                    ' the column as well.
                    xmlDoc = dr.Item("XMLDocument")
                    If xmlDoc IsNot Nothing Then
                        docPath = dr.Item("Path").ToString
                        If Not docPath = "" Then
                            xmlDoc.Save(docPath)
                        End If
                    End If
                    xmlDoc = Nothing
                    dr.Item("XMLDocument") = Nothing
                Catch ex As Exception
                    dr.Item("XMLDocument") = Nothing
                End Try

                ' Rows with Region Maschdat, Maschkonst or SPS-Texte are always written, and
                ' SPS-Fehler rows only when WriteWithMaschdat is above 0. TMP rows take their own
                ' path. Any other region writes nothing but is still removed from the queue.
                Dim regionName = ""
                regionName = dr.Item("Region").ToString
                Dim isMaschdat = False
                If regionName = "Maschdat" Then
                    isMaschdat = True
                End If
                If regionName = "Maschkonst" Then
                    isMaschdat = True
                End If
                If regionName = "SPS-Fehler" Then
                    Try
                        ' CShort throws on DBNull or on non-numeric text. The empty Catch then
                        ' leaves isMaschdat False, so the row is skipped.
                        Dim wm As Short = CShort(dr.Item("WriteWithMaschdat"))
                        If wm > 0 Then
                            isMaschdat = True
                        End If
                    Catch ex As Exception
                    End Try

                End If
                If regionName = "SPS-Texte" Then
                    isMaschdat = True
                End If
                If regionName = "TMP" Then
                    Try
                        ' For TMP rows, built by the string overload, the File column holds the
                        ' XML text itself rather than a file name. ShowError is stored there as 1
                        ' or 0.
                        writeXMLStr(CStr(dr.Item("File").ToString), CBool(dr.Item("ShowError")))
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error Write TMP-Data!", True)
                    End Try
                Else
                    If isMaschdat Then
                        ' The path is built from appPath, the region and the file name. For
                        ' example, appPath C:\App, Region Maschdat and File a.xml give
                        ' C:\App\Maschdat\a.xml.
                        Dim sFile As String = appPath + "\" + regionName + "\" + dr.Item("File").ToString
                        Dim sTable As String = dr.Item("Table").ToString
                        ' An existing .xml file is sent as a whole, except for SPS-Texte, which
                        ' goes to writeLocLangStrings and does not use sFile. A missing file or
                        ' any other extension falls through to the PLCVar-driven export below.
                        If File.Exists(sFile) AndAlso Path.GetExtension(sFile).ToUpper = ".XML" Then
                            Try
                                If regionName = "SPS-Texte" Then
                                    writeLocLangStrings(dr)
                                Else
                                    writeXML(sFile)
                                End If
                            Catch ex As Exception

                            End Try

                        Else

                            ' The PLCVar column holds an XML fragment. For example, <PLCVar
                            ' Name="A.b~A.c" Field="F1~@F2" XMLFile="x.xml"/> yields the names A.b
                            ' and A.c, the fields F1 and @F2, and x.xml as xmlfile.
                            Dim plcCon As String = CStr(dr.Item("PLCVar").ToString)
                            Dim plcVar As String = ""
                            Dim plcField As String = ""
                            Dim fieldName As String = ""
                            Dim plcVarsE As String() = Split("", " ")
                            Dim plcVars As String() = Split("", " ")
                            Dim xmlfile = ""
                            Dim plcNode As XmlNode
                            If Not plcCon = "" Then
                                Try
                                    Dim plcDoc As XmlDocument
                                    plcDoc = New XmlDocument
                                    ' The fragment is wrapped in a PLCConn root so that LoadXml
                                    ' gets a single document element. Only the first PLCVar child
                                    ' is used.
                                    plcCon = "<PLCConn>" + plcCon + "</PLCConn>"
                                    plcDoc.LoadXml(plcCon)
                                    plcNode = plcDoc.SelectSingleNode("PLCConn")
                                    plcNode = plcNode.SelectSingleNode("PLCVar")
                                    plcVar = ""
                                    plcField = ""
                                    If plcNode IsNot Nothing Then
                                        ' A missing Name or Field attribute makes .Value throw on
                                        ' Nothing. The outer Catch then leaves both arrays in
                                        ' their initial state, so no variable is written.
                                        plcVarsE = Split(plcNode.Attributes("Name").Value, "~")
                                        plcVars = Split(plcNode.Attributes("Field").Value, "~")
                                        Try
                                            xmlfile = plcNode.Attributes("XMLFile").Value
                                        Catch ex As Exception
                                            xmlfile = ""
                                        End Try

                                    End If
                                Catch ex As Exception
                                End Try

                            End If
                            ' fcnt pairs each name with the field at the same position. If there
                            ' are more names than fields, the extra names get an empty field name
                            ' and are exported as whole tables.
                            Dim fcnt = 0
                            Try
                                For Each plcVar In plcVarsE
                                    Dim dsPlc As New DataSet("dataentry")
                                    fieldName = ""
                                    Dim flagA = False
                                    If Not plcVars.GetUpperBound(0) < fcnt Then
                                        fieldName = plcVars(fcnt)
                                        ' A leading @ marks a field whose text is translated
                                        ' through res.resStr with the cellText key. The @ is
                                        ' stripped before the field name is used as a column name.
                                        If fieldName.StartsWith("@") Then
                                            flagA = True
                                            fieldName = fieldName.Substring(1)
                                        End If

                                    End If
                                    fcnt = fcnt + 1
                                    plcField = ""
                                    If Not plcVar = "" Then
                                        Dim plcArr As String()
                                        ' The last dotted segment names the table in dsPlc, so A.b
                                        ' gives plcField b.
                                        plcArr = plcVar.Split(".")
                                        If Not fieldName = "" Then
                                            dsPlc.Clear()
                                            plcField = plcArr(plcArr.GetUpperBound(0))
                                            Dim valueTable As DataTable
                                            ' The dsPlc DataSet is named dataentry and holds one
                                            ' table with an attribute column index and a
                                            ' simple-content column <field>_Text. Its GetXml
                                            ' therefore looks like <dataentry><b
                                            ' index="0">text</b></dataentry>.
                                            valueTable = dsPlc.Tables.Add(plcField)
                                            Dim value As DataColumn

                                            value = valueTable.Columns.Add("index")
                                            value.AllowDBNull = True
                                            value.AutoIncrement = True
                                            value.ColumnMapping = MappingType.Attribute


                                            value = valueTable.Columns.Add(plcField + "_Text", System.Type.GetType("System.String"))
                                            value.ColumnMapping = MappingType.SimpleContent

                                        End If

                                        sTable = dr.Item("Table").ToString
                                        ' When the source file is missing, this name is skipped
                                        ' and nothing is written for it.
                                        If Not File.Exists(sFile) Then
                                        Else
                                            ' Both a table name and a PLCVar fragment are required
                                            ' before the source is opened.
                                            If Not sTable = "" And Not plcCon = "" Then
                                                sTable = dr.Item("Table").ToString
                                                'version Access & Excel
                                                Dim msConn = New OleDbConnection
                                                msConn.ConnectionString = getConnString(sFile)
                                                Dim dsdata = New DataSet("dataentry")
                                                ' Any ] is removed from the table name so that the [
                                                ' ] quoting around it stays balanced.
                                                Dim iSQL = "Select * from [" & sTable.Replace("]", "") & "]"
                                                Dim da = New OleDbDataAdapter(iSQL, msConn)
                                                Try
                                                    ' FillSchema is used here only to learn the primary
                                                    ' key. If it fails, the query stays unsorted and
                                                    ' sortCol ends up empty.
                                                    da.FillSchema(dsdata, SchemaType.Source, sTable)
                                                Catch ex As Exception
                                                End Try
                                                Dim sortCol As String
                                                Try
                                                    If dsdata.Tables(sTable).PrimaryKey.Count > 0 Then
                                                        sortCol = dsdata.Tables(sTable).PrimaryKey(0).ToString
                                                        ' The rows are ordered by the first key column, so
                                                        ' positional indexes follow key order.
                                                        iSQL = "Select * from [" & sTable.Replace("]", "") & "] order by [" & sortCol.Replace("]", "") & "]"
                                                        da = New OleDbDataAdapter(iSQL, msConn)
                                                    End If
                                                Catch ex As Exception
                                                End Try

                                                da.Fill(dsdata, sTable)
                                                ' Without a key, sortCol becomes empty, and each
                                                ' row's index is its position in the result.
                                                If dsdata.Tables(sTable).PrimaryKey.Count = 0 Then
                                                    sortCol = ""
                                                Else
                                                    sortCol = dsdata.Tables(sTable).PrimaryKey(0).ToString
                                                End If

                                                Dim fieldIdx = 0
                                                ' An index attribute column is also added to the
                                                ' source table, so the whole-table export carries
                                                ' indexes too.
                                                Dim fcol = New DataColumn("index")
                                                fcol.AllowDBNull = True
                                                fcol.AutoIncrement = True
                                                fcol.ColumnMapping = MappingType.Attribute
                                                dsdata.Tables(sTable).Columns.Add(fcol)
                                                ' Each row's index is the numeric value of its first
                                                ' key column, or its position when there is no key
                                                ' or the value does not convert. For example, key
                                                ' values 10 and 11 give indexes 10 and 11, while a
                                                ' key A1 at position 0 gives index 0.
                                                For Each dr2 As DataRow In dsdata.Tables(sTable).Rows
                                                    Dim valueIdx = 0
                                                    If Not sortCol = "" Then
                                                        Try
                                                            valueIdx = Convert.ToInt32(dr2.Item(sortCol))
                                                        Catch ex As Exception
                                                            valueIdx = fieldIdx

                                                        End Try

                                                    Else
                                                        valueIdx = fieldIdx
                                                    End If
                                                    If dsdata.Tables(sTable).Columns.Contains("index") Then
                                                        dr2.Item("index") = valueIdx
                                                    End If
                                                    If Not plcField = "" Then
                                                        Dim drNew = dsPlc.Tables(0).NewRow
                                                        drNew.Item("index") = valueIdx
                                                        ' A field name that is not a column of the source
                                                        ' table throws here. The outer Catch then ends
                                                        ' processing of all remaining names of this row.
                                                        Dim valueText As String = dr2.Item(fieldName).ToString
                                                        If flagA Then
                                                            If Not valueText = "" Then
                                                                modResource.res.resName = "Maschdat"
                                                                valueText = res.resStr(valueText, clsResourceKeys.cellText)
                                                            End If
                                                        End If
                                                        drNew.Item(plcField + "_Text") = valueText
                                                        dsPlc.Tables(0).Rows.Add(drNew)

                                                    Else
                                                        Try
                                                            ' In the whole-table case, the Bezeichnung column,
                                                            ' when present, is translated in place before
                                                            ' export. Translation errors leave the original text
                                                            ' in place.
                                                            If dsdata.Tables(0).Columns.Contains("Bezeichnung") Then
                                                                modResource.res.resName = "Maschdat"
                                                                Dim valueText As String = dr2.Item("Bezeichnung").ToString
                                                                valueText = res.resStr(valueText, clsResourceKeys.cellText)
                                                                dr2.Item("Bezeichnung") = valueText
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    End If
                                                    fieldIdx = fieldIdx + 1
                                                Next

                                                Try
                                                    ' With a field, the single-column dsPlc goes to the
                                                    ' per-element path in writeDS. Without one, the
                                                    ' whole source table goes to the wrapped-XML path.
                                                    If Not plcField = "" Then
                                                        write(plcVar, plcArr, dsPlc, plcField, sTable, xmlfile)
                                                    Else
                                                        write(plcVar, plcArr, dsdata, "", sTable, xmlfile)
                                                    End If
                                                Catch ex As Exception
                                                End Try

                                            End If
                                        End If
                                    End If
                                Next
                            Catch ex As Exception

                            End Try

                        End If
                    End If
                End If
                SyncLock colMasch
                    colMasch.Remove(1)
                End SyncLock
            End If
        Catch ex As Exception
            SyncLock colMasch
                If colMasch.Count > 0 Then
                    colMasch.Remove(1)
                End If
            End SyncLock
        End Try
    End Sub

    ''' <summary>
    ''' Always returns 0. Data with a field goes to writeDS. Whole-table data is wrapped by
    ''' getXmlFromDS and sent with WriteXmlToSymbol unless externKonfig is set, and is also saved
    ''' under appPath\xml when an xmlfile is named.
    ''' </summary>
    Private Function write(ByVal plc As String, ByVal plcVars() As String, ByVal ds As DataSet, ByVal field As String, ByVal table As String, ByVal xmlfile As String) As Long
        Dim r As Long = 0
        Dim plcVar As String
        Dim lastVar As String
        Dim XPath As String = ""
        Dim sXml As String = ""
        Try
            If cXMLDataSvr Is Nothing Then
                Return r
            End If
        Catch ex As Exception
        End Try
        Try
            If Not plc = "" Then
                ' The last segment is used with any index suffix removed. For example, plc
                ' A.arr[3] gives lastVar arr[3] and plcVar arr. The table is renamed to plcVar so
                ' that GetXml emits <arr> elements.
                lastVar = plcVars(plcVars.GetUpperBound(0))

                plcVar = lastVar
                If plcVar.Contains("[") Then
                    Dim parr = plcVar.Split("[")
                    plcVar = parr(0)
                End If
                If field = "" Then
                    ds.Tables(0).TableName = plcVar
                    ' XPath is used only in the error messages below.
                    XPath = "/" + lastVar
                Else
                    ds.Tables(0).TableName = plcVar
                    XPath = "/" + field
                End If
                If Not field = "" Then
                    writeDS(plc, ds, field, table, xmlfile)
                Else
                    cXMLDataSvr.IgnoreOrder = True
                    sXml = getXmlFromDS(plc, plcVars, plcVar, ds.GetXml)

                    ' When externKonfig is set, nothing is sent and no xmlfile copy is written.
                    If Not externKonfig Then
                        cXMLDataSvr.WriteXmlToSymbol(settingADSAmsNetId, plcRuntime, "", sXml, "", True)
                        Try
                            If Not xmlfile = "" Then
                                File.WriteAllText(appPath + "\xml\" + xmlfile, sXml)
                            End If
                        Catch ex As Exception

                        End Try

                    End If

                End If
            Else
                cLog.msgBoxComm("WriteXmlToSymbol: No PLC connect defined !")
            End If
        Catch ex As Exception
            If Not sXml = "" Then
                cLog.msgBoxComm(ex, "Error Write WriteXmlToSymbol: " + plc + vbCrLf + Strings.Left(sXml, 150), True)
            Else

                cLog.msgBoxComm(ex, "Error Write WriteXmlToSymbol: " + plc + "  XPath:" + XPath + vbCrLf + Strings.Left(ds.GetXml, 150), True)
            End If

        End Try
        Return r
    End Function

    ''' <summary>
    ''' Wraps DataSet XML in one element per PLC path segment, excluding the last, which the renamed
    ''' table element supplies. An empty first segment becomes a Global. element. For example,
    ''' plcVars ["", "Cfg", "Tab"] produce
    ''' &lt;dataentry&gt;&lt;Global.&gt;&lt;Cfg&gt;...&lt;/Cfg&gt;&lt;/Global.&gt;&lt;/dataentry&gt;.
    ''' </summary>
    Friend Function getXmlFromDS(ByVal plc As String, ByVal plcVars As String(), ByVal table As String, ByVal sXml As String) As String
        ' With On Error Resume Next, any failing statement is skipped and execution continues. rc
        ' is never assigned, so it stays 0 and the assembly block below always runs.
        On Error Resume Next
        getXmlFromDS = ""
        Dim rc As Long
        Dim sVarStart As String = "<dataentry>"
        Dim sVarEnd As String = "</dataentry>"
        Dim i As Integer

        If plcVars(0) = "" Then
            sVarStart = sVarStart + "<Global.>"
            sVarEnd = "</Global.>" + sVarEnd
            i = 1
        End If
        ' i starts at 1 when the first segment was empty and at 0 otherwise. The loop runs up to
        ' the second-to-last segment.
        For i = i To plcVars.GetUpperBound(0) - 1
            Dim index = plcVars(i).IndexOf("[")
            Dim idx As String = ""
            If index > 0 Then
                ' A segment such as Arr[2] becomes <Arr index="2">, because Val reads the leading
                ' digits of "2]".
                idx = " index=""" + CStr(Val(plcVars(i).Substring(index + 1))) + """"
                ' Arrays are passed by reference, so this also strips the suffix in the caller's
                ' plcArr.
                plcVars(i) = plcVars(i).Substring(0, index)
            End If
            sVarStart = sVarStart + "<" + plcVars(i) + idx + ">"
            sVarEnd = "</" + plcVars(i) + ">" + sVarEnd
        Next
        If rc = 0 Then
            ' The inner dataentry tags are removed so that the DataSet content sits directly
            ' inside the built chain, which supplies its own outer dataentry.
            sXml = sXml.Replace("<dataentry>", "")
            sXml = sXml.Replace("</dataentry>", "")
            sXml = sVarStart + sXml + sVarEnd
            getXmlFromDS = sXml
        End If
    End Function

    ''' <summary>
    ''' Has cAds dump the current contents of symbol plc to appPath\xml\&lt;plc&gt;.xml, loads that
    ''' dump into dw, writes the new values into it, and sends dw back with WriteXmlToSymbol. Simple
    ''' array shapes are instead written element by element to plc[index]. Always returns 0.
    ''' </summary>
    Private Function writeDS(ByVal plc As String, ByVal ds As DataSet, ByVal field As String, ByVal table As String, ByVal xmlfile As String) As Long
        Dim r As Long = 0
        Dim lastVar As String
        Dim XPath As String = ""
        Try
            If Not cXMLDataSvr Is Nothing Then
                If Not plc = "" Then

                    lastVar = plc

                    Try
                        Dim newXmlFn = appPath + "\xml\" + plc + ".xml"
                        ' A dump left over from an earlier call is deleted first, so ReadXml
                        ' cannot load stale data if the new dump is not produced.
                        If File.Exists(newXmlFn) Then
                            File.Delete(newXmlFn)
                        End If
                        Try
                            ' A result above 0 ends the method without writing anything. If the
                            ' call throws, the fallback below writes each row directly. Column 1
                            ' is the _Text value, so rows (0,"x") and (1,"y") for A.b become
                            ' A.b[0]="x" and A.b[1]="y".
                            If cAds.writeSymbolToFile(plc, newXmlFn, "") > 0 Then
                                Return r
                            End If
                        Catch ex As Exception
                            Try
                                For Each dr2 As DataRow In ds.Tables(field).Rows
                                    Dim idx As Integer = CInt(dr2.Item("index"))
                                    Dim wval As String = CStr(dr2.Item(1))
                                    cAds.WriteToPLC(plc + "[" + CStr(idx) + "]", wval, False)
                                Next
                                Return r
                            Catch ex1 As Exception
                                cLog.msgBoxComm(ex, "Error Write WriteSymbolToXmlFile: " + plc, True)
                                ' When the fallback also fails, the rows are saved to <plc>.err
                                ' under appPath\xml so the data can be inspected.
                                ds.WriteXml(appPath + "\xml\" + plc + ".err")
                                Return r
                            End Try
                        End Try
                        Dim dw = New DataSet
                        Try
                            dw.ReadXml(newXmlFn)
                        Catch ex As Exception
                            cLog.msgBoxComm(ex, "Error load File to DataSet: " + newXmlFn + "   PLC:" + plc + "  XPath:" + XPath + vbCrLf + Strings.Left(ds.GetXml, 150), True)
                            Exit Function
                        End Try
                        Dim i As Integer
                        Dim v As String
                        For Each dr2 As DataRow In ds.Tables(0).Rows
                            ' The row's index is used below as a column ordinal in the dumped
                            ' table, not as a row number.
                            i = dr2("index")
                            v = dr2.Item(1)
                            Try
                                Dim t As DataTable = Nothing
                                ' The last table of the dump is taken as the one that holds the
                                ' symbol's values.
                                t = dw.Tables(dw.Tables.Count - 1)
                                Dim flag = False
                                ' Two shapes mark an array whose elements are rows rather than
                                ' columns: attribute plus hidden columns, or attribute plus
                                ' simple-content plus hidden columns. For those shapes, every row
                                ' of ds is written to plc[index] and the method returns during the
                                ' first pass.
                                If t.Columns.Count = 2 Or t.Columns.Count = 3 Then

                                    Select Case t.Columns.Count
                                        Case 2
                                            If t.Columns(0).ColumnMapping = MappingType.Attribute And t.Columns(1).ColumnMapping = MappingType.Hidden Then
                                                flag = True
                                            End If

                                        Case 3
                                            If t.Columns(0).ColumnMapping = MappingType.Attribute And t.Columns(1).ColumnMapping = MappingType.SimpleContent And t.Columns(2).ColumnMapping = MappingType.Hidden Then
                                                flag = True
                                            End If

                                    End Select
                                End If
                                If flag Then
                                    Try
                                        For Each dr3 As DataRow In ds.Tables(field).Rows
                                            i = dr3("index")
                                            v = dr3.Item(1)
                                            cAds.WriteToPLC(plc + "[" + CStr(i) + "]", v, False)
                                        Next
                                        Return r
                                    Catch ex As Exception
                                        cLog.msgBoxComm("Error write field:" + field + " to PLC PLC:" + plc + "  XPath:" + XPath + vbCrLf + Strings.Left(ds.GetXml, 150))
                                        Return r
                                    End Try
                                Else
                                    ' Otherwise, each array element is a column of the last row.
                                    ' For example, with Element columns e0, e1 and e2, index 1
                                    ' with value "y" sets column e1, while index 3 produces the
                                    ' size message.
                                    If i >= t.Columns.Count Then
                                        cLog.msgBoxComm("PLC Var size too small ! Datasize of PLC:" + plc + "  XPath:" + XPath + vbCrLf + Strings.Left(ds.GetXml, 150))
                                    Else
                                        If t.Columns(i).ColumnMapping = MappingType.Element Then
                                            ' Only Element-mapped columns take values. An
                                            ' attribute or hidden column at that ordinal is
                                            ' reported instead.
                                            t.Rows(t.Rows.Count - 1)(i) = v
                                        Else
                                            cLog.msgBoxComm("Error Write WriteXmlToSymbol: Datasize of PLC:" + plc + "  XPath:" + XPath + vbCrLf + Strings.Left(ds.GetXml, 150))
                                        End If

                                    End If

                                End If
                            Catch ex As Exception
                                cLog.msgBoxComm(ex, "Error Write WriteXmlToSymbol: " + plc + "  XPath:" + XPath + vbCrLf + Strings.Left(ds.GetXml, 150), True)

                            End Try

                        Next


                        Try
                            cXMLDataSvr.IgnoreOrder = True
                            If Not externKonfig Then
                                cXMLDataSvr.WriteXmlToSymbol(settingADSAmsNetId, plcRuntime, "", dw.GetXml, "", True)
                                Try
                                    If Not xmlfile = "" Then
                                        File.WriteAllText(appPath + "\xml\" + xmlfile, dw.GetXml)
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                            ' Without an xmlfile name, the updated dw overwrites the <plc>.xml
                            ' dump. With a name, dw is written to that file only when externKonfig
                            ' is off.
                            If xmlfile = "" Then
                                dw.WriteXml(appPath + "\xml\" + plc + ".xml")
                            End If
                        Catch ex As Exception
                            cLog.msgBoxComm(ex, "Error Write WriteXmlToSymbol: " + plc + "  XPath:" + XPath + vbCrLf + Strings.Left(dw.GetXml, 150), True)
                            dw.WriteXml(appPath + "\xml\" + plc + ".err")
                        End Try

                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error Write WriteXmlToSymbol: " + plc + "  XPath:" + XPath + vbCrLf + Strings.Left(ds.GetXml, 150), True)
                        ds.WriteXml(appPath + "\xml\" + plc + ".err")
                    End Try
                Else
                    cLog.msgBoxComm("WriteXmlToSymbol: No PLC connect defined !")
                End If
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error Write WriteXmlToSymbol: " + plc + "  XPath:" + XPath + vbCrLf + Strings.Left(ds.GetXml, 150), True)
            ds.WriteXml(appPath + "\xml\" + plc + ".err")

        End Try
        Return r
    End Function

    Private Function writeXML(ByVal fileName As String) As Long
        Dim r As Long = 0
        Dim xmlDoc As XmlDocument = Nothing
        Try
            If cXMLDataSvr Is Nothing Then
                Return r
            End If
        Catch ex As Exception
        End Try
        Try
            rwlock.EnterReadLock()
            xmlDoc = New XmlDocument()
            xmlDoc.Load(fileName)
            cXMLDataSvr.IgnoreOrder = True
            ' Write XmlData
            If Not externKonfig Then
                cXMLDataSvr.WriteXmlToSymbol(settingADSAmsNetId, plcRuntime, "", xmlDoc.OuterXml, "", True)
            End If
            rwlock.ExitReadLock()
        Catch ex As Exception
            rwlock.ExitReadLock()
            cLog.msgBoxComm(ex, "Error Write WriteXmlFile: " + fileName, True)
            Try
                ' The previous .err copy is removed first. If xmlDoc is still Nothing, Save throws
                ' and the inner Catch absorbs it.
                If File.Exists(fileName + ".err") Then
                    File.Delete(fileName + ".err")
                End If
                xmlDoc.Save(fileName + ".err")
            Catch ex1 As Exception
            End Try
        End Try
        Return r

    End Function

    ''' <summary>
    ''' Sends a raw XML string. An empty string sends nothing. showError is passed on to the server
    ''' and also decides whether a local failure is shown. Always returns 0.
    ''' </summary>
    Private Function writeXMLStr(ByVal Str As String, ByVal showError As Boolean) As Long
        Dim r As Long = 0
        Try
            If cXMLDataSvr Is Nothing Then
                Return r
            End If
        Catch ex As Exception
        End Try
        Try
            If Str.Length > 0 Then
                cXMLDataSvr.IgnoreOrder = True
                ' Write XmlData
                If Not externKonfig Then
                    cXMLDataSvr.WriteXmlToSymbol(settingADSAmsNetId, plcRuntime, "", Str, "", showError)

                End If
            End If
        Catch ex As Exception
            Try
                If showError Then

                    ' The message shows at most the first 100 characters. For example, a
                    ' 250-character string shows 100, and a 40-character string shows all 40.
                    Dim i = Str.Length
                    If (i > 100) Then
                        i = 100
                    End If

                    cLog.msgBoxComm(ex, "Error Write WriteXmlString: " + Str.Substring(0, i), True)
                End If
            Catch ex1 As Exception

            End Try
        End Try
        Return r

    End Function

    ''' <summary>
    ''' Clears XMLDocument on every row so that doMasch will not save a stale document, then queues
    ''' rows by region. flagWriteReq is set only after the whole loop, so an exception on any row,
    ''' such as a missing column, ends queueing without scheduling the reqVar write.
    ''' </summary>
    Public Overridable Function writeMaschdat(ByVal connDataTable As System.Data.DataTable) As Long
        Dim r As Long = 0
        Dim regionName As String

        Try
            For Each dr As System.Data.DataRow In connDataTable.Rows

                dr.Item("XMLDocument") = Nothing
                regionName = dr.Item("Region").ToString
                If regionName = "Maschdat" Then
                    Me.add(dr)
                End If
                If regionName = "Maschkonst" Then
                    Me.add(dr)
                End If
                If regionName = "SPS-Texte" Then
                    Me.add(dr)
                End If
                If regionName = "SPS-Fehler" Then
                    Try
                        Dim wm As Short = CShort(dr.Item("WriteWithMaschdat"))
                        If wm > 0 Then
                            Me.add(dr)
                        End If
                    Catch ex As Exception
                    End Try

                End If

            Next
            flagWriteReq = True
        Catch ex3 As Exception
        End Try
        Return r
    End Function

    ''' <summary>
    ''' When onlyLangStrings is False, this delegates to the full-table overload. Otherwise,
    ''' Maschdat and Maschkonst rows are queued only when PlcVar contains @, that is, when some
    ''' field is translated. SPS-Texte and qualifying SPS-Fehler rows are queued as usual. This path
    ''' does not set flagWriteReq.
    ''' </summary>
    Public Overridable Function writeMaschdat(ByVal connDataTable As System.Data.DataTable, ByVal onlyLangStrings As Boolean) As Long
        Dim r As Long = 0
        Dim regionName As String
        Dim plcVar As String
        Try
            If onlyLangStrings = False Then
                writeMaschdat(connDataTable)
            Else
                For Each dr As System.Data.DataRow In connDataTable.Rows

                    dr.Item("XMLDocument") = Nothing
                    regionName = dr.Item("Region").ToString
                    If regionName = "Maschdat" Then
                        plcVar = dr.Item("PlcVar").ToString
                        ' InStr is 1-based and returns 0 when @ is absent.
                        If InStr(plcVar, "@") > 0 Then
                            Me.add(dr)
                        End If

                    End If
                    If regionName = "Maschkonst" Then
                        plcVar = dr.Item("PlcVar").ToString
                        If InStr(plcVar, "@") > 0 Then
                            Me.add(dr)
                        End If
                    End If
                    If regionName = "SPS-Texte" Then
                        Me.add(dr)
                    End If
                    If regionName = "SPS-Fehler" Then
                        Try
                            Dim wm As Short = CShort(dr.Item("WriteWithMaschdat"))
                            If wm > 0 Then
                                Me.add(dr)
                            End If
                        Catch ex As Exception
                        End Try

                    End If


                Next
            End If
        Catch ex3 As Exception
        End Try
        Return r
    End Function

    ''' <summary>
    ''' Queues one row by the same region rules, after clearing any attached document. It sets no
    ''' flag, so Tick does not write reqVar for it. Always returns 0.
    ''' </summary>
    Public Overridable Function writeMaschdat(ByVal r As DataRow) As Long
        writeMaschdat = 0
        Dim regionName As String

        Try
            regionName = r.Item("Region").ToString
            r.Item("XMLDocument") = Nothing
            If regionName = "Maschdat" Then
                Me.add(r)
            End If
            If regionName = "Maschkonst" Then
                Me.add(r)
            End If
            If regionName = "SPS-Texte" Then
                Me.add(r)
            End If
            If regionName = "SPS-Fehler" Then
                Try
                    Dim wm As Short = CShort(r.Item("WriteWithMaschdat"))
                    If wm > 0 Then
                        Me.add(r)
                    End If
                Catch ex As Exception
                End Try

            End If
        Catch ex3 As Exception
        End Try


    End Function

    ''' <summary>
    ''' Attaches xmlDoc to the row, so that doMasch saves it to the row's Path before writing the
    ''' region data. The region rules are the same as in the single-row overload.
    ''' </summary>
    Public Overridable Function writeMaschdat(ByVal r As DataRow, ByVal xmlDoc As Xml.XmlDocument) As Long
        writeMaschdat = 0
        Dim regionName As String
        Try
            regionName = r.Item("Region").ToString
            r.Item("XMLDocument") = xmlDoc
            If regionName = "Maschdat" Then
                Me.add(r)
            End If
            If regionName = "Maschkonst" Then
                Me.add(r)
            End If
            If regionName = "SPS-Texte" Then
                Me.add(r)
            End If
            If regionName = "SPS-Fehler" Then
                Try
                    Dim wm As Short = CShort(r.Item("WriteWithMaschdat"))
                    If wm > 0 Then
                        Me.add(r)
                    End If
                Catch ex As Exception
                End Try

            End If
        Catch ex3 As Exception
        End Try


    End Function

    ''' <summary>
    ''' Wraps an XML string in a TMP row so it passes through the same queue and worker as the table
    ''' rows. The string is later sent by writeXMLStr from doMasch. The lookup table is built once
    ''' and kept in dsTmp.
    ''' </summary>
    Public Overridable Function writeMaschdat(ByVal regionName As String, ByVal xmlString As String, ByVal showError As Boolean) As Long
        writeMaschdat = 0
        Try

            Dim connDataTable As DataTable
            ' VB array bounds are inclusive, so keyColumns(1) has two elements, Path at 0 and
            ' Table at 1.
            Dim keyColumns(1) As System.Data.DataColumn
            Dim dc As DataColumn
            connDataTable = Nothing
            If Not dsTmp.Tables.Contains("ConnTable") Then
                connDataTable = New DataTable("ConnTable")
                dc = New DataColumn("Region")
                connDataTable.Columns.Add(dc)
                dc = New DataColumn("Path")
                keyColumns(0) = dc
                connDataTable.Columns.Add(dc)
                dc = New DataColumn("File")
                connDataTable.Columns.Add(dc)
                dc = New DataColumn("Table")
                keyColumns(1) = dc
                connDataTable.Columns.Add(dc)
                dc = New DataColumn("PLCVar")
                connDataTable.Columns.Add(dc)

                dc = New DataColumn("PLCXML")
                connDataTable.Columns.Add(dc)

                dc = New DataColumn("PrimaryKey")
                connDataTable.Columns.Add(dc)

                dc = New DataColumn("TableDescription")
                connDataTable.Columns.Add(dc)
                dc = New DataColumn("ShowError")
                connDataTable.Columns.Add(dc)
                dc = New DataColumn("XMLDocument", GetType(Object))
                connDataTable.Columns.Add(dc)
                connDataTable.PrimaryKey = keyColumns
                dsTmp.Tables.Add(connDataTable)
            Else
                connDataTable = dsTmp.Tables("ConnTable")
            End If

            Dim dr As System.Data.DataRow = Nothing
            Try
                ' Find matches the key order Path, Table, so it looks for Path equal to regionName
                ' and an empty Table. When nothing matches, a new row from NewRow is used; it is
                ' queued but never added to ConnTable.
                dr = connDataTable.Rows.Find({regionName, ""})
            Catch ex As Exception
                dr = Nothing
            End Try
            If dr Is Nothing Then
                dr = connDataTable.NewRow

            End If
            ' Region is forced to TMP so doMasch takes the writeXMLStr path, with File holding the
            ' XML text.
            dr.Item("Region") = "TMP"
            dr.Item("Table") = regionName
            dr.Item("Path") = regionName
            dr.Item("File") = xmlString
            dr.Item("XMLDocument") = Nothing
            If showError Then
                dr.Item("ShowError") = 1
            Else
                dr.Item("ShowError") = 0
            End If
            Me.add(dr)
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)

        End Try

    End Function


    ''' <summary>
    ''' Copies sFile into a subfolder of appPath\XML\TPY-Propertys named with the current time as
    ''' yyyyMMdd-HHmmss, and returns the copy's path. An empty return means the folder or the copy
    ''' could not be made.
    ''' </summary>
    Private Function saveXMLFile(ByVal sFile As String) As String
        Const subDir As String = "\XML\TPY-Propertys\"
        Dim sNewFile As String = ""
        Dim sTmp As String
        Dim sTmp2 As String
        Try
            sTmp = Format(Now, "yyyyMMdd-HHmmss")
            sTmp2 = appPath + subDir + sTmp
        Catch ex2 As Exception
            Return sNewFile
        End Try
        Try
            If Not Directory.Exists(sTmp2) Then
                Try
                    Directory.CreateDirectory(sTmp2)
                Catch ex As Exception
                    Return sNewFile
                End Try
            End If
            ' Calls within the same second share one folder. MData.xml and CData.xml keep their
            ' own names, so both fit side by side.
            sTmp2 = sTmp2 + "\" + Path.GetFileName(sFile)
            File.Copy(sFile, sTmp2, True)
            sNewFile = sTmp2
        Catch ex2 As Exception
        End Try
        Return sNewFile
    End Function
    ' Set to True after first Init call
    Private isMaschInit As Boolean = False

    ''' <summary>
    ''' Every tick restarts the worker while rows are queued. With an empty queue, it first handles
    ''' flagWriteMaschdat, which queues the full table and sets flagWriteReq. The Count check below
    ''' then holds the reqVar write back until a later tick finds that queue drained.
    ''' </summary>
    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
        Try
            ' Set to True after first Init call
            isMaschInit = True

            If colMasch.Count > 0 Then
                If Not work.IsBusy Then
                    work.RunWorkerAsync()
                End If
            Else
                If flagWriteMaschdat Then
                    flagWriteMaschdat = False
                    Try
                        ' HMI info is written before the table is queued again.
                        cUser.writeHMIInfo()
                    Catch ex2 As Exception
                    End Try
                    Try
                        writeMaschdat(cConnData.dataSet)
                    Catch ex2 As Exception
                    End Try

                End If
                If flagWriteReq Then
                    If colMasch.Count = 0 Then
                        ' cellDataChanged is cleared before reqVar is set True, so the two flags
                        ' change in that order.
                        cellDataChanged = False
                        cAds.WriteToPLC(reqVar, True, False)
                        flagWriteReq = False
                    End If
                End If

            End If
        Catch ex As Exception
        End Try


        Try
            ' Static keeps bc between ticks. Polling runs on every sixth tick, about every 1.2 s
            ' at 200 ms: ticks 1 to 5 only count, tick 6 polls and resets bc.
            Static bc As Short = 0
            Dim r As String
            Dim rb As Boolean

            bc += 1
            If bc > 5 Then
                r = ""
                If cAds.isRunning Then
                    ' A zero result is taken as a successful read. reqVar read as false with an
                    ' empty queue sets flagWriteMaschdat, which has the same effect as the update
                    ' callback.
                    If cAds.ReadFromPLC(reqVar, r, False) = 0 Then
                        rb = Convert.ToBoolean(r)
                        If Not rb Then
                            If colMasch.Count = 0 Then
                                flagWriteMaschdat = True
                            End If
                        End If
                    End If
                    r = ""
                    ' The read-back runs only when both reqVarRead and reqVar are true.
                    If cAds.ReadFromPLC(reqVarRead, r, True) = 0 Then
                        rb = Convert.ToBoolean(r)
                        If rb Then
                            If cAds.ReadFromPLC(reqVar, r, True) = 0 Then
                                rb = Convert.ToBoolean(r)
                                If rb Then
                                    Dim saveFile As String
                                    Dim tmpFile As String
                                    Dim flagReadReady = True
                                    If flagMaschdatOnOff Then
                                        tmpFile = appPath + "\Maschdat\MData.xml"
                                        If File.Exists(tmpFile) Then
                                            ' While rows are still queued, the read-back is
                                            ' postponed. flagReadReady stays False, so the request
                                            ' is seen again on the next poll.
                                            If colMasch.Count = 0 Then

                                                saveFile = saveXMLFile(tmpFile)

                                                ' A True result copies the backup taken just before
                                                ' back over tmpFile and keeps flagReadReady False.
                                                ' The acknowledgement is then withheld until a later
                                                ' poll.
                                                If cAds.writeSymbolDataToFile("", tmpFile) Then
                                                    If Not saveFile = "" Then
                                                        If File.Exists(saveFile) Then
                                                            File.Copy(saveFile, tmpFile, True)


                                                        End If
                                                    End If
                                                    flagReadReady = False

                                                End If
                                            Else
                                                flagReadReady = False
                                            End If
                                        End If
                                    End If
                                    If flagMaschKonstOnOff Then
                                        tmpFile = appPath + "\MaschKonst\CData.xml"
                                        If File.Exists(tmpFile) Then

                                            If colMasch.Count = 0 Then
                                                saveFile = saveXMLFile(tmpFile)
                                                ' Same sequence as for MData.xml, applied to the
                                                ' CData.xml file under MaschKonst.
                                                If cAds.writeSymbolDataToFile("", tmpFile) Then
                                                    If Not saveFile = "" Then
                                                        If File.Exists(saveFile) Then
                                                            File.Copy(saveFile, tmpFile, True)


                                                        End If
                                                    End If

                                                    flagReadReady = False

                                                End If
                                            Else
                                                flagReadReady = False
                                            End If
                                        End If
                                    End If
                                    ' The acknowledgement order is: clear reqVarRead, set
                                    ' respVarRead, then rescan the regions and raise the
                                    ' TpyScanDone event.
                                    If flagReadReady Then
                                        cAds.WriteToPLC(reqVarRead, False, False)
                                        cAds.WriteToPLC(respVarRead, True, False)
                                        Try
                                            cBuild.rescanAllRegion()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            cBuild.fireUserTextEvent("TpyScanDone", plcTpyFile)
                                        Catch ex As Exception
                                        End Try

                                    End If
                                End If
                            End If
                        End If

                    End If
                End If
                ' This reset is reached only when polling finished without an exception. Otherwise
                ' bc stays above 5 and the next tick polls again.
                bc = 0
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs only for rows whose Table is ~LOC~. Each row of cBuild's ~LOC~ table carries an XmlNode
    ''' whose text is translated, passed through writeLoc, and stored back. Every affected document
    ''' is then saved under appPath\xml and sent with writeXML.
    ''' </summary>
    Private Sub writeLocLangStrings(ByVal rc As DataRow)
        Try
            Dim tableName As String = rc.Item("Table").ToString
            If Not tableName = "~LOC~" Then
                Exit Sub
            End If
            Dim connDataTable As DataTable
            Dim xmlNodeColl As Collection
            xmlNodeColl = New Collection
            connDataTable = Nothing
            connDataTable = cBuild.item("~LOC~")

            If connDataTable IsNot Nothing Then
                For Each dr As DataRow In connDataTable.Rows
                    Dim locNode As XmlNode = Nothing
                    ' A value that is not an XmlNode throws here, outside the inner Try. The outer
                    ' Catch then ends the whole method before anything is saved.
                    locNode = dr.Item("Node")
                    If locNode IsNot Nothing Then
                        Try
                            Dim resKey As String = ""
                            Dim enStr = ""
                            resKey = dr.Item("ResKey").ToString
                            enStr = dr.Item("Bezeichnung").ToString
                            If resKey IsNot Nothing Then
                                If Not resKey = "" Then
                                    res.resName = "Maschdat"
                                    ' Bezeichnung is translated only when a ResKey is present.
                                    ' Otherwise its text goes to writeLoc unchanged.
                                    enStr = res.resStr(enStr, resKey)
                                End If
                            End If
                            enStr = writeLoc(enStr)
                            ' InnerXml parses enStr as markup. Text that is not well-formed
                            ' throws, and that node keeps its old content.
                            locNode.InnerXml = enStr
                            Dim baseUrl = locNode.OwnerDocument.BaseURI

                            ' The collection is keyed by the document's BaseURI, so only one node
                            ' per document is kept, which is enough to reach OwnerDocument. For
                            ' example, five nodes spread over two files give two entries and two
                            ' saves.
                            If Not xmlNodeColl.Contains(baseUrl) Then
                                xmlNodeColl.Add(locNode, baseUrl)
                            End If
                        Catch ex As Exception
                        End Try

                    End If
                Next

            End If

            Try
                For Each locNode As XmlNode In xmlNodeColl
                    Try
                        ' The saved file name is ~LOC~ followed by the document's file name. For
                        ' example, a BaseURI ending in texts.xml gives appPath\xml\~LOC~texts.xml.
                        Dim xmlLocFile = appPath + "\xml\~LOC~" + Path.GetFileName(locNode.OwnerDocument.BaseURI)
                        locNode.OwnerDocument.Save(xmlLocFile)
                        writeXML(xmlLocFile)
                    Catch ex As Exception

                    End Try

                Next
            Catch ex As Exception
            End Try

        Catch ex0 As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns False when ADS is missing or not running, before the first tick, or when the queue
    ''' is empty. With rows waiting, it also starts the worker if it is idle and returns True, so
    ''' polling this method keeps the queue moving.
    ''' </summary>
    Friend Function isBusy() As Boolean

        Try
            Dim r As Boolean = False
            ' Exit Function here returns the default value False.
            If cAds Is Nothing Then Exit Function
            If Not cAds.isRunning() Then Exit Function
            If Not isMaschInit Then Exit Function
            If colMasch.Count = 0 Then
                r = False
            Else
                If Not work.IsBusy Then
                    work.RunWorkerAsync()
                End If
                r = True
            End If
            isBusy = r

        Catch ex As Exception
        End Try

    End Function

End Class
