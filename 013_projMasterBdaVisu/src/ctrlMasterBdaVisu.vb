' Shows one day's production data for a machine as charts and list views, read through OleDb from
' the tables ProductionLog, BarReady and ToolReady. Construction reads the settings and chooses
' the database: the application's own system\ProductionLog.mdb, an explicit connection string, or
' another machine's file listed in MachineKonfig. It then builds aktConn, creates the chart series
' and fixed list rows, and lays out the five panels. A timer then calls getBdaData, which opens
' aktConn, runs one of four query steps chosen by bdaData.aktualStep and closes it again, so the
' whole view is refreshed over four ticks. All query methods share the single command and reader
' in bdaData, so each must close its reader before the next query runs. Option Compare Text makes
' the = and <> string comparisons below, such as the machine name and date checks,
' case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Data.OleDb

Imports projNetBDA
Imports projNetBDA.modGlobal
Imports valroLix
Imports valroLix.clsColorSchema
Imports valroLix.clsColorSchema.clsColorEntry
Imports valroLix.modABTools
Imports ProjNetMain
Imports ProjNetMain.clsMySettings

Imports projStyleIcons
Imports projStyleIcons.StyleIcons
Public Class ctrlMasterBdaVisu

#Region "definitions"

    Private colorSchemaData As clsColorSchema
    Private frmSchemaName As String

    'Event Definitions
    Public Delegate Sub showBdaTableVisu()
    Public Delegate Sub showBdaWartungVisu()
    Public Delegate Sub maschineBdaStartPause()
    Public Delegate Sub maschineBdaStopPause()
    Public Delegate Sub maschineBdaCallReason()

    ''' <summary>
    ''' The host form assigns these parameterless callbacks. The button handlers call them only when
    ''' one is set and bdaMode is not BDA_OFF, so an unassigned field makes its button do nothing.
    ''' </summary>
    Public showVisuBdaTable As showBdaTableVisu = Nothing
    Public showVisuWartung As showBdaWartungVisu = Nothing
    Public machineStartPause As maschineBdaStartPause = Nothing
    Public machineStopPause As maschineBdaStopPause = Nothing
    Public machineCallReason As maschineBdaCallReason = Nothing

    'ID-Bezug zu den Textarray
    Enum MASTERBDAMSGID
        ''' <summary>
        ''' Each value is the index of its German text in masterBdaMsg, so the order here must match
        ''' that array entry for entry; getResText passes the text to cAppData.resStr for
        ''' translation. The member names, turned into strings with ToString, are also the keys of
        ''' the fixed rows in lvTiming, which setLaguageToCharts and writeTimeInformations look up.
        ''' </summary>
        MNU_HEADER
        TXT_AUTOMATICTIME
        TXT_FAULTTIME
        TXT_STOPTIME
        TXT_BREAKTIME
        TXT_RUNTIME
        TXT_TPP
        HINT_DURINGAUTOMATIC
        TXT_JOB
        TXT_RECUT
        TXT_CYCLEFAST
        TXT_CYCLESLOW
        TXT_IST
        TXT_DEF
        TTL_AUTOMATIK
        TTL_PRODINFO
        TTL_PRODINFO1
        TTL_PRODINFO2
        TTL_CYCLETIMES
        TTL_CYCLETIMES1
        TTL_CYCLETIMES2
        TTL_PRODTIMES
        TTL_GROUP1
        TTL_WARTUNG
        TTL_USERMSG
        TXT_AUTOMATICSTART
        TXT_AUTOMATICLAST
        TXT_PRODSTART
        TXT_PRODLAST
        TXT_PAUSE
        TXT_COUNTBARS
        TXT_COUNTPIECES
        TXT_MATRAW
        TXT_MATGOOD
        TXT_MATREST
        TXT_MATWASTE
        TXT_AUTOMATIC_ON
        TXT_AUTOMATIC_OFF
        TXT_HISTORY
        HINT_NOTENABLED
        HINT_INTERNALERR
        ''' <summary>
        ''' Equals the number of texts (41, indexes 0 to 40); getResourceData walks indexes 0 to MAX
        ''' - 1.
        ''' </summary>
        MAX
    End Enum

    'Variablendefinitionen
    Dim masterBdaMsg() As String = {"Betriebsdatenübersicht" _                      '0
                                   , "Automatikzeit" _                              '1
                                   , "Fehlzeit" _                                   '2
                                   , "Stoppzeit" _                                  '3
                                   , "Pausenzeit" _                                 '4
                                   , "Laufzeit System" _                            '5
                                   , "s/Teil" _                                     '6
                                   , "während Automatik" _                          '7
                                   , "Auftrag" _                                    '8
                                   , "Nachfertigungen" _                            '9
                                   , "Schnellste" _                                 '10
                                   , "Langsamste" _                                 '11
                                   , "Aktuell" _                                    '12
                                   , "Default" _                                    '13
                                   , "Automatikzeitaufteilung" _                    '14
                                   , "Produktionsaufteilung" _                      '15
                                   , "Profilaufteilung" _                           '16
                                   , "Auftragsaufteilung" _                         '17
                                   , "Zykluszeiten" _                               '18
                                   , "Durchschnittliche Zeit pro Teil" _            '19
                                   , "Durchschnittliche Zeit pro Stab" _            '20
                                   , "Produktionszeiten", "Materialverbrauch" _     '21+22
                                   , "Anstehende Wartungen", "Bedienerbedingte Zeiten" _     '23+24
                                   , "Start Anlage", "Letzter Eintrag Automatk" _      '25+26
                                   , "Start 1.Stab", "Eintrag letzter Stab" _      '27+28
                                   , "Pausenzeit", "Anzahl Stäbe" _     '29+30
                                   , "Anzahl Teile", "Rohmaterial" _       '31+32
                                   , "Gutteilmaterial", "Restmaterial" _       '33+34
                                   , "Abfall", "Automatik ist ein" _       '35+36
                                   , "Automatik ist aus", "Tagesauswahl/Historie" _    '37+38
                                   , "BDA-Funktionalitäten sind nicht aktiviert" _  '39
                                   , "Interner Fehler / Funktion nicht möglich! (siehe Details)" _ '40
                                                        }

