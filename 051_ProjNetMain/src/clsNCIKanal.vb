' Monitors and commands numerically addressed channels on a TwinCAT system over ADS, and shows two
' of them side by side in the grids of a frmNCIKanal form. The constructor reads the settings
' (register offset, R-parameter labels, PLC variable names), builds the backing DataSet, then
' starts a 200 ms timer. On each tick the timer connects if needed, discovers channels once per
' connection through getKanalDef, and then calls readPLCValues, readRPara and readNCVal. readRPara
' and readNCVal each serve only one display per call and flip their own flag, so display 1 and
' display 2 take turns. The command methods write to the channel currently selected in a combo
' box.
Imports System.Runtime.InteropServices
Imports System.IO
Imports ProjNetMain.modADS
Imports TwinCAT.Ads
Imports System.Data.Odbc
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions

Friend Class clsNCIKanal

#Region "Klassenvariablen u. Events"

    ''' <summary>
    ''' Channels found by getKanalDef, keyed by KanalID as a string; readRPara and readNCVal use it
    ''' to look up the channel id reported by the PLC when a combo box has no selection.
    ''' </summary>
    Friend colNC As Collection
    ''' <summary>
    ''' One discovered channel together with the values last read for it. Instances sit both in
    ''' colNC and in the two combo boxes, so a refresh updates the object that the combo box shows.
    ''' </summary>
    Friend Class clsNCKanal
        Public KanalID As Long
        Public KanalBez As String
        ''' <summary>
        ''' Replaced as a whole by readRPara with a fresh 1000-entry array, in which only indices 0
        ''' to 998 are ever filled.
        ''' </summary>
        Public RPara() As Double
        Public aktNCPrName As String
        Public anzGruppen As UInteger
        Public AchsId() As Long
        ''' <summary>
        ''' Indices 0 to 2 hold the first three axes of the channel; readNCVal sets AchsId, and
        ''' readAchsWerte fills AchsName and AchsWerte only for entries whose id is above zero.
        ''' </summary>
        Public AchsName() As String
        Public AchsWerte() As achsOnline
        ''' <summary>
        ''' Set from the raw number read in readNCVal; itpStatus keeps its text form for the
        ''' caption.
        ''' </summary>
        Public enItpStatus As enum_Interpreterstatus
        Public chnError As UInteger
        Public chnStatus As String
        Public itpStatus As String
        ''' <summary>
        ''' SAF, ITP and sps hold the raw texts that readNCVal appends to the grid caption; ITP is
        ''' only read while chnError is non-zero, and sps is copied from the PLC status of the
        ''' matching configured channel.
        ''' </summary>
        Public SAF As String
        Public ITP As String
        Public sps As String

        ''' <summary>
        ''' Builds an empty channel with KanalID 0. getKanalDef puts such an object at the top of
        ''' each combo box as a "no channel" entry, and the readers treat id 0 as nothing selected.
        ''' </summary>
        Sub New()
            KanalID = 0
            KanalBez = ""
            RPara = New Double(MAX_RPARA) {}
            aktNCPrName = ""
            anzGruppen = 0
            AchsId = New Long(MAXACHSGR) {}
            AchsName = New String(MAXACHSGR) {}
            AchsWerte = New achsOnline(MAXACHSGR) {}
            chnError = 0
            chnStatus = ""
            itpStatus = ""
            SAF = ""
            ITP = ""
            sps = ""
        End Sub
        ''' <summary>
        ''' The combo boxes show this text, so the KanalID 0 placeholder appears as a blank line.
        ''' </summary>
        Public Overrides Function toString() As String
            toString = KanalBez
        End Function
    End Class

    ''' <summary>
    ''' Names for the interpreter status number read in readNCVal. A number outside 0 to 17 still
    ''' converts, and ToString then yields the digits.
    ''' </summary>
    Friend Enum enum_Interpreterstatus As Int32
        INITFAILED = 0
        IDLE = 1
        READY = 2
        STARTED = 3
        SCANNING = 4
        RUNNING = 5
        STAY_RUNNING = 6
        WRITETABLE = 7
        SEARCHLINE = 8
        [End] = 9
        SINGLESTOP = 10
        ABORTING = 11
        ABORTED = 12
        FAULT = 13
        RESET = 14
        [Stop] = 15
        WAITFUNC = 16
        FLUSHBUFFERS = 17
    End Enum

    ''' <summary>
    ''' Spezifische Variablen Einstellungen
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents resSet As clsMySettings
    ''' <summary>
    ''' Allgemeine Variablen Einstellungen
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents resSetAllg As clsMySettings
#End Region


    ''' <summary>
    ''' Loads the PLC variable names and the R-parameter labels from the two settings objects, one
    ''' key at a time. Each key is fetched through add with an empty default, and a throw on any key
    ''' resets only that field. The constructor and both SettingsSaved handlers call it.
    ''' </summary>
    Private Sub readRes()

        Dim strSet As String = ""

        Try
            Try
                strSet = resSetAllg.add("PLCVarNameKanal1ID", "")
                plcIDKanal1 = strSet
            Catch ex As Exception
                plcIDKanal1 = ""
            End Try
            Try
                strSet = resSetAllg.add("PLCVarNameKanal1Status", "")
                plcStatusKanal1 = strSet
            Catch ex As Exception
                plcStatusKanal1 = ""
            End Try
            Try
                strSet = resSetAllg.add("PLCVarNameKanal2ID", "")
                plcIDKanal2 = strSet
            Catch ex As Exception
                plcIDKanal2 = ""
            End Try
            Try
                strSet = resSetAllg.add("PLCVarNameKanal2Status", "")
                plcStatusKanal2 = strSet
            Catch ex As Exception
                plcStatusKanal2 = ""
            End Try
            Try
                strSet = resSetAllg.add("PLCVarNameKanal1IDAnzeige", "")
                plcInfoIDKanal1 = strSet
            Catch ex As Exception
                plcInfoIDKanal1 = ""
            End Try
            Try
                strSet = resSetAllg.add("PLCVarNameKanal2IDAnzeige", "")
                plcInfoIDKanal2 = strSet
            Catch ex As Exception
                plcInfoIDKanal2 = ""
            End Try

            ' The offset has to be read before the label loop, because it shifts every key the
            ' loop builds. A value that does not convert to Integer throws here, and the offset
            ' falls back to 0.
            Try
                strSet = resSet.add("StartOffsetRegister", "")
                startOffsetRPara = strSet
            Catch ex As Exception
                startOffsetRPara = 0
            End Try
            ' Fills labels 0 to 998. A setting that is present replaces the default label. If a
            ' lookup throws, the loop stops, and that label and the later ones keep their previous
            ' values.
            Try
                Dim i As Integer = 1
                For i = 0 To MAX_RPARA - 1
                    ' With an offset of 100, entry 0 reads key "R100" and gets the label "R100" if
                    ' that key is empty.
                    strSet = resSet.add("R" & (i + startOffsetRPara).ToString, "")
                    If strSet <> "" Then
                        RParaNamen(i) = strSet
                    Else
                        RParaNamen(i) = "R" & (i + startOffsetRPara)
                    End If
                Next
            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try
    End Sub


#Region " Klassen Eigenschaften"
    ''' <summary>
    ''' the DataSet for the Ctl
    ''' </summary>
    ''' <remarks></remarks>
    Private dsNCI As DataSet
    ''' <summary>
    ''' Labels indexed from 0 but shown against register numbers shifted by startOffsetRPara.
    ''' createDbs copies them into the RPara tables once.
    ''' </summary>
    Friend RParaNamen(MAX_RPARA) As String
    ''' <summary>
    ''' PLC status texts for the two channels whose ids come from IDKanal1 and IDKanal2; readNCVal
    ''' attaches them to a channel as sps.
    ''' </summary>
    Private statusKanal1 As String
    Private statusKanal2 As String
    ''' <summary>
    ''' Channel ids read from the PLC. readRPara and readNCVal use them in place of a missing combo
    ''' selection, and 0 means none.
    ''' </summary>
    Private IDKanal1 As Integer
    Private IDKanal2 As Integer
    ''' <summary>
    ''' PLC variable names from the general settings. An empty name turns off the read or write that
    ''' uses it.
    ''' </summary>
    Private plcStatusKanal1 As String
    Private plcStatusKanal2 As String
    Private plcIDKanal1 As String
    Private plcIDKanal2 As String
    Private plcInfoIDKanal1 As String
    Private plcInfoIDKanal2 As String
    ''' <summary>
    ''' Added to the row index to give the register number shown in the ID column of the RPara
    ''' tables.
    ''' </summary>
    Private startOffsetRPara As Integer
    ''' <summary>
    ''' True once getKanalDef has found at least one channel. While it is false, every tick repeats
    ''' discovery instead of reading values.
    ''' </summary>
    Private isConnected As Boolean

    Const m_def_myAppPath = 0
    ''' <summary>
    ''' The per-channel arrays get upper bound 3, but only indices 0 to 2 are used.
    ''' </summary>
    Const MAXACHSGR As Integer = 3
    ''' <summary>
    ''' Loops run from 0 to MAX_RPARA - 1, so 999 registers are read and shown.
    ''' </summary>
    Const MAX_RPARA As Integer = 999
    ''' <summary>
    ''' the ADS client
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents ads As TcAdsClient
    ''' <summary>
    ''' the state of ADS
    ''' </summary>
    ''' <remarks></remarks>
    Dim adsStateValue As AdsState
    ''' <summary>
    ''' the associated form
    ''' </summary>
    ''' <remarks></remarks>
    Dim frmA As frmNCIKanal
    ''' <summary>
    ''' Only created when the ADS client is; in office or external-configuration mode it stays
    ''' Nothing, so no refresh ever runs.
    ''' </summary>
    Private WithEvents tmrUpdate As Timer
    ''' <summary>
    ''' Empty means Connect uses only the port and targets the local router.
    ''' </summary>
    Private adsNetId As String = ""

