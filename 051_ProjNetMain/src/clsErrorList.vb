' Keeps a table of currently active PLC messages and a capped history table, each in its own
' DataSet, and feeds a rotating one-line error display. Callers pass fresh connection data to
' update, which queues it by connection handle. A 10 ms UI timer takes one queued item per tick,
' removes rows whose bit or message number is no longer set, and builds a row for each newly
' active entry from the connection's definition rows plus text read from the PLC. Each new entry
' is logged or shown through cLog and copied into history. The same tick refreshes the list form's
' caption, rebuilds the list after a language change and throttles XML export, while a 2 s timer
' polls the ADS error connection and cycles the error line through the active rows.
Option Strict Off
Option Explicit On

Imports System.Diagnostics
Imports System.Threading
Imports System.Timers
Imports System.Data
Imports System.Net.Sockets
Imports TwinCAT.Ads

Imports ProjNetMain.clsFormRes
Imports ProjNetMain.clsConnBuilder


''' <summary>
''' Static locals inside the two tick handlers belong to each instance, so every clsErrorList keeps
''' its own round-robin position, export clocks and display cursor. All table work happens in
''' Windows Forms timer ticks, which run on the UI thread.
''' </summary>
Friend Class clsErrorList

    ''' <summary>
    ''' Starts at LG_NONE, so unless aktLanguage is also LG_NONE the first tick sees a mismatch and
    ''' rebuilds the list through cAdsError.refreshConnect. The value is only updated once cAdsError
    ''' exists, so the rebuild is retried on every tick until then.
    ''' </summary>
    Friend errorLangID As enumLanguageID = enumLanguageID.LG_NONE
    ''' <summary>
    ''' Active list. Its ID column is the primary key and holds "handle#index" for bool arrays or
    ''' "handle#number" for UInt32 message lists, so each source entry appears at most once.
    ''' </summary>
    Friend errTbl As DataTable
    ''' <summary>
    ''' History table. It has the same columns as errTbl but no primary key, so the same ID can be
    ''' recorded any number of times.
    ''' </summary>
    Friend errTblHist As DataTable
    Private WithEvents tmrUpdate As System.Windows.Forms.Timer
    Private WithEvents tmrErrLine As System.Windows.Forms.Timer
    ''' <summary>
    ''' Pending data snapshots, at most one per connection, keyed by hdlConnect as text. VB
    ''' Collection indices start at 1, which is why the round-robin index in tmrUpdate_Tick starts
    ''' at 1.
    ''' </summary>
    Private colUpdate As Collection
    Private errDS As DataSet
    Private errDSView As DataView
    Private errDSHist As DataSet
    Private errDSHistView As DataView
    Private clsB As clsConnBuilder

    ''' <summary>
    ''' Queues a snapshot for the update timer. Any older snapshot from the same connection is
    ''' replaced, so only the newest data per connection waits. Always returns 1, and errors are
    ''' swallowed.
    ''' </summary>
    Public Function update(ByVal c As clsAdsConnData) As Long
        update = 1

        Try
            ' Collection.Add throws on an existing key, so the old entry is removed first. The
            ' re-added entry then moves to the end of the queue.
            If colUpdate.Contains(c.hdlConnect.ToString) Then
                colUpdate.Remove(c.hdlConnect.ToString)
                ' delAktiv is True only while the tick is taking an item out of the queue. An
                ' update arriving in that window is also kept in aktUpdate, so the tick processes
                ' this newer snapshot instead of the one it just removed.
                If delAktiv Then
                    aktUpdate = c
                End If
            End If

            colUpdate.Add(c, c.hdlConnect.ToString)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Stores the connection builder and prepares the queue, the shared event arguments and both
    ''' tables before any timer is enabled, because both tick handlers use errTbl, colUpdate and
    ''' evErrArgs without checking them.
    ''' </summary>
    Public Sub New(ByVal cBuild As clsConnBuilder)
        Try
            clsB = cBuild

            colUpdate = New Collection
            evErrArgs = New evErrLineArgs()
            createErrDb()

            tmrUpdate = New System.Windows.Forms.Timer
            ' Processes at most one queued connection per tick, so many connections are worked
            ' through in turns rather than all in one tick.
            tmrUpdate.Interval = 10
            tmrUpdate.Enabled = True


            tmrErrLine = New System.Windows.Forms.Timer
            ' Every 2 s the error line advances by one active row.
            tmrErrLine.Interval = 2000
            tmrErrLine.Enabled = True

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Number of error-line ticks since the blank line was last sent. It is reset to 0 by refresh,
    ''' so the blank line is repeated only every 11 ticks while the list stays empty.
    ''' </summary>
    Private refErr As Integer
    ''' <summary>
    ''' One instance is reused for every error-line event. Its fields are overwritten right before
    ''' each refresh call.
    ''' </summary>
    Private evErrArgs As clsFormRes.evErrLineArgs
    ''' <summary>
    ''' Set whenever either table changes. It is consumed at the finish label of tmrUpdate_Tick,
    ''' where it arms the caption refresh and the XML export.
    ''' </summary>
    Private updCap As Boolean
    ''' <summary>
    ''' Fires the error-line event with the current contents of evErrArgs and restarts the
    ''' blank-line counter.
    ''' </summary>
    Public Sub refresh()
        Try
            refErr = 0
            res.fireErrLineEvent(evErrArgs)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The timers are disabled before the data is cleared, so no tick runs against emptied tables.
    ''' errDS and errDSHist lose their rows but keep their schema.
    ''' </summary>
    Public Sub close()
        Try
            tmrErrLine.Enabled = False
            tmrUpdate.Enabled = False

            clsB = Nothing
            colUpdate.Clear()

            errDS.Clear()
            errDSHist.Clear()
        Catch ex As Exception

        End Try
        Try
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Empties only the active list. History is left alone, so a language-change rebuild does not
    ''' lose recorded entries.
    ''' </summary>
    Friend Sub initErrTbl()
        Try
            errDS.Tables("errTable").Rows.Clear()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the shared schema. Columns created without a type hold strings, while Lfd-Nr is Int32
    ''' and Date is DateTime, so values written to them are converted to those types.
    ''' </summary>
    Private Sub createErrDb()

        Dim keyColumn As DataColumn
        Dim errTable As DataTable

        Dim pk(0) As DataColumn
        Dim d As DataSet

        d = New DataSet("errDataSet")

        errTable = New DataTable("errTable")
        ' ID is untyped and therefore a string. It becomes the key that Rows.Find in
        ' tmrUpdate_Tick looks up with the varKey text.
        keyColumn = New DataColumn("ID")
        pk(0) = keyColumn
        errTable.Columns.Add(keyColumn)

        keyColumn = New DataColumn("Lfd-Nr", Type.GetType("System.Int32"))
        errTable.Columns.Add(keyColumn)

        keyColumn = New DataColumn("Prior")
        errTable.Columns.Add(keyColumn)
        keyColumn = New DataColumn("Bereich")
        errTable.Columns.Add(keyColumn)
        keyColumn = New DataColumn("Meldetext")
        errTable.Columns.Add(keyColumn)
        keyColumn = New DataColumn("Date", Type.GetType("System.DateTime"))
        errTable.Columns.Add(keyColumn)
        keyColumn = New DataColumn("Picture")
        errTable.Columns.Add(keyColumn)
        keyColumn = New DataColumn("PLCVar")
        errTable.Columns.Add(keyColumn)
        keyColumn = New DataColumn("PLCPicVar")
        errTable.Columns.Add(keyColumn)
        keyColumn = New DataColumn("MDB")
        errTable.Columns.Add(keyColumn)
        keyColumn = New DataColumn("German")
        errTable.Columns.Add(keyColumn)
        keyColumn = New DataColumn("MultiMsg")
        errTable.Columns.Add(keyColumn)

        d.Tables.Add(errTable)

        errDS = d
        ' Clone copies the schema but no rows. It runs before the primary key is set on errDS, so
        ' the history table ends up without a key and accepts repeated IDs.
        errDSHist = d.Clone

        errDS.Tables(errTable.TableName).PrimaryKey = pk

        ' errTbl and errTblHist refer to the tables inside the DataSets, so any change through
        ' them shows up in the DataViews and in the XML export.
        errTbl = errDS.Tables(errTable.TableName)
        errTblHist = errDSHist.Tables(errTable.TableName)

        Try
            ' When export is enabled, the two XML files are written once at start-up with no rows,
            ' which replaces whatever a previous run left in them.
            If flagExportErrList Then
                errDS.WriteXml(appPath & "\XML\CurrendErrList.xml")
                errDSHist.WriteXml(appPath & "\XML\CurrendErrListHist.xml")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private aktUpdate As clsAdsConnData = Nothing
    Private delAktiv As Boolean = False

    ''' <summary>
    ''' Works through one queued connection per tick in three steps: it removes rows that are no
    ''' longer active, adds rows for entries that became active, then handles the caption refresh,
    ''' language change and export. Every step swallows its own exceptions, so one bad entry does
    ''' not stop the rest.
    ''' </summary>
    Private Sub tmrUpdate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
        Static flagProc As Boolean = False
        Static nextTbIndex As Integer = 1
        Dim cAds As clsAdsConnData
        Dim errRows As DataRow
        Dim dRows As DataRow
        Dim ix As Integer
        Dim statBoolArray() As Boolean
        Dim flagMultiMeldung As Boolean = True
        Dim flagPLCChange As Boolean
        Dim stmpArray() As String
        Dim varStringArray() As String = Nothing
        Dim varUintArray() As UInt32 = Nothing
        Dim varLastUintArray() As UInt32
        Dim varMultiMsgArray() As Boolean
        Dim varKey As String
        Dim tEntry As Type
        Dim tbWrLog As Short
        Dim tbMsgBoxOutput As Short
        Dim tbReset As Short
        Dim MultiMsgBox As Collection = Nothing
        Dim stCap As String
        Dim tbThisPrio As Integer
        Dim stmp As String
        Dim lRes As Long
        Dim flagVarChanged(0) As Boolean
        Dim stempPLCRead As String
        Dim stempPLCWrite As String
        Dim stempTb As String
        Dim stempVar As String
        Dim stempThis As String

        ' Re-entry guard. A tick that starts while another is still running, for example while a
        ' message box or PLC call is in progress, returns at once. flagProc is cleared only at
        ' finish1, which every path reaches.
        If flagProc Then Exit Sub
        flagProc = True

        Try
            ' While flagInitRegion is set, the whole tick is skipped, including caption, language
            ' and export handling.
            If flagInitRegion Then GoTo finish1
            ' An empty queue still goes through the finish steps, so caption refreshes and exports
            ' triggered elsewhere (addHistory, delDataHist) still happen.
            If colUpdate.Count = 0 Then GoTo finish
            If nextTbIndex > colUpdate.Count Then nextTbIndex = 1
            delAktiv = True
            ' The item is read by position and then removed by key, so each queued snapshot is
            ' processed only once.
            cAds = colUpdate.Item(nextTbIndex)
            Try
                colUpdate.Remove(cAds.hdlConnect.ToString)
            Catch ex As Exception

            End Try

            delAktiv = False

            ' A snapshot that arrived during the removal above replaces the one just taken.
            If aktUpdate IsNot Nothing Then
                cAds = aktUpdate
                aktUpdate = Nothing
            End If



            nextTbIndex = nextTbIndex + 1
            If cAds IsNot Nothing Then
                ' Without definition rows nothing is added or removed for this connection. Its
                ' snapshot is still consumed.
                If cAds.tbRows IsNot Nothing Then
                    Dim startIx As Integer
                    Dim endIx As Integer
                    Dim arrayEndIx As Integer
                    If cAds.convertType = clsAdsConnData.enumAdsConvertType.BoolArray Then
                        statBoolArray = cAds.data
                        ' No previous data means this is the first snapshot for the connection, so
                        ' all rows it owned before (matched through MDB = refId) are dropped and
                        ' rebuilt from scratch.
                        If cAds.lastData Is Nothing Then
                            varMultiMsgArray = cAds.data
                            Try
GotoTbLoop:
                                ' Removing a row while For Each walks the collection invalidates
                                ' the enumerator, so after each removal the GoTo restarts the scan
                                ' from the top until a full pass removes nothing.
                                For Each errRows In errTbl.Rows
                                    Try
                                        If errRows.Item("MDB").ToString = cAds.refId Then
                                            errTbl.Rows.Remove(errRows)
                                            updCap = True
                                            GoTo GotoTbLoop
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next

                            Catch ex As Exception

                            End Try

                        Else
                            varMultiMsgArray = cAds.lastData
                        End If

                        ' Index range to examine. Example: 100 elements, maxVal 50 and minVal 10
                        ' give ix = 10 and endIx = 50. maxVal 0 leaves the upper end unlimited,
                        ' and a minVal at or above endIx is ignored.
                        ix = statBoolArray.GetLowerBound(0)
                        endIx = statBoolArray.Count - 1
                        If cAds.maxVal > 0 Then
                            If endIx > cAds.maxVal Then
                                endIx = cAds.maxVal
                            End If
                        End If

                        If cAds.minVal >= 0 Then
                            If endIx > cAds.minVal Then
                                If ix < cAds.minVal Then
                                    ix = cAds.minVal
                                End If
                            End If
                        End If


                        startIx = ix

                        Try

StartBool:
                            ' Drops rows of this connection whose bit is no longer set. IDs of
                            ' other handles with the same refId are left alone.
                            For Each errRows In errTbl.Rows
                                Try
                                    If errRows.Item("MDB").ToString = cAds.refId Then
                                        stmpArray = errRows.Item("ID").ToString.Split("#"c)

                                        If stmpArray(0) = cAds.hdlConnect.ToString Then

                                            Try
                                                ' The text after "#" is converted to an integer
                                                ' implicitly. If it is not a number or lies outside
                                                ' the array, the catch below removes the row as
                                                ' well.
                                                ix = stmpArray(1)
                                                If statBoolArray(ix) Then
                                                Else
                                                    errTbl.Rows.Remove(errRows)
                                                    updCap = True
                                                    GoTo StartBool
                                                End If

                                            Catch ex As Exception
                                                Try
                                                    errTbl.Rows.Remove(errRows)
                                                    updCap = True
                                                    GoTo StartBool
                                                Catch ex1 As Exception
                                                End Try
                                            End Try

                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            Next

                        Catch ex As Exception

                        End Try

                        ' Stored so that later snapshots skip the full wipe above and only remove
                        ' entries whose bit went back to False.
                        cAds.lastData = statBoolArray
                    Else
                        ' In this branch the data is a list of active message numbers rather than
                        ' one flag per message.
                        varUintArray = cAds.data
                        If cAds.lastData Is Nothing Then
                            Try
Again_uInt32:
                                For Each errRows In errTbl.Rows
                                    Try
                                        If errRows.Item("MDB").ToString = cAds.refId Then
                                            Try
                                                errTbl.Rows.Remove(errRows)
                                                updCap = True
                                                GoTo Again_uInt32
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next

                            Catch ex As Exception

                            End Try

                            ' varLastUintArray is assigned in both branches of this check but is
                            ' not read later in this method.
                            varLastUintArray = varUintArray
                        Else
                            varLastUintArray = cAds.lastData
                        End If

                        ix = varUintArray.GetLowerBound(0)
                        endIx = varUintArray.Length - 1
                        arrayEndIx = ix

                        'Ab hier varUintArray bereinigen ohne Null Eintraege
                        statBoolArray = Nothing
                        varStringArray = Nothing
                        startIx = ix

                        ' ReDim with Length allocates one element more than the data, so every
                        ' index up to endIx is valid. The arrays are rebuilt on every tick.
                        ReDim statBoolArray(varUintArray.Length)
                        ReDim varStringArray(varUintArray.Length)

                        ' Reads message numbers until the first zero. Example: data {5, 12, 0, 7}
                        ' marks indices 0 and 1 with keys "h#5" and "h#12", sets arrayEndIx to 1,
                        ' and ignores the 7 after the zero.
                        For ix = startIx To endIx
                            If varUintArray(ix) > 0 Then

                                statBoolArray(ix) = True

                                varKey = cAds.hdlConnect.ToString & "#" & varUintArray(ix)
                                varStringArray(ix) = varKey
                                arrayEndIx = ix
                            Else
                                Exit For
                            End If
                        Next

                        Try
StartUInt32_3:
                            ' Removes every row of this refId whose ID is not among the current
                            ' keys. If the list starts with a zero, no key is set, so all rows of
                            ' the connection are removed.
                            For Each errRows In errTbl.Rows
                                Try
                                    If errRows.Item("MDB").ToString = cAds.refId Then
                                        Try
                                            flagPLCChange = False
                                            startIx = varUintArray.GetLowerBound(0)
                                            endIx = arrayEndIx
                                            For ix = startIx To endIx
                                                If errRows.Item("ID").ToString = varStringArray(ix) Then
                                                    flagPLCChange = True
                                                End If
                                            Next ix
                                            If Not flagPLCChange Then
                                                errTbl.Rows.Remove(errRows)
                                                updCap = True
                                                GoTo StartUInt32_3
                                            End If

                                        Catch ex As Exception

                                        End Try
                                    End If
                                Catch ex As Exception

                                End Try
                            Next
                        Catch ex As Exception

                        End Try

                        ' The add phase below then covers only the compacted part, up to the last
                        ' non-zero index.
                        startIx = varUintArray.GetLowerBound(0)
                        varMultiMsgArray = statBoolArray
                        cAds.lastData = varUintArray
                        endIx = arrayEndIx
                    End If

                    ' The loop exists so that GoTo Neuer_Table_Durchlauf can restart the For from
                    ' startIx after a row is removed during the scan. Exit Do ends it after a full
                    ' pass.
                    Do While True

                        For ix = startIx To endIx
                            Try

                                ' Only set indices are considered. In the UInt32 branch these are
                                ' the compacted positions marked above.
                                If statBoolArray(ix) Then
                                    dRows = Nothing
                                    varKey = ""
                                    Try
                                        If cAds.convertType = clsAdsConnData.enumAdsConvertType.BoolArray Then
                                            varKey = cAds.hdlConnect.ToString & "#" & ix.ToString
                                            ' Bool arrays look up their definition by index text
                                            ' in the keyed tbRows table. UInt32 data indexes
                                            ' tbRows by the message number. A failed lookup leaves
                                            ' dRows Nothing, which leads to the fallback row
                                            ' below.
                                            dRows = cAds.tbRows.Find(ix.ToString)
                                        Else
                                            varKey = cAds.hdlConnect.ToString & "#" & varUintArray(ix)
                                            dRows = cAds.tbRows(varUintArray(ix))
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    ' An existing row means this entry is already listed, so only
                                    ' its input-box state is checked further down.
                                    errRows = errTbl.Rows.Find(varKey)

                                    If errRows Is Nothing Then

                                        If dRows IsNot Nothing Then

                                            ' The flag starts True. If the read below returns a
                                            ' nonzero result it is forced back to True, so a
                                            ' failing read never suppresses the entry.
                                            flagMultiMeldung = True
                                            stempPLCWrite = ""
                                            Try
                                                If cAds.convertType = clsAdsConnData.enumAdsConvertType.BoolArray Then
                                                    stempPLCWrite = cAds.varName + "[" + ix.ToString + "]"
                                                Else

                                                    ' UInt32 definitions name their own PLC variable.
                                                    ' For bool arrays the variable is the array element,
                                                    ' for example "Alarms[7]".
                                                    stempPLCWrite = dRows.Item("PLCVarName").ToString
                                                End If
                                                If stempPLCWrite <> "" Then
                                                    lRes = modADS.cAds.ReadFromPLC(stempPLCWrite, flagMultiMeldung, True)
                                                    If Not lRes = 0 Then flagMultiMeldung = True
                                                End If
                                            Catch ex As Exception
                                            End Try

                                            If flagMultiMeldung Then
                                                Try
                                                    errRows = errTbl.NewRow


                                                    updCap = True
                                                    errRows.Item("ID") = varKey
                                                    ' Lfd-Nr is one more than the current row count, so
                                                    ' numbers can repeat after rows have been removed.
                                                    errRows.Item("Lfd-Nr") = errTbl.Rows.Count + 1
                                                    errRows.Item("PLCVar") = stempPLCWrite
                                                    errRows.Item("MDB") = cAds.refId
                                                    errRows.Item("Picture") = ""
                                                    errRows.Item("PLCPicVar") = ""
                                                    errRows.Item("MultiMsg") = ""
                                                    errRows.Item("German") = ""
                                                    ' The formatted text is converted back into the
                                                    ' DateTime column, so the stored value has whole
                                                    ' seconds.
                                                    errRows.Item("Date") = Format(Now, "yyyy/MM/dd HH:mm:ss")
                                                    Try
                                                        If cAds.convertType = clsAdsConnData.enumAdsConvertType.BoolArray Then
                                                            stempTb = ""
                                                            ' Reads a picture name from the companion array
                                                            ' named varName + "Picture" at the same index. The
                                                            ' name is kept only when the read succeeds and
                                                            ' returns text.
                                                            lRes = modADS.cAds.ReadFromPLC(cAds.varName + "Picture", ix, stempTb, True)
                                                            If lRes = 0 And stempTb <> "" Then
                                                                errRows.Item("PLCPicVar") = stempTb
                                                            End If
                                                        End If
                                                    Catch ex As Exception

                                                    End Try
                                                    Try
                                                        errRows.Item("Picture") = dRows.Item("Picture")
                                                    Catch ex As Exception

                                                    End Try

                                                    Try
                                                        tbThisPrio = 0
                                                        ' A DBNull priority becomes 0, and so does a value
                                                        ' that fails to convert (through the catch).
                                                        If dRows.Item("Prior").GetType().Name <> "DBNull" Then
                                                            tbThisPrio = Convert.ToInt32(dRows.Item("Prior"))
                                                        End If
                                                        errRows.Item("Prior") = tbThisPrio
                                                    Catch ex As Exception
                                                        errRows.Item("Prior") = 0
                                                    End Try
                                                    stCap = ""
                                                    MultiMsgBox = Nothing
                                                    ' For any language other than German, Bereich and
                                                    ' Meldetext are translated through res.resStr under
                                                    ' the resource names PLCArea and PLCMsg. stCap
                                                    ' collects the untranslated "Bereich -> Meldetext"
                                                    ' text, which is later stored in the German column.
                                                    If Not aktLanguageStr = "German" Then
                                                        stmp = dRows.Item("Bereich").ToString
                                                        If stmp <> "" Then
                                                            ' For UInt32 definitions Bereich holds a
                                                            ' clsBereichAnzeige object. Its toStringOriginal
                                                            ' supplies the caption text, while the cell gets its
                                                            ' ToString result without going through resStr.
                                                            If cAds.convertType = clsAdsConnData.enumAdsConvertType.BoolArray Then
                                                                stCap = stmp
                                                                res.resName = "PLCArea"
                                                                stmp = res.resStr(stmp, clsResourceKeys.cellText)
                                                            Else
                                                                Try
                                                                    stCap = CType(dRows.Item("Bereich"), clsBereichAnzeige).toStringOriginal
                                                                Catch ex As Exception

                                                                End Try
                                                            End If
                                                        End If
                                                        errRows.Item("Bereich") = stmp
                                                        stmp = dRows.Item("Meldetext").ToString
                                                        stCap = stCap & " -> " & stmp
                                                        If stmp <> "" Then
                                                            res.resName = "PLCMsg"
                                                            stmp = res.resStr(stmp, clsResourceKeys.cellText)
                                                        End If
                                                        errRows.Item("Meldetext") = stmp
                                                    Else
                                                        errRows.Item("Bereich") = dRows.Item("Bereich")
                                                        errRows.Item("Meldetext") = dRows.Item("Meldetext")
                                                    End If

                                                    tEntry = errRows.Item("Meldetext").GetType
                                                    ' A Meldetext that is not a string, such as DBNull
                                                    ' from the definition, is replaced by the variable
                                                    ' and index so the entry still shows something
                                                    ' readable.
                                                    If tEntry.Name <> "String" Then
                                                        errRows.Item("Meldetext") = cAds.varName + "[" + CType(ix, String) + "]"
                                                    End If
                                                    Try
                                                        If cAds.convertType = clsAdsConnData.enumAdsConvertType.BoolArray Then
                                                            stempPLCRead = ""
                                                            ' The argument variable defaults to the element of
                                                            ' stringArg at this index. A string StringArgument
                                                            ' in the definition row overrides it.
                                                            If cAds.stringArg <> "" Then
                                                                stempPLCRead = cAds.stringArg + "[" + CType(ix, String) + "]"

                                                            End If
                                                            If dRows.Item("StringArgument").GetType().Name = "String" Then
                                                                stempPLCRead = dRows.Item("StringArgument").ToString
                                                            End If
                                                            stempTb = ""
                                                            If stempPLCRead <> "" Then

                                                                lRes = modADS.cAds.ReadFromPLC(stempPLCRead, stempTb, False)
                                                                If lRes = 0 Then
                                                                    If stempTb <> "" Then
                                                                        stempPLCRead = errRows.Item("Meldetext").ToString
                                                                        ' The read text replaces %s (or %S if no %s is
                                                                        ' present), otherwise it is appended after a space.
                                                                        ' Example: "Pump %s blocked" with "P3" becomes "Pump
                                                                        ' P3 blocked".
                                                                        If InStr(stempPLCRead, "%s") > 0 Then
                                                                            stempPLCRead = stempPLCRead.Replace("%s", stempTb)
                                                                        Else
                                                                            If InStr(stempPLCRead, "%S") > 0 Then
                                                                                stempPLCRead = stempPLCRead.Replace("%S", stempTb)
                                                                            Else
                                                                                stempPLCRead = stempPLCRead + " " + stempTb
                                                                            End If
                                                                        End If
                                                                        stCap = stCap & " " & stempTb
                                                                        errRows.Item("Meldetext") = stempPLCRead
                                                                    End If
                                                                End If
                                                            End If
                                                        Else
                                                            stempPLCRead = errRows.Item("Meldetext").ToString
                                                            stempTb = ""

                                                            ' For UInt32 definitions, StringArgument can be a
                                                            ' Collection whose keys VAR1 to VAR3 name PLC
                                                            ' variables. Each value read goes through readLoc
                                                            ' and then fills %1, %2 or %3, or is appended when
                                                            ' its placeholder is missing.
                                                            If dRows.Item("StringArgument").GetType().Name = "Collection" Then
                                                                MultiMsgBox = dRows.Item("StringArgument")
                                                            End If

                                                            If MultiMsgBox IsNot Nothing Then
                                                                Try
                                                                    If MultiMsgBox.Contains("VAR1") Then
                                                                        stmp = ""
                                                                        stempTb = MultiMsgBox.Item("VAR1")
                                                                        If stempTb <> "" Then

                                                                            modADS.cAds.ReadFromPLC(stempTb, stmp, False)
                                                                            stmp = readLoc(stmp)
                                                                            ' The same replacement is applied to stCap, so the
                                                                            ' German column gets the filled-in text as well.
                                                                            If stempPLCRead.Contains("%1") Then
                                                                                stempPLCRead = stempPLCRead.Replace("%1", stmp)
                                                                                stCap = stCap.Replace("%1", stmp)
                                                                            Else
                                                                                stempPLCRead = stempPLCRead + " " + stmp
                                                                                stCap = stCap & " " & stmp
                                                                            End If
                                                                        End If
                                                                    End If
                                                                Catch ex As Exception

                                                                End Try
                                                                Try
                                                                    If MultiMsgBox.Contains("VAR2") Then
                                                                        stmp = ""
                                                                        stempTb = MultiMsgBox.Item("VAR2")
                                                                        If stempTb <> "" Then

                                                                            modADS.cAds.ReadFromPLC(stempTb, stmp, False)
                                                                            stmp = readLoc(stmp)
                                                                            If stempPLCRead.Contains("%2") Then
                                                                                stempPLCRead = stempPLCRead.Replace("%2", stmp)
                                                                                stCap = stCap.Replace("%2", stmp)
                                                                            Else
                                                                                stempPLCRead = stempPLCRead + " " + stmp
                                                                                stCap = stCap & " " & stmp
                                                                            End If
                                                                        End If
                                                                    End If
                                                                Catch ex As Exception

                                                                End Try
                                                                Try
                                                                    If MultiMsgBox.Contains("VAR3") Then
                                                                        stmp = ""
                                                                        stempTb = MultiMsgBox("VAR3")
                                                                        If stempTb <> "" Then

                                                                            modADS.cAds.ReadFromPLC(stempTb, stmp, False)
                                                                            stmp = readLoc(stmp)
                                                                            If stempPLCRead.Contains("%3") Then
                                                                                stempPLCRead = stempPLCRead.Replace("%3", stmp)
                                                                                stCap = stCap.Replace("%3", stmp)
                                                                            Else
                                                                                stempPLCRead = stempPLCRead + " " + stmp
                                                                                stCap = stCap & " " & stmp
                                                                            End If
                                                                        End If
                                                                    End If
                                                                Catch ex As Exception

                                                                End Try

                                                            End If

                                                            errRows.Item("Meldetext") = stempPLCRead
                                                        End If

                                                    Catch ex As Exception
                                                    End Try

                                                    Try
                                                        If Not aktLanguageStr = "German" Then
                                                            ' Only non-German sessions keep the untranslated
                                                            ' caption. In German the column stays empty because
                                                            ' Bereich and Meldetext are already in the original
                                                            ' text.
                                                            errRows.Item("German") = stCap
                                                        Else
                                                            errRows.Item("German") = ""
                                                        End If
                                                    Catch ex As Exception
                                                    End Try

                                                    Try
                                                        ' History receives a copy of the row's values at
                                                        ' this point, before MultiMsg is set below, so
                                                        ' history rows never carry the input-box link.
                                                        addHistory(errRows.ItemArray)
                                                    Catch EX As Exception

                                                    End Try

                                                    Try
                                                        Try
                                                            ' WriteLog, MsgBoxOutput and Reset come from the
                                                            ' definition row. DBNull or values that fail to
                                                            ' convert count as 0.
                                                            tbWrLog = 0
                                                            If dRows.Item("WriteLog").GetType().Name <> "DBNull" Then
                                                                tbWrLog = Convert.ToInt16(dRows.Item("WriteLog"))
                                                            End If
                                                        Catch ex As Exception
                                                            tbWrLog = 0
                                                        End Try

                                                        Try
                                                            tbMsgBoxOutput = 0
                                                            If dRows.Item("MsgBoxOutput").GetType().Name <> "DBNull" Then
                                                                tbMsgBoxOutput = Convert.ToInt16(dRows.Item("MsgBoxOutput"))
                                                            End If
                                                        Catch ex As Exception
                                                            tbMsgBoxOutput = 0
                                                        End Try

                                                        Try
                                                            tbReset = 0
                                                            If dRows.Item("Reset").GetType().Name <> "DBNull" Then
                                                                tbReset = Convert.ToInt16(dRows.Item("Reset"))
                                                            End If
                                                        Catch ex As Exception
                                                            tbReset = 0
                                                        End Try

                                                        Try
                                                            tbThisPrio = Convert.ToInt32(errRows.Item("Prior").ToString)
                                                        Catch ex As Exception
                                                            tbThisPrio = 0
                                                        End Try

                                                        Try
                                                            stempPLCRead = ""
                                                            ' A non-empty MsgBoxFrameFunc sends the message to
                                                            ' cLog.plcMsg and sets MsgBoxOutput to 0, so none of
                                                            ' the msgBoxComm calls below shows a message box.
                                                            If dRows.Item("MsgBoxFrameFunc").GetType().Name <> "DBNull" Then
                                                                stempPLCRead = dRows.Item("MsgBoxFrameFunc")
                                                                If stempPLCRead <> "" Then
                                                                    cLog.plcMsg(stempPLCRead, errRows.Item("Bereich").ToString & vbNewLine & errRows.Item("Meldetext").ToString, stempPLCWrite)
                                                                    tbMsgBoxOutput = 0
                                                                End If
                                                            End If
                                                        Catch ex As Exception
                                                            stempPLCRead = ""
                                                        End Try

                                                        ' With Reset = 1 the PLC variable is not passed to
                                                        ' cLog, because the bit is written back to False
                                                        ' right after instead.
                                                        If tbReset = 1 Then
                                                            stempPLCWrite = ""
                                                        End If

                                                        ' MsgBoxOutput = -1 opens an input box and clears
                                                        ' Reset. The PLC variable stored in MultiMsg later
                                                        ' connects this row to cLog.colInpBox, so the row
                                                        ' lasts only as long as the box is open.
                                                        If tbMsgBoxOutput = -1 Then
                                                            Dim extErrNr As Integer = -1
                                                            tbReset = 0

                                                            errRows.Item("MultiMsg") = stempPLCWrite
                                                            cLog.inputMsgBoxEx(errRows.Item("Bereich").ToString & vbNewLine & vbNewLine & errRows.Item("Meldetext").ToString, stempPLCWrite, MultiMsgBox)

                                                            If tbWrLog > 0 Then
                                                                cLog.msgBoxComm(errRows.Item("Bereich").ToString & vbNewLine & errRows.Item("Meldetext").ToString, enumLogEntry.PLCLog, EventLogEntryType.Error, tbThisPrio, False, False)
                                                            End If

                                                        Else
                                                            ' The four calls combine WriteLog and MsgBoxOutput.
                                                            ' A shown box gets an extra blank line between
                                                            ' Bereich and Meldetext. stempPLCWrite is empty when
                                                            ' Reset = 1.
                                                            If tbWrLog > 0 Then
                                                                If tbMsgBoxOutput > 0 Then
                                                                    cLog.msgBoxComm(errRows.Item("Bereich").ToString & vbNewLine & vbNewLine & errRows.Item("Meldetext").ToString, enumLogEntry.PLCLog, EventLogEntryType.Error, tbThisPrio, True, stempPLCWrite, True, tbReset)
                                                                Else
                                                                    cLog.msgBoxComm(errRows.Item("Bereich").ToString & vbNewLine & errRows.Item("Meldetext").ToString, enumLogEntry.PLCLog, EventLogEntryType.Error, tbThisPrio, False, stempPLCWrite, True, tbReset)
                                                                End If
                                                            Else
                                                                If tbMsgBoxOutput > 0 Then
                                                                    cLog.msgBoxComm(errRows.Item("Bereich").ToString & vbNewLine & vbNewLine & errRows.Item("Meldetext").ToString, enumLogEntry.PLCLog, EventLogEntryType.Error, tbThisPrio, True, stempPLCWrite, False, tbReset)
                                                                Else
                                                                    cLog.msgBoxComm(errRows.Item("Bereich").ToString & vbNewLine & errRows.Item("Meldetext").ToString, enumLogEntry.PLCLog, EventLogEntryType.Error, tbThisPrio, False, stempPLCWrite, False, tbReset)
                                                                End If
                                                            End If
                                                        End If
                                                    Catch EX As Exception
                                                    End Try

                                                    Try
                                                        ' Acknowledges the entry by writing False back: to
                                                        ' element ix of the bool array, or to the PLCVar
                                                        ' stored for a UInt32 entry.
                                                        If tbReset = 1 Then
                                                            stempVar = ""
                                                            stempVar = errRows.Item("PLCVar").ToString
                                                            flagVarChanged(0) = False
                                                            If cAds.convertType = clsAdsConnData.enumAdsConvertType.BoolArray Then
                                                                modADS.cAds.WriteToPLC(cAds.varName, ix, flagVarChanged, False)
                                                            Else
                                                                modADS.cAds.WriteToPLC(stempVar, flagVarChanged(0), False)
                                                            End If
                                                        End If
                                                    Catch ex As Exception

                                                    End Try

                                                    updCap = True
                                                    ' The row is added only after the logging steps. If
                                                    ' Rows.Add throws, the catch skips the entry and
                                                    ' history keeps its copy.
                                                    errTbl.Rows.Add(errRows)
                                                Catch ex As Exception
                                                End Try
                                            End If
                                        Else

                                            Try
                                                ' No definition row was found, so a placeholder row
                                                ' with priority 0 and the text "No given Text" plus
                                                ' the variable is added. Nothing is logged or shown
                                                ' for it.
                                                errRows = errTbl.NewRow

                                                updCap = True
                                                errRows.Item("ID") = varKey
                                                errRows.Item("Lfd-Nr") = errTbl.Rows.Count + 1
                                                ' Built from varName and the index even in the
                                                ' UInt32 branch, where the index is a position in
                                                ' the list rather than a message number.
                                                errRows.Item("PLCVar") = cAds.varName + "[" + CType(ix, String) + "]"
                                                errRows.Item("MDB") = cAds.refId

                                                errRows.Item("Prior") = 0
                                                errRows.Item("Picture") = ""
                                                errRows.Item("PLCPicVar") = ""
                                                errRows.Item("MultiMsg") = ""
                                                errRows.Item("German") = ""
                                                errRows.Item("Date") = Format(Now, "yyyy/MM/dd HH:mm:ss")


                                                errRows.Item("Bereich") = "Unknown"
                                                errRows.Item("Meldetext") = "No given Text " + errRows.Item("PLCVar").ToString


                                                errTbl.Rows.Add(errRows)
                                                Try
                                                    addHistory(errRows.ItemArray)
                                                Catch ex As Exception

                                                End Try
                                                updCap = True
                                            Catch ex As Exception
                                            End Try

                                        End If
                                    Else
                                        Try
                                            ' An already listed row tied to an input box is
                                            ' removed once cLog no longer holds that box. The scan
                                            ' then restarts, and if the entry is still active the
                                            ' same pass adds it again as a new message.
                                            stempThis = errRows.Item("MultiMsg").ToString
                                            If stempThis <> "" Then
                                                If Not cLog.colInpBox.Contains(stempThis) Then
                                                    errTbl.Rows.Remove(errRows)
                                                    GoTo Neuer_Table_Durchlauf
                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try

                                    End If

                                End If
                            Catch ex As Exception
                            End Try
                        Next
                        ' Reached after a full pass without restarts.
                        Exit Do
Neuer_Table_Durchlauf:
                    Loop
                End If
            End If
        Catch ex As Exception

        End Try

' Also reached directly when the queue was empty.
finish:
        Static flagCap As Boolean = False
        Static flagHistory As Boolean = False


        ' updCap is turned into two pending flags, so a caption refresh that could not run yet and
        ' an export that is still throttled are not lost.
        If updCap Then
            flagCap = True
            flagHistory = True
            updCap = False
        End If


        Try
            If flagCap Then
                Try
                    ' The caption is refreshed only while the list form is visible. Otherwise
                    ' flagCap stays set and the refresh happens on a later tick.
                    If fErrList IsNot Nothing Then
                        If fErrList.Visible Then
                            fErrList.updateCap()
                            flagCap = False
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception

        End Try

        Try
            ' After a language change the active list is emptied and the connection is asked to
            ' resend its data, which refills the rows in the new language.
            If Not errorLangID = aktLanguage Then
                Try
                    If cAdsError IsNot Nothing Then
                        initErrTbl()
                        cAdsError.refreshConnect("")
                        errorLangID = aktLanguage
                    End If
                    ' The export step is skipped for this tick, so the file is not written while
                    ' the list is empty in the middle of the rebuild.
                    GoTo finish1
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception

        End Try

        Try
            If flagExportErrList Then
                Try
                    ' The throttle clock starts at the first export check. The active list is
                    ' written only after a change and only when more than flagExportErrListRefresh
                    ' seconds have passed since the last write.
                    Static sTime1 As DateTime = Now
                    If flagHistory Then
                        If DateDiff("s", sTime1, Now) > flagExportErrListRefresh Then
                            sTime1 = Now
                            errDS.WriteXml(appPath & "\XML\CurrendErrList.xml")
                            flagHistory = False
                        End If
                    End If

                Catch ex As Exception

                End Try

                Try
                    Static sTime2 As DateTime = Now
                    Static sCount As Integer = 0
                    ' History is written only when its row count changed since the last write and
                    ' more than flagExportErrListHistRefresh seconds have passed. A clear followed
                    ' by the same number of new rows is not noticed.
                    If Not sCount = errTblHist.Rows.Count Then
                        If DateDiff("s", sTime2, Now) > flagExportErrListHistRefresh Then
                            sTime2 = Now
                            errDSHist.WriteXml(appPath & "\XML\CurrendErrListHist.xml")
                            sCount = errTblHist.Rows.Count
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

' The single exit point of the tick. Clearing the guard here lets the next tick run.
finish1:
        flagProc = False
    End Sub


    ''' <summary>
    ''' Returns the active list's default view, sorted newest first unless sortErrorlist holds a
    ''' different sort.
    ''' </summary>
    Public Function dataSource() As DataView
        Try
            errDSView = errDS.Tables("errTable").DefaultView
            If sortErrorlist = "" Then
                errDSView.Sort = "Date DESC"
            Else
                ' An invalid sort expression throws when assigned. The view then falls back to
                ' Date DESC, the user is told, and the setting is cleared so the error does not
                ' repeat.
                Try
                    errDSView.Sort = sortErrorlist
                Catch ex1 As Exception
                    Try
                        errDSView.Sort = "Date DESC"
                        cLog.msgBoxComm(ex1, "Error in errorlist sortstring! " + sortErrorlist, True)
                        Try
                            projSettings.Item("SortErrorlist") = ""
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception

                    End Try
                End Try
            End If

        Catch ex As Exception

        End Try

        Return errDSView
    End Function

    ''' <summary>
    ''' Always empty, because dataSource already returns the view itself.
    ''' </summary>
    Public Function dataMember() As String
        Return ""
    End Function

    ''' <summary>
    ''' History view sorted by Lfd-Nr DESC. Since Lfd-Nr grows with each insert, the newest entry
    ''' comes first.
    ''' </summary>
    Public Function dataSourceHist() As DataView
        Try
            errDSHistView = errDSHist.Tables("errTable").DefaultView
            errDSHistView.Sort = "Lfd-Nr DESC"
        Catch ex As Exception

        End Try

        Return errDSHistView
    End Function

    ''' <summary>
    ''' Empties the history and sets updCap, so the caption and the export check run on the next
    ''' update tick. Always returns 0.
    ''' </summary>
    Public Function delDataHist() As Long
        delDataHist = 0
        Try
            errDSHist.Tables("errTable").Rows.Clear()
            updCap = True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Always empty, like dataMember.
    ''' </summary>
    Public Function dataMemberHist() As String
        dataMemberHist = ""
        Try

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Polls the ADS error connection only when no connection data is queued, then shows the next
    ''' active row in the error line.
    ''' </summary>
    Private Sub tmrErrLine_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrErrLine.Tick

        Try
            If cAdsError IsNot Nothing Then       'Check ADS Error
                If colUpdate.Count = 0 Then
                    cAdsError.readErrConnect()
                End If
            End If
        Catch ex As Exception

        End Try


        Try
            ' Index of the active row to show next. It wraps to 0 when rows have been removed and
            ' returns to 0 when the list is empty.
            Static aktTb As Integer = 0
            If errTbl.Rows.Count = 0 Then
                ' refErr 0 sends the blank line, and refresh resets it to 0, after which it counts
                ' up to 1. It then counts ticks until it passes 10 and wraps to 0, so the blank
                ' line is repeated every 11 ticks, about 22 s.
                If refErr > 10 Then
                    refErr = 0
                End If
                If refErr = 0 Then
                    evErrArgs.bereich = ""
                    evErrArgs.meldetext = ""
                    evErrArgs.prior = 0
                    ' The foreground matches the background, so an empty line shows nothing.
                    evErrArgs.backColor = MainBackColor
                    evErrArgs.foreColor = MainBackColor

                    refresh()
                End If
                refErr = refErr + 1
                aktTb = 0
            Else
                refErr = 0
                If aktTb >= errTbl.Rows.Count Then
                    aktTb = 0
                End If

                ' Only one row is shown per tick. Example: with three active rows, each appears
                ' every 6 s.
                Dim dRow As DataRow = errTbl.Rows.Item(aktTb)
                If dRow IsNot Nothing Then


                    Try
                        evErrArgs.prior = Convert.ToInt32(dRow.Item("Prior"))
                    Catch ex As Exception
                        evErrArgs.prior = 0
                    End Try
                    Try
                        evErrArgs.bereich = dRow.Item("Bereich").ToString.Replace(vbNewLine, " => ")
                    Catch ex As Exception
                        evErrArgs.bereich = "Internal Error 1"
                    End Try
                    Try
                        evErrArgs.meldetext = dRow.Item("Meldetext").ToString.Replace(vbNewLine, " => ")
                    Catch ex As Exception
                        evErrArgs.meldetext = "Internal Error 2"
                    End Try

                    ' The background color comes from the row's priority, and the text color is
                    ' chosen to contrast with that background.
                    evErrArgs.backColor = getErrBackColor(evErrArgs.prior)
                    evErrArgs.foreColor = ContrastForeColor(evErrArgs.backColor)

                    refresh()
                Else
                    evErrArgs.bereich = "Internal Error 3"
                    evErrArgs.meldetext = ""
                    evErrArgs.prior = 0
                    evErrArgs.backColor = MainBackColor
                    evErrArgs.foreColor = MainBackColor

                    refresh()
                End If

                aktTb = aktTb + 1
            End If
        Catch ex As Exception
            ' Any failure falls back to a blank line so the display does not keep stale text.
            evErrArgs.bereich = ""
            evErrArgs.meldetext = ""
            evErrArgs.prior = 0
            evErrArgs.backColor = MainBackColor
            evErrArgs.foreColor = MainBackColor

            refresh()
        End Try
    End Sub


    ''' <summary>
    ''' Adds a history entry from plain text, with empty ID, MDB and other columns. It inserts at
    ''' position 0 so the newest entry comes first.
    ''' </summary>
    Public Function addHistory(ByVal bereich As String, ByVal meldetext As String, ByVal prior As Integer) As Integer

        addHistory = 0

        Try
            ' History stops growing at 10000 rows unless flagADSDebug is positive. Entries beyond
            ' the cap are dropped without notice.
            If errTblHist.Rows.Count < 10000 Or flagADSDebug > 0 Then
                Dim drow As DataRow = errTblHist.NewRow
                drow.Item("Prior") = prior
                drow.Item("Bereich") = bereich
                drow.Item("Meldetext") = meldetext
                drow.Item("Date") = Format(Now, "yyyy/MM/dd HH:mm:ss")
                ' Numbers count up from the current size. Example: 42 rows give the new row Lfd-Nr
                ' 43, and after delDataHist numbering starts again at 1.
                drow.Item("Lfd-Nr") = errTblHist.Rows.Count + 1
                errTblHist.Rows.InsertAt(drow, 0)
                updCap = True
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Copies a full row's values into history. Unlike the text overload this one has no Try, so a
    ''' value array that does not fit the columns throws to the caller.
    ''' </summary>
    Public Function addHistory(ByVal ItemArray() As Object) As Integer
        addHistory = 0
        If errTblHist.Rows.Count < 10000 Or flagADSDebug > 0 Then
            Dim drow As DataRow = errTblHist.NewRow
            ' The array order must match the shared column order, which holds for rows from errTbl
            ' because both tables come from the same schema.
            drow.ItemArray = ItemArray
            drow.Item("Lfd-Nr") = errTblHist.Rows.Count + 1
            errTblHist.Rows.InsertAt(drow, 0)
            updCap = True
        End If
    End Function

    ''' <summary>
    ''' Records a notice in history and, if asked, shows it as an error box through cLog. It does
    ''' not touch the active list. Always returns 0.
    ''' </summary>
    Public Function addNotify(ByVal bereich As String, ByVal meldetext As String, ByVal prior As Integer, ByVal flagMsgBox As Boolean) As Integer

        addNotify = 0

        Try
            addHistory(bereich, meldetext, prior)

        Catch ex As Exception

        End Try
        Try
            If flagMsgBox Then
                cLog.msgBoxComm(bereich & vbNewLine & meldetext, EventLogEntryType.Error, True, False)
            End If
        Catch ex As Exception

        End Try

    End Function

End Class