#End Region
    'declarations to show db data on control
    Public bSwitchOffDbAccess As Boolean = True
    ''' <summary>
    ''' Set from outside; each timer tick paints btnPauseStop yellow while this is True and gives it
    ''' btnPauseStart's color otherwise.
    ''' </summary>
    Public bPauseActive As Boolean = False
    ''' <summary>
    ''' When not empty, job names in the job chart are cut at the last occurrence of this string and
    ''' their counts merged, e.g. "-" turns jobs "A-1" and "A-2" into one point "A".
    ''' </summary>
    Public sJobSelCharFromRight As String = ""

    'constants for the visualisation
    Const VISUBOXES_DISPLAYED As Integer = 4
    ''' <summary>
    ''' Left margin of the first panel; the gaps between panels are a fixed 2 pixels.
    ''' </summary>
    Const VISUBOXES_DISTANCE As Integer = 2
    ''' <summary>
    ''' Cycle time used whenever the configured value is missing or not positive; the settings key
    ''' gives cycle times in seconds.
    ''' </summary>
    Const VISUCYCLETIME_DEF As Integer = 25

    Private WithEvents formSettings As clsMySettings
    Private WithEvents resF As clsFormRes

    'Dateiüberwachung für Änderungen in der Maschinenkonfiguration
    Private WithEvents watchFile As FileSystemWatcher

    Private flag_LockSizing As Boolean

    Dim sDBConnectionString As String
#Region "declares for bda"

    ''' <summary>
    ''' Supplies the application path, the settings objects, translated texts, icons and the current
    ''' user name; it is created in New before anything else runs.
    ''' </summary>
    Dim cAppData As clsAppData
    Dim cAppSettings As clsMySettings
    ''' <summary>
    ''' WithEvents, so saving these settings elsewhere re-runs getSettingsFromExtern through
    ''' cBdaSettings_SettingsSaved.
    ''' </summary>
    Private WithEvents cBdaSettings As clsMySettings

    Dim aktAppPath As String = ""
    ''' <summary>
    ''' Replaced by initDBConnection on each settings load or machine change. The query methods open
    ''' and close it around each use, so it must be closed again before the next Open.
    ''' </summary>
    Dim aktConn As System.Data.OleDb.OleDbConnection
    ''' <summary>
    ''' Once True, the two settings objects are kept and not fetched again; it stays False if either
    ''' lookup returned Nothing.
    ''' </summary>
    Dim bSettingsLoaded As Boolean
    Dim flagRefreshRuns As Boolean
    ''' <summary>
    ''' Database file used when bdaDbConnectionString is empty; falls back to
    ''' system\ProductionLog.mdb under the application path.
    ''' </summary>
    Dim bdaDbPathFile As String
    ''' <summary>
    ''' Empty means the local machine's own database; a non-empty name comes from MachineKonfig.
    ''' Maintenance data, the fastest and slowest cycle times and the automatic on/off indicator are
    ''' shown only while it is empty.
    ''' </summary>
    Dim bdaMaschName As String
    Dim bdaMode As Integer
    ''' <summary>
    ''' Holds the shared OleDb command and reader, the step counter aktualStep, the last status id
    ''' prodStat and the point counter i used while filling chart series.
    ''' </summary>
    Dim bdaData As New modGlobal.BDA_DATA
    ''' <summary>
    ''' Target time per piece, drawn as the dotted marker and used as the 100 % reference when the
    ''' measured value is colored.
    ''' </summary>
    Dim bdaCycletime As Integer
    ''' <summary>
    ''' Slowest and fastest time per piece seen for today on the local machine; 0 means no value
    ''' yet, so the first measurement sets both.
    ''' </summary>
    Dim bdaCycletimeSlow As Integer
    Dim bdaCycletimeFast As Integer
    ''' <summary>
    ''' A non-empty value takes precedence over bdaDbPathFile when aktConn is built.
    ''' </summary>
    Dim bdaDbConnectionString As String

    ''' <summary>
    ''' Day shown, as yyyy-MM-dd from getStringDate, inserted into the #...# date literals of every
    ''' query; empty means today.
    ''' </summary>
    Dim bdaSelectedDate As String

    ''' <summary>
    ''' True when any pause time is configured. It decides whether the pause buttons are shown and
    ''' whether the button row gets three columns or one.
    ''' </summary>
    Dim bdaWithPauseButton As Boolean
    ''' <summary>
    ''' Set by the file watcher and consumed by the next timer tick, which re-reads MachineKonfig
    ''' and rebuilds the connection.
    ''' </summary>
    Dim bdaMachineSelectChanged As Boolean
    ''' <summary>
    ''' Maintenance warning level: 1 when a tool is at 90 % of its limit, 2 at 100 %, 0 for none.
    ''' The tick turns 0 into -1 after restoring the button color.
    ''' </summary>
    Dim hintOfMaintenanceToDo As Integer

#End Region
    ''' <summary>
    ''' Day picker hosted in ToolStrip1; closing it on a new day switches all queries to that day.
    ''' </summary>
    Private WithEvents bdaDTP As New DateTimePicker
    ''' <summary>
    ''' Errors after InitializeComponent are swallowed, so a failed setup still yields a control,
    ''' possibly showing only the hint label.
    ''' </summary>
    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Try
            ' cAppData must exist before Visu_BdaInit because every later step reads paths,
            ' settings or texts from it.
            cAppData = New  clsAppData
            Visu_BdaInit()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Re-applies texts and fonts and runs one query step with column resizing. A successful step
    ''' also clears bSwitchOffDbAccess, which starts True, so the timer reads nothing until a
    ''' refresh like this has succeeded once.
    ''' </summary>
    Public Sub refreshVisu()
        Try
            setLaguageToCharts()
            setFixedFonts()
            getBdaData(True)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the incoming sValue unchanged, while the ByRef sValue receives the time per piece
    ''' followed by the TXT_TPP text. In machine mode the value is computed from the database for
    ''' selDate, e.g. 3000 automatic units over 120 pieces gives "25"; in other modes sValue itself
    ''' is reused. On any error sValue stays as passed.
    ''' </summary>
    Public Function getTimePerPiece(ByRef sValue As String, selDate As Date) As String
        getTimePerPiece = sValue
        Try
            Dim actTimePerPiece As String
            If bdaMode = BDA_MODES.BDA_MACHINE Then
                actTimePerPiece = getTimePerPieceInformation(getStringDate(selDate))
            Else
                actTimePerPiece = sValue
            End If
            sValue = actTimePerPiece & getResText(MASTERBDAMSGID.TXT_TPP)
        Catch ex As Exception

        End Try

    End Function

#Region "init"
    ''' <summary>
    ''' Initialisiert die Visualisierung für die BDA 
    ''' </summary>
    Private Sub Visu_BdaInit()
        Try
            ' Order matters. The path is needed to find MachineKonfig, and the settings decide the
            ' mode and build aktConn, which initVisuFields then opens to read the earliest date.
            ' The texts must be looked up before any label is set, and the panels are laid out
            ' last, once bdaWithPauseButton is known.
            aktAppPath = cAppData.appPath
            getSettingsFromExtern(True)
            getResourceData()
            initVisuFields()
            resizePanelToFixSize()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Re-applies settings saved elsewhere; without bFirstStart, the cycle time and connection
    ''' string are only re-read while no other machine is selected.
    ''' </summary>
    Private Sub cBdaSettings_SettingsSaved() Handles cBdaSettings.SettingsSaved
        Try
            getSettingsFromExtern()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Holt die Settings für die BDA-Funktionalität
    ''' </summary>
    ''' <param name="bFirstStart">Bedeutet beim Formstart True </param>
    ''' <remarks></remarks>
    Private Sub getSettingsFromExtern(Optional ByVal bFirstStart As Boolean = False)

        Try
            Dim bOldSetting As Boolean = False
            Dim i As Integer
            ' Fetched once; if cBdaSettings is still Nothing, the item calls below throw and the
            ' Catch switches the view off.
            If Not bSettingsLoaded Then
                cAppSettings = cAppData.getSettings("ProjectSettings")
                cBdaSettings = cAppData.getSettings("BDA-Settings")
                bSettingsLoaded = Not (cAppSettings Is Nothing Or cBdaSettings Is Nothing)
            End If

            Try
                ' BDAOnOff switches the feature on. MachineVersion then picks machine mode over
                ' office mode, which reads MachineKonfig instead of always using the local
                ' database.
                If CType(cBdaSettings.item("BDAOnOff"), Boolean) Then

                    bdaMode = BDA_MODES.BDA_OFFICE             'Normal-Mode = Pfad-Mode 
                    If CType(cBdaSettings.item("MachineVersion"), Boolean) Then bdaMode = BDA_MODES.BDA_MACHINE  'MachinenVersion ist aktiv.

                    'Maschineneinstellungen übernehmen
                    '###################################
                    If bFirstStart OrElse String.IsNullOrEmpty(bdaMaschName) Then
                        ' IsNullOrEmpty also covers a name that is still Nothing, e.g. on first
                        ' start. Cycle time and connection string are taken
                        ' from the settings only then, or for the main machine. A non-positive
                        ' cycle time falls back to 25 seconds.
                        bdaCycletime = cBdaSettings.item("Teile-Taktzyklus (sec)")
                        If bdaCycletime <= 0 Then bdaCycletime = VISUCYCLETIME_DEF

                        bdaDbConnectionString = cBdaSettings.item("MachineDBConnectionString").Trim
                    End If

                    ' The timer is only switched on here; it is switched off in the tick itself
                    ' once bdaMode drops below BDA_OFFICE.
                    If Not tmrRefresh.Enabled Then tmrRefresh.Enabled = (bdaMode <> BDA_MODES.BDA_OFF)

                    ' Must run before initDBConnection, because in office mode it sets
                    ' bdaDbPathFile and may replace bdaCycletime with a machine-specific value.
                    getSelectedMaschine()

                    initDBConnection()

                    'AutomatikMsg zusätzliche Button für Maintenance-Msg unterhalb
                    If bdaMode <> BDA_MODES.BDA_MACHINE Then
                        ' The extra button row and the maintenance button only apply to machine
                        ' mode, where maintenance data is read.
                        tblLayoutAddButtoms.Visible = False
                        btnCallMaintenanceTable.Visible = False
                    Else
                        tblLayoutAddButtoms.Visible = True
                        btnCallMaintenanceTable.Visible = True
                    End If

                    ' Redraws the dotted target marker at the current bdaCycletime.
                    setMarkDefTimePerPiece()
                Else
                    bdaMode = BDA_MODES.BDA_OFF
                End If

            Catch ex As Exception
                bdaMode = BDA_MODES.BDA_OFF
            Finally
                ' Shows the panels and toolbar when active, otherwise only the hint label.
                switchOnOffVisu(bdaMode <> BDA_MODES.BDA_OFF)
            End Try


            'nachsehen ob Pause existiert
            i = 1
            bOldSetting = True
            ' Forcing True on first start makes the comparison below settle the flag. With pauses
            ' configured, bOldSetting is False and the flag stays True; without them both are True
            ' and the flag becomes False.
            If bFirstStart Then bdaWithPauseButton = True
            Do Until i > 5
                If Not cBdaSettings.item("PausenStartzeit" & i & "#Dauer(min)") Is Nothing Then
                    If cBdaSettings.item("PausenStartzeit" & i & "#Dauer(min)").Trim.Length <> 0 Then
                        bOldSetting = False
                        Exit Do
                    End If
                End If
                i = i + 1
            Loop
            'von bOld auf neue Darstellung wechseln
            If bdaWithPauseButton = bOldSetting Then
                ' Later calls flip the flag only when the pause configuration changed, and then
                ' lay the panels out again; on first start, Visu_BdaInit lays them out itself.
                bdaWithPauseButton = Not bOldSetting
                If Not bFirstStart Then resizePanelToFixSize()
            End If

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' In office mode, reads MachineKonfig from the application folder line by line, splitting at
    ''' '#'. A line without '#' sets bdaMaschName; a later line "name#path[#cycle]" whose name
    ''' matches gives the database file and optional cycle time, and ends the scan. For example, the
    ''' lines "M2" then "M2#path#30" select path with 30 seconds per piece. Any other mode always
    ''' uses the local database.
    ''' </summary>
    Private Sub getSelectedMaschine()
        Try
            Try
                If bdaMode = BDA_MODES.BDA_OFFICE Then
                    bdaDbPathFile = ""
                    Dim sdr As System.IO.StreamReader = Nothing
                    Try
                        sdr = New System.IO.StreamReader(aktAppPath & "\MachineKonfig")

                        Dim line As String = sdr.ReadLine()
                        Dim aPcs() As String
                        Do Until line Is Nothing

                            aPcs = line.Split(CChar("#"))
                            If aPcs.Count >= 1 Then
                                aPcs(0) = aPcs(0).Trim
                                If aPcs.Count > 1 Then

                                    If (bdaMaschName = aPcs(0)) Then                   'bda Verzeichnis gefunden
                                        bdaDbPathFile = Trim(aPcs(1))
                                        If aPcs.Count > 2 Then
                                            ' CInt throws on non-numeric text. The Catch then
                                            ' keeps the path already taken but leaves the previous
                                            ' cycle time and skips the title update.
                                            bdaCycletime = CInt(aPcs(2))
                                            If bdaCycletime <= 0 Then bdaCycletime = VISUCYCLETIME_DEF
                                        Else
                                            bdaCycletime = VISUCYCLETIME_DEF
                                        End If

                                        Exit Do
                                    End If
                                Else
                                    'erster Eintrag der Maschinenname ist
                                    If bdaMaschName <> aPcs(0) Then
                                        bdaMaschName = aPcs(0)

                                    End If
                                End If
                            End If
                            line = sdr.ReadLine()
                        Loop

                        ' The title shows the default cycle time, so it is rebuilt here after the
                        ' value may have changed.
                        chartTimings.Titles.Item("Title1").Text = getResText(MASTERBDAMSGID.TTL_CYCLETIMES1) & " (" & getResText(MASTERBDAMSGID.TXT_DEF) & ": " & CStr(bdaCycletime) & getResText(MASTERBDAMSGID.TXT_TPP) & ")"
                        setMarkDefTimePerPiece()

                    Catch Ex As Exception
                    Finally
                        ' Also reached when MachineKonfig is missing; bdaDbPathFile is then still
                        ' empty and the local database is used.
                        If Not sdr Is Nothing Then sdr.Close()


                        ' Without a matching entry, the view falls back to the local database and
                        ' clears the name, so the local-only displays return.
                        If String.IsNullOrEmpty(bdaDbPathFile) Then
                            bdaDbPathFile = aktAppPath & "\system\ProductionLog.mdb"
                            bdaMaschName = "" 'Hauptverzeichnis 
                        Else
                            'watcher auf Änderungen in der Konfiguration starten
                            If watchFile Is Nothing Then
                                ' One watcher is kept for the control's life; the Changed handler
                                ' disables it, so it is re-enabled after every successful
                                ' selection.
                                watchFile = New FileSystemWatcher(aktAppPath)
                                watchFile.Filter = "MachineKonfig"
                            End If
                            watchFile.EnableRaisingEvents = True
                        End If
                        ' String.Contains compares case-sensitively regardless of Option Compare
                        ' Text; an entry pointing into the application folder is treated as the
                        ' local machine.
                        If bdaDbPathFile.Contains(aktAppPath) Then bdaMaschName = ""
                    End Try


                Else
                    ' Machine mode ignores MachineKonfig and stops and releases the watcher.
                    bdaDbPathFile = aktAppPath & "\system\ProductionLog.mdb"
                    bdaMaschName = ""
                    If Not watchFile Is Nothing Then
                        watchFile.EnableRaisingEvents = False
                        watchFile.Dispose()
                        watchFile = Nothing
                    End If
                End If

            Catch ex As Exception

            End Try
        Finally
            ' Cleared even after a failure, so a broken MachineKonfig is only read again after the
            ' next file change.
            bdaMachineSelectChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' Ermittelt alle übersetzten Texte aus den Resourcefiles
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getResourceData()
        Try
            ' Passes each text through cAppData.resStr once, for indexes 0 to MAX - 1; the first
            ' exception stops the loop and leaves the remaining texts unprocessed.
            Dim i As Integer = 0
            Do
                Try
                    cAppData.resStr(masterBdaMsg(i)) ' fügt die Werte der Global-Liste hinzu
                Catch ex As Exception
                    Exit Do
                End Try
                i = i + 1
            Loop Until i > MASTERBDAMSGID.MAX - 1

        Catch ex As Exception

        End Try

    End Sub