#End Region

    ''' <summary>
    ''' Values for one axis, filled by readAchsWerte and copied by value into clsNCKanal.AchsWerte.
    ''' </summary>
    Friend Structure achsOnline
        Dim reglerFreigabe As UShort
        Dim vorschubFreigabePlus As UShort
        Dim vorschubFreigabeMinus As UShort
        Dim status As String
        Dim err As Integer
        Dim reserr As Long
        Dim istpos As Double
        Dim modIstpos As Double
        Dim sollpos As Double
        Dim modSollpos As Double
        Dim istgeschw As Double
        Dim sollgeschw As Double
        Dim override As UInteger
        Dim resoverride As UInteger
        Dim schlepp As Double
        Dim peakSchleppNeg As Double
        Dim peakSchleppPos As Double
        Dim regler As Double
        Dim gesRegler As Double
    End Structure

    ''' <summary>
    ''' The setup order matters: readRes must run before createDbs because the R-parameter tables
    ''' take their labels and IDs from it. Each step has its own Try, so a failure in one step does
    ''' not stop the later ones.
    ''' </summary>
    Public Sub New(frm As frmNCIKanal)

        MyBase.New()
        Try
            Me.resSetAllg = New clsMySettings("NCI~Allgemein")
        Catch ex As Exception
        End Try
        Try
            Me.resSet = New clsMySettings("NCI~R-ParameterNamen")
        Catch ex As Exception
        End Try
        Try
            Me.readRes()
        Catch ex As Exception
        End Try

        Try
            ' In office or external-configuration mode only the tables are built. frmA, ads and
            ' the timer stay Nothing, so the dataSource functions work but nothing is ever read.
            If office Or externKonfig Then
                Me.createDbs()
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            adsNetId = settingADSAmsNetId
        Catch ex As Exception
        End Try
        Try

            'try to start the ads-client
            Me.ads = New TcAdsClient()

        Catch ex As Exception

        End Try

        Try
            ' The form must be assigned before the timer runs, because every tick reads its
            ' controls.
            Me.frmA = frm

            'setup the timer
            Me.tmrUpdate = New Timer()
            ' Ticks every 200 ms; the two displays alternate, so each one is refreshed every 400
            ' ms.
            Me.tmrUpdate.Interval = 200
            Me.tmrUpdate.Enabled = True

            'setup the datasource for the Ctl
            Call Me.createDbs()

        Catch ex As Exception

        End Try

    End Sub


