' Shows live axis data from a TwinCAT controller over ADS in a grid, and sends manual start, jog,
' reset, calibrate and stop commands for the axis in the selected grid row. The constructor builds
' an in-memory DataTable and, unless office or externKonfig mode is on, a 200 ms Windows Forms
' timer and an ADS client. Each tick reconnects if needed and calls readAchsVal. On the first pass
' after a (re)connect, readAchsVal reads the axis id list, applies per-axis visibility from
' clsMySettings through initIds, and then fills one row per visible axis. The isConnected flag is
' the shared state that drives this: False means the id list and rows must be rebuilt, and saving
' the settings clears it. Command methods take the axis id from the grid's current row and either
' write a binary command block to an ADS index group or, when onlyPlcFunc is set, write .AchsHand
' symbols through cAds; TwinCAT 3 starts use separate methods with a padded block layout.
Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Threading
Imports TwinCAT.Ads

Friend Class clsAchshand
    ''' <summary>
    ''' When True, the start, reset and calibrate methods pass axis id, target, speed and a function
    ''' code to the .AchsHand PLC symbols through cAds instead of writing the binary command block
    ''' over this class's own ADS client; AchsStop ignores it and uses both routes.
    ''' </summary>
    Friend onlyPlcFunc As Boolean = False
    Private WithEvents resSet As clsMySettings
    ''' <summary>
    ''' Visibility code per axis, parallel to achsIds and filled by initIds from the stored
    ''' settings; readAchsVal compacts both arrays so their first entries match the visible rows.
    ''' </summary>
    Friend achsVis() As Integer
    ''' <summary>
    ''' Axis ids read from the controller; after compaction, index i holds the id shown in table row
    ''' i.
    ''' </summary>
    Friend achsIds() As Integer
    ''' <summary>
    ''' Forces readAchsVal to read and translate each axis designation. It is set on every rebuild
    ''' and after any error, and cleared after a full pass, so names are read once while values
    ''' refresh every tick.
    ''' </summary>
    Friend readBez As Boolean = True
    ''' <summary>
    ''' True once the id list and rows have been built for the current connection; readAchsVal
    ''' clears it on disconnect and resSet_SettingsSaved clears it so the next tick rebuilds.
    ''' </summary>
    Private isConnected As Boolean
    Private WithEvents tmrUpdate As System.Windows.Forms.Timer
    Private WithEvents ads As TcAdsClient
    Private achsTbl As DataTable
    Private achsDS As DataSet
    Private curAdsState As AdsState
    ''' <summary>
    ''' Set when the constructor could not start ADS or ran in office/externKonfig mode; isRunning
    ''' then reports False.
    ''' </summary>
    Private adsErr As Boolean
    Private frmA As frmAchshand
    ''' <summary>
    ''' Target AMS Net ID from settingADSAmsNetId; an empty value makes Connect use only the port,
    ''' on the local router.
    ''' </summary>
    Private adsNetId As String = ""


    ''' <summary>
    ''' Direction and speed choice for AchsHandStart: Min values send ziel -1.0 with typ 4, Max
    ''' values send +1.0 with typ 3; Slow reads the speed at offset 8, Fast at offset 9.
    ''' </summary>
    Friend Enum enumZielTyp
        none = 0
        MinSlow = 1
        MinFast = 2
        MaxSlow = 3
        MaxFast = 4
    End Enum

    ''' <summary>
    ''' Each step has its own Try, so a failure in one of them (settings, timer, ADS client) leaves
    ''' the others in place; the form reference is needed by the timer tick and by every command
    ''' method.
    ''' </summary>
    Public Sub New(ByVal frm As frmAchshand)
        Dim state As AmsRouterState
        Dim flag(0) As Boolean
        Dim nErr As Integer

        adsErr = False

        Try
            ' In office or external-configuration mode only the empty table is built, so the grid
            ' still has its columns. No timer or ADS client is created, and adsErr marks the
            ' controller as unavailable.
            If office Or externKonfig Then
                createAchsDb()
                adsErr = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            adsNetId = settingADSAmsNetId
            ' Small placeholder arrays so the fields are not Nothing before readAchsVal replaces
            ' them with the real id list.
            ReDim achsVis(1)
        Catch ex As Exception
        End Try

        Try
            ReDim achsIds(1)
        Catch ex As Exception
        End Try

        Try
            ' Settings store for the per-axis visibility values; its SettingsSaved event triggers
            ' a rebuild of the axis list.
            resSet = New clsMySettings("Achshand")
        Catch ex As Exception

        End Try

        Try
            frmA = frm

            ' The Forms timer ticks on the UI thread every 200 ms, so tmrUpdate_Tick can touch the
            ' grid directly; it starts at once, but each tick returns early while the form is
            ' hidden.
            tmrUpdate = New System.Windows.Forms.Timer
            tmrUpdate.Interval = 200
            tmrUpdate.Enabled = True
            createAchsDb()
        Catch ex As Exception
        End Try

        ' A new client is connected only when the router reports Start and flagDebug is off; port
        ' 500 is passed to Connect, together with the Net ID when one is configured. Any other
        ' router state, a client that already reports connected, or an exception sets adsErr.
        Try
            ads = New TcAdsClient
            state = ads.RouterState

            If state = AmsRouterState.Start Then
                If Not ads.IsConnected Then
                    If Not flagDebug Then

                        If adsNetId <> "" Then
                            ads.Connect(adsNetId, 500)
                        Else
                            ads.Connect(500)
                        End If
                    End If
                Else
                    adsErr = True
                End If
            Else
                adsErr = True
            End If
        Catch ex As Exception
            adsErr = True
        End Try
    End Sub
    ''' <summary>
    ''' Returns one visibility value per id, in the same order. ReDim ret(i) makes i+1 elements and
    ''' the Preserve shrinks the array to exactly i, e.g. 3 ids give ret(0..2). initIds is bound to
    ''' ret before the loop, and because arrays are references, the values filled in afterwards are
    ''' also in the returned array.
    ''' </summary>
    Private Function initIds(ByVal ids() As Integer) As Integer()
        Dim i As Integer
        Dim ret() As Integer
        Dim idStr As String

        i = ids.LongCount
        ReDim ret(i)
        Try
            ReDim Preserve ret(i - 1)
        Catch ex As Exception
        End Try

        Try
            initIds = ret
            i = 0
            For Each id As Integer In ids
                ' One setting per axis, keyed by its id; e.g. id 7 uses "AchsID:7 Row 0:invisible
                ' 1:locked", with "2" passed as the value to add. Val turns the returned text into
                ' a number, and non-numeric text becomes 0, which readAchsVal treats as hidden.
                idStr = resSet.add("AchsID:" & id.ToString & " Row 0:invisible 1:locked", "2")
                ret(i) = Val(idStr)
                i = i + 1
            Next
        Catch ex As Exception
        End Try
        Return initIds
    End Function
    ''' <summary>
    ''' Releases the table contents, the ADS client and the timer, each in its own Try so one
    ''' failure does not stop the rest; the timer is disabled before it is disposed.
    ''' </summary>
    Public Sub close()
        Try
            If achsDS IsNot Nothing Then
                achsDS.Clear()

            End If

        Catch ex As Exception

        End Try
        Try
            If ads IsNot Nothing Then
                ads.Dispose()
                ads = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            If tmrUpdate IsNot Nothing Then
                tmrUpdate.Enabled = False
                tmrUpdate.Dispose()
                tmrUpdate = Nothing
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' True only when not in office mode, no adsErr was set, the router is started, the client is
    ''' connected, and TryReadState returns 0 with state Run; any other outcome or an exception
    ''' gives False. The setter ignores its value.
    ''' </summary>
    Public Property isRunning() As Boolean
        Get
            If office Then
                isRunning = False
                Exit Property
            End If
            isRunning = False
            Try
                If adsErr = True Then Exit Property
                If ads.RouterState = AmsRouterState.Start Then
                    If ads.IsConnected Then
                        Dim readState As AdsErrorCode
                        Dim stInfo As StateInfo
                        readState = ads.TryReadState(stInfo)

                        If readState = 0 Then
                            If stInfo.AdsState = AdsState.Run Then
                                isRunning = True
                            End If
                        Else

                        End If
                    End If
                End If

            Catch ex As Exception

            End Try
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    ''' <summary>
    ''' Returns the default view of the axis table for grid binding, filtered by the comma-separated
    ''' ids in achsFilter, or Nothing when no dataset exists.
    ''' </summary>
    Public Function dataSource() As DataView
        Dim filter As String
        Dim laId As String
        Dim ids() As String
        Dim achsId As Integer
        dataSource = Nothing
        Try
            If achsDS Is Nothing Then Exit Function
            ' The dataset's table lookup ignores case when there is no exact match, so "achsTable"
            ' finds the table created as "AchsTable". The filter is cleared first, so the
            ' unfiltered view is the result if the next block fails.
            achsDS.Tables("achsTable").DefaultView.RowFilter = ""
            dataSource = achsDS.Tables("achsTable").DefaultView
        Catch
        End Try
        Try
            filter = achsFilter
            ids = Split(filter, ",")
            ' A filter is built only when achsFilter contains at least one comma; e.g. "3,0,7"
            ' gives "[Achs-ID]=3 or [Achs-ID]=7", with ids of 0 or below skipped. Without a comma
            ' the text is used unchanged as the row filter expression.
            If ids.GetUpperBound(0) > 0 Then
                filter = ""
                For Each laId In ids
                    achsId = 0
                    ' A non-numeric entry throws here; the error is logged and the view falls back
                    ' to no filter.
                    achsId = CInt(laId)
                    If achsId > 0 Then
                        If filter <> "" Then filter = filter & " or "
                        filter = filter & "[Achs-ID]=" & CStr(achsId)
                    End If
                Next
            End If
            achsDS.Tables("achsTable").DefaultView.RowFilter = filter
            dataSource = achsDS.Tables("achsTable").DefaultView
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error set Filter:" & achsFilter & vbCrLf, True)
            achsDS.Tables("achsTable").DefaultView.RowFilter = ""
            dataSource = achsDS.Tables("achsTable").DefaultView
        End Try
    End Function
    ''' <summary>
    ''' Always returns an empty string, so binding uses the view from dataSource without a member
    ''' name.
    ''' </summary>
    Public Function dataMember() As String
        dataMember = ""
        Try
            dataMember = ""
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Builds the schema of the axis table: a Short Achs-ID column, which readAchsVal writes and
    ''' dataSource filters on, plus string columns (the default type when none is given) for
    ''' designation, values, error, enable bits, override and limits. Because the other columns are
    ''' strings, the cells can hold either formatted numbers or "Error: " texts.
    ''' </summary>
    Private Sub createAchsDb()
        Dim dataColumn As DataColumn
        Dim dtAchsTable As DataTable
        Dim theKeys(0) As DataColumn
        Dim ds As DataSet

        '== 0: Create a new DataSet  variable. ==========================================
        ds = New DataSet("AchsDataSet")

        '== 1: Create a new DataTable variable  =========================================
        dtAchsTable = New DataTable("AchsTable")

        '== 2: Define and add a new Column  =============================================
        dataColumn = New DataColumn("Achs-ID", GetType(Short))
        theKeys(0) = dataColumn
        dtAchsTable.Columns.Add(dataColumn)
        '== 2: Define and add a new Column  =============================================
        dataColumn = New DataColumn("Achs-Bezeichnung")
        dtAchsTable.Columns.Add(dataColumn)
        '== 2: Define and add a new Column  =============================================
        dataColumn = New DataColumn("Istwert")
        dtAchsTable.Columns.Add(dataColumn)
        '== 2: Define and add a new Column  =============================================
        dataColumn = New DataColumn("Sollwert")
        dtAchsTable.Columns.Add(dataColumn)
        '== 2: Define and add a new Column  =============================================
        dataColumn = New DataColumn("Fehler")
        dtAchsTable.Columns.Add(dataColumn)
        '== 2: Define and add a new Column  =============================================
        dataColumn = New DataColumn("Frg")
        dtAchsTable.Columns.Add(dataColumn)
        '== 2: Define and add a new Column  =============================================
        dataColumn = New DataColumn("Override")
        dtAchsTable.Columns.Add(dataColumn)
        '== 2: Define and add a new Column  =============================================
        dataColumn = New DataColumn("MOD-Istwert")
        dtAchsTable.Columns.Add(dataColumn)
        '== 2: Define and add a new Column  =============================================
        dataColumn = New DataColumn("Min")
        dtAchsTable.Columns.Add(dataColumn)
        '== 2: Define and add a new Column  =============================================
        dataColumn = New DataColumn("Max")

        dtAchsTable.Columns.Add(dataColumn)
        '== 3: Add the table to the DataSet  ============================================
        ds.Tables.Add(dtAchsTable)

        ' The fields are assigned only after the table is complete; readAchsVal adds and removes
        ' rows on achsTbl, which is the same object that dataSource exposes through achsDS.
        achsDS = ds
        achsTbl = dtAchsTable

    End Sub
    ''' <summary>
    ''' For each tick: skip while the form is hidden or a previous tick is still running, reconnect
    ''' if needed, disable the grid when there is no connection or the router is not started, and
    ''' otherwise refresh the values through readAchsVal.
    ''' </summary>
    Private Sub tmrUpdate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick

        ' Static keeps the flag across ticks; once set, it is cleared at the label ende on every
        ' path.
        Static running As Boolean
        Try
            If Not frmA.Visible Then Exit Sub
            If running Then Exit Sub
        Catch

        End Try
        running = True
        Try
            ' Same connect logic as the constructor; a failed attempt is retried silently on the
            ' next tick.
            If Not ads.IsConnected Then
                If Not flagDebug Then

                    If adsNetId <> "" Then
                        ads.Connect(adsNetId, 500)
                    Else
                        ads.Connect(500)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            If Not ads.IsConnected Then
                ' The grid stays visible but is disabled while there is no usable connection.
                frmA.grid.Enabled = False
                frmA.grid.Visible = True
                ' Clearing isConnected makes the next successful readAchsVal rebuild the axis list
                ' and re-read the designations.
                isConnected = False
                GoTo ende
            End If
            If ads.RouterState <> AmsRouterState.Start Then
                frmA.grid.Enabled = False
                frmA.grid.Visible = True
                isConnected = False
                GoTo ende
            End If
            frmA.grid.Visible = True
            frmA.grid.Enabled = True
        Catch ex As Exception
            GoTo ende
        End Try

        Try
            readAchsVal()
        Catch
        End Try
ende:
        running = False
    End Sub
#Region " Properties "



#End Region
    ''' <summary>
    ''' Refreshes the axis table from the controller. When isConnected is False, it first reads the
    ''' axis count (4 bytes, index group 4352 offset 3), then count*4 bytes of ids (offset 51). It
    ''' gets visibility through initIds, sizes the table to the count and removes the hidden rows. A
    ''' short read leaves isConnected False, so the next tick tries again. Each row is then filled
    ''' from per-axis index groups built from a base plus the axis id.
    ''' </summary>
    Private Sub readAchsVal()
        Dim theAchs As DataRow
        Dim adsRet As Int32
        Dim adsStream As AdsStream
        Dim reader As AdsBinaryReader
        Dim achsId As Int32
        Dim achsNum As Int32
        Dim i, j As Integer
        Dim ex As Exception
        Dim achsFunkt As Integer
        If office Then Exit Sub
        Try
            adsStream = Nothing
            achsNum = 0
            If Not ads.IsConnected Then
                isConnected = False
                Exit Sub
            End If
            If Not isConnected Then
                readBez = True
                adsStream = New AdsStream(4)
                reader = New AdsBinaryReader(adsStream)
                adsRet = ads.Read(4352, 3, adsStream)
                If adsRet = 4 Then
                    achsNum = reader.ReadInt32
                    ' An achsNum of 0 gives ReDim achsIds(-1), an empty array, and later an empty
                    ' table.
                    ReDim achsIds(achsNum - 1)
                Else
                    Exit Sub
                End If
                adsStream = New AdsStream(achsNum * 4)
                reader = New AdsBinaryReader(adsStream)
                adsRet = ads.Read(4352, 51, adsStream)
                If adsRet = achsNum * 4 Then
                    For i = 0 To achsNum - 1
                        achsIds(i) = reader.ReadInt32
                    Next
                Else
                    Exit Sub
                End If

                Try
                    achsVis = initIds(achsIds)
                Catch ex

                End Try

                ' If initIds failed, the arrays differ in length and the rebuild stops here with
                ' isConnected still False.
                If achsIds.LongCount <> achsVis.LongCount Then
                    Exit Sub
                End If

                ' Rows are added or removed until there is exactly one per axis reported by the
                ' controller; their content is overwritten below.
                While achsTbl.Rows.Count < achsNum
                    theAchs = achsTbl.NewRow
                    achsTbl.Rows.Add(theAchs)
                End While
                While achsTbl.Rows.Count > achsNum
                    achsTbl.Rows.Remove(achsTbl.Rows(0))
                End While

                ' One row is deleted for each hidden axis. Delete on a row still in the Added
                ' state takes it out of the collection at once. Which row goes does not matter,
                ' because every remaining row gets its id again below; e.g. 5 axes with 2 hidden
                ' leave 3 rows.
                For i = 0 To achsNum - 1
                    If achsVis(i) = 0 Then achsTbl.Rows(0).Delete()
                Next

                ' Compaction moves visible ids and codes to the front in their original order, so
                ' index j lines up with row j; e.g. codes 2,0,1 for ids 4,5,6 leave ids 4 and 6 in
                ' positions 0 and 1. Entries past j keep old values, and the row loop never
                ' reaches them because it stops at the row count.
                j = 0
                For i = 0 To achsNum - 1
                    If achsVis(i) <> 0 Then
                        achsIds(j) = achsIds(i)
                        achsVis(j) = achsVis(i)
                        j = j + 1
                    End If
                Next
                ' Set only after the whole rebuild has succeeded.
                isConnected = True
            End If
            i = 0
            ' Values are read for each row on every tick; rows with an id of 0 or below keep only
            ' their id.
            For Each theAchs In achsTbl.Rows
                theAchs.Item("Achs-ID") = achsIds(i)
                achsId = achsIds(i)
                If achsId > 0 Then
                    If readBez Then
                        ' Designation: up to 50 bytes from group 16384 + id at offset 2, read as a
                        ' PLC string of the returned length and passed through the System resource
                        ' set for translation.
                        adsStream = New AdsStream(50)
                        reader = New AdsBinaryReader(adsStream)
                        adsRet = ads.Read(16384 + achsId, 2, adsStream)
                        If adsRet >= 0 Then
                            Dim theStr As String = reader.ReadPlcString(adsRet)
                            res.resName = "System"
                            theAchs.Item("Achs-Bezeichnung") = res.resStr(theStr, clsResourceKeys.cellText)
                        Else
                            theAchs.Item("Achs-Bezeichnung") = "Error: " & adsRet
                            readBez = True
                        End If
                    End If
                    adsStream = New AdsStream(8)
                    reader = New AdsBinaryReader(adsStream)
                    ' Istwert (offset 2), MOD-Istwert (offset 65539, i.e. 256*256+3) and Sollwert
                    ' (offset 10) all come from group 16384 + 256 + id, e.g. 16645 for axis 5.
                    ' Each read expects 8 bytes, formatted with two decimals; otherwise the cell
                    ' shows "Error: " and the byte count.
                    adsRet = ads.Read(16384 + 256 + achsId, 2, adsStream)
                    If adsRet = 8 Then
                        theAchs.Item("Istwert") = reader.ReadDouble.ToString("0.00")
                    Else
                        theAchs.Item("Istwert") = "Error: " & adsRet
                    End If
                    adsStream = New AdsStream(8)
                    reader = New AdsBinaryReader(adsStream)
                    adsRet = ads.Read(16384 + 256 + achsId, 256 * 256 * 1 + 3, adsStream)
                    If adsRet = 8 Then
                        theAchs.Item("MOD-Istwert") = reader.ReadDouble.ToString("0.00")
                    Else
                        theAchs.Item("MOD-Istwert") = "Error: " & adsRet
                    End If

                    adsStream = New AdsStream(8)
                    reader = New AdsBinaryReader(adsStream)
                    ' Min and Max come from group 16384 + id, at offsets 65549 and 65550.
                    adsRet = ads.Read(16384 + achsId, 256 * 256 * 1 + 13, adsStream)
                    If adsRet = 8 Then
                        theAchs.Item("Min") = reader.ReadDouble.ToString("0.00")
                    Else
                        theAchs.Item("Min") = "Error: " & adsRet
                    End If

                    adsStream = New AdsStream(8)
                    reader = New AdsBinaryReader(adsStream)
                    adsRet = ads.Read(16384 + achsId, 256 * 256 * 1 + 14, adsStream)
                    If adsRet = 8 Then
                        theAchs.Item("Max") = reader.ReadDouble.ToString("0.00")
                    Else
                        theAchs.Item("Max") = "Error: " & adsRet
                    End If

                    adsStream = New AdsStream(8)
                    reader = New AdsBinaryReader(adsStream)
                    adsRet = ads.Read(16384 + 256 + achsId, 10, adsStream)
                    If adsRet = 8 Then
                        theAchs.Item("Sollwert") = reader.ReadDouble.ToString("0.00")
                    Else
                        theAchs.Item("Sollwert") = "Error: " & adsRet
                    End If

                    adsStream = New AdsStream(4)
                    reader = New AdsBinaryReader(adsStream)
                    ' Error code, enable bits and override are 4-byte values from group 16384 +
                    ' 768 + id, e.g. 17157 for axis 5, at offsets 177, 1 and 33.
                    adsRet = ads.Read(16384 + 768 + achsId, 177, adsStream)
                    If adsRet = 4 Then
                        theAchs.Item("Fehler") = reader.ReadInt32
                    Else
                        theAchs.Item("Fehler") = "Error: " & adsRet
                    End If
                    adsStream = New AdsStream(4)
                    reader = New AdsBinaryReader(adsStream)
                    adsRet = ads.Read(16384 + 768 + achsId, 1, adsStream)
                    If adsRet = 4 Then

                        achsFunkt = reader.ReadInt32
                        ' Only the low three bits are kept, and bits 1 and 2 swap places: bit 0
                        ' stays, bit 1 becomes value 4 and bit 2 becomes value 2. E.g. achsFunkt 3
                        ' gives antw 3; r starts at 1, bit 1 adds 4, so Frg shows 5.
                        Dim antw As Integer = achsFunkt And 7
                        Dim r As Integer = antw And 1
                        If (antw And 2) = 2 Then
                            r = r Or 4
                        End If
                        If (antw And 4) = 4 Then
                            r = r Or 2
                        End If

                        theAchs.Item("Frg") = r
                    Else
                        theAchs.Item("Frg") = "Error: " & adsRet
                    End If
                    adsStream = New AdsStream(4)
                    reader = New AdsBinaryReader(adsStream)
                    adsRet = ads.Read(16384 + 768 + achsId, 33, adsStream)
                    If adsRet = 4 Then
                        ' The raw value is divided by 10000, e.g. 1000000 shows as "100 %".
                        theAchs.Item("Override") = CStr(CDbl(reader.ReadInt32 / 10000)) & " %"
                    Else
                        theAchs.Item("Override") = "Error: " & adsRet
                    End If
                End If
                i = i + 1
            Next
            ' Reached only after every row was processed, so names are not read again until the
            ' next rebuild or error.
            readBez = False
        Catch ex1 As Exception
            ' Any exception re-enables designation reads for the next tick; errors whose
            ' Err.Number is 5 are not reported.
            readBez = True
            If Err.Number <> 5 Then
                cLog.msgBoxComm(ex1, "Error reading axle values !", True)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Command block for TwinCAT 2 starts, serialised field by field in this order: Int32 typ,
    ''' Double ziel, Double geschw, Int16 endlUeberw, 22 bytes through AdsBinaryWriter.
    ''' </summary>
    Public Structure structAchsStart
        Dim typ As Integer
        Dim ziel As Double
        Dim geschw As Double
        Dim endlUeberw As Short
    End Structure
    ''' <summary>
    ''' Asks for target and speed for the selected axis and starts a move with typ 1; TwinCAT 3 is
    ''' handed to AchsStartTC3. The speed field is prefilled from group 16384 + id at offset 9. A
    ''' short read ends the method before any dialog is shown, while an exception there continues
    ''' with speed 1.
    ''' </summary>
    Public Sub AchsStart()
        Dim s As String = ""
        Dim sgeschw As String = ""
        Dim theData As structAchsStart
        Dim adsStream As AdsStream
        Dim reader As AdsBinaryReader
        Dim writer As AdsBinaryWriter
        Dim adsRet As Integer
        Dim achsId As Integer = 0
        Dim achsGrp As String = ""
        Try
            If office Then Exit Sub

            If TwinCATVersion = 3 Then
                AchsStartTC3()
                Exit Sub
            End If

            achsId = 0
            ' The axis id comes from the id column of the grid's current row; an id of 0 ends the
            ' method, and an unparsable value throws into the outer handler.
            achsId = CInt(frmA.grid.Columns("Achs-ID").CellValue(frmA.grid.Row).ToString)

            If achsId = 0 Then Exit Sub

            Try
                achsGrp = ""
                ' The designation is only passed to the input dialog; a failure leaves it empty.
                achsGrp = frmA.grid.Columns("Achs-Bezeichnung").CellValue(frmA.grid.Row).ToString
            Catch
            End Try

            Try
                adsStream = New AdsStream(8)
                reader = New AdsBinaryReader(adsStream)
                adsRet = ads.Read(16384 + achsId, 9, adsStream)
                If adsRet <> 8 Then Exit Sub
                theData.geschw = reader.ReadDouble
            Catch ex As Exception
            End Try

            ' A zero speed is replaced by 1 both for the prefilled value and after parsing, so 0
            ' is never sent.
            If theData.geschw = 0 Then theData.geschw = 1

            sgeschw = theData.geschw.ToString

            Try
                Using dlg As New frmInputModal(res.resStr("Sollwert:"), s, achsGrp, True, res.resStr("Geschwindigkeit:"), sgeschw)
                    dlg.ShowDialog()
                    ' Cancelling leaves s empty, which ends the method before anything is written.
                    If dlg.OK Then
                        s = dlg.txtInput1.Text
                        sgeschw = dlg.txtInput2.Text
                    Else
                        s = ""
                    End If
                End Using
            Catch
            End Try

            If s = "" Then Exit Sub
            theData.typ = 1
            Try
                ' CDbl parses with the current culture, so the decimal separator must match it;
                ' invalid text only logs a message and ends the method.
                theData.ziel = CDbl(s)
            Catch ex As Exception
                cLog.msgBoxComm("Input Error " & res.resStr("Sollwert:") & " " & s)
                Exit Sub
            End Try
            Try
                theData.geschw = CDbl(sgeschw)
            Catch ex As Exception
                cLog.msgBoxComm("Input Error " & res.resStr("Geschwindigkeit:") & " " & sgeschw)
                Exit Sub
            End Try
            If theData.geschw = 0 Then theData.geschw = 1
            ' PLC route: the symbol values are written first and Start last, with Func 4 and
            ' Richtung 0 for this kind of start.
            If onlyPlcFunc Then
                cAds.WriteToPLC(".AchsHand.Sollw", theData.ziel, False)
                cAds.WriteToPLC(".AchsHand.Geschw", theData.geschw, False)
                cAds.WriteToPLC(".AchsHand.Richtung", 0, False)
                cAds.WriteToPLC(".AchsHand.AchsId", achsId, False)
                cAds.WriteToPLC(".AchsHand.Func", 4, False)
                cAds.WriteToPLC(".AchsHand.Start", True, False)
                cLog.msgBoxComm("PLC-Start ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId, False)
            Else
                ' Direct route: the block is written to group 16896 + id at offset 32, e.g. 16901
                ' for axis 5; endlUeberw is never set here, so it goes out as 0.
                adsStream = New AdsStream(Len(theData))
                writer = New AdsBinaryWriter(adsStream)
                writer.Write(theData.typ)
                writer.Write(theData.ziel)
                writer.Write(theData.geschw)
                writer.Write(theData.endlUeberw)
                ads.Write(16896 + achsId, 32, adsStream)
                cLog.msgBoxComm("Start Sollwert Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & "  Endlagenüberw.:" & theData.endlUeberw, False)
            End If

        Catch ex As Exception
            cLog.msgBoxComm(ex, "Start Sollwert Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & "  Endlagenüberw.:" & theData.endlUeberw, True)
        End Try
    End Sub
    ''' <summary>
    ''' TwinCAT 3 layout: Int32 typ, then an Int32 res that is never set and goes out as 0, then
    ''' Double ziel and Double geschw, 24 bytes in total, so both doubles start at 8-byte offsets.
    ''' </summary>
    Public Structure structAchsStartTC3
        Dim typ As Integer
        Dim res As Integer
        Dim ziel As Double
        Dim geschw As Double
    End Structure
    ''' <summary>
    ''' Same flow as AchsStart, without the end-position field. If the speed read throws, it is
    ''' logged and adsRet stays 0, so the method ends before the dialog.
    ''' </summary>
    Public Sub AchsStartTC3()
        Dim s As String = ""
        Dim sgeschw As String = ""
        Dim theData As structAchsStartTC3
        Dim adsStream As AdsStream
        Dim reader As AdsBinaryReader
        Dim writer As AdsBinaryWriter
        Dim adsRet As Integer
        Dim achsId As Integer = 0
        Dim achsGrp As String = ""
        Try
            If office Then Exit Sub
            achsId = 0
            achsId = CInt(frmA.grid.Columns("Achs-ID").CellValue(frmA.grid.Row).ToString)

            If achsId = 0 Then Exit Sub

            Try
                achsGrp = ""
                achsGrp = frmA.grid.Columns("Achs-Bezeichnung").CellValue(frmA.grid.Row).ToString
            Catch
            End Try

            Try
                adsStream = New AdsStream(8)
                reader = New AdsBinaryReader(adsStream)
                Try
                    adsRet = ads.Read(16384 + achsId, 9, adsStream)
                Catch ex As Exception
                    cLog.msgBoxComm(ex, "Start Sollwert Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(ADS.Read)", True)
                End Try
                If adsRet <> 8 Then Exit Sub
                theData.geschw = reader.ReadDouble
                If theData.geschw = 0 Then theData.geschw = 1
            Catch ex As Exception
            End Try

            sgeschw = theData.geschw.ToString

            Try
                Using dlg As New frmInputModal(res.resStr("Sollwert:"), s, achsGrp, True, res.resStr("Geschwindigkeit:"), sgeschw)
                    dlg.ShowDialog()
                    If dlg.OK Then
                        s = dlg.txtInput1.Text
                        sgeschw = dlg.txtInput2.Text
                    Else
                        s = ""
                    End If
                End Using
            Catch
            End Try

            If s = "" Then Exit Sub
            theData.typ = 1
            Try
                theData.ziel = CDbl(s)
            Catch ex As Exception
                cLog.msgBoxComm("Input Error " & res.resStr("Sollwert:") & " " & s)
                Exit Sub
            End Try
            Try
                theData.geschw = CDbl(sgeschw)
            Catch ex As Exception
                cLog.msgBoxComm("Input Error " & res.resStr("Geschwindigkeit:") & " " & sgeschw)
                Exit Sub
            End Try
            If theData.geschw = 0 Then theData.geschw = 1
            If onlyPlcFunc Then
                cAds.WriteToPLC(".AchsHand.Sollw", theData.ziel, False)
                cAds.WriteToPLC(".AchsHand.Geschw", theData.geschw, False)
                cAds.WriteToPLC(".AchsHand.Richtung", 0, False)
                cAds.WriteToPLC(".AchsHand.AchsId", achsId, False)
                cAds.WriteToPLC(".AchsHand.Func", 4, False)
                cAds.WriteToPLC(".AchsHand.Start", True, False)
                cLog.msgBoxComm("PLC-Start ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId, False)
            Else
                adsStream = New AdsStream(Len(theData))
                writer = New AdsBinaryWriter(adsStream)
                writer.Write(theData.typ)
                writer.Write(theData.res)
                writer.Write(theData.ziel)
                writer.Write(theData.geschw)
                Try
                    ' A failed write is logged, and the start message below is still logged as
                    ' well.
                    ads.Write(16896 + achsId, 32, adsStream)
                Catch ex As Exception
                    cLog.msgBoxComm(ex, "Start Sollwert Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(ADS.Write)", True)
                End Try
                cLog.msgBoxComm("Start Sollwert Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId, False)
            End If

        Catch ex As Exception
            cLog.msgBoxComm(ex, "Start Sollwert Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId, True)
        End Try
    End Sub
    ''' <summary>
    ''' The four wrappers fix the target type for AchsHandStart and log any exception it lets
    ''' through.
    ''' </summary>
    Public Sub AchsHandStartMinSlow()
        Try
            AchsHandStart(enumZielTyp.MinSlow)
        Catch e As Exception
            cLog.msgBoxComm(e, True)
        End Try
    End Sub
    Public Sub AchsHandStartMinFast()
        Try
            AchsHandStart(enumZielTyp.MinFast)
        Catch e As Exception
            cLog.msgBoxComm(e, True)
        End Try
    End Sub
    Public Sub AchsHandStartMaxSlow()
        Try
            AchsHandStart(enumZielTyp.MaxSlow)
        Catch e As Exception
            cLog.msgBoxComm(e, True)
        End Try
    End Sub
    Public Sub AchsHandStartMaxFast()
        Try
            AchsHandStart(enumZielTyp.MaxFast)
        Catch e As Exception
            cLog.msgBoxComm(e, True)
        End Try
    End Sub
    ''' <summary>
    ''' Jogs the selected axis towards its minimum or maximum. It first reads a 2-byte enable word
    ''' from group 16384 + 768 + id at offset 140 (35*4), and goes on only if exactly 2 bytes came
    ''' back and the value is not 0. Speed comes from group 16384 + id (offset 8 for Slow, 9 for
    ''' Fast), with 0 replaced by 1.
    ''' </summary>
    Public Sub AchsHandStart(ByVal zielTyp As enumZielTyp)
        Dim theData As structAchsStart
        Dim adsStream As AdsStream
        Dim reader As AdsBinaryReader
        Dim writer As AdsBinaryWriter
        Dim adsRet As Integer
        Dim Freigabe As Int16
        Dim achsId As Integer = 0
        Try
            If office Then Exit Sub
            If TwinCATVersion = 3 Then
                AchsHandStartTC3(zielTyp)
                Exit Sub
            End If
            achsId = 0
            achsId = CInt(frmA.grid.Columns("Achs-ID").CellValue(frmA.grid.Row).ToString)

            If achsId = 0 Then Exit Sub
            adsStream = New AdsStream(2)
            reader = New AdsBinaryReader(adsStream)
            adsRet = ads.Read(16384 + 768 + achsId, 35 * 4, adsStream)
            Freigabe = reader.ReadInt16
            If adsRet <> 2 Or Freigabe = 0 Then Exit Sub

            adsStream = New AdsStream(8)
            reader = New AdsBinaryReader(adsStream)
            Select Case zielTyp
                Case enumZielTyp.MinSlow
                    adsRet = ads.Read(16384 + achsId, 8, adsStream)
                Case enumZielTyp.MinFast
                    adsRet = ads.Read(16384 + achsId, 9, adsStream)
                Case enumZielTyp.MaxSlow
                    adsRet = ads.Read(16384 + achsId, 8, adsStream)
                Case enumZielTyp.MaxFast
                    adsRet = ads.Read(16384 + achsId, 9, adsStream)
            End Select
            theData.geschw = reader.ReadDouble
            If theData.geschw = 0 Then theData.geschw = 1
            ' The limit value and the end-position flag are read from group 16384 + 4096 + id:
            ' offsets 13 and 11 for Min, 14 and 12 for Max. The limit read into ziel is then
            ' replaced by -1.0 or +1.0, so only the sign goes out, together with typ 4 for Min or
            ' typ 3 for Max.
            Select Case zielTyp
                Case enumZielTyp.MinSlow
                    adsStream = New AdsStream(8)
                    reader = New AdsBinaryReader(adsStream)
                    adsRet = ads.Read(16384 + 4096 + achsId, 13, adsStream)
                    theData.ziel = reader.ReadDouble
                    adsStream = New AdsStream(2)
                    reader = New AdsBinaryReader(adsStream)
                    adsRet = ads.Read(16384 + 4096 + achsId, 11, adsStream)
                    theData.endlUeberw = reader.ReadInt16
                    theData.typ = 4
                    theData.ziel = -1.0#
                Case enumZielTyp.MinFast
                    adsStream = New AdsStream(8)
                    reader = New AdsBinaryReader(adsStream)
                    adsRet = ads.Read(16384 + 4096 + achsId, 13, adsStream)
                    theData.ziel = reader.ReadDouble
                    adsStream = New AdsStream(2)
                    reader = New AdsBinaryReader(adsStream)
                    adsRet = ads.Read(16384 + 4096 + achsId, 11, adsStream)
                    theData.endlUeberw = reader.ReadInt16
                    theData.typ = 4
                    theData.ziel = -1.0#
                Case enumZielTyp.MaxSlow
                    adsStream = New AdsStream(8)
                    reader = New AdsBinaryReader(adsStream)
                    adsRet = ads.Read(16384 + 4096 + achsId, 14, adsStream)
                    theData.ziel = reader.ReadDouble
                    adsStream = New AdsStream(2)
                    reader = New AdsBinaryReader(adsStream)
                    adsRet = ads.Read(16384 + 4096 + achsId, 12, adsStream)
                    theData.endlUeberw = reader.ReadInt16
                    theData.typ = 3
                    theData.ziel = 1.0#
                Case enumZielTyp.MaxFast
                    adsStream = New AdsStream(8)
                    reader = New AdsBinaryReader(adsStream)
                    adsRet = ads.Read(16384 + 4096 + achsId, 14, adsStream)
                    theData.ziel = reader.ReadDouble
                    adsStream = New AdsStream(2)
                    reader = New AdsBinaryReader(adsStream)
                    adsRet = ads.Read(16384 + 4096 + achsId, 12, adsStream)
                    theData.endlUeberw = reader.ReadInt16
                    theData.typ = 3
                    theData.ziel = 1.0#
            End Select
            If onlyPlcFunc Then
                cAds.WriteToPLC(".AchsHand.Sollw", theData.ziel, False)
                cAds.WriteToPLC(".AchsHand.Geschw", theData.geschw, False)
                ' Richtung carries the enum value 1 to 4, and Func is 3 for this kind of start.
                cAds.WriteToPLC(".AchsHand.Richtung", zielTyp, False)
                cAds.WriteToPLC(".AchsHand.AchsId", achsId, False)
                cAds.WriteToPLC(".AchsHand.Func", 3, False)
                cAds.WriteToPLC(".AchsHand.Start", True, False)
                cLog.msgBoxComm("PLC-Manual Start ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId, False)
            Else
                ' Same 22-byte block and target as AchsStart, here with the end-position flag read
                ' above.
                adsStream = New AdsStream(Len(theData))
                writer = New AdsBinaryWriter(adsStream)
                writer.Write(theData.typ)
                writer.Write(theData.ziel)
                writer.Write(theData.geschw)
                writer.Write(theData.endlUeberw)
                ads.Write(16896 + achsId, 32, adsStream)
                cLog.msgBoxComm("Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & "  Endlagenüberw.:" & theData.endlUeberw, False)
            End If

        Catch ex As Exception
            cLog.msgBoxComm(ex, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & "  Endlagenüberw.:" & theData.endlUeberw, True)
        End Try
    End Sub
    ''' <summary>
    ''' TwinCAT 3 variant of AchsHandStart, with the same enable check and speed read but no limit
    ''' or end-position reads. Each step has its own Try and a log text naming the step. A failed
    ''' read of the enable word is only logged, and leaves adsRet or Freigabe at 0, so the check
    ''' that follows stops the method.
    ''' </summary>
    Public Sub AchsHandStartTC3(ByVal zielTyp As enumZielTyp)
        Dim theData As structAchsStartTC3
        Dim adsStream As AdsStream = Nothing
        Dim reader As AdsBinaryReader = Nothing
        Dim writer As AdsBinaryWriter = Nothing
        Dim adsRet As Integer
        Dim Freigabe As Int16
        Dim achsId As Integer = 0
        Try

            If office Then Exit Sub

            achsId = 0
            achsId = CInt(frmA.grid.Columns("Achs-ID").CellValue(frmA.grid.Row).ToString)

            If achsId = 0 Then Exit Sub
            Try
                adsStream = New AdsStream(2)
                reader = New AdsBinaryReader(adsStream)
            Catch e As Exception
                cLog.msgBoxComm(e, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(Build.ReadStillstand)", True)
            End Try
            Try
                adsRet = ads.Read(16384 + 768 + achsId, 35 * 4, adsStream)
            Catch ex As Exception
                cLog.msgBoxComm(ex, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(ADS.ReadStillstand)", True)
            End Try
            Try
                Freigabe = reader.ReadInt16
            Catch ex As Exception
                cLog.msgBoxComm(ex, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(str.ReadStillstand)", True)
            End Try

            If adsRet <> 2 Or Freigabe = 0 Then Exit Sub

            Try
                adsStream = New AdsStream(8)
                reader = New AdsBinaryReader(adsStream)
            Catch e As Exception
                cLog.msgBoxComm(e, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(Build.ReadGeschw)", True)
            End Try

            Select Case zielTyp
                Case enumZielTyp.MinSlow
                    Try
                        adsRet = ads.Read(16384 + achsId, 8, adsStream)
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(ADS.ReadGeschw)", True)
                        Exit Sub
                    End Try
                Case enumZielTyp.MinFast
                    Try
                        adsRet = ads.Read(16384 + achsId, 9, adsStream)
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(ADS.ReadGeschw)", True)
                        Exit Sub
                    End Try
                Case enumZielTyp.MaxSlow
                    Try
                        adsRet = ads.Read(16384 + achsId, 8, adsStream)
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(ADS.ReadGeschw)", True)
                        Exit Sub
                    End Try
                Case enumZielTyp.MaxFast
                    Try
                        adsRet = ads.Read(16384 + achsId, 9, adsStream)
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(ADS.ReadGeschw)", True)
                        Exit Sub
                    End Try
            End Select
            Try
                theData.geschw = reader.ReadDouble
            Catch ex As Exception
                cLog.msgBoxComm(ex, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(str.ReadReschw)", True)
            End Try

            If theData.geschw = 0 Then theData.geschw = 1

            Select Case zielTyp
                Case enumZielTyp.MinSlow
                    theData.typ = 4
                    theData.ziel = -1.0#
                Case enumZielTyp.MinFast
                    theData.typ = 4
                    theData.ziel = -1.0#
                Case enumZielTyp.MaxSlow
                    theData.typ = 3
                    theData.ziel = 1.0#
                Case enumZielTyp.MaxFast
                    theData.typ = 3
                    theData.ziel = 1.0#
            End Select

            If onlyPlcFunc Then
                Try
                    cAds.WriteToPLC(".AchsHand.Sollw", theData.ziel, False)
                    cAds.WriteToPLC(".AchsHand.Geschw", theData.geschw, False)
                    cAds.WriteToPLC(".AchsHand.Richtung", zielTyp, False)
                    cAds.WriteToPLC(".AchsHand.AchsId", achsId, False)
                    cAds.WriteToPLC(".AchsHand.Func", 3, False)
                    cAds.WriteToPLC(".AchsHand.Start", True, False)
                    cLog.msgBoxComm("PLC-Manual Start ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId, False)
                Catch ex As Exception
                    cLog.msgBoxComm(ex, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(PLC.WriteStart)", True)
                End Try
            Else

                ' The 24-byte block goes to group 16896 + id at offset 32, like the other starts.
                ' Failures building the stream or writer end the method; a failed write is logged
                ' and is still followed by the Done message.
                Try
                    adsStream = New AdsStream(Len(theData))
                Catch e As Exception
                    cLog.msgBoxComm(e, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(BuildAdsStream.WriteStart)", True)
                    Exit Sub
                End Try
                Try
                    writer = New AdsBinaryWriter(adsStream)
                Catch e As Exception
                    cLog.msgBoxComm(e, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(BuildAdsBinaryWriter.WriteStart)", True)
                    Exit Sub
                End Try
                Try
                    writer.Write(theData.typ)
                    writer.Write(theData.res)
                    writer.Write(theData.ziel)
                    writer.Write(theData.geschw)
                Catch e As Exception
                    cLog.msgBoxComm(e, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(str.WriteStart)", True)
                    Exit Sub
                End Try
                Try
                    ads.Write(16896 + achsId, 32, adsStream)
                Catch ex As Exception
                    cLog.msgBoxComm(ex, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & vbCrLf & "(ADS.WriteStart)", True)
                End Try
                cLog.msgBoxComm("Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & " (Done)", False)
            End If

        Catch ex As Exception
            cLog.msgBoxComm(ex, "Manual Start Typ:" & theData.typ & " ! Ziel:" & theData.ziel & " Geschw:" & theData.geschw & " ID:" & achsId & " (Ex)", True)
        End Try
    End Sub
    ''' <summary>
    ''' Writes an Int16 0 to group 16896 + id at offset 1, or in PLC mode writes AchsId and Func 1
    ''' with Start False.
    ''' </summary>
    Public Sub AchsReset()
        Dim adsStream As AdsStream
        Dim writer As AdsBinaryWriter
        Dim achsId As Integer = 0
        Try
            If office Then Exit Sub
            achsId = 0
            achsId = CInt(frmA.grid.Columns("Achs-ID").CellValue(frmA.grid.Row).ToString)

            If achsId = 0 Then Exit Sub
            If onlyPlcFunc Then
                cAds.WriteToPLC(".AchsHand.AchsId", achsId, False)
                cAds.WriteToPLC(".AchsHand.Func", 1, False)
                cAds.WriteToPLC(".AchsHand.Start", False, False)
            Else

                adsStream = New AdsStream(2)
                writer = New AdsBinaryWriter(adsStream)
                writer.Write(Convert.ToInt16(0))
                ads.Write(16896 + achsId, 1, adsStream)
            End If

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Same pattern as AchsReset, using offset 16 on the direct route or Func 5 through the PLC
    ''' symbols.
    ''' </summary>
    Public Sub AchsEichen()
        Dim adsStream As AdsStream
        Dim writer As AdsBinaryWriter
        Dim achsId As Integer = 0
        Try
            If office Then Exit Sub
            achsId = 0
            achsId = CInt(frmA.grid.Columns("Achs-ID").CellValue(frmA.grid.Row).ToString)

            If achsId = 0 Then Exit Sub
            If onlyPlcFunc Then
                cAds.WriteToPLC(".AchsHand.AchsId", achsId, False)
                cAds.WriteToPLC(".AchsHand.Func", 5, False)
                cAds.WriteToPLC(".AchsHand.Start", False, False)
            Else
                adsStream = New AdsStream(2)
                writer = New AdsBinaryWriter(adsStream)
                writer.Write(Convert.ToInt16(0))
                ads.Write(16896 + achsId, 16, adsStream)
            End If

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Stops the selected axis by both routes regardless of onlyPlcFunc: an Int16 0 to group 16896
    ''' + id at offset 2, then AchsId, Func 2 and Start False through the PLC symbols. The ADS write
    ''' comes first, so if it throws, the PLC symbols are not written.
    ''' </summary>
    Public Overridable Sub AchsStop()
        Dim adsStream As AdsStream
        Dim writer As AdsBinaryWriter
        Dim achsId As Integer = 0
        Try
            If office Then Exit Sub
            achsId = 0
            achsId = CInt(frmA.grid.Columns("Achs-ID").CellValue(frmA.grid.Row).ToString)

            If achsId = 0 Then Exit Sub
            adsStream = New AdsStream(2)
            writer = New AdsBinaryWriter(adsStream)
            writer.Write(Convert.ToInt16(0))
            ads.Write(16896 + achsId, 2, adsStream)
            cAds.WriteToPLC(".AchsHand.AchsId", achsId, False)
            cAds.WriteToPLC(".AchsHand.Func", 2, False)
            cAds.WriteToPLC(".AchsHand.Start", False, False)
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Same as AchsStop for a given id, without reading the grid or checking for 0.
    ''' </summary>
    Public Overridable Sub AchsStop(ByVal id As Integer)
        Dim adsStream As AdsStream
        Dim writer As AdsBinaryWriter

        Try
            If office Then Exit Sub
            adsStream = New AdsStream(2)
            writer = New AdsBinaryWriter(adsStream)
            writer.Write(Convert.ToInt16(0))
            ads.Write(16896 + id, 2, adsStream)
            cAds.WriteToPLC(".AchsHand.AchsId", id, False)
            cAds.WriteToPLC(".AchsHand.Func", 2, False)
            cAds.WriteToPLC(".AchsHand.Start", False, False)
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Saving the settings may change visibility codes, so the next tick rebuilds the axis list and
    ''' rows.
    ''' </summary>
    Private Sub resSet_SettingsSaved() Handles resSet.SettingsSaved
        isConnected = False
    End Sub


End Class