#Region "Init whole Visualisierung"
    ''' <summary>
    ''' Setzten die aktiven Db Connection-Pfad
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initDBConnection()
        ' Builds a fresh connection without opening it. A non-empty bdaDbConnectionString wins;
        ' otherwise the string is built from bdaDbPathFile by modABTools.DB_GetConString. If
        ' bdaDbConnectionString is Nothing, or the connection string is rejected, the inner Catch
        ' sets bdaMode to BDA_OFF.
        Try
            aktConn = New OleDbConnection()
            Try
                If bdaDbConnectionString.Length > 0 Then
                    aktConn.ConnectionString = bdaDbConnectionString
                Else
                    aktConn.ConnectionString = modABTools.DB_GetConString(bdaDbPathFile, False)
                End If
            Catch ex As Exception
                bdaMode = BDA_MODES.BDA_OFF
            End Try
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Initialisiert Zykluszeiten, Producktionsinformations, Automatikzeiten, aktuellen User und Maschinenhinweise, 
    ''' Timingwerte und Werte für die Visualisierung
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initVisuFields()
        ' initChartsToolStrip opens aktConn, so this must follow initDBConnection;
        ' initTimeInformations creates the keyed rows that setLaguageToCharts labels last.
        Try
            initChartsToolStrip()
            initTimingInformation()
            initTimeInformations()
            initUserRelatedInformations()

            setLaguageToCharts()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Looks the German text up by ID and returns its translation from cAppData.resStr. With
    ''' killPlural set, the first "(...)" part, parentheses included, is replaced by killPlural:
    ''' "Teil(e)" with "e" becomes "Teile", and with "" becomes "Teil". An invalid ID or failed
    ''' lookup yields "masterBdaResMsgID: " plus the ID, so a missing text shows on screen instead
    ''' of failing.
    ''' </summary>
    Private Function getResText(ByVal resTextID As Integer, Optional ByVal killPlural As String = Nothing) As String
        Try
            getResText = cAppData.resStr(masterBdaMsg(resTextID))
            If Not killPlural Is Nothing Then
                With getResText
                    If .Contains("(") Then
                        If .Contains(")") Then
                            Dim i1 As Integer = .IndexOf("(")
                            Dim i2 As Integer = .IndexOf(")")
                            Try
                                getResText = .Replace(.Substring(i1, Math.Abs(i2 - i1 + 1)), killPlural)
                            Catch
                            End Try

                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            getResText = "masterBdaResMsgID: " & resTextID & " "
        End Try

    End Function

    ''' <summary>
    ''' Produces yyyy-MM-dd, e.g. month 3 and day 5 give "03" and "05". The queries place this
    ''' between # signs as a culture-independent date literal. If the conversion fails, the
    ''' culture's short date string is returned instead.
    ''' </summary>
    Private Function getStringDate(ByVal dTc As Date) As String
        getStringDate = FormatDateTime(dTc, DateFormat.ShortDate).ToString
        Try
            ' The round trip through FormatDateTime drops the time of day before the parts are
            ' read.
            Dim dT As Date = FormatDateTime(dTc, DateFormat.ShortDate)
            getStringDate = Format(dT.Year, "0000") & "-" & Format(dT.Month, "00") & "-" & Format(dT.Day, "00")
        Catch
        End Try
    End Function

    ''' <summary>
    ''' The Static flag blocks re-entry while the layout runs and is reset in Finally, so every
    ''' later call lays out again. The usable width minus 10 is split into four equal boxes: a
    ''' 1210-pixel panel gives 300, so Panel1 gets 200, Panel2 400, and Panel3 and Panel4 300 each.
    ''' They are placed from x = 2 with 2-pixel gaps.
    ''' </summary>
    Private Sub resizePanelToFixSize()
        Static flag_LockSizing As Boolean
        Try
            If Not flag_LockSizing Then
                Try
                    flag_LockSizing = True 'nur einmal anpassen
                    Dim pnlSize As Size = pnlBdaVisu.Size
                    pnlSize.Width = (pnlSize.Width - 10) / VISUBOXES_DISPLAYED
                    ' The boxes start 2 pixels below ToolStrip1, so its height is taken off the
                    ' box height.
                    pnlSize.Height -= (Me.ToolStrip1.Height + 2)

                    Dim actPoint As Point
                    'Linke Seite - Automatik
                    actPoint = Panel1.Location
                    actPoint.X = VISUBOXES_DISTANCE : actPoint.Y = Me.ToolStrip1.Height + 2

                    Dim tmpSize As Size
                    tmpSize = pnlSize
                    ' Panel1 gets half the height and gives a third of a box width to Panel2,
                    ' which gets it added, keeping the row as wide as four boxes.
                    tmpSize.Height = tmpSize.Height / 2

                    'Mittig Automatikinfo
                    tmpSize.Width = tmpSize.Width - pnlSize.Width / 3
                    Panel1.Size = tmpSize
                    Panel1.Location = actPoint

                    'Mittig Produktionsinfo
                    tmpSize = pnlSize
                    tmpSize.Width = tmpSize.Width + pnlSize.Width / 3
                    Panel2.Size = tmpSize
                    actPoint.X += (Panel1.Size.Width + 2)
                    Panel2.Location = actPoint

                    'Rechts Ist-Takt
                    actPoint.X = actPoint.X + (Panel2.Size.Width + 2)
                    Panel3.Location = actPoint
                    Panel3.Size = pnlSize

                    'Add Button rechts Ist-Takt
                    btnPauseStart.Visible = bdaWithPauseButton
                    btnPauseStop.Visible = bdaWithPauseButton
                    actPoint.X = actPoint.X + (Panel3.Size.Width + 2)
                    Panel4.Location = actPoint
                    Panel4.Size = pnlSize
                    'End setzen Buttoms
                    If Not bdaWithPauseButton Then
                        tblLayoutAddButtoms.ColumnCount = 1
                    Else
                        tblLayoutAddButtoms.ColumnCount = 3
                    End If

                    ' Panel5 sits under Panel1 with the same size and a 2-pixel gap, filling the
                    ' other half of the left column.
                    tmpSize = Panel1.Size
                    Panel5.Size = tmpSize
                    actPoint = Panel1.Location
                    actPoint.Y = actPoint.Y + (tmpSize.Height + 2)
                    Panel5.Location = actPoint

                    ' setFixedFonts also sizes the buttons from lvTiming's current width.
                    setFixedFonts()
                Catch
                Finally
                    flag_LockSizing = False
                End Try
            End If
        Catch ex As Exception

        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Fixes the panels and lists at 10 points and the two status labels at 12 points, keeping each
    ''' control's family and style, and sizes the buttons to lvTiming's width and 40 pixels height.
    ''' The maintenance button and button row are only resized while visible, which is in machine
    ''' mode. The icons are reloaded from the style image list on each call.
    ''' </summary>
    Private Sub setFixedFonts()
        Try
            Dim actFont As System.Drawing.Font = New System.Drawing.Font(pnlBdaVisu.Font.FontFamily, 10, pnlBdaVisu.Font.Style)
            pnlBdaVisu.Font = actFont
            ToolStrip1.Font = actFont
            Panel1.Font = actFont
            Panel2.Font = actFont
            Panel3.Font = actFont
            Panel4.Font = actFont
            Panel5.Font = actFont

            lvTiming.Font = actFont
            lvUserData.Font = actFont

            Dim actSize As System.Drawing.Size = lvTiming.Size
            actSize.Height = 40
            btnCallBdaTables.Font = actFont
            btnCallBdaTables.Size = actSize
            If btnCallMaintenanceTable.Visible Then
                btnCallMaintenanceTable.Font = actFont
                btnCallMaintenanceTable.Size = actSize
            End If
            If tblLayoutAddButtoms.Visible Then
                btnPauseStart.Font = actFont
                btnPauseStop.Font = actFont
                btnReason.Font = actFont
                tblLayoutAddButtoms.Size = actSize
            End If

            actFont = New System.Drawing.Font(taskBarBda_Userinfo.Font.FontFamily, 12, taskBarBda_Userinfo.Font.Style)
            taskBarBda_Userinfo.Font = actFont

            actFont = New System.Drawing.Font(taskBarBda_Signalinfo.Font.FontFamily, 12, taskBarBda_Signalinfo.Font.Style)
            taskBarBda_Signalinfo.Font = actFont
            taskbarBda_Refresh.Image = cAppData.GetImageFromStyleImageList(StyleIcons.DefIconNames.UpdatePict, 16)
            btnCallMaintenanceTable.Image = cAppData.GetImageFromStyleImageList(StyleIcons.DefIconNames.GearList, 28)
            btnCallBdaTables.Image = cAppData.GetImageFromStyleImageList(StyleIcons.DefIconNames.DataBase, 28)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each chart is labelled in its own Try, so a missing title does not stop the others. The list
    ''' rows are found by their enum-name keys; a missing key makes IndexOfKey return -1, the
    ''' indexer throws and the rest of that block is skipped.
    ''' </summary>
    Private Sub setLaguageToCharts()
        Try
            With chartAutomatik
                .Titles("Title0").Text = getResText(MASTERBDAMSGID.TTL_AUTOMATIK)

            End With

        Catch ex As Exception

        End Try

        Try
            With chartBarInfo
                .Titles("Title0").Text = getResText(MASTERBDAMSGID.TTL_PRODINFO)
                .Titles("Title1").Text = getResText(MASTERBDAMSGID.TTL_PRODINFO1)
                .Titles("Title2").Text = getResText(MASTERBDAMSGID.TTL_PRODINFO2)
            End With
        Catch ex As Exception

        End Try

        Try
            With chartTimings
                .Titles("Title0").Text = getResText(MASTERBDAMSGID.TTL_CYCLETIMES)
                ' The title includes the current default time per piece; untranslated it reads
                ' like "Durchschnittliche Zeit pro Teil (Default: 25s/Teil)".
                .Titles("Title1").Text = getResText(MASTERBDAMSGID.TTL_CYCLETIMES1) & " " & "(" & getResText(MASTERBDAMSGID.TXT_DEF) & ": " & CStr(bdaCycletime) & getResText(MASTERBDAMSGID.TXT_TPP) & ")"
                .Titles("Title2").Text = getResText(MASTERBDAMSGID.TTL_CYCLETIMES2)
            End With
        Catch ex As Exception

        End Try

        Dim i As Integer = 0
        Try
            With lvTiming
                'Automatiktime
                .Groups(0).Header = getResText(MASTERBDAMSGID.TTL_PRODTIMES)
                .Items(.Items.IndexOfKey(MASTERBDAMSGID.TXT_AUTOMATICSTART.ToString)).Text = getResText(MASTERBDAMSGID.TXT_AUTOMATICSTART)
                .Items(.Items.IndexOfKey(MASTERBDAMSGID.TXT_AUTOMATICLAST.ToString)).Text = getResText(MASTERBDAMSGID.TXT_AUTOMATICLAST)
                .Items(.Items.IndexOfKey(MASTERBDAMSGID.TXT_PRODSTART.ToString)).Text = getResText(MASTERBDAMSGID.TXT_PRODSTART)
                .Items(.Items.IndexOfKey(MASTERBDAMSGID.TXT_PRODLAST.ToString)).Text = getResText(MASTERBDAMSGID.TXT_PRODLAST)
                .Items(.Items.IndexOfKey(MASTERBDAMSGID.TXT_PAUSE.ToString)).Text = getResText(MASTERBDAMSGID.TXT_PAUSE)

                'Produktionszeiten
                .Groups(1).Header = getResText(MASTERBDAMSGID.TTL_GROUP1)
                ' The material rows are created without text, so these assignments give them their
                ' only label; the group header set just before replaces the TTL_PRODTIMES text the
                ' group got at creation.
                .Items(.Items.IndexOfKey(MASTERBDAMSGID.TXT_COUNTBARS.ToString)).Text = getResText(MASTERBDAMSGID.TXT_COUNTBARS)
                .Items(.Items.IndexOfKey(MASTERBDAMSGID.TXT_COUNTPIECES.ToString)).Text = getResText(MASTERBDAMSGID.TXT_COUNTPIECES)
                .Items(.Items.IndexOfKey(MASTERBDAMSGID.TXT_MATRAW.ToString)).Text = getResText(MASTERBDAMSGID.TXT_MATRAW)
                .Items(.Items.IndexOfKey(MASTERBDAMSGID.TXT_MATGOOD.ToString)).Text = getResText(MASTERBDAMSGID.TXT_MATGOOD)
                .Items(.Items.IndexOfKey(MASTERBDAMSGID.TXT_MATREST.ToString)).Text = getResText(MASTERBDAMSGID.TXT_MATREST)
                .Items(.Items.IndexOfKey(MASTERBDAMSGID.TXT_MATWASTE.ToString)).Text = getResText(MASTERBDAMSGID.TXT_MATWASTE)

                .Groups(2).Header = getResText(MASTERBDAMSGID.TTL_WARTUNG)

                ' lblBdaHint is only visible while the view is switched off.
                lblBdaHint.Text = getResText(MASTERBDAMSGID.HINT_NOTENABLED)
            End With

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Width -1 fits a column to its longest entry and -2 to its header; for the last column, -2
    ''' also fills the remaining width. Columns 0 and 1 must exist whenever any column does.
    ''' </summary>
    Private Sub setColumnWidths()
        Try
            With Me.lvTiming
                If .Columns.Count > 0 Then

                    .Columns(0).Width = -1
                    .Columns(1).Width = -1
                    .Columns(.Columns.Count - 1).Width = -2

                End If
            End With
        Catch ex As Exception

        End Try

    End Sub

    Private Sub switchOnOffVisu(ByVal state As Boolean)
        Try
            Panel1.Visible = (state)
            Panel2.Visible = (state)
            Panel3.Visible = (state)
            Panel4.Visible = (state)
            Panel5.Visible = (state)
            ToolStrip1.Visible = (state)
            lblBdaHint.Visible = (Not state)
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "BDA from DB"