#Region "      Form Steuerung"

    ''' <summary>
    ''' Stops the timer first, so that no tick can use the ADS client after it has been disposed
    ''' below.
    ''' </summary>
    Public Sub close()
        Try
            If Not Me.tmrUpdate Is Nothing Then
                Me.tmrUpdate.Enabled = False
                Me.tmrUpdate.Dispose()
                Me.tmrUpdate = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            If Not Me.dsNCI Is Nothing Then
                Me.dsNCI.Clear()
            End If
        Catch ex As Exception

        End Try
        Try
            If Not Me.ads Is Nothing Then
                Me.ads.Dispose()
                Me.ads = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the unfiltered default view of a table for binding to a grid. It returns Nothing
    ''' when the DataSet has not been built or the lookup throws; the other three dataSource
    ''' functions work the same way.
    ''' </summary>
    Public Function dataSourceKanal1() As DataView

        dataSourceKanal1 = Nothing
        Try
            If Not Me.dsNCI Is Nothing Then
                Me.dsNCI.Tables("Kanal1").DefaultView.RowFilter = ""
                dataSourceKanal1 = Me.dsNCI.Tables("Kanal1").DefaultView
            End If
        Catch ex As Exception
        End Try

    End Function

    Public Function dataSourceKanal2() As DataView

        dataSourceKanal2 = Nothing
        Try
            If Not Me.dsNCI Is Nothing Then
                Me.dsNCI.Tables("Kanal2").DefaultView.RowFilter = ""
                dataSourceKanal2 = Me.dsNCI.Tables("Kanal2").DefaultView
            End If
        Catch ex As Exception
        End Try

    End Function

    Public Function dataSourceRPara1() As DataView

        dataSourceRPara1 = Nothing
        Try
            If Not Me.dsNCI Is Nothing Then
                Me.dsNCI.Tables("RPara1").DefaultView.RowFilter = ""
                dataSourceRPara1 = Me.dsNCI.Tables("RPara1").DefaultView
            End If
        Catch ex As Exception
        End Try

    End Function

    Public Function dataSourceRPara2() As DataView

        dataSourceRPara2 = Nothing
        Try
            If Not Me.dsNCI Is Nothing Then
                Me.dsNCI.Tables("RPara2").DefaultView.RowFilter = ""
                dataSourceRPara2 = Me.dsNCI.Tables("RPara2").DefaultView
            End If
        Catch ex As Exception
        End Try

    End Function


    ''' <summary>
    ''' Builds a new DataSet with two axis tables of three rows each and two R-parameter tables of
    ''' 999 rows each, then swaps it in. Views taken earlier from the old DataSet keep pointing at
    ''' the old tables.
    ''' </summary>
    Private Sub createDbs()

        ' Any statement that throws is skipped and execution goes on with the next one, so a
        ' failure part way through can still assign a partly built DataSet.
        On Error Resume Next

        Dim i As Integer
        Dim dcId As DataColumn
        Dim dtNCI As DataTable
        Dim dsNeu As DataSet

        Dim pk(0) As DataColumn

        dsNeu = New DataSet("NCI")
        'Tabelle für Kanäle 1
        dtNCI = New DataTable("Kanal1")

        dcId = New DataColumn("ID", GetType(Int16))
        pk(0) = dcId
        dtNCI.Columns.Add(dcId)

        dcId = New DataColumn("Achs-Bezeichnung")
        dtNCI.Columns.Add(dcId)
        dcId = New DataColumn("Istwert")
        dtNCI.Columns.Add(dcId)
        dcId = New DataColumn("Sollwert")
        dtNCI.Columns.Add(dcId)
        dcId = New DataColumn("Status")
        dtNCI.Columns.Add(dcId)

        dsNeu.Tables.Add(dtNCI)
        ' Exactly three blank rows are added, one per axis slot. readNCVal writes rows 0 to 2 by
        ' index and relies on them existing.
        dtNCI.Rows.Add(dtNCI.NewRow())
        dtNCI.Rows.Add(dtNCI.NewRow())
        dtNCI.Rows.Add(dtNCI.NewRow())

        'Tabelle für Kanäle 2
        dtNCI = New DataTable("Kanal2")

        dcId = New DataColumn("ID", GetType(Int16))
        pk(0) = dcId
        dtNCI.Columns.Add(dcId)

        dcId = New DataColumn("Achs-Bezeichnung")
        dtNCI.Columns.Add(dcId)
        dcId = New DataColumn("Istwert")
        dtNCI.Columns.Add(dcId)
        dcId = New DataColumn("Sollwert")
        dtNCI.Columns.Add(dcId)
        dcId = New DataColumn("Status")
        dtNCI.Columns.Add(dcId)

        dsNeu.Tables.Add(dtNCI)
        dtNCI.Rows.Add(dtNCI.NewRow())
        dtNCI.Rows.Add(dtNCI.NewRow())
        dtNCI.Rows.Add(dtNCI.NewRow())

        'Tabelle für R-Parameter 1
        dtNCI = New DataTable("RPara1")

        dcId = New DataColumn("ID", GetType(Int16))
        pk(0) = dcId
        dtNCI.Columns.Add(dcId)

        dcId = New DataColumn("RPara-Bezeichnung")
        dtNCI.Columns.Add(dcId)
        dcId = New DataColumn("Wert")
        dtNCI.Columns.Add(dcId)
        dsNeu.Tables.Add(dtNCI)
        ' Row i holds register i + startOffsetRPara; readRPara writes the value read for register
        ' i into row i, so row order must stay the same as read order.
        For i = 0 To MAX_RPARA - 1
            Dim dR As DataRow = dtNCI.NewRow
            dR("ID") = i + startOffsetRPara
            dR("RPara-Bezeichnung") = RParaNamen(i)
            dR("Wert") = 0
            dtNCI.Rows.Add(dR)
        Next

        'Tabelle für R-Parameter 2
        dtNCI = New DataTable("RPara2")

        dcId = New DataColumn("ID", GetType(Int16))
        pk(0) = dcId
        dtNCI.Columns.Add(dcId)

        dcId = New DataColumn("RPara-Bezeichnung")
        dtNCI.Columns.Add(dcId)
        dcId = New DataColumn("Wert")
        dtNCI.Columns.Add(dcId)
        dsNeu.Tables.Add(dtNCI)
        For i = 0 To MAX_RPARA - 1
            Dim dR As DataRow = dtNCI.NewRow
            dR("ID") = i + startOffsetRPara
            dR("RPara-Bezeichnung") = RParaNamen(i)
            dR("Wert") = 0
            dtNCI.Rows.Add(dR)
        Next

        ' Assigned only at the end, so until then the dataSource functions see either the earlier
        ' DataSet or Nothing.
        Me.dsNCI = dsNeu

    End Sub

#End Region

