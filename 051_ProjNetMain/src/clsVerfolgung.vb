' Shows the positions of a PLC ring buffer as a grid of tiles and keeps their texts current from
' the controller over ADS. Named configurations are loaded when the object is built: Buffer1 to
' Buffer6, plus others found as files. init copies one configuration into the shared public fields
' and rebuilds the empty DataSet. opt switches the active configuration and picks the matching ADS
' connection. A background thread in readVal polls the visible grid rows, reads each position's
' Caption string from the PLC and writes changed texts into the table on the grid's thread.
' drawVerftext paints each cell from that text, which may carry a caption and colours separated by
' '#'; close stops the thread and the ADS connections.
Imports C1.Win.C1TrueDBGrid
Imports System.Drawing.Drawing2D
Imports System.Drawing.StringFormat
Imports C1.Win.C1Report
Imports C1.C1Excel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Drawing.Text

Friend Class clsVerfolgung

    ''' <summary>
    ''' Connection used for all reads and for the default net id and port in init; opt replaces it
    ''' with the connection that matches the active configuration.
    ''' </summary>
    Friend cAds As clsADS
    ''' <summary>
    ''' Owner of the ADS connections; it is created with the name "Verfolgung" in the constructor
    ''' and closed in close.
    ''' </summary>
    Friend cAdsCtrl As clsAdsCtrl
    Private WithEvents tmrUpdate As System.Windows.Forms.Timer
    ''' <summary>
    ''' The active configuration is declared WithEvents so that saving it closes the form through
    ''' resSet_SettingsSaved.
    ''' </summary>
    Private WithEvents resSet As clsMySettings

    Private grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    ''' <summary>
    ''' Polling thread that runs readVal; close sets it to Nothing, and readVal takes that as the
    ''' signal to leave its loop.
    ''' </summary>
    Private th As System.Threading.Thread

    ''' <summary>
    ''' Configurations keyed by buffer name, such as "Buffer1"; opt and addBuffer look entries up by
    ''' that key.
    ''' </summary>
    Private colResSet As Collection

    Public imgl As Collection

    ''' <summary>
    ''' Table bound to the grid, with one row per group of maxCol positions; readVal writes into it
    ''' and createDb replaces it on every init.
    ''' </summary>
    Private Tbl As DataTable
    Private DS As DataSet
    Private adsErr As Boolean
    Private frmA As frmVerfolgung

    ''' <summary>
    ''' Re-entry guard for tmrUpdate_Tick.
    ''' </summary>
    Private au As Boolean
    ''' <summary>
    ''' When True, position numbers run backwards: the first cell shows max and the last shows min,
    ''' in both readVal and drawVerftext.
    ''' </summary>
    Public spiegeln As Boolean = False

    '*****************************************
    '- alle per Profile Io.xse ladbare Parameter -

    Public plc As String
    ''' <summary>
    ''' Target of the active configuration; init starts from cAds's defaults and applies the
    ''' AdsAmsNetId and AdsPortNr settings when they are not empty.
    ''' </summary>
    Public adsNetId As String = ""
    Public adsPort As Integer = 801
    Public plcProdDat As String
    Public plcTeileDat As String
    Public plcTeiledaten As String
    Public plcTeiledatenName As String

    ''' <summary>
    ''' Positions min through max inclusive are shown, maxCol tiles per row; createDb stores the
    ''' number of rows needed in maxRec and lowers maxRow to it.
    ''' </summary>
    Public min As Integer
    Public max As Integer
    Public maxCol As Integer
    Public maxRow As Integer
    Public maxRec As Integer

    '- ende Profile gegebene Parameter -

    Public plcAnwTeileIndx As String
    Public plcAnwTeilePos As String
    Public plcAnwDelPos As String           'PLC-Name Merker für Anwahl Radio-Button Alle Teile löschen
    Public plcAnwDelTeil As String          'PLC-Name Merker für Anwahl Radio-Button Ein-Teil Löschen
    Public plcAnwQuelle As String           'PLC-Name Merker Quelle bei der Neugruppierung
    Public plcAnwZiel As String             'PLC-Name Merker Ziel bei der Neugruppierung
    Public plcAnwWertEing As String         'PLC-Name Merker für die Anwahl der Wert-Eingabe
    Public plcAnwWertEingVal As String      'PLC-Name Merker für die Eingabe von Werten im Feld der Wert-Eingabe

    ''' <summary>
    ''' readVal polls only while this is True; while it is False the thread idles in 500 ms steps.
    ''' </summary>
    Public run As Boolean = False
    ''' <summary>
    ''' Name of the configuration last applied by opt; init clears it, so the next opt call
    ''' reapplies any name.
    ''' </summary>
    Public aktOpt As String = ""

    ''' <summary>
    ''' Makes the named configuration active. init runs before aktOpt is assigned because init
    ''' itself clears aktOpt. The connection is then fetched for the net id and port that init just
    ''' read. An unknown name makes Collection.Item throw before anything changes, so only the
    ''' message box appears.
    ''' </summary>
    Public Sub opt(ByVal opt As String)
        Try
            If aktOpt <> opt Then
                resSet = CType(colResSet.Item(opt), clsMySettings)
                init(resSet)
                cAds = cAdsCtrl.Item(adsNetId, adsPort)
                aktOpt = opt
            End If
        Catch ex As Exception
            cLog.msgBoxComm("Error Show  Verfolgung! Configuration " & opt & " not found!")
        End Try
    End Sub

    ''' <summary>
    ''' Starts the polling thread, creates the ADS controller with its first connection, then loads
    ''' every configuration. Each init overwrites the shared fields, so only the last call decides
    ''' the state: Buffer1 is applied last and is active after construction. Each block has its own
    ''' Try, so a failure in one does not stop the later ones.
    ''' </summary>
    Public Sub New(ByVal frm As frmVerfolgung, ByVal dbGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Dim adsErr(0) As Boolean

        Me.adsErr = False

        Try
            Me.frmA = frm

            ' IsBackground lets the process end without waiting for this thread; readVal idles in
            ' 500 ms steps until run is set.
            th = New System.Threading.Thread(AddressOf Me.readVal)
            th.IsBackground = True
            th.Start()

            Me.grid = dbGrid

        Catch ex As System.Exception

        End Try
        Try
            imgl = New Collection
        Catch ex As System.Exception

        End Try
        Try
            'prepare plc read and write
            Me.cAdsCtrl = New clsAdsCtrl("Verfolgung")
            ' Connection at index 0; init needs it for the default net id and port before opt
            ' picks a specific one.
            Me.cAds = cAdsCtrl.Item(CShort(0))
        Catch ex As System.Exception

        End Try

        Try
            colResSet = New Collection
            ' The six standard configurations are registered under fixed keys, and init runs on
            ' each one once.
            colResSet.Add(New clsMySettings("Verfolgung~Buffer1"), "Buffer1")
            init(CType(Me.colResSet.Item("Buffer1"), clsMySettings))

            colResSet.Add(New clsMySettings("Verfolgung~Buffer2"), "Buffer2")
            init(CType(Me.colResSet.Item("Buffer2"), clsMySettings))

            colResSet.Add(New clsMySettings("Verfolgung~Buffer3"), "Buffer3")
            init(CType(Me.colResSet.Item("Buffer3"), clsMySettings))

            colResSet.Add(New clsMySettings("Verfolgung~Buffer4"), "Buffer4")
            init(CType(Me.colResSet.Item("Buffer4"), clsMySettings))

            colResSet.Add(New clsMySettings("Verfolgung~Buffer5"), "Buffer5")
            init(CType(Me.colResSet.Item("Buffer5"), clsMySettings))

            colResSet.Add(New clsMySettings("Verfolgung~Buffer6"), "Buffer6")
            init(CType(Me.colResSet.Item("Buffer6"), clsMySettings))

            Try
                'jetzt Konfigurationen mit 2 Buffer anlegen
                Dim afErg() As String = IO.Directory.GetFiles(appPath & "\System", "Verfolgung~*.xse")

                If afErg.Count <> 0 Then
                    For Each sf As String In afErg
                        Dim sfTitle As String = IO.Path.GetFileNameWithoutExtension(sf)
                        Dim asf() As String = sfTitle.Split(CType("~", Char))
                        ' Only names with exactly one '~' qualify, and the prefix is compared
                        ' case-insensitively. The standard six are skipped because they are
                        ' already loaded.
                        If asf.GetLength(0) = 2 Then
                            If asf(0).ToUpper = "VERFOLGUNG" Then
                                Select Case asf(1)
                                    Case "Buffer1", "Buffer2", "Buffer3", "Buffer4", "Buffer5", "Buffer6"
                                        Continue For
                                    Case Else
                                        ' A name is accepted only if it is longer than seven
                                        ' characters and ends in Buffer1 to Buffer6. For example,
                                        ' Verfolgung~LineABuffer2.xse is stored under key
                                        ' LineABuffer2 and adds a user function ShowLineABuffer2
                                        ' under Teileverfolgung. Names with other endings are
                                        ' ignored.
                                        If asf(1).Length > 7 Then
                                            Select Case asf(1).Substring(asf(1).Length - 7)
                                                Case "Buffer1"
                                                    res.addUserFkt("Teileverfolgung", "Show" & asf(1), projStyleIcons.StyleIcons.DefIconNames.air_ingang_eingezaehlt)
                                                    colResSet.Add(New clsMySettings(sfTitle), asf(1))
                                                    init(CType(Me.colResSet.Item(asf(1)), clsMySettings))
                                                    Continue For
                                                Case "Buffer2"
                                                    res.addUserFkt("Teileverfolgung", "Show" & asf(1), projStyleIcons.StyleIcons.DefIconNames.air_ingang_eingezaehlt)
                                                    colResSet.Add(New clsMySettings(sfTitle), asf(1))
                                                    init(CType(Me.colResSet.Item(asf(1)), clsMySettings))
                                                    Continue For
                                                Case "Buffer3"
                                                    res.addUserFkt("Teileverfolgung", "Show" & asf(1), projStyleIcons.StyleIcons.DefIconNames.air_ingang_eingezaehlt)
                                                    colResSet.Add(New clsMySettings(sfTitle), asf(1))
                                                    init(CType(Me.colResSet.Item(asf(1)), clsMySettings))
                                                    Continue For
                                                Case "Buffer4"
                                                    res.addUserFkt("Teileverfolgung", "Show" & asf(1), projStyleIcons.StyleIcons.DefIconNames.air_ingang_eingezaehlt)
                                                    colResSet.Add(New clsMySettings(sfTitle), asf(1))
                                                    init(CType(Me.colResSet.Item(asf(1)), clsMySettings))
                                                    Continue For
                                                Case "Buffer5"
                                                    res.addUserFkt("Teileverfolgung", "Show" & asf(1), projStyleIcons.StyleIcons.DefIconNames.air_ingang_eingezaehlt)
                                                    colResSet.Add(New clsMySettings(sfTitle), asf(1))
                                                    init(CType(Me.colResSet.Item(asf(1)), clsMySettings))
                                                    Continue For
                                                Case "Buffer6"
                                                    res.addUserFkt("Teileverfolgung", "Show" & asf(1), projStyleIcons.StyleIcons.DefIconNames.air_ingang_eingezaehlt)
                                                    colResSet.Add(New clsMySettings(sfTitle), asf(1))
                                                    init(CType(Me.colResSet.Item(asf(1)), clsMySettings))
                                                    Continue For
                                            End Select
                                        End If
                                End Select
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try

            ' Any exception in the file scan ends it for the remaining files, yet Buffer1 is still
            ' applied here, so the fields end up reflecting it.
            resSet = CType(Me.colResSet.Item("Buffer1"), clsMySettings)
            init(resSet)
        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Registers or replaces the configuration under buffer, loading settings named resName. An
    ''' existing entry is removed and closed first, because Collection.Add throws on a duplicate
    ''' key. Afterwards Buffer1 is reapplied, because init on the new entry overwrote the shared
    ''' fields. init also cleared aktOpt, so the next opt call loads its target again even when the
    ''' name is unchanged.
    ''' </summary>
    Friend Sub addBuffer(ByVal resName As String, ByVal buffer As String)
        Try
            If colResSet.Contains(buffer) Then
                Try
                    Dim b As clsMySettings = CType(colResSet.Item(buffer), clsMySettings)
                    ' The entry is removed before it is closed, so a failing close still leaves
                    ' the key free for the new entry.
                    colResSet.Remove(buffer)
                    b.close()
                Catch ex As System.Exception
                End Try
            End If

            res.addUserFkt("Teileverfolgung", "Show" & buffer, projStyleIcons.StyleIcons.DefIconNames.air_ingang_eingezaehlt)
            colResSet.Add(New clsMySettings(resName), buffer)

            init(CType(colResSet.Item(buffer), clsMySettings))
        Catch ex As System.Exception

        End Try
        Try
            resSet = CType(Me.colResSet.Item("Buffer1"), clsMySettings)
            init(resSet)
        Catch ex As System.Exception
        End Try

    End Sub


    ''' <summary>
    ''' Copies one configuration into the class fields and rebuilds the DataSet to match. Each value
    ''' is read through resSet.add, which is passed the value to use by default; for example,
    ''' positions 1 to 9 shown in a 3 by 3 grid. Non-numeric text for a position or size makes CType
    ''' throw, which skips the rest of init, including createDb, and shows the error.
    ''' </summary>
    Private Sub init(ByVal resSet As clsMySettings)
        Try
            aktOpt = ""
            Try
                ' If cAds is Nothing, this assignment throws and adsNetId keeps the previous
                ' configuration's value.
                adsNetId = cAds.defaultAdsAmsNetId
                Dim val As String = resSet.add("AdsAmsNetId", "")
                If val <> "" Then
                    adsNetId = val
                End If
            Catch ex As System.Exception
            End Try
            Try
                adsPort = cAds.defaultAdsPortNr
                Dim portVal As String = resSet.add("AdsPortNr", "")

                If portVal <> "" Then
                    ' Val reads the leading number, so "851abc" gives 851 and text without digits
                    ' gives 0.
                    adsPort = Val(portVal)
                End If
            Catch ex As System.Exception
                Try
                    adsPort = cAds.defaultAdsPortNr
                Catch e1 As System.Exception
                End Try
            End Try


            plc = resSet.add("PLCVarRingBuffer", ".ring")               'Ringbuffer-Variable
            plcTeileDat = resSet.add("PLCVarTeiledaten", ".teiledaten")
            plcProdDat = resSet.add("PLCVarProdDat", ".proddat")

            '****************
            If plcTeileDat = "" Then
                ' With an empty PLCVarTeiledaten, the part data is read from the ring variable
                ' itself: .ring and .proddat give .ring[0].proddat and the name ring, with the
                ' leading dot dropped.
                plcTeiledaten = plc & "[0]" & plcProdDat                'Variable für Abruf aktuelle Gutprogrammanwahl
                plcTeiledatenName = plc
                If plcTeiledatenName.StartsWith(".") Then
                    plcTeiledatenName = plcTeiledatenName.Substring(1)
                End If
            Else
                ' Otherwise the separate variable is used; the defaults give
                ' .teiledaten[0].proddat and the name teiledaten.
                plcTeiledaten = plcTeileDat & "[0]" & plcProdDat                'Variable für Abruf aktuelle Gutprogrammanwahl
                plcTeiledatenName = plcTeileDat
                If plcTeiledatenName.StartsWith(".") Then
                    plcTeiledatenName = plcTeiledatenName.Substring(1)
                End If
            End If

            min = CType(resSet.add("RingBuffStartpos", "1"), Integer)           'erste Positionsnummer
            max = CType(resSet.add("RingBuffEndpos", "9"), Integer)             'letzte Positionsnummer
            maxCol = CType(resSet.add("AnzColumns", "3"), Integer)              'Anzahl der Spalten
            maxRow = CType(resSet.add("AnzRows", "3"), Integer)                 'Anzahl der Zeilen

            plcAnwTeileIndx = resSet.add("NameAnwahlTeileindex", "ringservice.aktTeileIndex")       'IndexID für gewählten Ring
            plcAnwTeilePos = resSet.add("NameAnwahlTeileposition", "ringservice.aktTeilePosition")  'Positionsnummer im gewählten Ring
            plcAnwDelPos = resSet.add("NameAnwahlDelPosition", "ringservice.initposition")          'PLC-Name Merker für Anwahl Radio-Button Alle Teile löschen
            plcAnwDelTeil = resSet.add("NameAnwahlDelTeil", "ringservice.deleteteil")               'PLC-Name Merker für Anwahl Radio-Button Ein-Teil Löschen
            plcAnwQuelle = resSet.add("NameAnwahlQuelle", "ringservice.quelle")                     'PLC-Name Merker Quelle bei der Neugruppierung
            plcAnwZiel = resSet.add("NameAnwahlZiel", "ringservice.ziel")                           'PLC-Name Merker Ziel bei der Neugruppierung
            plcAnwWertEing = resSet.add("NameAnwahlWertEing", "ringservice.werteingabe")            'PLC-Name Merker für die Anwahl der Wert-Eingabe
            plcAnwWertEingVal = resSet.add("NameAnwahlWertEingValue", "ringservice.werteingabeVal") 'PLC-Name Merker für die Eingabe von Werten im Feld der Wert-Eingabe

            ' CBool accepts "0" and "1" as numbers as well as True and False text; any other text
            ' throws and skips createDb.
            spiegeln = CBool(resSet.add("PositionsanzeigenSpiegeln", "0"))

            ' Runs last because the row count depends on the min, max and maxCol values just read;
            ' it may also lower maxRow.
            createDb()


        Catch ex As System.Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Stops polling, releases the ADS connections and empties the table. Setting th to Nothing
    ''' matters beyond Abort: readVal checks it and leaves its loop instead of sleeping again. Each
    ''' step has its own Try, so one failure does not skip the later ones.
    ''' </summary>
    Public Sub close()
        Try
            If Not th Is Nothing Then
                th.Abort()
                th = Nothing
            End If

        Catch ex As Exception
        End Try


        Try
            If Not cAdsCtrl Is Nothing Then
                cAdsCtrl.close()
                cAdsCtrl = Nothing
            End If
        Catch ex As System.Exception
        End Try
        Try
            DS.Clear()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Every init creates a new DataSet, so a caller holding an older one does not see data that
    ''' readVal writes later.
    ''' </summary>
    Public Function dataSource() As DataSet
        dataSource = DS
    End Function

    ''' <summary>
    ''' Gives "Table", the one table createDb adds, or an empty string when no DataSet exists yet.
    ''' </summary>
    Public Function dataMember() As String
        Dim dbMember As String = ""
        Try
            dbMember = DS.Tables("Table").TableName
        Catch ex As System.Exception
        End Try
        dataMember = dbMember
    End Function

    ''' <summary>
    ''' Builds a DataSet with one table of maxCol columns and as many empty rows as all positions
    ''' need. Str puts a leading space before non-negative numbers, so the columns are named " 0", "
    ''' 1" and so on. readVal uses Str the same way to address them. The field is set only after the
    ''' table is complete.
    ''' </summary>
    Private Sub createDb()

        Try
            DS = New DataSet("DataSet")
            Dim dc As DataColumn
            Dim Tbl As DataTable = New DataTable("Table")
            Dim z As Integer
            Dim satz As Integer
            Dim Posz As Integer

            For z = 0 To maxCol - 1
                dc = New DataColumn(Str(z))
                Tbl.Columns.Add(dc)
            Next

            DS.Tables.Add(Tbl)

            ' Rows are Posz divided by maxCol, rounded up. The / result is rounded to the nearest
            ' Integer on assignment and raised by one if it is too small: 10 positions in 3
            ' columns give 3.33, stored as 3, then 4 because 3*3 < 10. maxCol 0 makes the
            ' conversion overflow, which ends in the error message.
            Posz = max + 1 - min
            satz = Posz / maxCol
            If (satz * maxCol) < Posz Then satz += 1

            If satz < maxRow Then
                maxRow = satz
            End If
            For z = 0 To satz - 1
                Dim dr As DataRow = Tbl.NewRow
                Tbl.Rows.Add(dr)
            Next
            Me.maxRec = satz
            Me.Tbl = Tbl
        Catch ex As System.Exception
            cLog.msgBoxComm(ex, "Error create DataSet", True)
        End Try

    End Sub

    ''' <summary>
    ''' Returns at once while the form is hidden; au keeps a tick from running while an earlier one
    ''' is still in progress.
    ''' </summary>
    Private Sub tmrUpdate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
        Try
            If Not frmA.Visible Then Exit Sub
        Catch ex As System.Exception
        End Try

        If au = True Then Exit Sub
        au = True

        Try

        Catch ex As Exception
        End Try

        au = False
    End Sub

    ''' <summary>
    ''' Body of the background thread. Each pass waits 500 ms while run is False, the form is hidden
    ''' or the table has no rows. Otherwise it scans the rows currently visible in the grid and then
    ''' sleeps 200 ms. The loop ends when it finds th set to Nothing.
    ''' </summary>
    Private Sub readVal()
        Dim aktRow As DataRow
        Do
            Try
                If Not run Then
                    If Not th Is Nothing Then
                        Threading.Thread.Sleep(500)
                        Continue Do
                    Else
                        Exit Do
                    End If
                End If
            Catch ex As System.Exception
            End Try
            Try
                If Not frmA.Visible Then
                    If Not th Is Nothing Then
                        Threading.Thread.Sleep(500)
                        Continue Do
                    Else
                        Exit Do
                    End If
                End If
            Catch ex As System.Exception
            End Try
            Try
                If Tbl.Rows.Count <= 0 Then
                    If Not th Is Nothing Then
                        Threading.Thread.Sleep(500)
                        Continue Do
                    Else
                        Exit Do
                    End If
                End If
            Catch ex As System.Exception
            End Try
            Try

                Dim aktVal As String
                Dim retVal As String
                Dim oldVal As String
                Dim Changed As Boolean = False
                Dim nr As Integer
                Dim z As Integer
                Dim r As Integer

                nr = min
                z = 0
                r = min

                ' Rows from the grid's first visible row through FirstRow + VisibleRows inclusive
                ' are read; row indexes beyond the table give Nothing and are skipped.
                Dim aktRowT As Integer = grid.Splits(0).FirstRow
                Dim LastRowT As Integer = aktRowT + grid.VisibleRows
                Dim LastColT As Integer = grid.VisibleCols

                For aktRowT = aktRowT To LastRowT
                    Try
                        aktRow = Nothing
                        If Tbl.Rows.Count > aktRowT Then aktRow = Tbl.Rows.Item(aktRowT)
                    Catch ex As System.Exception
                        aktRow = Nothing
                    End Try

                    If Not aktRow Is Nothing Then   'set record an position r
                        Changed = False

                        For z = 0 To maxCol - 1     '0 bis 2 (Col) -> nr von 1 erhöht

                            ' Position of a cell is row times maxCol, plus column, plus min. With
                            ' min 1, max 9 and 3 columns, row 1 column 2 is 1*3+2+1 = 6, or 9-6+1
                            ' = 4 when mirrored. Cells past max in the last row are left
                            ' untouched.
                            nr = (aktRowT * maxCol) + z + min       'positionsnummer
                            If spiegeln Then nr = max - nr + min    'positionsnummer
                            If nr >= min And nr <= max Then

                                aktVal = Str(z)

                                retVal = ""
                                Try
                                    oldVal = aktRow.Item(aktVal).ToString
                                Catch ex As System.Exception
                                    oldVal = ""
                                End Try

                                ' r1 stays -1 while the connection is not running, so such cells
                                ' show the error text just as a failed read of, for example,
                                ' .ring[6].Caption does.
                                Dim r1 As Long = -1
                                If cAds.isRunning Then
                                    r1 = cAds.ReadFromPLC(plc & "[" & nr & "].Caption", retVal, False)
                                End If

                                If r1 <> 0 Then
                                    If nr <= max Then
                                        retVal = "Pos " & nr & vbNewLine & "Error Reading values!"
                                    Else
                                        retVal = ""
                                    End If
                                End If
                                ' Applied before the comparison so that the table value in oldVal
                                ' is matched against the same form that gets stored.
                                retVal = readLoc(retVal)
                                ' The row is written only when the text has changed, so an
                                ' unchanged buffer does not cause grid updates. The write runs on
                                ' the grid's thread, which also rebinds the table in opt.
                                If retVal <> oldVal Then
                                    grid.Invoke(New MethodInvoker(Sub() aktRow.Item(aktVal) = retVal))
                                    Changed = True
                                End If

                            End If      'get value nr per ADS
                            nr += 1
                        Next            'alle Spalten eines Records durchlaufen

                    End If      'data record ist da

                Next                'alle Records eines Datensatzes durchlaufen

            Catch ex As Exception
                ' Errors in a scan are reported only when th is already Nothing; otherwise they
                ' are dropped and the next pass retries after 200 ms.
                If th Is Nothing Then
                    cLog.msgBoxComm(ex, "Error reading buffer values !", True)
                End If
            End Try

            Try
                If Not th Is Nothing Then
                    Threading.Thread.Sleep(200)
                    Continue Do
                Else
                    Exit Do
                End If
            Catch ex As System.Exception
                Exit Do
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Saving the active configuration closes the open form and clears aktOpt, so the next opt call
    ''' reloads the settings even for the same name.
    ''' </summary>
    Private Sub resSet_SettingsSaved() Handles resSet.SettingsSaved
        Try
            If Not Me.frmA Is Nothing Then
                If frmA.Visible Then
                    frmA.Close()
                    aktOpt = ""
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    '*******************************************************************

    Sub drawVerftext(ByVal e As OwnerDrawCellEventArgs)
        ' Owner-draw handler for one tile. The cell text is split at '#'. One part is the body
        ' text alone, two are caption#text, a third part gives the body colour and a fourth the
        ' header colour. With five or more parts the body text is part 1 joined with part 4, and
        ' later parts are ignored. An empty caption becomes "Position n". Missing or unparsable
        ' colours fall back to the system control light colour for the body and dark colour for
        ' the header.
        Dim lgBrush As System.Drawing.Drawing2D.LinearGradientBrush
        Dim p1 As Point
        Dim p2 As Point

        Dim br As System.Drawing.Brush
        Dim frmt As New StringFormat
        Dim ft As Font
        Dim colName As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Dim fRect As System.Drawing.RectangleF

        Dim stSize As System.Drawing.SizeF


        Try

            colName = grid.Splits(0).DisplayColumns(e.Col)
            ' Same numbering as readVal, so the caption matches the value read for this cell; row
            ' 0 column 0 is min, or max when mirrored.
            Dim aktPos As Integer = e.Row * maxCol + e.Col + min        'positionsnummer

            If spiegeln Then aktPos = max - aktPos + min                'positionsnummer

            If aktPos >= min And aktPos <= max Then
                Dim pvwText As String = colName.DataColumn.CellText(e.Row)
                Dim pvwText_ar() As String = pvwText.Split(CChar("#"))
                Dim color_VL As Color
                Dim color_HL As Color
                Dim caption As String

                Select Case pvwText_ar.GetUpperBound(0)

                    Case 0
                        pvwText = pvwText_ar(0)
                        color_VL = modPublic.SystemColorsControlLight
                        color_HL = modPublic.SystemColorsControlDark
                        caption = " Position " & CStr(aktPos)

                    Case 1
                        pvwText = pvwText_ar(1)
                        color_VL = modPublic.SystemColorsControlLight
                        color_HL = modPublic.SystemColorsControlDark
                        caption = " " & pvwText_ar(0)
                        If pvwText_ar(0) = "" Then
                            caption = " Position " & CStr(aktPos)
                        End If

                    Case 2
                        color_HL = modPublic.SystemColorsControlDark

                        pvwText = pvwText_ar(1)
                        Try
                            Dim col As Integer = CType(pvwText_ar(2), Integer)
                            ' Numbers 1 to 167 are taken as KnownColor enum values; any other
                            ' number, including 0 and negatives, is read as a Win32 colour value
                            ' by ColorTranslator.FromWin32.
                            If col >= 1 And col <= 167 Then
                                Dim t As Drawing.KnownColor = CType(0, KnownColor)
                                t = CType(col, KnownColor)
                                color_VL = Color.FromKnownColor(t)
                            Else
                                color_VL = Drawing.ColorTranslator.FromWin32(col)
                            End If

                        Catch ex1 As Exception
                            color_VL = modPublic.SystemColorsControlLight
                        End Try

                        caption = " " & pvwText_ar(0)
                        If pvwText_ar(0) = "" Then
                            caption = " Position " & CStr(aktPos)
                        End If

                    Case 3
                        pvwText = pvwText_ar(1)

                        Try
                            Dim col As Integer = CType(pvwText_ar(2), Integer)
                            If col >= 1 And col <= 167 Then
                                Dim t As Drawing.KnownColor = CType(0, KnownColor)
                                t = CType(col, KnownColor)
                                color_VL = Color.FromKnownColor(t)
                            Else
                                color_VL = Drawing.ColorTranslator.FromWin32(col)
                            End If

                        Catch ex1 As Exception
                            color_VL = modPublic.SystemColorsControlLight
                        End Try

                        Try
                            Dim col As Integer = CType(pvwText_ar(3), Integer)
                            If col >= 1 And col <= 167 Then
                                Dim t As Drawing.KnownColor = CType(0, KnownColor)
                                t = CType(col, KnownColor)
                                color_HL = Color.FromKnownColor(t)
                            Else
                                color_HL = Drawing.ColorTranslator.FromWin32(col)
                            End If

                        Catch ex1 As Exception
                            color_HL = modPublic.SystemColorsControlDark
                        End Try

                        caption = " " & pvwText_ar(0)
                        If pvwText_ar(0) = "" Then
                            caption = " Position " & CStr(aktPos)
                        End If

                    Case Else
                        pvwText = pvwText_ar(1) & pvwText_ar(4)

                        Try
                            Dim col As Integer = CType(pvwText_ar(2), Integer)
                            If col >= 1 And col <= 167 Then
                                Dim t As Drawing.KnownColor = CType(0, KnownColor)
                                t = CType(col, KnownColor)
                                color_VL = Color.FromKnownColor(t)
                            Else
                                color_VL = Drawing.ColorTranslator.FromWin32(col)
                            End If

                        Catch ex1 As Exception
                            color_VL = modPublic.SystemColorsControlLight
                        End Try

                        Try
                            Dim col As Integer = CType(pvwText_ar(3), Integer)
                            If col >= 1 And col <= 167 Then
                                Dim t As Drawing.KnownColor = CType(0, KnownColor)
                                t = CType(col, KnownColor)
                                color_HL = Color.FromKnownColor(t)
                            Else
                                color_HL = Drawing.ColorTranslator.FromWin32(col)
                            End If

                        Catch ex1 As Exception
                            color_HL = modPublic.SystemColorsControlDark
                        End Try

                        caption = " " & pvwText_ar(0)
                        If pvwText_ar(0) = "" Then
                            caption = " Position " & CStr(aktPos)
                        End If

                End Select

                ' The whole cell is first filled with a vertical gradient from the header colour
                ' to a lighter shade from GetLighterColor, which forms the caption strip and the
                ' frame.
                p1 = New Point(0, e.CellRect.Y)
                p2 = New Point(0, e.CellRect.Bottom)
                lgBrush = New LinearGradientBrush(p1, p2, color_HL, GetLighterColor(color_HL, 150))

                e.Graphics.FillRectangle(lgBrush, e.CellRect)
                lgBrush.Dispose()

                ' The bold caption font is measured on "1" to get one line height, which fixes
                ' where the body panel starts.
                ft = New Font(colName.Style.Font.FontFamily.Name, 7.8, FontStyle.Bold)
                stSize = e.Graphics.MeasureString("1", ft)
                stSize.Height = stSize.Height + 1

                p1 = New Point(0, e.CellRect.Y)
                p2 = New Point(0, e.CellRect.Bottom)
                lgBrush = New LinearGradientBrush(p1, p2, color_VL, GetLighterColor(color_VL, 150))

                ' The body panel is inset 8 px left and right and starts 4 px below the caption
                ' line. Its height leaves 8 px at the bottom, so the header gradient stays visible
                ' as a frame.
                fRect = New System.Drawing.RectangleF(e.CellRect.X + 8, e.CellRect.Y + stSize.Height + 4, e.CellRect.Width - 16, e.CellRect.Height - stSize.Height - 12)
                e.Graphics.FillRectangle(lgBrush, fRect)
                lgBrush.Dispose()


                ' Raised border, since sunken is False; for Fixed3D the colour argument has no
                ' effect.
                DrawGridBorder(e.Graphics, e.CellRect, BorderStyle.Fixed3D, color_HL, False)
                fRect = New System.Drawing.RectangleF(e.CellRect.X + 3, e.CellRect.Y + 3, e.CellRect.Width - 6, stSize.Height)
                frmt.Alignment = StringAlignment.Near
                frmt.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
                ' Each text colour is ContrastColor of the fill behind it, so it changes with
                ' whatever colours the cell text chose.
                br = New SolidBrush(modConnBuilder.ContrastColor(color_HL))
                e.Graphics.DrawString(caption, ft, br, fRect, frmt)
                br.Dispose()


                stSize.Height = stSize.Height + 4
                ' The bold font is released here, so the body text below is drawn with the cell
                ' style's font.
                ft.Dispose()
                ft = CType(Nothing, Font)

                ' Body text is centred in the area below the caption line plus 4 px, without
                ' wrapping or clipping.
                fRect = New System.Drawing.RectangleF(e.CellRect.X, e.CellRect.Y + stSize.Height, e.CellRect.Width, e.CellRect.Height - stSize.Height)
                frmt.Alignment = StringAlignment.Center
                frmt.LineAlignment = StringAlignment.Center
                frmt.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
                Dim fSize As New SizeF(fRect.Width, fRect.Height)
                br = New SolidBrush(modConnBuilder.ContrastColor(color_VL))

                If ft Is Nothing Then
                    e.Graphics.DrawString(pvwText, e.Style.Font, br, fRect, frmt)
                Else
                    e.Graphics.DrawString(pvwText, ft, br, fRect, frmt)
                End If
                br.Dispose()

            Else    'nohing to do
            End If


        Catch ex As Exception
            ' On any drawing error, the exception text is written in red into the cell instead.
            Try
                Dim ss As String = ex.ToString
                br = New SolidBrush(Color.Red)
                fRect = New System.Drawing.RectangleF(e.CellRect.X, e.CellRect.Y + stSize.Height, e.CellRect.Width, e.CellRect.Height - stSize.Height)
                e.Graphics.DrawString(ss, e.Style.Font, br, fRect, frmt)
            Catch ex1 As Exception
            End Try
        End Try
        frmt.Dispose()
        ' Set on every path, which tells the grid not to draw the cell itself; positions outside
        ' min..max therefore stay blank.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' FixedSingle draws three nested rectangles, each 1 px further in, with GetLighterColor at
    ''' 120, then at 60, then col itself. Fixed3D draws two-pixel bevel lines from four system
    ''' colours and ignores col. Other styles draw nothing.
    ''' </summary>
    Private Sub DrawGridBorder(ByVal gr As System.Drawing.Graphics, ByVal rect As Rectangle, ByVal border_style As BorderStyle, ByVal col As Color, Optional sunken As Boolean = True)
        Select Case border_style
            Case BorderStyle.FixedSingle
                ' Size shrinks by 3: 2 for the 1 px inset on both sides, plus 1 because
                ' DrawRectangle covers width + 1 pixels.
                rect.X += 1
                rect.Y += 1
                rect.Width -= 3
                rect.Height -= 3
                Dim pn As System.Drawing.Pen
                pn = New System.Drawing.Pen(GetLighterColor(col, 120))
                pn.EndCap = Drawing2D.LineCap.Round
                pn.StartCap = Drawing2D.LineCap.Round
                pn.DashCap = Drawing2D.DashCap.Round
                gr.DrawRectangle(pn, rect)
                pn.Dispose()

                rect.X += 1
                rect.Y += 1
                rect.Width -= 2
                rect.Height -= 2
                pn = New System.Drawing.Pen(GetLighterColor(col, 60))
                gr.DrawRectangle(pn, rect)
                pn.Dispose()

                rect.X += 1
                rect.Y += 1
                rect.Width -= 2
                rect.Height -= 2
                pn = New System.Drawing.Pen(col)
                gr.DrawRectangle(pn, rect)
                pn.Dispose()

            Case BorderStyle.Fixed3D
                Dim cr(4) As Color
                ' Colour order is outer top-left, inner top-left, outer bottom-right, inner
                ' bottom-right; sunken puts the dark pair top-left, raised puts the light pair
                ' there.
                If sunken Then

                    cr = New Color() {modPublic.SystemColorsControlDark, modPublic.SystemColorsControlDarkDark,
                        modPublic.SystemColorsControlLightLight, modPublic.SystemColorsControlLight}

                Else
                    cr = New Color() {modPublic.SystemColorsControlLightLight, modPublic.SystemColorsControlLight,
                        modPublic.SystemColorsControlDark, modPublic.SystemColorsControlDarkDark}
                End If


                Dim pn As System.Drawing.Pen
                ' Each pen draws an L shape: the first two along the left and top edges (outer,
                ' then 1 px inside), the last two along the bottom and right edges, with Width - 1
                ' and Height - 1 as the last pixel.
                pn = New System.Drawing.Pen(cr(0))
                gr.DrawLine(pn, rect.X,
                            rect.Y + rect.Height - 1, rect.X, rect.Y)
                gr.DrawLine(pn, rect.X, rect.Y, rect.X + rect.Width - 1, rect.Y)
                pn.Dispose()

                pn = New System.Drawing.Pen(cr(1))
                gr.DrawLine(pn, rect.X + 1, rect.Y + rect.Height - 2,
                            rect.X + 1, rect.Y + 1)
                gr.DrawLine(pn, rect.X + 1, rect.Y + 1,
                            rect.X + rect.Width - 2, rect.Y + 1)
                pn.Dispose()

                pn = New System.Drawing.Pen(cr(2))

                gr.DrawLine(pn, rect.X, rect.Y + rect.Height - 1,
                            rect.X + rect.Width - 1, rect.Y + rect.Height - 1)
                gr.DrawLine(pn, rect.X + rect.Width - 1,
                    rect.Y + rect.Height - 1, rect.X + rect.Width - 1, rect.Y)
                pn.Dispose()

                pn = New System.Drawing.Pen(cr(3))
                gr.DrawLine(pn, rect.X + 1, rect.Y + rect.Height - 2,
                            rect.X + rect.Width - 2, rect.Y + rect.Height - 2)
                gr.DrawLine(pn, rect.X + rect.Width - 2,
                            rect.Y + rect.Height - 2, rect.X + rect.Width - 2, rect.Y + 1)
                pn.Dispose()
        End Select


    End Sub

End Class