#Region "Control Evetns"

    ''' <summary>
    ''' Runs one getBdaData step per tick while bdaMode is BDA_OFFICE or above, and only while
    ''' bSwitchOffDbAccess is False. Once the static counter passes 600000 ms worth of ticks (600 at
    ''' a 1000 ms interval), a step also resizes the columns and the counter restarts. The tick also
    ''' updates the pause and maintenance button colors, and stops the timer when the view is off.
    ''' </summary>
    Private Sub tmrRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        Static refreshTicker As ULong
        Try
            If bdaMode >= BDA_MODES.BDA_OFFICE Then
                ' FileSystemWatcher events arrive on a worker thread unless a SynchronizingObject
                ' is set, so the handler only sets a flag; the reload of MachineKonfig and the
                ' connection happens here.
                If bdaMachineSelectChanged Then
                    getSelectedMaschine()
                    initDBConnection()
                End If

                If refreshTicker > 600000 / tmrRefresh.Interval Then
                    If Not bSwitchOffDbAccess Then getBdaData(True)
                    refreshTicker = 0
                Else
                    If Not bSwitchOffDbAccess Then getBdaData(False)
                    refreshTicker += 1
                End If

                If bPauseActive Then
                    btnPauseStop.BackColor = Color.Yellow
                Else
                    btnPauseStop.BackColor = btnPauseStart.BackColor
                End If

                ' Each tick toggles the maintenance button between yellow (level 1) or red (level
                ' 2) and btnReason's color, making it blink. Level 0 restores the color once and
                ' parks the value at -1.
                If hintOfMaintenanceToDo >= 0 Then
                    Select Case hintOfMaintenanceToDo
                        Case 1
                            If btnCallMaintenanceTable.BackColor = Color.Yellow Then
                                btnCallMaintenanceTable.BackColor = btnReason.BackColor
                            Else
                                btnCallMaintenanceTable.BackColor = Color.Yellow
                            End If
                        Case 2
                            If btnCallMaintenanceTable.BackColor = Color.Red Then
                                btnCallMaintenanceTable.BackColor = btnReason.BackColor
                            Else
                                btnCallMaintenanceTable.BackColor = Color.Red
                            End If
                        Case Else
                            btnCallMaintenanceTable.BackColor = btnReason.BackColor
                            hintOfMaintenanceToDo = -1
                    End Select
                End If
            Else
                ' Only getSettingsFromExtern switches the timer back on.
                tmrRefresh.Enabled = False

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Turning events off merges the several Changed notifications one save can raise;
    ''' getSelectedMaschine re-enables them after re-reading.
    ''' </summary>
    Private Sub watchFiles_Changed(ByVal sender As System.Object, ByVal e As System.IO.FileSystemEventArgs) Handles watchFile.Changed
        Try
            watchFile.EnableRaisingEvents = False
            bdaMachineSelectChanged = True
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shared by the refresh button and the panel's Enter and VisibleChanged events. User messages
    ''' are cleared first because writeUserRelatedInformations only adds or updates rows.
    ''' refreshVisu then runs only the current query step, so the list is refilled when the cycle
    ''' reaches step 0.
    ''' </summary>
    Private Sub pnlBdaVisu_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles taskbarBda_Refresh.Click, pnlBdaVisu.Enter, pnlBdaVisu.VisibleChanged
        Try
            If pnlBdaVisu.Visible Then
                lvUserData.Items.Clear()
                refreshVisu()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Repaints, then lays the panels out again for the new size.
    ''' </summary>
    Private Sub ctrl_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        Try
            Me.Refresh()
            resizePanelToFixSize()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Like the other button handlers, this only forwards the click to the host's callback, and
    ''' only while the view is active.
    ''' </summary>
    Private Sub btnCallBdaTables_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCallBdaTables.Click
        Try
            If bdaMode <> BDA_MODES.BDA_OFF Then
                If showVisuBdaTable IsNot Nothing Then showVisuBdaTable.Invoke()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnCallMaintenanceTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCallMaintenanceTable.Click
        Try
            If bdaMode <> BDA_MODES.BDA_OFF Then
                If showVisuWartung IsNot Nothing Then showVisuWartung.Invoke()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnPauseStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPauseStart.Click
        Try
            If bdaMode <> BDA_MODES.BDA_OFF Then
                If machineStartPause IsNot Nothing Then machineStartPause.Invoke()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnPauseStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPauseStop.Click
        Try
            If bdaMode <> BDA_MODES.BDA_OFF Then
                If machineStopPause IsNot Nothing Then machineStopPause.Invoke()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnReason_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReason.Click
        Try
            If bdaMode <> BDA_MODES.BDA_OFF Then
                If machineCallReason IsNot Nothing Then machineCallReason.Invoke()
            End If
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "eventhandler for toolStripControl"

    Private Sub dtp_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bdaDTP.DropDown
        Try
            ' Timer reads pause while the calendar is open. If the same day is picked again,
            ' CloseUp resumes them.
            bSwitchOffDbAccess = True

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' A different day clears the user messages and sets aktualStep to 0, so the cycle starts with
    ''' the automatic times and messages of the new day, and refreshes at once. Picking the same day
    ''' only resumes the timer reads paused in DropDown.
    ''' </summary>
    Private Sub dtp_CloseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bdaDTP.CloseUp
        Try
            If bdaSelectedDate <> getStringDate(bdaDTP.Value) Then

                bdaSelectedDate = getStringDate(bdaDTP.Value)

                lvUserData.Items.Clear()
                bSwitchOffDbAccess = False
                bdaData.aktualStep = 0
                refreshVisu()
            Else
                bSwitchOffDbAccess = False
            End If
        Catch ex As Exception

        End Try



    End Sub

#End Region