#Region " R, S, U Parameter"
    ''' <summary>
    ''' Set while a tick is running, so that a tick raised during that work returns at once instead
    ''' of starting a second ADS cycle.
    ''' </summary>
    Private ignore As Boolean
    ''' <summary>
    ''' Handle the tick event for the timer of this class
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tmrUpdate_Tick( _
                                ByVal sender As Object, _
                                ByVal e As System.EventArgs _
                                ) Handles tmrUpdate.Tick
        Try
            ' Nothing is polled while the form is hidden. A Nothing form throws here, the
            ' exception is swallowed, and the tick goes on.
            If Not Me.frmA.Visible Then Exit Sub
        Catch ex As Exception
        End Try

        If ignore Then Exit Sub

        ' Every later step is wrapped in Try, so control always reaches the reset at the end of
        ' the handler.
        ignore = True

        Try
            ' With flagDebug set, no connection is attempted and the form stays in its
            ' disconnected layout.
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
            ' Whether the client is not connected or its router is not started, the grids are
            ' shown disabled, all split panels are hidden, and isConnected is cleared so that
            ' discovery runs again once the link returns.
            If Not ads.IsConnected Then
                Me.frmA.gridKanal1.Enabled = False
                Me.frmA.gridKanal1.Visible = True
                Me.frmA.gridKanal2.Enabled = False
                Me.frmA.gridKanal2.Visible = True
                Me.frmA.gridRPara1.Enabled = False
                Me.frmA.gridRPara1.Visible = True
                Me.frmA.gridRPara2.Enabled = False
                Me.frmA.gridRPara2.Visible = True
                Me.frmA.splitKanal.Panel1.Visible = False
                Me.frmA.splitKanal.Panel2.Visible = False
                Me.frmA.splitRPara.Panel1.Visible = False
                Me.frmA.splitRPara.Panel2.Visible = False
                Me.isConnected = False
            ElseIf ads.RouterState <> AmsRouterState.Start Then
                Me.frmA.gridKanal1.Enabled = False
                Me.frmA.gridKanal1.Visible = True
                Me.frmA.gridKanal2.Enabled = False
                Me.frmA.gridKanal2.Visible = True
                Me.frmA.gridRPara1.Enabled = False
                Me.frmA.gridRPara1.Visible = True
                Me.frmA.gridRPara2.Enabled = False
                Me.frmA.gridRPara2.Visible = True
                Me.frmA.splitKanal.Panel1.Visible = False
                Me.frmA.splitKanal.Panel2.Visible = False
                Me.frmA.splitRPara.Panel1.Visible = False
                Me.frmA.splitRPara.Panel2.Visible = False
                Me.isConnected = False
            Else
                ' Discovery runs only after a connection is lost or the settings are saved. If no
                ' channel is found, the panels stay hidden and the next tick tries again.
                If Not Me.isConnected Then
                    Me.getKanalDef()
                    If Me.isConnected Then
                        Me.frmA.gridKanal1.Enabled = True
                        Me.frmA.gridKanal1.Visible = True
                        Me.frmA.gridKanal2.Enabled = True
                        Me.frmA.gridKanal2.Visible = True
                        Me.frmA.gridRPara1.Enabled = True
                        Me.frmA.gridRPara1.Visible = True
                        Me.frmA.gridRPara2.Enabled = True
                        Me.frmA.gridRPara2.Visible = True
                    Else
                        Me.frmA.splitKanal.Panel1.Visible = False
                        Me.frmA.splitKanal.Panel2.Visible = False
                        Me.frmA.splitRPara.Panel1.Visible = False
                        Me.frmA.splitRPara.Panel2.Visible = False
                    End If
                End If
                ' Reads the PLC first, because readRPara and readNCVal fall back to the channel
                ' ids it refreshes.
                If Me.isConnected Then
                    readPLCValues()
                    readRPara()
                    readNCVal()
                End If
            End If
        Catch ex As Exception
        End Try
        ignore = False

    End Sub

    ''' <summary>
    ''' Writes the id of the channel selected in display 1 or 2 to that display's configured PLC
    ''' variable. Any other value of anzeige, no selection, or an empty variable name writes
    ''' nothing.
    ''' </summary>
    Friend Sub doFunc(anzeige As Short, e As clsFormRes.evUserFktArgs)
        Dim kanalActive As clsNCKanal = Nothing
        Try
            If anzeige = 1 Then
                kanalActive = frmA.cboKanal1.SelectedItem
            End If
            If anzeige = 2 Then
                kanalActive = frmA.cboKanal2.SelectedItem
            End If
            If kanalActive Is Nothing Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            Dim id As Long
            id = kanalActive.KanalID
            Select Case anzeige
                Case 1
                    If plcInfoIDKanal1 <> "" Then cAds.WriteToPLC(plcInfoIDKanal1, id, False)
                Case 2
                    If plcInfoIDKanal2 <> "" Then cAds.WriteToPLC(plcInfoIDKanal2, id, False)
            End Select
        Catch ex As Exception
        End Try


    End Sub

#End Region

#Region "            Commands"

    ''' <summary>
    ''' anzeige True targets display 2 and False targets display 1; all the command methods below
    ''' follow the same rule. The index group is 8704 plus the channel id, so channel 3 is written
    ''' at 8707.
    ''' </summary>
    Friend Sub LadeNC(anzeige As Boolean)

        Dim stream As AdsStream
        Dim writer As AdsBinaryWriter
        Dim cmdVal As String = ""
        Dim kanalActive As clsNCKanal = Nothing

        Try
            If anzeige Then
                kanalActive = frmA.cboKanal2.SelectedItem
            Else
                kanalActive = frmA.cboKanal1.SelectedItem
            End If
        Catch ex As Exception
        End Try
        Try
            If kanalActive Is Nothing Then Exit Sub
            cmdVal = ""
            ' A cancelled or empty input box yields an empty string, and nothing is sent.
            cmdVal = InputBox("Lade NC-Program :", kanalActive.KanalBez, "")
            If Len(cmdVal) > 0 Then
                ' The stream is sized to the character count, so only the program name itself is
                ' written.
                stream = New AdsStream(Len(cmdVal))
                writer = New AdsBinaryWriter(stream)
                writer.WritePlcAnsiString(cmdVal, Len(cmdVal))
                ads.Write(8704 + kanalActive.KanalID, 4, stream)
            End If
        Catch ex As Exception
            Call cLog.msgBoxComm(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Sends a write at offset 2 with a zero-length stream, because cmdVal stays empty; only the
    ''' index group and offset are transmitted. Unlike Reset, Retry and Skip, it asks for no
    ''' confirmation.
    ''' </summary>
    Friend Sub StartInterpreter(anzeige As Boolean)

        Dim cmdVal As String = ""
        Dim stream As AdsStream
        Dim writer As AdsBinaryWriter
        Dim cmdZeile As String = ""
        Dim kanalActive As clsNCKanal = Nothing

        Try
            If anzeige Then
                kanalActive = frmA.cboKanal2.SelectedItem
            Else
                kanalActive = frmA.cboKanal1.SelectedItem
            End If
        Catch ex As Exception
        End Try
        Try
            If kanalActive Is Nothing Then Exit Sub
            stream = New AdsStream(Len(cmdVal))
            writer = New AdsBinaryWriter(stream)
            ads.Write(8704 + kanalActive.KanalID, 2, stream)
        Catch ex As Exception
            Call cLog.msgBoxComm(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Asks for confirmation first; Cancel aborts. Otherwise it sends an empty write at offset 16
    ''' to the channel's group.
    ''' </summary>
    Friend Sub ResetKanal(anzeige As Boolean)

        Dim stream As AdsStream
        Dim writer As AdsBinaryWriter
        Dim cmdVal As String = ""
        Dim rv As Long
        Dim kanalActive As clsNCKanal = Nothing

        Try
            If anzeige Then
                kanalActive = frmA.cboKanal2.SelectedItem
            Else
                kanalActive = frmA.cboKanal1.SelectedItem
            End If
        Catch ex As Exception
        End Try
        Try
            If kanalActive Is Nothing Then Exit Sub
            rv = MsgBox("Reset Kanal " & kanalActive.KanalBez & " ?", vbOKCancel, kanalActive.KanalBez)
            If rv = vbCancel Then Exit Sub
            stream = New AdsStream(Len(cmdVal))
            writer = New AdsBinaryWriter(stream)
            ads.Write(8704 + kanalActive.KanalID, 16, stream)
        Catch ex As Exception
            Call cLog.msgBoxComm(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Sends an empty write at offset 17 at once, without confirmation.
    ''' </summary>
    Friend Sub StopKanal(anzeige As Boolean)

        Dim stream As AdsStream
        Dim writer As AdsBinaryWriter
        Dim cmdVal As String = ""
        Dim kanalActive As clsNCKanal = Nothing

        Try
            If anzeige Then
                kanalActive = frmA.cboKanal2.SelectedItem
            Else
                kanalActive = frmA.cboKanal1.SelectedItem
            End If
        Catch ex As Exception
        End Try
        Try
            If kanalActive Is Nothing Then Exit Sub
            stream = New AdsStream(Len(cmdVal))
            writer = New AdsBinaryWriter(stream)
            ads.Write(8704 + kanalActive.KanalID, 17, stream)
        Catch ex As Exception
            Call cLog.msgBoxComm(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' After confirmation, sends an empty write at offset 18.
    ''' </summary>
    Friend Sub RetryKanal(anzeige As Boolean)

        Dim stream As AdsStream
        Dim writer As AdsBinaryWriter
        Dim cmdVal As String = ""
        Dim rv As Long
        Dim kanalActive As clsNCKanal = Nothing

        Try
            If anzeige Then
                kanalActive = frmA.cboKanal2.SelectedItem
            Else
                kanalActive = frmA.cboKanal1.SelectedItem
            End If
        Catch ex As Exception
        End Try
        Try
            If kanalActive Is Nothing Then Exit Sub
            rv = MsgBox("Retry Kanal " & kanalActive.KanalBez & " ?", vbOKCancel, kanalActive.KanalBez)
            If rv = vbCancel Then Exit Sub
            stream = New AdsStream(Len(cmdVal))
            writer = New AdsBinaryWriter(stream)
            ads.Write(8704 + kanalActive.KanalID, 18, stream)
        Catch ex As Exception
            Call cLog.msgBoxComm(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' After confirmation, sends an empty write at offset 19.
    ''' </summary>
    Friend Sub SkipKanal(anzeige As Boolean)

        Dim stream As AdsStream
        Dim writer As AdsBinaryWriter
        Dim cmdVal As String = ""
        Dim rv As Long
        Dim kanalActive As clsNCKanal = Nothing

        Try
            If anzeige Then
                kanalActive = frmA.cboKanal2.SelectedItem
            Else
                kanalActive = frmA.cboKanal1.SelectedItem
            End If
        Catch ex As Exception
        End Try
        Try
            If kanalActive Is Nothing Then Exit Sub
            rv = MsgBox("Skip Kanal " & kanalActive.KanalBez & " ?", vbOKCancel, kanalActive.KanalBez)
            If rv = vbCancel Then Exit Sub
            stream = New AdsStream(Len(cmdVal))
            writer = New AdsBinaryWriter(stream)
            ads.Write(8704 + kanalActive.KanalID, 19, stream)
        Catch ex As Exception
            Call cLog.msgBoxComm(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Sends an empty write at offset 48 without confirmation.
    ''' </summary>
    Friend Sub Wiederanlauf(anzeige As Boolean)

        Dim stream As AdsStream
        Dim writer As AdsBinaryWriter
        Dim cmdVal As String = ""
        Dim kanalActive As clsNCKanal = Nothing

        Try
            If anzeige Then
                kanalActive = frmA.cboKanal2.SelectedItem
            Else
                kanalActive = frmA.cboKanal1.SelectedItem
            End If
        Catch ex As Exception
        End Try
        Try
            If kanalActive Is Nothing Then Exit Sub
            stream = New AdsStream(Len(cmdVal))
            writer = New AdsBinaryWriter(stream)
            ads.Write(8704 + kanalActive.KanalID, 48, stream)
        Catch ex As Exception
            Call cLog.msgBoxComm(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds colNC and both combo boxes from the channel list on the device. It reads a count,
    ''' then that many ids, then a name and a type value for each id. Only ids whose type value is 2
    ''' become channels, and only those set isConnected.
    ''' </summary>
    Public Sub getKanalDef()

        Dim anz As UInteger
        Dim stream As AdsStream
        Dim reader As AdsBinaryReader
        Dim cmdErgebnis(100) As UInteger
        Dim vn As Long
        Dim i As Integer
        Dim cnt As Integer
        Dim kt As Integer
        Dim kanal As clsNCKanal
        Dim sTxt As String
        Dim sId As Long

        Try
            ' The lists are cleared even if the reads below fail, so a failed discovery leaves
            ' only the blank placeholders in the combo boxes.
            Me.colNC = New Collection
            'Komboboxes leeren
            frmA.cboKanal1.Items.Clear()
            frmA.cboKanal2.Items.Clear()
            ' The placeholder has KanalID 0 and sits at index 0, so choosing it makes the readers
            ' fall back to the PLC-reported id.
            frmA.cboKanal1.Items.Add(New clsNCKanal())
            frmA.cboKanal2.Items.Add(New clsNCKanal())
        Catch ex As Exception
        End Try

        Try
            anz = 0
            stream = New AdsStream(Len(anz))
            reader = New AdsBinaryReader(stream)
            ' Reads a single UInt32 count. A count of 0 ends discovery with no channels, so
            ' isConnected stays false.
            ads.Read(4352, 1, stream)
            anz = reader.ReadUInt32()
            If anz > 0 Then
                ' Each id is a UInteger of 4 bytes, so 3 ids need a 12-byte stream.
                stream = New AdsStream(Len(cmdErgebnis(0)) * anz)
                reader = New AdsBinaryReader(stream)
                ads.Read(4352, 49, stream)
                kt = anz - 1
                For i = 0 To kt
                    cmdErgebnis(i) = reader.ReadUInt32()
                Next
                cnt = 0
                kt = anz - 1
                For i = 0 To kt
                    ' Zero entries in the id list are skipped.
                    If cmdErgebnis(i) > 0 Then
                        stream = New AdsStream(31)
                        reader = New AdsBinaryReader(stream)
                        sTxt = ""
                        ' Read returns the number of bytes received, and the name is decoded from
                        ' exactly that many bytes of a 31-byte buffer.
                        vn = ads.Read(8192 + cmdErgebnis(i), 2, stream)
                        If vn > 0 Then
                            sTxt = reader.ReadPlcAnsiString(vn)
                        End If
                        sId = 0
                        stream = New AdsStream(Len(sId))
                        reader = New AdsBinaryReader(stream)
                        ads.Read(8192 + cmdErgebnis(i), 3, stream)
                        sId = reader.ReadUInt32()
                        ' Only ids for which offset 3 reports 2 are kept as channels; all other
                        ' ids are ignored.
                        If sId = 2 Then
                            kanal = New clsNCKanal
                            kanal.KanalID = cmdErgebnis(i)
                            ' A name containing "FILENAME" in any case is replaced by a generated
                            ' label; id 5 gives "NCPort_5".
                            If sTxt.ToUpper.Contains("FILENAME") Then
                                sTxt = "NCPort_" & cmdErgebnis(i).ToString
                            End If
                            kanal.KanalBez = sTxt
                            kanal.AchsId(0) = 0
                            kanal.AchsId(1) = 0
                            kanal.AchsId(2) = 0
                            ' The collection key must be unique. A repeated id throws here, and
                            ' the shared Catch then ends the whole scan, so later ids are not
                            ' added.
                            colNC.Add(kanal, kanal.KanalID.ToString)
                            frmA.cboKanal1.Items.Add(kanal)
                            frmA.cboKanal2.Items.Add(kanal)
                            Me.isConnected = True
                            cnt += 1
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try


    End Sub

#End Region

#Region " NC Online"

    ''' <summary>
    ''' Refreshes the status texts and channel ids of the two configured PLC channels. Each value is
    ''' reset before it is read, so a failed or skipped read leaves "" or 0 and never a stale value.
    ''' </summary>
    Public Sub readPLCValues()
        Try
            Me.statusKanal1 = ""
            If plcStatusKanal1 <> "" Then cAds.ReadFromPLC(plcStatusKanal1, Me.statusKanal1, True)
        Catch ex As Exception
            Me.statusKanal1 = ""
        End Try
        Try
            Me.statusKanal2 = ""
            If plcStatusKanal2 <> "" Then cAds.ReadFromPLC(plcStatusKanal2, Me.statusKanal2, True)
        Catch ex As Exception
            Me.statusKanal2 = ""
        End Try
        Try
            Me.IDKanal1 = 0
            If plcIDKanal1 <> "" Then cAds.ReadFromPLC(plcIDKanal1, Me.IDKanal1, True)
        Catch ex As Exception
            Me.IDKanal1 = 0
        End Try
        Try
            Me.IDKanal2 = 0
            If plcIDKanal2 <> "" Then cAds.ReadFromPLC(plcIDKanal2, Me.IDKanal2, True)
        Catch ex As Exception
            Me.IDKanal2 = 0
        End Try
    End Sub

    ''' <summary>
    ''' Chooses which display readRPara serves on this call: False means display 1, True means
    ''' display 2. It is flipped at the end of every call.
    ''' </summary>
    Private kreadRP As Boolean
    ''' <summary>
    ''' Reads the 999 R-parameter values of one display's channel into that display's RPara table
    ''' and shows its panel. If no channel can be resolved, it hides the panel. In both cases it
    ''' balances the split container and switches to the other display for the next call.
    ''' </summary>
    Public Sub readRPara()

        Dim vn As Long
        Dim i As Integer
        Dim nc As clsNCKanal
        Dim sngR(MAX_RPARA) As Double
        Dim stream As AdsStream
        Dim reader As AdsBinaryReader
        Dim kActiv As clsNCKanal

        Try
            kActiv = Nothing
            If kreadRP Then
                kActiv = frmA.cboKanal2.SelectedItem
            Else
                kActiv = frmA.cboKanal1.SelectedItem
            End If
            nc = kActiv
            ' Without a selection, the display falls back to the channel id the PLC reported for
            ' it, provided that id was discovered.
            If nc Is Nothing Then
                If kreadRP Then
                    If Me.colNC.Contains(Me.IDKanal2.ToString) Then
                        nc = Me.colNC.Item(Me.IDKanal2.ToString)
                    End If
                Else
                    If Me.colNC.Contains(Me.IDKanal1.ToString) Then
                        nc = Me.colNC.Item(Me.IDKanal1.ToString)
                    End If
                End If
                If nc Is Nothing Then GoTo readRParaError
            End If
            ' The blank placeholder, or any channel with id 0, takes the error path and hides the
            ' panel.
            If nc.KanalID = 0 Then GoTo readRParaError
        Catch ex As Exception
            GoTo readRParaError
        End Try

        Try
            i = 0
            ' Doubles take 8 bytes each, so 999 values need 7992 bytes.
            stream = New AdsStream(Len(sngR(0)) * (MAX_RPARA))
            reader = New AdsBinaryReader(stream)
            vn = ads.Read(8960 + nc.KanalID, 268435456, stream)

            ' A read of zero bytes leaves the table unchanged and hands zeros to the channel's
            ' RPara.
            If vn <> 0 Then
                For i = 0 To MAX_RPARA - 1
                    sngR(i) = 0
                    sngR(i) = reader.ReadDouble()
                    If kreadRP Then
                        dsNCI.Tables("RPara2").Rows(i).Item("Wert") = sngR(i)
                    Else
                        dsNCI.Tables("RPara1").Rows(i).Item("Wert") = sngR(i)
                    End If
                Next
            Else
                For i = 0 To MAX_RPARA - 1
                    sngR(i) = 0
                Next
            End If
        Catch ex As Exception
            Try
                For i = 0 To MAX_RPARA - 1
                    sngR(i) = 0
                Next
            Catch exi As Exception
            End Try
        End Try

        ' Replaces the channel's array reference, so earlier holders of the old array do not see
        ' the new values.
        Try
            'In Anzeige-Register schreiben !
            nc.RPara = sngR
        Catch ex As Exception
        End Try
        Try
            Dim s As String = ""
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid

            ' Showing the panel here lets the code at readRParaEnd decide how to collapse the
            ' split.
            If kreadRP Then
                grid = frmA.gridRPara2
                frmA.splitRPara.Panel2.Visible = True
            Else
                grid = frmA.gridRPara1
                frmA.splitRPara.Panel1.Visible = True
            End If

            s = nc.KanalBez
            grid.Caption = s
            grid.Splits(0).Caption = ""

            stream = New AdsStream(30)
            reader = New AdsBinaryReader(stream)
            s = ""
            vn = ads.Read(8293, 2, stream)
            If vn > 0 Then
                s = reader.ReadPlcAnsiString(vn)
            End If

        Catch ex As Exception
        End Try

        GoTo readRParaEnd

' Reached by GoTo when no usable channel exists; it blanks the grid captions and hides this
' display's panel.
readRParaError:
        Try
            Dim s As String = ""
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid

            If kreadRP Then
                grid = frmA.gridRPara2
                frmA.splitRPara.Panel2.Visible = False
            Else
                grid = frmA.gridRPara1
                frmA.splitRPara.Panel1.Visible = False
            End If

            grid.Caption = s
            grid.Splits(0).Caption = s

        Catch ex As Exception
        End Try

' When both panels are visible both are expanded; otherwise the hidden one is collapsed, and when
' both are hidden only Panel1 is collapsed.
readRParaEnd:
        Try
            If frmA.splitRPara.Panel1.Visible And frmA.splitRPara.Panel2.Visible Then
                frmA.splitRPara.Panel1Collapsed = False
                frmA.splitRPara.Panel2Collapsed = False
            Else
                If Not frmA.splitRPara.Panel1.Visible Then
                    frmA.splitRPara.Panel1Collapsed = True
                Else
                    frmA.splitRPara.Panel2Collapsed = True
                End If
            End If
        Catch ex As Exception
        End Try
        kreadRP = Not kreadRP
    End Sub

    ''' <summary>
    ''' Reads the name, enables, positions, velocities and override of the axis at slot nr of the
    ''' channel, and stores a status text. Slots with id 0 are left as they are. The struct is
    ''' copied into AchsWerte only at the end, so a throw part way through keeps the previous
    ''' values, though AchsName may already have changed.
    ''' </summary>
    Public Sub readAchsWerte(nc As clsNCKanal, nr As Short)
        Dim vn As Long
        Dim stream As AdsStream
        Dim reader As AdsBinaryReader
        Dim avn As Long
        Dim av As New achsOnline
        Try

            If nc.AchsId(nr) > 0 Then
                nc.AchsName(nr) = ""
                stream = New AdsStream(30)
                reader = New AdsBinaryReader(stream)
                ' Names are read from the axis group, 16384 plus the axis id, and up to 30 bytes
                ' are decoded.
                vn = ads.Read(16384 + nc.AchsId(nr), 2, stream)
                If vn > 0 Then
                    nc.AchsName(nr) = reader.ReadPlcAnsiString(vn)
                End If

                stream = New AdsStream(Len(av.reglerFreigabe))
                reader = New AdsBinaryReader(stream)
                ' The three enables are read one at a time as UInt16 values from offsets 2, 3 and
                ' 4 of the group 17152 plus the axis id.
                avn = ads.Read(17152 + nc.AchsId(nr), 2, stream)
                av.reglerFreigabe = reader.ReadUInt16
                stream = New AdsStream(Len(av.vorschubFreigabePlus))
                reader = New AdsBinaryReader(stream)
                avn = ads.Read(17152 + nc.AchsId(nr), 3, stream)
                av.vorschubFreigabePlus = reader.ReadUInt16
                stream = New AdsStream(Len(av.vorschubFreigabeMinus))
                reader = New AdsBinaryReader(stream)
                avn = ads.Read(17152 + nc.AchsId(nr), 4, stream)
                av.vorschubFreigabeMinus = reader.ReadUInt16

                ' The two layouts differ: the version-3 block has an extra Int32 after err and an
                ' extra UInt32 after override. The reads must follow the device's field order
                ' exactly, because each value is taken in sequence from one stream.
                If TwinCATVersion = 3 Then
                    stream = New AdsStream(256)
                    reader = New AdsBinaryReader(stream)
                    avn = ads.Read(16640 + nc.AchsId(nr), 0, stream)

                    av.err = reader.ReadInt32
                    av.reserr = reader.ReadInt32
                    av.istpos = reader.ReadDouble
                    av.modIstpos = reader.ReadDouble
                    av.sollpos = reader.ReadDouble
                    av.modSollpos = reader.ReadDouble
                    av.istgeschw = reader.ReadDouble
                    av.sollgeschw = reader.ReadDouble
                    av.override = reader.ReadUInt32
                    av.resoverride = reader.ReadUInt32
                    av.schlepp = reader.ReadDouble
                Else

                    stream = New AdsStream(112)
                    reader = New AdsBinaryReader(stream)
                    avn = ads.Read(16640 + nc.AchsId(nr), 0, stream)

                    av.err = reader.ReadInt32
                    av.istpos = reader.ReadDouble
                    av.modIstpos = reader.ReadDouble
                    av.sollpos = reader.ReadDouble
                    av.modSollpos = reader.ReadDouble
                    av.istgeschw = reader.ReadDouble
                    av.sollgeschw = reader.ReadDouble
                    av.override = reader.ReadUInt32
                    av.schlepp = reader.ReadDouble
                End If

                ' The status text joins the error code, the override percent and the three
                ' enables. err 0, override 1000000 and all enables at 1 give "No Error  Ovr:100%
                ' RFr:1/1/1".
                Dim sts As String = ""
                If av.err = 0 Then
                    sts = "No Error"
                Else
                    sts = "Err:" & av.err
                End If

                ' The override is divided by 10000 to give a percent, so 500000 shows as 50%.
                sts = sts & "  Ovr:" & CType(av.override / 10000, Double) & "%  RFr:" & _
                      CType(av.reglerFreigabe, UInteger) & "/" & _
                      CType(av.vorschubFreigabePlus, UInteger) & "/" & _
                      CType(av.vorschubFreigabeMinus, UInteger)
                av.status = sts
                nc.AchsWerte(nr) = av
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Chooses which display readNCVal serves on this call, in the same way kreadRP does for
    ''' readRPara, with its own toggle.
    ''' </summary>
    Private ign As Boolean
    ''' <summary>
    ''' Refreshes one display's channel. It reads the interpreter status, the channel error, two
    ''' overrides, the program name, the SAF text and, while an error is set, the ITP text. It then
    ''' reads the axis ids, fills three table rows, and builds a multi-line caption whose height
    ''' grows with the line count. Channel resolution, the error path and panel collapsing work as
    ''' in readRPara.
    ''' </summary>
    Public Sub readNCVal()

        Dim vn As Long
        Dim stream As AdsStream
        Dim reader As AdsBinaryReader
        Dim avn As Long
        Dim nc As clsNCKanal
        Dim i As Integer
        Try
            Dim kActiv As clsNCKanal = Nothing
            If ign Then
                kActiv = frmA.cboKanal2.SelectedItem
            Else
                kActiv = frmA.cboKanal1.SelectedItem
            End If
            nc = kActiv
            If nc Is Nothing Then
                If ign Then
                    If Me.colNC.Contains(Me.IDKanal2.ToString) Then
                        nc = Me.colNC.Item(Me.IDKanal2.ToString)
                    End If
                Else
                    If Me.colNC.Contains(Me.IDKanal1.ToString) Then
                        nc = Me.colNC.Item(Me.IDKanal1.ToString)
                    End If
                End If
                If nc Is Nothing Then GoTo readNCError
            End If
            If nc.KanalID = 0 Then GoTo readNCError
            ' When both configured PLC ids equal this channel, the Kanal1 status wins because it
            ' is assigned last.
            nc.sps = ""
            If nc.KanalID = Me.IDKanal2 Then
                nc.sps = Me.statusKanal2
            End If
            If nc.KanalID = Me.IDKanal1 Then
                nc.sps = Me.statusKanal1
            End If
        Catch ex As Exception
            GoTo readNCError
        End Try

        Dim eS As Long
        Try
            ' Starts from INITFAILED, so a failed read keeps that value while itpStatus shows the
            ' exception text instead.
            nc.enItpStatus = enum_Interpreterstatus.INITFAILED
            stream = New AdsStream(Len(eS))
            reader = New AdsBinaryReader(stream)
            avn = ads.Read(8448 + nc.KanalID, 3, stream)
            eS = reader.ReadUInt32()
            nc.enItpStatus = eS
            nc.itpStatus = nc.enItpStatus.ToString
        Catch ex As Exception
            nc.itpStatus = ex.ToString
        End Try
        Try
            eS = 0
            stream = New AdsStream(Len(eS))
            reader = New AdsBinaryReader(stream)
            ' A non-zero channel error shows in hex, so 255 appears as "0xFF". A failed read sets
            ' chnError to 1, which also makes the ITP text get read below.
            avn = ads.Read(8448 + nc.KanalID, 1, stream)
            eS = reader.ReadUInt32()
            nc.chnError = eS
            If eS = 0 Then
                nc.chnStatus = "No Error"
            Else
                nc.chnStatus = "0x" & Hex(eS).ToString
            End If
        Catch ex As Exception
            nc.chnError = 1
            nc.chnStatus = ex.ToString
        End Try
        Try
            eS = 0
            stream = New AdsStream(Len(eS))
            reader = New AdsBinaryReader(stream)
            avn = ads.Read(8960 + nc.KanalID, 2, stream)
            eS = reader.ReadUInt32()
            ' Both overrides use the same scaling by 10000 as the axis override, so 1000000 shows
            ' as 100%.
            nc.chnStatus = nc.chnStatus & "   ChnOvr:" & CType(eS / 10000, Double).ToString & "%"
        Catch ex As Exception
            nc.chnStatus = nc.chnStatus & vbCrLf & ex.ToString
        End Try
        Try
            eS = 0
            stream = New AdsStream(Len(eS))
            reader = New AdsBinaryReader(stream)
            avn = ads.Read(8960 + nc.KanalID, 3, stream)
            eS = reader.ReadUInt32()
            nc.chnStatus = nc.chnStatus & "    SpOvr:" & CType(eS / 10000, Double).ToString & "%"
        Catch ex As Exception
            nc.chnStatus = nc.chnStatus & vbCrLf & ex.ToString
        End Try
        Try
            stream = New AdsStream(200)
            reader = New AdsBinaryReader(stream)
            avn = ads.Read(8448 + nc.KanalID, 7, stream)
            If avn > 0 Then
                nc.aktNCPrName = reader.ReadPlcAnsiString(avn)
            Else
                nc.aktNCPrName = ""
            End If
        Catch ex As Exception
            nc.aktNCPrName = ex.ToString
        End Try
        Try
            nc.SAF = ""
            nc.ITP = ""
            stream = New AdsStream(500)
            reader = New AdsBinaryReader(stream)
            ' Up to 500 bytes are read, and the text is kept only if more than one byte came back.
            avn = ads.Read(8960 + nc.KanalID, 536870913, stream)
            If avn > 1 Then
                nc.SAF = reader.ReadPlcAnsiString(avn)
            End If
        Catch ex As Exception
            nc.SAF = ex.ToString
        End Try

        ' The ITP text is fetched only while the channel reports an error; otherwise it stays
        ' empty and no Itp line appears in the caption.
        If nc.chnError = 0 Then
            GoTo readSAF
        End If
        Try
            stream = New AdsStream(500)
            reader = New AdsBinaryReader(stream)
            avn = ads.Read(8960 + nc.KanalID, 1, stream)
            If avn > 1 Then
                nc.ITP = reader.ReadPlcAnsiString(avn)
            End If
        Catch ex As Exception
            nc.ITP = ex.ToString
        End Try
        Try
            If nc.enItpStatus = enum_Interpreterstatus.ABORTED Or nc.chnError <> 0 Then
            End If
        Catch ex As Exception
        End Try


' Reads the axis count first. A count of 0 clears all three slots, so the table rows below are
' blanked.
readSAF:
        Try
            nc.anzGruppen = 0
            stream = New AdsStream(Len(nc.anzGruppen))
            reader = New AdsBinaryReader(stream)
            ads.Read(8448 + nc.KanalID, 2, stream)
            nc.anzGruppen = reader.ReadUInt32()
            If nc.anzGruppen > 0 Then
                eS = 0
                stream = New AdsStream(Len(eS) * (10))
                reader = New AdsBinaryReader(stream)
                avn = ads.Read(8448 + nc.KanalID, 256, stream)
                ' Slots are filled in order, and each is read with readAchsWerte right after its
                ' id is stored, because that method reads the id from nc.
                If avn > 0 Then
                    eS = reader.ReadUInt32()
                    nc.AchsId(0) = eS
                    Call readAchsWerte(nc, 0)
                Else
                    nc.AchsId(0) = 0
                End If
                If avn > 1 Then
                    eS = reader.ReadUInt32()
                    nc.AchsId(1) = eS
                    Call readAchsWerte(nc, 1)

                Else
                    nc.AchsId(1) = 0
                End If
                If avn > 2 Then
                    eS = reader.ReadUInt32()
                    nc.AchsId(2) = eS
                    Call readAchsWerte(nc, 2)
                Else
                    nc.AchsId(2) = 0
                End If
            Else
                nc.AchsId(0) = 0
                nc.AchsId(1) = 0
                nc.AchsId(2) = 0
            End If
        Catch ex As Exception
        End Try

        Try
            Dim dTable As DataTable
            If ign Then
                dTable = dsNCI.Tables("Kanal2")
            Else
                dTable = dsNCI.Tables("Kanal1")
            End If
            ' Row i mirrors axis slot i. A zero id clears the row so that values from an earlier
            ' channel do not remain.
            For i = 0 To 2
                dTable.Rows(i).Item("ID") = nc.AchsId(i)
                If nc.AchsId(i) = 0 Then
                    dTable.Rows(i).Item("Achs-Bezeichnung") = ""
                    dTable.Rows(i).Item("Istwert") = 0
                    dTable.Rows(i).Item("Sollwert") = 0
                    dTable.Rows(i).Item("Status") = ""
                Else
                    dTable.Rows(i).Item("Achs-Bezeichnung") = nc.AchsName(i)
                    dTable.Rows(i).Item("Istwert") = nc.AchsWerte(i).istpos
                    dTable.Rows(i).Item("Sollwert") = nc.AchsWerte(i).sollpos

                    dTable.Rows(i).Item("Status") = nc.AchsWerte(i).status
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            Dim s As String = ""
            Dim sTmp As String
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
            If ign Then
                grid = frmA.gridKanal2
                frmA.splitKanal.Panel2.Visible = True
            Else
                grid = frmA.gridKanal1
                frmA.splitKanal.Panel1.Visible = True
            End If

            s = nc.KanalBez
            grid.Caption = s
            s = "       Programm-Name:  " & nc.aktNCPrName
            s = s & vbCrLf & "  Interpreter Status:  " & nc.itpStatus
            s = s & vbCrLf & "        Kanal Status:  " & nc.chnStatus
            If nc.SAF <> "" Then
                sTmp = nc.SAF
                ' Line breaks are normalised so that every line of the text is indented under its
                ' label: when CRLF is present, CR is dropped first, so "a" CRLF "b" turns into "a"
                ' CRLF plus eight spaces and "b", not into two breaks.
                If sTmp.Contains(vbCrLf) Then
                    sTmp = sTmp.Replace(vbCr, "")
                End If
                sTmp = sTmp.Replace(vbLf, vbCrLf & "        ")
                sTmp = sTmp.Replace(vbCr, vbCrLf & "        ")
                s = s & vbCrLf & "  SAF:  " & sTmp
            End If
            If nc.ITP <> "" Then
                sTmp = nc.ITP
                If sTmp.Contains(vbCrLf) Then
                    sTmp = sTmp.Replace(vbCr, "")
                End If
                sTmp = sTmp.Replace(vbLf, vbCrLf & "        ")
                sTmp = sTmp.Replace(vbCr, vbCrLf & "        ")
                s = s & vbCrLf & "  Itp:  " & sTmp
            End If
            If nc.sps <> "" Then
                sTmp = nc.sps
                If sTmp.Contains(vbCrLf) Then
                    sTmp = sTmp.Replace(vbCr, "")
                End If
                sTmp = sTmp.Replace(vbLf, vbCrLf & "        ")
                sTmp = sTmp.Replace(vbCr, vbCrLf & "        ")
                s = s & vbCrLf & "  SPS:  " & sTmp
            End If
            ' Each line takes 20 pixels plus 5; the base four lines of name, interpreter status,
            ' channel status and SPS text give 85. The caption only grows, and it drops back to
            ' frmA.capHeight only once the needed height is below that value.
            Dim rex As New Regex(vbLf)
            Dim cn As Integer = rex.Matches(s).Count + 1
            Dim sh As Integer = 20 * cn + 5

            If grid.Splits(0).CaptionHeight < sh Then
                grid.Splits(0).CaptionHeight = sh
            ElseIf sh < frmA.capHeight Then
                grid.Splits(0).CaptionHeight = frmA.capHeight
            End If
            grid.Splits(0).Caption = s


        Catch ex As Exception
        End Try

        GoTo readNCEnd
' Reached by GoTo when no usable channel exists; it blanks the captions and hides this display's
' panel but keeps the grid itself visible.
readNCError:
        Try
            Dim s As String = ""
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
            If ign Then
                grid = frmA.gridKanal2
                frmA.splitKanal.Panel2.Visible = False
            Else
                grid = frmA.gridKanal1
                frmA.splitKanal.Panel1.Visible = False
            End If

            grid.Caption = s
            grid.Splits(0).Caption = s
            grid.Visible = True

        Catch ex As Exception
        End Try
readNCEnd:
        Try
            If frmA.splitKanal.Panel1.Visible And frmA.splitKanal.Panel2.Visible Then
                frmA.splitKanal.Panel1Collapsed = False
                frmA.splitKanal.Panel2Collapsed = False
            Else
                If Not frmA.splitKanal.Panel1.Visible Then
                    frmA.splitKanal.Panel1Collapsed = True
                Else
                    frmA.splitKanal.Panel2Collapsed = True
                End If
            End If
        Catch ex As Exception
        End Try
        ' The next call serves the other display.
        ign = Not ign
    End Sub
#End Region

#Region " Sonstiges"

    ''' <summary>
    ''' Clearing isConnected makes the next tick run channel discovery again after the labels and
    ''' offset are reread. The tables already built keep their old labels.
    ''' </summary>
    Private Sub resSet_SettingsSaved() Handles resSet.SettingsSaved
        Me.isConnected = False
        Try
            Me.readRes()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rereads the PLC variable names; unlike the handler above, it does not force rediscovery.
    ''' </summary>
    Private Sub resSetAllg_SettingsSaved() Handles resSetAllg.SettingsSaved
        Try
            Me.readRes()
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