#Region "BDA-Ctrl from DB"

    ''' <summary>
    ''' Runs exactly one step per call, so a full refresh takes four calls. Step 0 reads automatic
    ''' times and user messages, 1 production counts, 2 cycle times, and 3 time and material rows
    ''' plus maintenance, then wraps to 0. Any other step value reads automatic times and continues
    ''' with step 1. Modes other than office and machine do nothing.
    ''' </summary>
    Private Sub getBdaData(Optional ByVal reSizeCol As Boolean = False)

        Select Case bdaMode
            Case BDA_MODES.BDA_OFFICE, BDA_MODES.BDA_MACHINE
                Try
                    ' An empty date means today. For any other day the user name is blanked and
                    ' the signal turns grey; the blank user text also keeps maintenance warnings
                    ' from being raised in step 3.
                    If IsNothing(bdaSelectedDate) OrElse bdaSelectedDate.Length = 0 Then
                        bdaSelectedDate = getStringDate(Now)
                    End If
                    If bdaSelectedDate <> getStringDate(Now) Then
                        taskBarBda_Userinfo.Text = ""
                        taskBarBda_Signalinfo.BackColor = Color.Gray
                    Else
                        taskBarBda_Userinfo.Text = cAppData.getCurrendUserName()
                    End If

                    ' aktConn must be closed at this point. Any exception skips the rest, so
                    ' aktualStep is not advanced and bSwitchOffDbAccess stays as it was.
                    aktConn.Open()
                    bdaData.cmdRead.Connection = aktConn

                    Select Case bdaData.aktualStep
                        Case 0
                            Call getAutomaticInformation(bdaSelectedDate)
                            Call getUserRelatedMessages(bdaSelectedDate)
                            bdaData.aktualStep = 1

                        Case 1
                            Call getProductionInformation(bdaSelectedDate)
                            bdaData.aktualStep = 2

                        Case 2
                            Call getTimingInformation(bdaSelectedDate)
                            bdaData.aktualStep = 3

                        Case 3
                            Call getTimeInformations(bdaSelectedDate)
                            Call getMaintenanceInformations(taskBarBda_Userinfo.Text.Length <> 0)
                            bdaData.aktualStep = 0

                        Case Else
                            Call getAutomaticInformation(bdaSelectedDate)
                            bdaData.aktualStep = 1

                    End Select

                    aktConn.Close()

                    ' Column widths and the database access switch are only touched after a step
                    ' has completed.
                    If reSizeCol Then
                        setColumnWidths()
                        bSwitchOffDbAccess = False
                    End If
                Catch ex As Exception
                End Try

        End Select

    End Sub

    ''' <summary>
    ''' Retrieve StoppTimes, FaultTimes, AutomaticTimes und Maschinenmode
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getAutomaticInformation(ByVal dateStr As String)
        ' Sums the day's status-message durations divided by 60 and treats the sums as minutes;
        ' Val and CType round them to whole numbers. The first slice shows automatic time minus
        ' fault time, so 90 automatic and 10 fault give slices of 80 and 10 plus the stop time,
        ' with labels like "01:20:00". If fault exceeds automatic, the ULong subtraction throws
        ' and the inner Catch leaves the chart unchanged.
        Try
            Dim actDayAutomaticTime As ULong = 0
            Dim actDayStopTime As ULong = 0
            Dim actDayFaultTime As ULong = 0
            'Automatikzeiten und Stop- und Fehlzeiten
            bdaData.cmdRead.CommandText = "SELECT ProductionLog.MsgDate, Sum([AutomaticDuration]/60) AS AutomaticTime" & _
                                          ", Sum([FaultDuration]/60) AS FaultTime, Sum([StopDuration]/60) AS StopTime" & _
                                          ", ProductionLog.LogType " & _
                                          " FROM ProductionLog " & _
                                                "GROUP BY ProductionLog.MsgDate, ProductionLog.LogType, ProductionLog.MsgDate " & _
                                                "HAVING (((ProductionLog.LogType)='ProductionStatusMsg') AND ((ProductionLog.MsgDate)=#" & dateStr & "#)) " & _
                                                "ORDER BY ProductionLog.MsgDate;"

            Try
                bdaData.reader = bdaData.cmdRead.ExecuteReader()
                If bdaData.reader.HasRows AndAlso bdaData.reader.Read() Then
                    actDayAutomaticTime = CType(Val(bdaData.reader("AutomaticTime").ToString()), ULong)
                    actDayStopTime = CType(Val(bdaData.reader("StopTime").ToString()), ULong)
                    actDayFaultTime = CType(Val(bdaData.reader("FaultTime").ToString()), ULong)
                End If


                With chartAutomatik.Series(0)
                    ' The hh:mm:ss format shows only the hours part of the TimeSpan, so a duration
                    ' of a day or more wraps past 24 hours.
                    .Points(0).ToolTip = getResText(MASTERBDAMSGID.TXT_AUTOMATICTIME) & ": " & String.Format("{0:hh}:{0:mm}:{0:ss}", TimeSpan.FromMinutes(CDbl(actDayAutomaticTime - actDayFaultTime)))
                    .Points(1).ToolTip = getResText(MASTERBDAMSGID.TXT_FAULTTIME) & ": " & String.Format("{0:hh}:{0:mm}:{0:ss}", TimeSpan.FromMinutes(CDbl(actDayFaultTime))) & " (" & getResText(MASTERBDAMSGID.HINT_DURINGAUTOMATIC) & ")"
                    .Points(2).ToolTip = getResText(MASTERBDAMSGID.TXT_STOPTIME) & ": " & String.Format("{0:hh}:{0:mm}:{0:ss}", TimeSpan.FromMinutes(CDbl(actDayStopTime)))

                    .Points(0).LegendText = getResText(MASTERBDAMSGID.TXT_AUTOMATICTIME)
                    .Points(1).LegendText = getResText(MASTERBDAMSGID.TXT_FAULTTIME)
                    .Points(2).LegendText = getResText(MASTERBDAMSGID.TXT_STOPTIME)
                    ' Slice labels appear only above 15 minutes; the stop slice is labelled
                    ' whenever it is non-zero.
                    If actDayAutomaticTime - actDayFaultTime > 15 Then
                        .Points(0).Label = String.Format("{0:hh}:{0:mm}:{0:ss}", TimeSpan.FromMinutes(CDbl(actDayAutomaticTime - actDayFaultTime)))
                    Else
                        .Points(0).Label = ""
                    End If

                    If actDayFaultTime > 15 Then
                        .Points(1).Label = String.Format("{0:hh}:{0:mm}:{0:ss}", TimeSpan.FromMinutes(CDbl(actDayFaultTime)))
                    Else
                        chartAutomatik.Series(0).Points(1).Label = ""
                        .Points(1).IsValueShownAsLabel = False
                    End If
                    If Not actDayStopTime = 0 Then
                        .Points(2).Label = String.Format("{0:hh}:{0:mm}:{0:ss}", TimeSpan.FromMinutes(CDbl(actDayStopTime)))
                    Else
                        .Points(2).Label = ""
                    End If

                    .Points(0).SetValueY(actDayAutomaticTime - actDayFaultTime)
                    .Points(1).SetValueY(actDayFaultTime)
                    .Points(2).SetValueY(actDayStopTime)
                End With
            Catch
            Finally
                If Not IsNothing(bdaData.reader) Then bdaData.reader.Close()
            End Try
            'Status abfragen
            bdaData.cmdRead.CommandText = "SELECT ProductionLog.MsgId " & _
                                          "FROM ProductionLog GROUP BY ProductionLog.MsgId, ProductionLog.LogType, ProductionLog.MsgDate, ProductionLog.MsgTime " & _
                                          "HAVING (((ProductionLog.MsgId)<10) AND ((ProductionLog.LogType)='ProductionStatusMsg') AND ((ProductionLog.MsgDate)=#" & dateStr & "#)) " & _
                                          "ORDER BY ProductionLog.MsgTime DESC;"

            ' Reads the status ids below 10 for the day, newest MsgTime first, taking only the
            ' first row. The values 2 and 3 are shown as automatic on; anything else, including no
            ' row (0), is shown as off.
            bdaData.prodStat = 0

            Try
                bdaData.reader = bdaData.cmdRead.ExecuteReader()
                If bdaData.reader.HasRows AndAlso bdaData.reader.Read() Then bdaData.prodStat = CInt(Val(bdaData.reader("MsgId").ToString()))
            Catch ex As Exception

            Finally
                If Not IsNothing(bdaData.reader) Then bdaData.reader.Close()
            End Try

            'Anzeige der Maschinen- bzw.Ordnernamens 
            If bdaMaschName.Length > 0 Then
                taskBarBda_Signalinfo.Text = bdaMaschName
                taskBarBda_Signalinfo.BackColor = Color.Gray
            Else
                If bdaSelectedDate <> getStringDate(Now) Then
                    taskBarBda_Signalinfo.Text = getResText(MASTERBDAMSGID.TXT_HISTORY)
                    taskBarBda_Signalinfo.BackColor = Color.Gray
                Else
                    If bdaData.prodStat = 2 Or bdaData.prodStat = 3 Then
                        taskBarBda_Signalinfo.Text = getResText(MASTERBDAMSGID.TXT_AUTOMATIC_ON)
                        taskBarBda_Signalinfo.BackColor = Color.Green
                    Else
                        taskBarBda_Signalinfo.Text = getResText(MASTERBDAMSGID.TXT_AUTOMATIC_OFF)
                        taskBarBda_Signalinfo.BackColor = Color.Red
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Fills chartBarInfo. Series 0 gets one point per profile with its bar count; series 1 gets
    ''' one point per job, recuts excluded, then one grey point for all recuts of the day. bdaData.i
    ''' indexes the point just added, so the recut point follows the job points.
    ''' </summary>
    Private Sub getProductionInformation(ByVal dateStr As String)
        'Balken gesamt
        Try
            bdaData.cmdRead.CommandText = "SELECT BarReady.MsgDate" & _
                     ", Count(BarReady.BarNo) AS Bars" & _
                     ", Sum([BarLength]/1000) AS BarLengths" & _
                     ", BarReady.ProfileName" & _
                     " FROM BarReady" & _
                     " GROUP BY BarReady.MsgDate, BarReady.ProfileName" & _
                     " HAVING (((BarReady.MsgDate)=#" & dateStr & "#))" & _
                     " ORDER BY BarReady.MsgDate;"

            bdaData.reader = bdaData.cmdRead.ExecuteReader()

            Try
                With chartBarInfo.Series(0)
                    .Points.Clear()
                    bdaData.i = 0
                    If bdaData.reader.HasRows Then
                        Do While bdaData.reader.Read

                            .Points.AddY(Val(bdaData.reader("Bars").ToString))
                            .Points(bdaData.i).ToolTip = bdaData.reader("ProfileName").ToString & ": " & bdaData.reader("Bars").ToString
                            .Points(bdaData.i).LegendText = bdaData.reader("ProfileName").ToString : bdaData.i += 1

                        Loop

                    End If

                End With

            Catch ex As Exception

            Finally
                If Not IsNothing(bdaData.reader) Then bdaData.reader.Close()
            End Try


            ' Accumulates job counts per job name before plotting, so names merged by
            ' sJobSelCharFromRight end up as one point with their summed count.
            Dim dictJob As New Dictionary(Of String, Integer)

            'Jetzt die Job vergleichen aggregieren?
            bdaData.cmdRead.CommandText = "SELECT BarReady.MsgDate, Count(BarReady.BarNo) AS Bars" & _
                       ", Sum([BarLength]/1000) AS BarLengths" & _
                       ", BarReady.Job As Job" & _
                        ", Count(BarReady.Job) AS Jobs" & _
                        " FROM BarReady " & _
                        "WHERE (((BarReady.Job)<>'ReCut'))" & _
                 " GROUP BY BarReady.MsgDate, BarReady.Job" & _
                 " HAVING (((BarReady.MsgDate)=#" & dateStr & "#))" & _
                 " ORDER BY BarReady.MsgDate;"

            Try
                bdaData.reader = bdaData.cmdRead.ExecuteReader()
            Catch
            End Try


            With chartBarInfo.Series(1)
                .Points.Clear()
                bdaData.i = 0
                If bdaData.reader.HasRows Then
                    Dim aktJobString As String
                    While bdaData.reader.Read
                        aktJobString = bdaData.reader("Job").ToString
                        If sJobSelCharFromRight.Length > 0 Then
                            If aktJobString.Contains(sJobSelCharFromRight) Then
                                ' Cuts at the last occurrence, e.g. "A-1-2" with "-" becomes
                                ' "A-1".
                                aktJobString = aktJobString.Substring(0, aktJobString.LastIndexOf(sJobSelCharFromRight))
                                If dictJob.Keys.Contains(aktJobString) Then
                                    dictJob(aktJobString) += Val(bdaData.reader("Jobs").ToString)
                                Else
                                    dictJob.Add(aktJobString, CInt(Val(bdaData.reader("Jobs").ToString)))
                                End If
                            Else
                                If dictJob.Keys.Contains(aktJobString) Then
                                    dictJob(aktJobString) += Val(bdaData.reader("Jobs").ToString)
                                Else
                                    dictJob.Add(aktJobString, CInt(Val(bdaData.reader("Jobs").ToString)))
                                End If
                            End If
                        Else
                            ' Without a cut string, each grouped job row has its own job name, and
                            ' its count is added directly.
                            dictJob.Add(aktJobString, CInt(Val(bdaData.reader("Jobs").ToString)))
                        End If

                    End While

                    'Eintragen
                    For Each kvJob As KeyValuePair(Of String, Integer) In dictJob
                        .Points.AddY(kvJob.Value)
                        .Points(bdaData.i).ToolTip = getResText(MASTERBDAMSGID.TXT_JOB) & ": " & kvJob.Key & "/" & kvJob.Value.ToString
                        .Points(bdaData.i).LegendText = kvJob.Key : bdaData.i += 1
                    Next

                End If

            End With
            If Not IsNothing(bdaData.reader) Then bdaData.reader.Close()

            bdaData.cmdRead.CommandText = "SELECT BarReady.MsgDate, Count(BarReady.BarNo) AS Bars" & _
               ", Sum([BarLength]/1000) AS BarLengths, Count(BarReady.Job) AS Recuts" & _
               " FROM BarReady WHERE (((BarReady.Job)='ReCut'))" & _
               " GROUP BY BarReady.MsgDate" & _
               " HAVING (((BarReady.MsgDate)=#" & dateStr & "#))" & _
               " ORDER BY BarReady.MsgDate;"
            bdaData.reader = bdaData.cmdRead.ExecuteReader()

            ' Only a day with recuts gets the extra point.
            If bdaData.reader.HasRows Then
                If bdaData.reader.Read Then
                    With chartBarInfo.Series(1)
                        .Points.AddY(Val(bdaData.reader("Recuts").ToString))
                        .Points(bdaData.i).ToolTip = getResText(MASTERBDAMSGID.TXT_RECUT) & ": " & bdaData.reader("Recuts").ToString
                        .Points(bdaData.i).LegendText = getResText(MASTERBDAMSGID.TXT_RECUT) : bdaData.i += 1
                        ' i - 1 is the recut point just added; grey sets it apart from the job
                        ' points.
                        .Points(bdaData.i - 1).Color = Color.Gray
                    End With 'With chartBarInfo.Series(1)
                End If
            End If

            If Not IsNothing(bdaData.reader) Then bdaData.reader.Close()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Sets up the day picker and inserts it at position 1 of ToolStrip1; it is called once during
    ''' init, since each call inserts another host. The earliest selectable day is the MsgDate that
    ''' Access's First aggregate returns over ProductionLog, passed through getStringDate. An empty
    ''' table or a null value gives a fixed fallback minimum; a failed query leaves MinDate
    ''' unchanged.
    ''' </summary>
    Private Sub initChartsToolStrip()
        Try
            With bdaDTP
                .Format = DateTimePickerFormat.Short
                .CalendarFont = New System.Drawing.Font("Arial", 12)

                .Width = 100
                .Name = ""


                Try
                    ' aktConn must already exist, which initDBConnection in getSettingsFromExtern
                    ' ensures; otherwise the Catch leaves MinDate at its default.
                    aktConn.Open()

                    bdaData.cmdRead.Connection = aktConn
                    bdaData.cmdRead.CommandText = "SELECT First(ProductionLog.MsgDate) As ErsterWertvonMsgDate From ProductionLog;"
                    bdaData.reader = bdaData.cmdRead.ExecuteReader()
                    If bdaData.reader.Read Then
                        If IsDBNull(bdaData.reader("ErsterWertvonMsgDate")) Then
                            bdaDTP.MinDate = New Date(2010, 1, 1)
                        Else
                            bdaDTP.MinDate = getStringDate(bdaData.reader("ErsterWertvonMsgDate"))
                        End If
                    Else
                        bdaDTP.MinDate = New Date(2010, 1, 1)
                    End If
                Catch ex As Exception

                Finally
                    If Not IsNothing(bdaData.reader) Then bdaData.reader.Close()
                    If Not IsNothing(aktConn) Then aktConn.Close()
                End Try
            End With


            ' Position 1 places the picker after the toolbar's first item.
            ToolStrip1.Items.Insert(1, New ToolStripControlHost(bdaDTP))

        Catch ex As Exception
        End Try

    End Sub

#Region "Init TimeInfo"
    ''' <summary>
    ''' Area1 holds three single-point series: Series1 for the measured time per piece at X = 2, and
    ''' Series11 and Series12 for the fastest and slowest values at X = 1; the X labels are made
    ''' transparent. Area1's Y range starts at 50 and is only widened by setMachineCyletimeInfo.
    ''' Area2 holds Series2, the time per bar. Each series needs its point here because later code
    ''' updates Points(0).
    ''' </summary>
    Private Sub initTimingInformation()
        Try
            With chartTimings.ChartAreas("Area1")
                .AxisX.Maximum = 3
                .AxisX.LabelStyle.ForeColor = Color.Transparent
                .AxisY.Maximum = 50
                .AxisY.MajorGrid.Enabled = True
                .AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                .AxisY.MajorGrid.LineColor = Color.DarkGray
            End With

            With chartTimings.Series("Series1")
                .Points.Clear()
                .Points.AddXY(0, 0)
                .LegendText = getResText(MASTERBDAMSGID.TXT_IST)
            End With

            With chartTimings.Series("Series11")
                .Points.Clear()
                .Points.AddXY(0, 0)
                .IsVisibleInLegend = False
            End With

            With chartTimings.Series("Series12")
                .Points.Clear()
                .Points.AddXY(0, 0)
                .IsVisibleInLegend = False
            End With

            With chartTimings.ChartAreas("Area2")
                .AxisX.Maximum = 2
                .AxisX.LabelStyle.ForeColor = Color.Transparent
                .AxisY.MajorGrid.Enabled = True
                .AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                .AxisY.MajorGrid.LineColor = Color.DarkGray

            End With
            With chartTimings.Series("Series2")
                .Points.Clear()
                .Points.AddY(0)
                .Points(0).Color = Color.DeepSkyBlue
                .Color = .Points(0).Color

            End With

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Replaces any annotation with one dotted magenta line on the first chart area's axes,
    ''' anchored at bdaCycletime with AnchorY -1. With IsSizeAlwaysRelative False, the width 0 and
    ''' height 4 are given in axis units.
    ''' </summary>
    Private Sub setMarkDefTimePerPiece()
        Try
            'Def-Taktzeit anzeigen
            Dim bdalineAnno As New System.Windows.Forms.DataVisualization.Charting.LineAnnotation
            With chartTimings
                .Annotations.Clear()
                bdalineAnno.IsSizeAlwaysRelative = False
                bdalineAnno.AxisX = .ChartAreas.Item(0).AxisX
                bdalineAnno.AxisY = .ChartAreas.Item(0).AxisY
                bdalineAnno.AnchorX = bdaCycletime
                bdalineAnno.AnchorY = -1
                bdalineAnno.LineColor = Color.Magenta
                bdalineAnno.Height = 4
                bdalineAnno.Width = 0

                bdalineAnno.LineWidth = 2
                bdalineAnno.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dot

                bdalineAnno.StartCap = DataVisualization.Charting.LineAnchorCapStyle.None
                bdalineAnno.EndCap = DataVisualization.Charting.LineAnchorCapStyle.None
                bdalineAnno.BringToFront()
                .Annotations.Add(bdalineAnno)

            End With

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' For today's data on the local machine, keeps the fastest and slowest time per piece seen
    ''' during the control's lifetime. The fastest ignores 0 after its first value, while the
    ''' slowest takes any larger value: 30, 25, 0, 28 leave fastest 25 and slowest 30. When a value
    ''' changes, or its series was hidden, the point and legend are rewritten. For other days or
    ''' machines, both are zeroed and hidden, and the maximum becomes 1.25 times the given value.
    ''' </summary>
    Private Sub setMachineCyletimeInfo(ByVal cycletime As Integer)
        Try
            If (bdaSelectedDate = getStringDate(Now)) AndAlso bdaMaschName.Length = 0 Then

                Dim bSwitch As Boolean = False
                With chartTimings.Series("Series11")
                    If bdaCycletimeFast = 0 Then
                        bdaCycletimeFast = cycletime
                        bSwitch = True
                    ElseIf cycletime > 0 AndAlso cycletime < bdaCycletimeFast Then
                        bdaCycletimeFast = cycletime
                        bSwitch = True
                    Else
                        ' A hidden legend entry means the series was cleared for a past day or
                        ' another machine, so the stored value is drawn again.
                        bSwitch = Not .IsVisibleInLegend
                    End If

                    If bSwitch Then
                        If .Points.Count = 0 Then
                            .Points.AddXY(1, bdaCycletimeFast)
                        Else
                            .Points(0).SetValueXY(1, bdaCycletimeFast)
                        End If
                        With .Points(0)
                            .Color = Color.LightGreen
                        End With
                        'Aber nur für die eigentliche Maschine

                        .IsVisibleInLegend = True
                        .LegendText = getResText(MASTERBDAMSGID.TXT_CYCLEFAST) & ": " & CStr(bdaCycletimeFast) & getResText(MASTERBDAMSGID.TXT_TPP)
                        .Color = .Points(0).Color

                        If bdaCycletimeFast > chartTimings.ChartAreas("Area1").AxisY.Maximum Then
                            ' Area1's Y maximum grows only when a value exceeds it, e.g. a fastest
                            ' time of 60 above the initial maximum of 50 raises it to 75.
                            chartTimings.ChartAreas("Area1").AxisY.Maximum = bdaCycletimeFast * 1.25
                        End If
                        bSwitch = False
                    End If

                End With

                With chartTimings.Series("Series12")
                    If bdaCycletimeSlow = 0 Then
                        bdaCycletimeSlow = cycletime
                        bSwitch = True
                    ElseIf cycletime > bdaCycletimeSlow Then
                        bdaCycletimeSlow = cycletime
                        bSwitch = True
                    Else
                        bSwitch = Not .IsVisibleInLegend
                    End If

                    If bSwitch Then
                        If .Points.Count = 0 Then
                            .Points.AddXY(1, bdaCycletimeSlow)
                        Else
                            .Points(0).SetValueXY(1, bdaCycletimeSlow)
                        End If
                        With .Points(0)
                            .Color = Color.LightCyan

                        End With

                        'Aber nur für die eigentliche Maschine
                        .IsVisibleInLegend = True
                        .LegendText = getResText(MASTERBDAMSGID.TXT_CYCLESLOW) & ": " & CStr(bdaCycletimeSlow) & getResText(MASTERBDAMSGID.TXT_TPP)
                        .Color = .Points(0).Color

                        If bdaCycletimeSlow > chartTimings.ChartAreas("Area1").AxisY.Maximum Then
                            chartTimings.ChartAreas("Area1").AxisY.Maximum = bdaCycletimeSlow * 1.25

                        End If
                        bSwitch = False
                    End If
                End With


            Else
                With chartTimings.Series("Series11")
                    If .Points.Count <> 0 Then
                        .Points(0).SetValueXY(1, 0)
                        .IsVisibleInLegend = False
                    End If
                End With
                With chartTimings.Series("Series12")
                    If .Points.Count <> 0 Then
                        .Points(0).SetValueXY(1, 0)
                        .IsVisibleInLegend = False
                    End If
                End With
                chartTimings.ChartAreas("Area1").AxisY.Maximum = cycletime * 1.25
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region
    ''' <summary>
    ''' Berechnet die Zeit pro Teil bzw.die Up-Time pro Stab
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getTimingInformation(ByVal dateStr As String)
        ' Time per piece is the day's summed AutomaticDuration divided by the summed PieceCounter,
        ' rounded to a whole number: 3000 over 120 gives 25. Zero pieces makes the division
        ' infinite, the conversion throws and the chart keeps its old values. The bar is colored
        ' against bdaCycletime: over 150 % tomato, over 120 % gold, under 80 % lime, otherwise
        ' green-yellow, so 40 against 25 (160 %) is tomato. The second query divides the same
        ' automatic time by the day's bar count for Area2.
        Try

            Dim aktTimePerPiece As ULong = 0
            Dim aktAutomatikTime As ULong = 0

            'TimePerPiece
            bdaData.cmdRead.CommandText = "SELECT ProductionLog.MsgDate, Sum(ProductionLog.AutomaticDuration) AS AutomaticTime, Sum(ProductionLog.PieceCounter) AS Pieces " & _
                                          "From ProductionLog GROUP BY ProductionLog.MsgDate, ProductionLog.LogType " & _
                                          "HAVING (((ProductionLog.MsgDate)=#" & dateStr & "#) AND ((ProductionLog.LogType)='ProductionStatusMsg')) " & _
                                          "ORDER BY ProductionLog.MsgDate;"
            bdaData.reader = bdaData.cmdRead.ExecuteReader()

            Try
                If bdaData.reader.HasRows AndAlso bdaData.reader.Read Then
                    aktTimePerPiece = CType((Val(bdaData.reader("AutomaticTime").ToString) / Val(bdaData.reader("Pieces").ToString)), ULong)
                    ' Kept for the per-bar value below; unlike in getAutomaticInformation, this
                    ' sum is not divided by 60.
                    aktAutomatikTime = CType(bdaData.reader("AutomaticTime"), ULong)
                End If
                'messen des Verhältivbalkens
                Dim percNewTpp As Double
                With chartTimings.Series("Series1")
                    .Points(0).SetValueXY(2, aktTimePerPiece)

                    percNewTpp = aktTimePerPiece / bdaCycletime * 100

                    If percNewTpp > 150 Then
                        .Points(0).Color = Color.Tomato
                    ElseIf percNewTpp > 120 Then
                        .Points(0).Color = Color.Gold
                    ElseIf percNewTpp < 80 Then
                        .Points(0).Color = Color.Lime
                    Else
                        .Points(0).Color = Color.GreenYellow
                    End If
                    .LegendText = getResText(MASTERBDAMSGID.TXT_IST) & ": " & CStr(aktTimePerPiece) & getResText(MASTERBDAMSGID.TXT_TPP)
                    .Color = .Points(0).Color
                End With
                ' Feeds the fastest/slowest tracking with the rounded value, also when no row was
                ' found, in which case it is 0.
                setMachineCyletimeInfo(aktTimePerPiece)
            Catch ex As Exception
            Finally
                If Not IsNothing(bdaData.reader) Then bdaData.reader.Close()
            End Try

            'BarReady: Nur teile der Maschine
            Try

                bdaData.cmdRead.CommandText = "SELECT BarReady.MsgDate, Count(BarReady.BarNo) AS Bars " & _
                                                "FROM BarReady GROUP BY BarReady.MsgDate" & _
                                                " HAVING (((BarReady.MsgDate)=#" & dateStr & "#))" & _
                                                "ORDER BY BarReady.MsgDate;" 'Zeiten nach BarReady suchen

                bdaData.reader = bdaData.cmdRead.ExecuteReader()
                If bdaData.reader.HasRows Then
                    If bdaData.reader.Read Then
                        ' Without a BarReady row, aktTimePerPiece keeps the per-piece value, which
                        ' is then shown as the per-bar value.
                        aktTimePerPiece = CType((aktAutomatikTime / Val(bdaData.reader("Bars").ToString)), ULong)
                    End If
                End If

                With chartTimings.Series("Series2")
                    .Points(0).SetValueY(aktTimePerPiece)
                    .LegendText = getResText(MASTERBDAMSGID.TXT_IST) & ": " & CStr(aktTimePerPiece) & "s"
                    ' Area2's Y maximum follows the value by a factor of 1.25, e.g. 120 gives 150.
                    chartTimings.ChartAreas("Area2").AxisY.Maximum = aktTimePerPiece * 1.25
                End With

            Catch ex As Exception

            Finally
                If Not IsNothing(bdaData.reader) Then bdaData.reader.Close()
            End Try

        Catch ex As Exception

        End Try

    End Sub

#Region "More Tables/-Columns"
    ''' <summary>
    ''' Fills the keyed rows of lvTiming from two queries. The first takes the first and last
    ''' MsgTime of the day's status messages as automatic start and last entry, and the pause sum
    ''' divided by 60 as minutes. The second takes production start and end, bar and piece counts,
    ''' and the length sums divided by 1000 from BarReady. Days without rows show "--:--:--" or "0".
    ''' </summary>
    Private Sub getTimeInformations(ByVal dateStr As String)
        Try
            bdaData.cmdRead.CommandText = "SELECT ProductionLog.MsgDate, First(ProductionLog.MsgTime) AS AutoStart, " & _
                                          "Last(ProductionLog.MsgTime) AS AutoEnd, Sum([PauseDuration]/60) AS Pause, ProductionLog.LogType " & _
                                          "FROM ProductionLog " & _
                                          "GROUP BY ProductionLog.MsgDate, ProductionLog.LogType " & _
                                            "HAVING (((ProductionLog.MsgDate)=#" & dateStr & "#) And ((ProductionLog.LogType)='ProductionStatusMsg')) " & _
                                            "ORDER BY ProductionLog.MsgDate, First(ProductionLog.MsgTime); "

            bdaData.reader = bdaData.cmdRead.ExecuteReader()

            Try
                lvTiming.BeginUpdate()
                If bdaData.reader.Read Then
                    writeTimeInformations(MASTERBDAMSGID.TXT_AUTOMATICSTART.ToString, FormatDateTime(bdaData.reader("AutoStart").ToString, DateFormat.ShortTime))
                    writeTimeInformations(MASTERBDAMSGID.TXT_AUTOMATICLAST.ToString, FormatDateTime(bdaData.reader("AutoEnd").ToString, DateFormat.ShortTime))
                    ' A null pause sum is treated as 0 minutes.
                    writeTimeInformations(MASTERBDAMSGID.TXT_PAUSE.ToString, String.Format("{0:hh}:{0:mm}:{0:ss}", TimeSpan.FromMinutes(If(IsDBNull(bdaData.reader("Pause")), 0, bdaData.reader("Pause")))))

                Else

                    writeTimeInformations(MASTERBDAMSGID.TXT_AUTOMATICSTART.ToString, "--:--:--")
                    writeTimeInformations(MASTERBDAMSGID.TXT_AUTOMATICLAST.ToString, "--:--:--")
                    writeTimeInformations(MASTERBDAMSGID.TXT_PAUSE.ToString, "--:--:--")
                End If

                lvTiming.EndUpdate()

            Catch ex As Exception

            Finally
                If Not IsNothing(bdaData.reader) Then bdaData.reader.Close()
            End Try

            bdaData.cmdRead.CommandText = "SELECT BarReady.MsgDate, First(BarReady.MsgTime) AS ProdStart, Last(BarReady.MsgTime) AS ProdEnd, Count(BarReady.BarNo) AS Bars, Sum([BarLength]/1000) AS BarLengths, Sum(BarReady.Pieces) AS CountPieces, Sum([PieceLength]/1000) AS PieceLengths, Sum([RestLength]/1000) AS Rest, Sum([WasteLength]/1000) AS Waste" & _
               " FROM BarReady" & _
               " GROUP BY BarReady.MsgDate" & _
               " HAVING (((BarReady.MsgDate)=#" & dateStr & "#))" & _
               "ORDER BY BarReady.MsgDate;" 'Zeiten nach BarReady suchen

            bdaData.reader = bdaData.cmdRead.ExecuteReader()

            Try
                lvTiming.BeginUpdate()


                If bdaData.reader.HasRows AndAlso bdaData.reader.Read Then
                    writeTimeInformations(MASTERBDAMSGID.TXT_PRODSTART.ToString, FormatDateTime(bdaData.reader("ProdStart").ToString, DateFormat.ShortTime))
                    writeTimeInformations(MASTERBDAMSGID.TXT_PRODLAST.ToString, FormatDateTime(bdaData.reader("ProdEnd").ToString, DateFormat.ShortTime))
                    writeTimeInformations(MASTERBDAMSGID.TXT_COUNTBARS.ToString, bdaData.reader("Bars").ToString)
                    writeTimeInformations(MASTERBDAMSGID.TXT_COUNTPIECES.ToString, bdaData.reader("CountPieces").ToString)
                    ' The "#.##" pattern prints at most two decimals.
                    writeTimeInformations(MASTERBDAMSGID.TXT_MATRAW.ToString, Format(bdaData.reader("BarLengths"), "#.##"))
                    writeTimeInformations(MASTERBDAMSGID.TXT_MATGOOD.ToString, Format(bdaData.reader("PieceLengths"), "#.##"))
                    writeTimeInformations(MASTERBDAMSGID.TXT_MATREST.ToString, Format(bdaData.reader("Rest"), "#.##"))
                    writeTimeInformations(MASTERBDAMSGID.TXT_MATWASTE.ToString, Format(bdaData.reader("Waste"), "#.##"))

                Else

                    writeTimeInformations(MASTERBDAMSGID.TXT_PRODSTART.ToString, "--:--:--")
                    writeTimeInformations(MASTERBDAMSGID.TXT_PRODLAST.ToString, "--:--:--")
                    writeTimeInformations(MASTERBDAMSGID.TXT_COUNTBARS.ToString, "0")
                    writeTimeInformations(MASTERBDAMSGID.TXT_COUNTPIECES.ToString, "0")
                    writeTimeInformations(MASTERBDAMSGID.TXT_MATRAW.ToString, "0")
                    writeTimeInformations(MASTERBDAMSGID.TXT_MATGOOD.ToString, "0")
                    writeTimeInformations(MASTERBDAMSGID.TXT_MATREST.ToString, "0")
                    writeTimeInformations(MASTERBDAMSGID.TXT_MATWASTE.ToString, "0")
                End If

                lvTiming.EndUpdate()

            Catch ex As Exception

            Finally
                If Not IsNothing(bdaData.reader) Then bdaData.reader.Close()
            End Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' In machine mode for the local machine, lists tools in the maintenance rows keyed 1023
    ''' onward, sorted by how far TreatmentCounter has reached MaxTreatmentCounter in percent (0
    ''' when no maximum is set); e.g. 45 of 50 is 90 %. In all other cases those rows are blanked.
    ''' With bfromToday, 90 % or more sets warning level 1 and 100 % or more sets level 2, which the
    ''' timer turns into a blinking button.
    ''' </summary>
    Private Sub getMaintenanceInformations(ByVal bfromToday As Boolean)
        Try
            Dim actMachine As Integer
            Dim nextMainenance As Integer = 0
            bdaData.cmdRead.CommandText = "SELECT ToolReady.ToolNo, ToolReady.ToolDescription, IIf([ToolReady]![MaxTreatmentCounter]>0,([ToolReady]![TreatmentCounter]/[ToolReady]![MaxTreatmentCounter])*100,0) AS Erreicht FROM ToolReady ORDER BY IIf([ToolReady]![MaxTreatmentCounter]>0,([ToolReady]![TreatmentCounter]/[ToolReady]![MaxTreatmentCounter])*100,0) DESC;"

            Try

                If bdaMode = BDA_MODES.BDA_MACHINE AndAlso bdaMaschName.Length = 0 Then
                    'Nur von der Hauptmaschine lesen ( Hardware Keys )
                    bdaData.reader = bdaData.cmdRead.ExecuteReader()

                    If bdaData.reader.HasRows Then
                        lvTiming.BeginUpdate()
                        For actMachine = 1023 To 1028
                            Try
                                If bdaData.reader.HasRows AndAlso bdaData.reader.Read() Then


                                    ' The third column reads like "(> 90%)", with the percentage
                                    ' rounded to a whole number.
                                    writeTimeInformations(actMachine.ToString, bdaData.reader("ToolNo").ToString, bdaData.reader("ToolDescription").ToString, "(> " & Format(bdaData.reader("Erreicht"), "0") & "%)")
                                    If bfromToday Then
                                        If bdaData.reader("Erreicht") >= 90 Then
                                            nextMainenance = 1
                                            If bdaData.reader("Erreicht") >= 100 Then nextMainenance = 2
                                        End If
                                    End If
                                Else
                                    writeTimeInformations(CStr(actMachine), "", "", "")
                                End If
                            Catch
                                writeTimeInformations(CStr(actMachine), "", "", "")
                            End Try
                        Next

                        lvTiming.EndUpdate()

                    End If
                    If Not IsNothing(bdaData.reader) Then bdaData.reader.Close()

                Else    'clear 
                    For actMachine = 1023 To 1028
                        writeTimeInformations(CStr(actMachine), "", "          ", "")
                    Next

                End If
                ' Written after every call, so a day without warnings resets the level to 0 and
                ' the timer restores the button color.
                hintOfMaintenanceToDo = nextMainenance

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Lists the day's PLC messages, except id 3, grouped by id, area and text, with their summed
    ''' Duration divided by 60 shown as hh:mm:ss. Rows are keyed by area and text, so a later
    ''' refresh updates the durations in place.
    ''' </summary>
    Private Sub getUserRelatedMessages(ByVal dateStr As String)

        Try

            bdaData.cmdRead.CommandText = "SELECT ProductionLog.MsgId, ProductionLog.Area, " & _
                                                    "Sum([Duration]/60) AS MsgDuration, ProductionLog.MsgText " & _
                                                    "From ProductionLog " & _
                                                    "GROUP BY ProductionLog.MsgId, ProductionLog.Area, ProductionLog.MsgText, ProductionLog.LogType, ProductionLog.MsgDate " & _
                                                    "HAVING(((ProductionLog.MsgId) <> 3) And ((ProductionLog.LogType) ='PLCMsg') AND ((ProductionLog.MsgDate)=#" & dateStr & "#)) " & _
                                                    "ORDER BY ProductionLog.MsgId, ProductionLog.Area;"
            bdaData.reader = bdaData.cmdRead.ExecuteReader()

            Try
                lvUserData.BeginUpdate()
                Do While bdaData.reader.Read()
                    writeUserRelatedInformations(bdaData.reader("Area").ToString, bdaData.reader("MsgText").ToString, String.Format("{0:hh}:{0:mm}:{0:ss}", TimeSpan.FromMinutes(CDbl(bdaData.reader("MsgDuration")))))
                Loop

                lvUserData.EndUpdate()
            Catch ex As Exception
            Finally
                If Not IsNothing(bdaData.reader) Then bdaData.reader.Close()
            End Try
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Write to visu"

    ''' <summary>
    ''' Sets the value column of the row with the given key; unknown keys are ignored.
    ''' </summary>
    Private Sub writeTimeInformations(ByVal itemKey As String, ByVal subItemText As String)
        Try
            With lvTiming
                If .Items.ContainsKey(itemKey) Then .Items(.Items.IndexOfKey(itemKey)).SubItems(1).Text = subItemText
            End With
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "write to the list"

    ''' <summary>
    ''' Sets the row text and two value columns. The row must already have two subitems besides its
    ''' text, as the maintenance rows created in initTimeInformations do.
    ''' </summary>
    Private Sub writeTimeInformations(ByVal itemKey As String, ByVal col1 As String, ByVal col2 As String, ByVal col3 As String)
        Try
            With lvTiming
                If .Items.ContainsKey(itemKey) Then
                    Dim aktIDX As Integer = .Items.IndexOfKey(itemKey)
                    .Items.Item(aktIDX).Text = col1                                'Spalte 1
                    .Items.Item(aktIDX).SubItems(1).Text = col2                    'Spalte 2
                    .Items.Item(aktIDX).SubItems(2).Text = col3                    'Spalte 3
                End If
            End With
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The key is area and text joined by "-", so "A1" and "Door open" give "A1-Door open". A known
    ''' key only gets its duration updated. A new row goes into the first group, and rows at odd
    ''' indexes get an AliceBlue background. Column widths are fitted again after each call.
    ''' </summary>
    Private Sub writeUserRelatedInformations(ByVal col1 As String, ByVal col2 As String, ByVal col3 As String)
        Try
            Dim newItem As String = col1 & "-" & col2
            Dim actIDX As Integer
            Dim actTimeString As String
            With lvUserData
                If .Items.ContainsKey(newItem) Then
                    .Items(.Items.IndexOfKey(newItem)).SubItems(2).Text = col3
                Else
                    .Items.Add(newItem, col1, "")
                    actIDX = .Items.Count - 1
                    .Items(actIDX).Group = .Groups(0)
                    .Items(actIDX).SubItems.Add(col2)
                    .Items(actIDX).SubItems.Add(col3)

                    actTimeString = .Items(actIDX).SubItems(2).Text
                    If actIDX Mod 2 Then
                        .Items(actIDX).BackColor = Color.AliceBlue
                        .Items(actIDX).SubItems(0).BackColor = .Items(actIDX).BackColor
                        .Items(actIDX).SubItems(1).BackColor = .Items(actIDX).BackColor
                    End If
                End If

                If .Columns.Count > 0 Then
                    .Columns(0).Width = -1
                    .Columns(1).Width = -1
                    .Columns(.Columns.Count - 1).Width = -2
                    .BorderStyle = BorderStyle.None
                End If
            End With
        Catch
        End Try
    End Sub
#End Region

#Region "Dummy"
    ''' <summary>
    ''' Uses its own BDA_DATA so bdaData's reader is not touched, but it opens and closes aktConn
    ''' itself, so the connection must be closed when this is called. It computes time per piece the
    ''' same way as getTimingInformation, and returns "0" when there is no row or any error occurs.
    ''' </summary>
    Private Function getTimePerPieceInformation(ByVal dateStr As String) As String
        getTimePerPieceInformation = "0"
        Try
            Dim aktTimePerPiece As ULong = 0
            Dim dummyCMD As New modGlobal.BDA_DATA

            aktConn.Open()
            dummyCMD.cmdRead.Connection = aktConn
            dummyCMD.cmdRead.CommandText = "SELECT ProductionLog.MsgDate, Sum(ProductionLog.AutomaticDuration) AS AutomaticTime, Sum(ProductionLog.PieceCounter) AS Pieces " & _
                                                    "From ProductionLog GROUP BY ProductionLog.MsgDate, ProductionLog.LogType " & _
                                                    "HAVING (((ProductionLog.MsgDate)=#" & dateStr & "#) AND ((ProductionLog.LogType)='ProductionStatusMsg')) " & _
                                                    "ORDER BY ProductionLog.MsgDate;"

            dummyCMD.reader = dummyCMD.cmdRead.ExecuteReader()

            Try

                If dummyCMD.reader.Read Then
                    aktTimePerPiece = CType((Val(dummyCMD.reader("AutomaticTime").ToString) / Val(dummyCMD.reader("Pieces").ToString)), ULong)
                    getTimePerPieceInformation = aktTimePerPiece.ToString
                End If
            Catch ex As Exception
            Finally
                If Not IsNothing(dummyCMD.reader) Then dummyCMD.reader.Close()
            End Try

        Catch ex As Exception

        Finally
            ' Close also runs after a failed Open; closing an already closed OleDbConnection does
            ' nothing.
            aktConn.Close()
        End Try

    End Function

#End Region

#Region "Init rest"
    ''' <summary>
    ''' Builds the fixed rows of lvTiming in three groups: five timing rows at indexes 0 to 4, six
    ''' material rows at 5 to 10, and five maintenance rows keyed "1023" to "1027" at 11 to 15. The
    ''' index loops rely on this insertion order. Each row gets a light blue item and an ivory value
    ''' column, and UseItemStyleForSubItems False lets those subitem colors show. Maintenance rows
    ''' get two value columns, which the four-argument writer needs.
    ''' </summary>
    Private Sub initTimeInformations()
        Try
            With lvTiming
                .Items.Clear()
                .Groups.Clear()
                .Groups.Add(New ListViewGroup(getResText(MASTERBDAMSGID.TTL_PRODTIMES), HorizontalAlignment.Left))
                .Items.Add(MASTERBDAMSGID.TXT_AUTOMATICSTART.ToString, getResText(MASTERBDAMSGID.TXT_AUTOMATICSTART), "")
                .Items.Add(MASTERBDAMSGID.TXT_AUTOMATICLAST.ToString, getResText(MASTERBDAMSGID.TXT_AUTOMATICLAST), "")
                .Items.Add(MASTERBDAMSGID.TXT_PRODSTART.ToString, getResText(MASTERBDAMSGID.TXT_PRODSTART), "")
                .Items.Add(MASTERBDAMSGID.TXT_PRODLAST.ToString, getResText(MASTERBDAMSGID.TXT_PRODLAST), "")
                .Items.Add(MASTERBDAMSGID.TXT_PAUSE.ToString, getResText(MASTERBDAMSGID.TXT_PAUSE), "")

                Dim i As Integer = 0
                Do Until i >= 5
                    .Items(i).Group = .Groups(0)
                    If .Items(i).Name.Length > 0 Then
                        .Items(i).BackColor = Color.AliceBlue
                        .Items(i).UseItemStyleForSubItems = False
                        .Items(i).SubItems.Add("--:--:--")
                        .Items(i).SubItems(1).BackColor = Color.Ivory
                    End If
                    i = i + 1
                Loop

                .Groups.Add(New ListViewGroup(getResText(MASTERBDAMSGID.TTL_PRODTIMES), HorizontalAlignment.Left))
                ' The material rows start without text; setLaguageToCharts labels them.
                .Items.Add(MASTERBDAMSGID.TXT_COUNTBARS.ToString, "", "")
                .Items.Add(MASTERBDAMSGID.TXT_COUNTPIECES.ToString, "", "")
                .Items.Add(MASTERBDAMSGID.TXT_MATRAW.ToString, "", "")
                .Items.Add(MASTERBDAMSGID.TXT_MATGOOD.ToString, "", "")
                .Items.Add(MASTERBDAMSGID.TXT_MATREST.ToString, "", "")
                .Items.Add(MASTERBDAMSGID.TXT_MATWASTE.ToString, "", "")

                i = 5
                Do Until i >= 5 + 6
                    .Items(i).Group = .Groups(1)
                    If .Items(i).Name.Length > 0 Then
                        .Items(i).BackColor = Color.AliceBlue
                        .Items(i).UseItemStyleForSubItems = False
                        .Items(i).SubItems.Add("--:--:--")
                        .Items(i).SubItems(1).BackColor = Color.Ivory
                    End If
                    i = i + 1
                Loop

                .Groups.Add(New ListViewGroup(getResText(MASTERBDAMSGID.TTL_WARTUNG), HorizontalAlignment.Left))
                .Items.Add(1023.ToString, "", "")
                .Items.Add(1024.ToString, "", "")
                .Items.Add(1025.ToString, "", "")
                .Items.Add(1026.ToString, "", "")
                .Items.Add(1027.ToString, "", "")

                i = 11
                Do Until i >= 11 + 5
                    .Items(i).Group = .Groups(2)
                    If .Items(i).Name.Length > 0 Then
                        .Items(i).BackColor = Color.AliceBlue
                        .Items(i).UseItemStyleForSubItems = False
                        .Items(i).SubItems.Add("--")
                        .Items(i).SubItems(1).BackColor = Color.Ivory
                        .Items(i).SubItems.Add("--")
                        .Items(i).SubItems(2).BackColor = Color.Ivory

                    End If
                    i += 1
                Loop

                ' Same fitting as setColumnWidths, plus a borderless list.
                If .Columns.Count > 0 Then
                    .Columns(0).Width = -1
                    .Columns(1).Width = -1
                    .Columns(.Columns.Count - 1).Width = -2
                    .BorderStyle = BorderStyle.None
                End If

            End With
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The single group is required, because writeUserRelatedInformations puts every new row into
    ''' Groups(0).
    ''' </summary>
    Private Sub initUserRelatedInformations()
        Try
            With lvUserData
                .Items.Clear()
                .Groups.Clear()
                .Groups.Add(New ListViewGroup(getResText(MASTERBDAMSGID.TTL_USERMSG), HorizontalAlignment.Left))
            End With
        Catch ex As Exception

        End Try

    End Sub


#End Region
#End Region
End Class
