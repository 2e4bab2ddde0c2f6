' Connects the BDA module to the host application and keeps shared state in step with the
' "BDA-Settings" store and with the PLC. The constructor creates the application data, the
' connection builder, the settings and the main forms, then initProjectSettings parses each
' setting into shared variables: cycle times, chart limits, completion times, shift and pause
' schedules and the export path. When the machine version is above zero, it also creates the ADS
' client and the reason and maintenance forms. writeRueckmVal pushes machine, area, user, shift
' and the logging flag to .productionConfig PLC variables. SettingsSaved, login and language
' events rerun these steps, and most steps catch and drop their own exceptions.
Imports System.IO
Imports ProjNetMain
Public Class clsNetBDA
    Private res As clsFormRes
    Private WithEvents resSet As clsMySettings
    ''' <summary>
    ''' Settings store that is filled with defaults on first load; its SettingsSaved event is
    ''' handled below to reload every derived value.
    ''' </summary>
    Private WithEvents projSettings As clsMySettings
    ''' <summary>
    ''' Taken from app.ConnBuilder in New; assigning it hooks the changeLanguage, userLogin and
    ''' changeStyle handlers at the end of the class.
    ''' </summary>
    Private WithEvents cBuild As clsConnBuilder
    ''' <summary>
    ''' Returns or sets the BDA machine version flag
    ''' </summary>
    Public Property MachineVersion() As Integer
        Get
            Return flagMachineVersion
        End Get
        Set(ByVal value As Integer)
            ' Only the in-memory flag changes; nothing is written to projSettings, so the next
            ' initProjectSettings run replaces it with the stored "MachineVersion" value.
            flagMachineVersion = value
        End Set
    End Property
    ''' <summary>
    ''' Show Frm BDA
    ''' </summary>
    Public Sub showBDA()
        Try
            ' The form is initialised before it is shown so that it opens with current data.
            fBDA.initFrm(True)
            ' Kept in its own Try so that a failure in showFrm still lets the window-state and
            ' bring-to-front steps below run.
            Try
                app.showFrm(fBDA, "")
            Catch ex As Exception
            End Try
            ' In the WinForms enum, 1 is Minimized and 2 is Maximized, so a minimized form is
            ' restored: maximized inside an Office host, normal otherwise.
            If fBDA.WindowState = 1 Then
                If app.isOffice Then
                    fBDA.WindowState = 2
                Else
                    fBDA.WindowState = FormWindowState.Normal
                End If
            End If
            ' Setting TopMost to True and straight back to False lifts the form above other
            ' windows without leaving it pinned on top.
            fBDA.TopMost = True
            fBDA.TopMost = False
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Maximize Frm BDA
    ''' </summary>
    Public Sub maximizeBDA()
        Try
            ' Value 2 is FormWindowState.Maximized; the TopMost toggle then brings the window to
            ' the front.
            fBDA.WindowState = 2
            fBDA.TopMost = True
            fBDA.TopMost = False
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Show Frm Wartung
    ''' </summary>
    Public Sub showWartung()
        Try
            Try
                ' Maintenance views are available only when the machine version is above zero;
                ' with 0 the user gets a message and no form is touched.
                If flagMachineVersion > 0 Then
                    ' Loads and shows the chart form, exactly as showWartungChart does.
                    fShowWartungChart.showWartung(False)
                    Try
                        app.showFrm(fShowWartungChart, "")
                    Catch ex As Exception
                    End Try
                    If fShowWartungChart.WindowState = 1 Then fShowWartungChart.WindowState = 2
                    fShowWartungChart.TopMost = True
                    fShowWartungChart.TopMost = False
                Else
                    app.msgBoxComm("BDA MachineVersion not active!")
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Show Frm Wartung
    ''' </summary>
    Public Sub showWartungChart()
        Try
            Try
                If flagMachineVersion > 0 Then
                    ' The chart is filled before showing, and a minimized chart form is maximized
                    ' afterwards.
                    fShowWartungChart.showWartung(False)
                    Try
                        app.showFrm(fShowWartungChart, "")
                    Catch ex As Exception
                    End Try
                    If fShowWartungChart.WindowState = 1 Then fShowWartungChart.WindowState = 2
                    fShowWartungChart.TopMost = True
                    fShowWartungChart.TopMost = False
                Else
                    app.msgBoxComm("BDA MachineVersion not active!")
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Maximize Frm Wartung
    ''' </summary>
    Public Sub maximizeWartung()
        Try
            ' If fShowWartung is Nothing, for example because the machine version was 0 at load,
            ' the exception is caught and the call does nothing.
            fShowWartung.WindowState = 2
            fShowWartung.TopMost = True
            fShowWartung.TopMost = False
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Maximize Frm WartungChart
    ''' </summary>
    Public Sub maximizeWartungChart()
        Try
            fShowWartungChart.WindowState = 2
            fShowWartungChart.TopMost = True
            fShowWartungChart.TopMost = False
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows Frm EditUserReason
    ''' </summary>
    Public Sub editUserReason()
        Try
            If flagMachineVersion > 0 Then
                ' The reason list is loaded before the form is shown, so an edit form opened
                ' earlier shows refreshed data.
                fEditUserReason.showUserReasons()
                Try
                    app.showFrm(fEditUserReason, "")
                Catch ex As Exception
                End Try
                If fEditUserReason.WindowState = 1 Then fEditUserReason.WindowState = 2
                fEditUserReason.TopMost = True
                fEditUserReason.TopMost = False
            Else
                app.msgBoxComm("BDA MachineVersion not active!")
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows Frm getUserReason (to select a valid reason)
    ''' </summary>
    Public Sub getUserReason()
        Try
            If flagMachineVersion > 0 Then
                Try
                    ' A failure here, such as a form reference that was never created, is reported
                    ' with the "(Form)" message instead of being dropped silently.
                    fgetUserReason.getUserReason()
                    Try
                        app.showFrm(fgetUserReason, "")
                    Catch ex As Exception
                    End Try
                    If fgetUserReason.WindowState = 1 Then fgetUserReason.WindowState = 2
                    fgetUserReason.TopMost = True
                    fgetUserReason.TopMost = False
                Catch ex As Exception
                    app.msgBoxComm(ex, "BDA MachineVersion not active (Form)!")
                End Try
            Else
                app.msgBoxComm("BDA MachineVersion not active!")
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes the autom. BDA a userName, BDAMachine, BDAArea to PLC 
    ''' and sets and returns the flagBDA State 
    ''' (if in BDA on/off button is pressed BDAOnOff=1 , else 0) )
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks>ADS TwinCat PLC connection must be active</remarks>
    Public Property BDAOnOff() As Boolean
        Get
            ' flagBDA holds 0 or 1 (or the Val of the stored setting), and a non-zero value reads
            ' as True.
            Return flagBDA
        End Get
        Set(ByVal value As Boolean)
            ' The setting and the runtime flag are both set to 1 or 0, so the on/off state
            ' survives a restart.
            If value Then
                projSettings.item("BDAOnOff") = 1
                flagBDA = 1
            Else
                projSettings.item("BDAOnOff") = 0
                flagBDA = 0
            End If
            ' The save happens before the PLC write; if saving raises SettingsSaved, the handler
            ' below reloads all settings first.
            projSettings.saveToDisk()
            ' When switching off, flagBDA is 0, so writeRueckmVal skips its main block and only
            ' its change check writes bLogOnOff False.
            writeRueckmVal()
        End Set
    End Property
    ''' <summary>
    ''' Writes the PauseStop Value to PLC ()
    ''' </summary>
    ''' <remarks>ADS TwinCat PLC connection must be active</remarks>
    Public Sub PauseStop()
        Try
            ' Without an ADS client, for example when the machine version is 0 or after close, the
            ' call is a no-op.
            If cADS Is Nothing Then Exit Sub
            ' The opposite flag is cleared before the requested flag is set, so these two methods
            ' never leave both PauseStart and PauseStop written True.
            cADS.WriteToPLC(".productionConfig.PauseStart", False, False)
            cADS.WriteToPLC(".productionConfig.PauseStop", True, False)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes the PauseStart Value to PLC ()
    ''' </summary>
    ''' <remarks>ADS TwinCat PLC connection must be active</remarks>
    Public Sub PauseStart()
        Try
            If cADS Is Nothing Then Exit Sub
            ' Mirror of PauseStop: PauseStop is reset first, then PauseStart is raised.
            cADS.WriteToPLC(".productionConfig.PauseStop", False, False)
            cADS.WriteToPLC(".productionConfig.PauseStart", True, False)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' initialize the BDA class
    ''' </summary>
    Public Sub New()
        Try
            ' Exception handling is set up first so that failures in the later steps are handled
            ' by it.
            initException()
        Catch ex As Exception
        End Try
        Try
            ' app must exist before initProjectSettings, which uses it for messages and the
            ' current shift number.
            app = New clsAppData("BDA")
            cBuild = app.ConnBuilder
            appPath = app.appPath
        Catch ex As Exception
        End Try
        Try
            ' Settings are parsed before the forms are created, so the forms can read the shared
            ' values they depend on.
            initProjectSettings()
        Catch ex As Exception
        End Try
        Try
            fBDA = New frmBDAStart
            fBDASum = New frmBDASum
            ' Publishes this instance through the shared clsBDA reference.
            clsBDA = Me
        Catch ex As Exception
            ' This is the only constructor step whose failure is shown to the user; the other
            ' steps drop their exceptions.
            app.msgBoxComm(ex)
        End Try
        Try
            fExport = New frmExport
        Catch ex As Exception
        End Try
        Try
            fRefresh = New frmRefresh
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Parses every setting into shared variables, validates the shift plan, and prepares the PLC,
    ''' the forms and the export path. It is called from New and again from the SettingsSaved
    ''' handler, and it returns rueckm, which stays 1.
    ''' </summary>
    Friend Function initProjectSettings() As Long
        Dim rueckm As Long = 1
        Try
            ' Defaults are registered only on the first call; later reloads reuse the existing
            ' store object.
            If projSettings Is Nothing Then
                projSettings = New clsMySettings("BDA-Settings")
                projSettings.add("BDAOnOff", "0")
                projSettings.add("BDAMachineName", "")
                projSettings.add("BDAAreaName", "")
                projSettings.add("Teile-Taktzyklus (sec)", "25")
                projSettings.add("Zeitbasis-Taktzyklus", "0")
                projSettings.add("ChartAxisMaxAutomatik (%)", "120")
                projSettings.add("Where Clause PLCMsg (Default:MsgId > 3)", "MsgId > 3")
                projSettings.add("ShowUserFaultMsg", "0")
                projSettings.add("MachineVersion", "0")
                projSettings.add("AutoExportToExcelOnOff", "1")
                projSettings.add("ExcelExportNetwarePath", "")
                projSettings.add("MachineDBConnectionString", "")
                projSettings.add("BDA-UserTexteConnectionString", "")
                projSettings.add("ConnectionTimeout", "3000")
                projSettings.add("ReasonAnzeigeMaxSpalten", 2)
                projSettings.add("ReasonAnzeigeMaxZeilen", 10)
                projSettings.add("ReasonAnzeigeFontSize", 18)
                projSettings.add("WartungMsgIntervall(Min)", 30)
                projSettings.add("LetzterWartungsTest", "")
                projSettings.add("TopMostReason", "1")
                projSettings.add("CompletitionTime1", "")
                projSettings.add("CompletitionTime2", "")
                projSettings.add("CompletitionTime3", "")
                projSettings.add("CompletitionTime4", "")
                projSettings.add("TimeShift1", "")
                projSettings.add("TimeShift2", "")
                projSettings.add("TimeShift3", "")
                projSettings.add("TimeShift4", "")
                projSettings.add("TimeShift5", "")
                projSettings.add("PausenStartzeit1#Dauer(min)", "")
                projSettings.add("PausenStartzeit2#Dauer(min)", "")
                projSettings.add("PausenStartzeit3#Dauer(min)", "")
                projSettings.add("PausenStartzeit4#Dauer(min)", "")
                projSettings.add("PausenStartzeit5#Dauer(min)", "")
                projSettings.add("PausenStartzeit6#Dauer(min)", "")
                projSettings.add("PausenStartzeit7#Dauer(min)", "")
                projSettings.add("PausenStartzeit8#Dauer(min)", "")
                projSettings.add("SQLServerDateTimeFormat", "0")
                projSettings.add("ErrorLogging", "0")
                projSettings.add("RefreshZyklus(min)", "10")
                projSettings.add("BackgroundRefreshOnOff", "1")
                projSettings.add("WartungsChartMaxColumns", "20")
                projSettings.add("WartungsChartYAxisMax", "150")
                projSettings.add("WartungsChartColumnsDistance", "50")
                projSettings.add("WartungsChartToolTipPictureWidth", "200")
            End If
            ' The cycle time may list several values separated by "#", one per slot of
            ' zyklusTaktSettings.
            Dim s As String = projSettings.item("Teile-Taktzyklus (sec)")
            Dim sap() As String = s.Split("#")
            Dim n As Integer = 0
            Dim max As Integer = 5
            Try
                For Each s In sap
                    zyklusTaktSettings(n) = Val(s)
                    ' Each value is raised to at least 5 seconds, and the first value becomes max,
                    ' the fill value. Example: "30#3#12" gives 30, 5, 12, the remaining slots get
                    ' 30, and zyklusTakt is 30. An empty setting gives Val("") = 0, raised to 5.
                    If zyklusTaktSettings(n) < 5 Then zyklusTaktSettings(n) = 5
                    If n = 0 Then max = zyklusTaktSettings(n)
                    n += 1
                Next
            Catch ex As Exception
            End Try
            Try
                ' n now points just past the parsed values, so only the unused slots are filled.
                ' If there were more values than slots, the first loop stopped on the index error
                ' and this loop does nothing.
                For n = n To zyklusTaktSettings.GetUpperBound(0)
                    zyklusTaktSettings(n) = max
                Next
                zyklusTakt = max
            Catch ex As Exception
            End Try
            Try
                maxAxisAutom = Val(projSettings.item("ChartAxisMaxAutomatik (%)"))
                ' The automatic axis maximum is a percentage with a floor of 100.
                If maxAxisAutom < 100 Then maxAxisAutom = 100
            Catch ex As Exception
                maxAxisAutom = 100
            End Try
            Try
                whereMsgId = projSettings.item("Where Clause PLCMsg (Default:MsgId > 3)")
                ' The " and " prefix lets the condition be appended to an existing WHERE clause;
                ' an empty setting adds no filter.
                If whereMsgId <> "" Then whereMsgId = " and " & whereMsgId
            Catch ex As Exception
                whereMsgId = "MsgId > 3"
            End Try
            Try
                flagUserFaultMsg = Val(projSettings.item("ShowUserFaultMsg"))
                flagMachineVersion = Val(projSettings.item("MachineVersion"))
                confMaxCol = Val(projSettings.item("ReasonAnzeigeMaxSpalten"))
                confMaxRow = Val(projSettings.item("ReasonAnzeigeMaxZeilen"))
                confFontSize = Val(projSettings.item("ReasonAnzeigeFontSize"))
            Catch ex As Exception
            End Try
            Try
                wartungsMsgIntervall = Val(projSettings.item("WartungMsgIntervall(Min)"))
            Catch ex As Exception
                wartungsMsgIntervall = 30
            End Try
            Try
                flagBDA = Val(projSettings.item("BDAOnOff"))
            Catch ex As Exception
                flagBDA = False
            End Try
            Try
                BDAMachine = projSettings.item("BDAMachineName")
                BDAArea = projSettings.item("BDAAreaName")
            Catch ex As Exception
            End Try
            Try
                flagTopMost = Val(projSettings.item("TopMostReason"))
            Catch ex As Exception
                flagTopMost = 1
            End Try
            Try
                chartMaxColumns = Val(projSettings.item("WartungsChartMaxColumns"))
                If chartMaxColumns < 5 Then chartMaxColumns = 5
            Catch ex As Exception
                chartMaxColumns = 20
            End Try
            Try
                chartColumnsDistance = Val(projSettings.item("WartungsChartColumnsDistance"))
                If chartColumnsDistance < 30 Then chartColumnsDistance = 30
            Catch ex As Exception
                chartColumnsDistance = 50
            End Try
            Try
                chartYAxisMax = Val(projSettings.item("WartungsChartYAxisMax"))
                If chartYAxisMax < 120 Then chartYAxisMax = 120
            Catch ex As Exception
                chartYAxisMax = 150
            End Try
            Try
                chartTipPicWidth = Val(projSettings.item("WartungsChartToolTipPictureWidth"))
                If chartTipPicWidth < 200 Then chartTipPicWidth = 200
            Catch ex As Exception
                chartTipPicWidth = 200
            End Try
            Try
                ' CInt throws on non-numeric text, so any bad value falls back to 0.
                flagZeitbasis = CInt(projSettings.item("Zeitbasis-Taktzyklus"))
            Catch ex As Exception
                flagZeitbasis = 0
            End Try
            Try
                BDAConnectionString = projSettings.item("MachineDBConnectionString")
            Catch ex As Exception
                BDAConnectionString = ""
            End Try
            Try
                BDAUserTexteConnectionString = projSettings.item("BDA-UserTexteConnectionString")
            Catch ex As Exception
                BDAUserTexteConnectionString = ""
            End Try
            Try
                connectionTimeout = projSettings.item("ConnectionTimeout")
            Catch ex As Exception
                connectionTimeout = 3000
            End Try
            Try
                Dim l As Long
                ' Reset first, so an empty setting leaves no completion time from an earlier load.
                abschluss1 = Nothing
                s = projSettings.item("CompletitionTime1")
                If s <> "" Then
                    abschluss1 = Convert.ToDateTime(s)
                    ' A positive difference means the time of day has already passed today, so it
                    ' is moved to tomorrow and abschluss1 always holds the next occurrence.
                    ' Example: "06:00" read at 14:30 is 30600 seconds in the past and becomes
                    ' 06:00 tomorrow.
                    l = DateDiff(DateInterval.Second, abschluss1, Now)
                    If l > 0 Then abschluss1 = abschluss1.AddDays(1)
                End If
            Catch ex As Exception
                abschluss1 = Nothing
                ' The message names the setting key, so the user can see which completion time
                ' failed to parse.
                app.msgBoxComm(ex, "CompletitionTime1")
            End Try
            Try
                Dim l As Long
                abschluss2 = Nothing
                s = projSettings.item("CompletitionTime2")
                If s <> "" Then
                    abschluss2 = Convert.ToDateTime(s)
                    l = DateDiff(DateInterval.Second, abschluss2, Now)
                    If l > 0 Then abschluss2 = abschluss2.AddDays(1)
                End If
            Catch ex As Exception
                abschluss2 = Nothing
                app.msgBoxComm(ex, "CompletitionTime2")
            End Try
            Try
                Dim l As Long
                abschluss3 = Nothing
                s = projSettings.item("CompletitionTime3")
                If s <> "" Then
                    abschluss3 = Convert.ToDateTime(s)
                    l = DateDiff(DateInterval.Second, abschluss3, Now)
                    If l > 0 Then abschluss3 = abschluss3.AddDays(1)
                End If
            Catch ex As Exception
                abschluss3 = Nothing
                app.msgBoxComm(ex, "CompletitionTime3")
            End Try
            Try
                Dim l As Long
                abschluss4 = Nothing
                s = projSettings.item("CompletitionTime4")
                If s <> "" Then
                    abschluss4 = Convert.ToDateTime(s)
                    l = DateDiff(DateInterval.Second, abschluss4, Now)
                    If l > 0 Then abschluss4 = abschluss4.AddDays(1)
                End If
            Catch ex As Exception
                abschluss4 = Nothing
                app.msgBoxComm(ex, "CompletitionTime4")
            End Try
        Catch ex As Exception
        End Try
        ' Start from the shift number the application already knows; the setShift calls below
        ' replace it only for shifts whose start time has passed today.
        aktShift = app.getCurrendShiftNr
        Try
            ' Both collections are recreated on every reload, so shift numbers from an earlier
            ' load cannot cause duplicate keys.
            colSchichtAddDay = New Collection
            colSchichtKonfig = New Collection
            Dim S As String
            aktTimeShift1 = Nothing
            S = projSettings.item("TimeShift1")
            If S <> "" Then
                Dim sap() As String = S.Split("-")
                ' Only the start part before "-" is kept. setShift uses it as the end of a shift
                ' with no successor, and records shift details only when it is set.
                aktTimeShift1 = Convert.ToDateTime(sap(0))
            End If
        Catch ex As Exception
        End Try
        Try
            ' Shifts are processed in ascending order, and each one whose start has passed today
            ' overwrites aktShift. Example: starts 6:00, 14:00 and 22:00 at 15:00 leave aktShift =
            ' 2. At 03:00 none have passed, so the earlier value stays.
            setShift(schicht1, 1)
        Catch ex As Exception
        End Try
        Try
            setShift(schicht2, 2)
        Catch ex As Exception
        End Try
        Try
            setShift(schicht3, 3)
        Catch ex As Exception
        End Try
        Try
            setShift(schicht4, 4)
        Catch ex As Exception
        End Try
        Try
            setShift(schicht5, 5)
        Catch ex As Exception
        End Try
        Try
            If colSchichtAddDay.Count > 0 Then
                ' Collection keys are strings, so "1" finds shift 1. If shift 1 is missing, the
                ' lookup throws and the Catch below reports a wrong shift configuration.
                Dim s1 As clsSchichtzeit = CType(colSchichtAddDay("1"), clsSchichtzeit)
                Dim b As Boolean = False
                Dim locSc As clsSchichtzeit = Nothing
                Dim d As Long
                ' Shifts are checked in insertion order (1 to 5) against the previous shift and
                ' against shift 1. Numbers must be consecutive, and a positive minute difference
                ' from the previous end to the current start is reported.
                For Each sc As clsSchichtzeit In colSchichtAddDay
                    If locSc Is Nothing = False Then
                        If (locSc.shiftNr = sc.shiftNr - 1) = False Then
                            app.msgBoxComm("Wrong shift configuration found at Shift: " & sc.shiftNr & "   " & sc.anfangsUhrzeit.ToShortTimeString & "-" & sc.endeUhrzeit.ToShortTimeString & "  LastShift: " & locSc.shiftNr & "     " & sc.anfangsUhrzeit.ToShortTimeString & "-" & sc.endeUhrzeit.ToShortTimeString, True)
                        End If
                        d = DateDiff("n", locSc.endeUhrzeit.ToShortTimeString, sc.anfangsUhrzeit.ToShortTimeString)
                        If d > 0 Then
                            app.msgBoxComm("Wrong shift configuration found at Shift: " & sc.shiftNr & "   " & sc.anfangsUhrzeit.ToShortTimeString & "-" & sc.endeUhrzeit.ToShortTimeString & "  (last shift " & locSc.shiftNr & " ends " & locSc.endeUhrzeit.ToShortTimeString & " > new shift begin)   " & sc.anfangsUhrzeit.ToShortTimeString & "-" & sc.endeUhrzeit.ToShortTimeString, True)
                        End If
                    End If
                    locSc = sc
                    d = DateDiff("n", s1.anfangsUhrzeit.ToShortTimeString, sc.anfangsUhrzeit.ToShortTimeString)
                    ' b becomes True at the first shift that starts earlier in the day than shift
                    ' 1, meaning the plan has crossed midnight.
                    If b = False Then
                        If d < 0 Then
                            b = True
                            d = DateDiff("n", s1.anfangsUhrzeit.ToShortTimeString, sc.anfangsUhrzeit.ToShortTimeString)
                            If d > 0 Then
                                app.msgBoxComm("Wrong shift configuration found at Shift: " & sc.shiftNr & "   " & sc.anfangsUhrzeit.ToShortTimeString & "-" & sc.endeUhrzeit.ToShortTimeString & "  (first shift " & s1.shiftNr & " begins " & s1.anfangsUhrzeit.ToShortTimeString & " > new shift begin)   ", True)
                            End If
                        Else
                            d = DateDiff("n", s1.anfangsUhrzeit.ToShortTimeString, sc.anfangsUhrzeit.ToShortTimeString)
                            If d < 0 Then
                                app.msgBoxComm("Wrong shift configuration found at Shift: " & sc.shiftNr & "   " & sc.anfangsUhrzeit.ToShortTimeString & "-" & sc.endeUhrzeit.ToShortTimeString & "  (first shift " & s1.shiftNr & " begins " & s1.anfangsUhrzeit.ToShortTimeString & " > new shift begin)   ", True)
                            End If
                        End If
                    Else
                        ' After the midnight crossing, no later shift may start or end after shift
                        ' 1 begins; for instance, with shift 1 at 06:00, a shift from 02:00 to
                        ' 07:00 is reported.
                        If d > 0 Then
                            app.msgBoxComm("Wrong shift configuration found at Shift: " & sc.shiftNr & "   " & sc.anfangsUhrzeit.ToShortTimeString & "-" & sc.endeUhrzeit.ToShortTimeString & "     " & sc.anfangsUhrzeit.ToShortTimeString & "-" & sc.endeUhrzeit.ToShortTimeString, True)
                        End If
                        d = DateDiff("n", s1.anfangsUhrzeit.ToShortTimeString, sc.anfangsUhrzeit.ToShortTimeString)
                        If d > 0 Then
                            app.msgBoxComm("Wrong shift configuration found at Shift: " & sc.shiftNr & "   " & sc.anfangsUhrzeit.ToShortTimeString & "-" & sc.endeUhrzeit.ToShortTimeString & "  (first shift " & s1.shiftNr & " begins " & s1.anfangsUhrzeit.ToShortTimeString & " > new shift begin)   ", True)
                        End If
                        d = DateDiff("n", s1.anfangsUhrzeit.ToShortTimeString, sc.endeUhrzeit.ToShortTimeString)
                        If d > 0 Then
                            app.msgBoxComm("Wrong shift configuration found at Shift: " & sc.shiftNr & "   " & sc.anfangsUhrzeit.ToShortTimeString & "-" & sc.endeUhrzeit.ToShortTimeString & "  (first shift " & s1.shiftNr & " begins " & s1.anfangsUhrzeit.ToShortTimeString & " < new shift ends)   ", True)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any failure during validation, including a missing shift 1, produces this one
            ' general message.
            app.msgBoxComm(ex, "Wrong shift configuration!", True, True)
        End Try
        'Pausen
        aktPause = False
        ' Both flags are reset before the pause slots are parsed; setPause sets settingsPause when
        ' a slot is filled and aktPause when the current time lies inside a pause.
        settingsPause = False
        Try
            Dim S As String
            S = projSettings.item("PausenStartzeit1#Dauer(min)")
            ' Each slot takes the form "start#minutes", and the setting key is passed along so
            ' that a parse error names it.
            setPause(pause1, pausenDauer1, S, "PausenStartzeit1#Dauer(min)")
        Catch ex As Exception
        End Try
        Try
            Dim S As String
            S = projSettings.item("PausenStartzeit2#Dauer(min)")
            setPause(pause2, pausenDauer2, S, "PausenStartzeit2#Dauer(min)")
        Catch ex As Exception
        End Try
        Try
            Dim S As String
            S = projSettings.item("PausenStartzeit3#Dauer(min)")
            setPause(pause3, pausenDauer3, S, "PausenStartzeit3#Dauer(min)")
        Catch ex As Exception
        End Try
        Try
            Dim S As String
            S = projSettings.item("PausenStartzeit4#Dauer(min)")
            setPause(pause4, pausenDauer4, S, "PausenStartzeit4#Dauer(min)")
        Catch ex As Exception
        End Try
        Try
            Dim S As String
            S = projSettings.item("PausenStartzeit5#Dauer(min)")
            setPause(pause5, pausenDauer5, S, "PausenStartzeit5#Dauer(min)")
        Catch ex As Exception
        End Try
        Try
            Dim S As String
            S = projSettings.item("PausenStartzeit6#Dauer(min)")
            setPause(pause6, pausenDauer6, S, "PausenStartzeit6#Dauer(min)")
        Catch ex As Exception
        End Try
        Try
            Dim S As String
            S = projSettings.item("PausenStartzeit7#Dauer(min)")
            setPause(pause7, pausenDauer7, S, "PausenStartzeit7#Dauer(min)")
        Catch ex As Exception
        End Try
        Try
            Dim S As String
            S = projSettings.item("PausenStartzeit8#Dauer(min)")
            setPause(pause8, pausenDauer8, S, "PausenStartzeit8#Dauer(min)")
        Catch ex As Exception
        End Try
        Try
            Dim S As String
            S = projSettings.item("SQLServerDateTimeFormat")
            flagDT = CInt(S)
        Catch ex As Exception
            flagDT = 0
        End Try
        Try
            Dim S As String
            S = projSettings.item("ErrorLogging")
            flagErr = CInt(S)
        Catch ex As Exception
            flagErr = 0
        End Try
        Try
            Dim S As String
            S = projSettings.item("RefreshZyklus(min)")
            ' Val does not throw, so text without a leading number gives a cycle of 0.
            refreshZyklus = Val(S)
        Catch ex As Exception
            refreshZyklus = 0
        End Try
        Try
            ' Background refresh defaults to on, and an empty setting keeps 1.
            useWorker = 1
            Dim S As String = projSettings.item("BackgroundRefreshOnOff")
            If S <> "" Then
                useWorker = CInt(S)
            End If
        Catch ex As Exception
            useWorker = 1
        End Try
        ' With machine version 0, automatic Excel export is forced off and the path cleared,
        ' whatever the settings say.
        If flagMachineVersion = 0 Then
            flagAutoExportToExcelOnOff = 0
            ExcelExportNetwarePath = ""
        Else
            Try
                flagAutoExportToExcelOnOff = Val(projSettings.item("AutoExportToExcelOnOff"))
            Catch ex As Exception
                flagAutoExportToExcelOnOff = 0
            End Try
            Dim ErrText As String = ""
            Try
                ExcelExportNetwarePath = projSettings.item("ExcelExportNetwarePath")
            Catch ex As Exception
                ErrText = ex.ToString
                ExcelExportNetwarePath = ""
            End Try
            Try
                If ExcelExportNetwarePath <> "" Then
                    ' A configured path is kept only if it exists and a test file "1.txt" can be
                    ' written to it and deleted again. Any failure clears the path and records the
                    ' reason in ErrText.
                    If Directory.Exists(ExcelExportNetwarePath) = False Then
                        ErrText = "Path does not exist! " & ExcelExportNetwarePath
                        ExcelExportNetwarePath = ""
                    Else
                        Try
                            File.WriteAllText(ExcelExportNetwarePath & "\1.txt", "Test")
                        Catch ex As Exception
                            ErrText = ex.ToString
                            ExcelExportNetwarePath = ""
                        End Try
                        Try
                            If File.Exists(ExcelExportNetwarePath & "\1.txt") Then
                                File.Delete(ExcelExportNetwarePath & "\1.txt")
                            Else
                                ErrText = "Testfile could not be written! Not enough rights for path " & ExcelExportNetwarePath
                                ExcelExportNetwarePath = ""
                            End If
                        Catch ex As Exception
                            ErrText = ex.ToString
                            ExcelExportNetwarePath = ""
                        End Try
                    End If
                End If
            Catch ex As Exception
                ErrText = ex.ToString
                ExcelExportNetwarePath = ""
            End Try
            Try
                ' err.txt in the application folder holds the last path problem; it is deleted
                ' when the path checks found no error.
                If ErrText = "" Then
                    If File.Exists(appPath & "\err.txt") Then
                        File.Delete(appPath & "\err.txt")
                    End If
                Else
                    File.WriteAllText(appPath & "\err.txt", ErrText)
                End If
            Catch ex As Exception
            End Try
        End If
        Try
            If flagMachineVersion > 0 Then
                Try
                    generateBDATexte()
                Catch ex As Exception
                End Try
                ' The ADS client and forms are created only if they do not exist yet, so repeated
                ' reloads reuse the same instances.
                If cADS Is Nothing Then
                    cADS = New clsADS("", 0, "BDA", False)
                End If
                If fEditUserReason Is Nothing Then fEditUserReason = New frmEditUserReasons
                If fgetSystemReason Is Nothing Then fgetSystemReason = New frmGetSystemReason
                If fgetUserReason Is Nothing Then fgetUserReason = New frmGetUserReason
                If fInsToolNo Is Nothing Then fInsToolNo = New frmInsToolNo
                If fShowWartung Is Nothing Then fShowWartung = New frmShowWartung
                If fShowWartungChart Is Nothing Then fShowWartungChart = New frmShowWartungChart
                ' Database, texts and form initialisation run on each reload, so changed settings
                ' reach the forms.
                initDBUR()
                writeLanguageTexte()
                fgetSystemReason.init()
                fgetUserReason.init()
                fShowWartung.init(False)
                fShowWartungChart.init(False)
                Try
                    ' Brings the PLC pause state in line with the schedule. If the PLC is paused
                    ' but no configured pause is active, PauseStop is written; if a pause is
                    ' active but the PLC is not paused, PauseStart is written. The opposite flag
                    ' is not reset here.
                    If settingsPause Then
                        Dim Pause As Boolean = False
                        cADS.ReadFromPLC(".productionConfig.Pause", Pause, False)
                        If Pause And aktPause = False Then
                            cADS.WriteToPLC(".productionConfig.PauseStop", True, False)
                        End If
                        If Pause = False And aktPause Then
                            cADS.WriteToPLC(".productionConfig.PauseStart", True, False)
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
        Try
            ' Runs on every load, so the PLC receives the settings that were just read.
            writeRueckmVal()
        Catch ex As Exception
        End Try
        Return rueckm
    End Function

    ''' <summary>
    ''' Sets schicht to the next start of shift shiftNr (or Nothing when the shift is not
    ''' configured) and records the shift in colSchichtAddDay and colSchichtKonfig. It also updates
    ''' aktShift when that start has already passed today.
    ''' </summary>
    Public Sub setShift(ByRef schicht As Date, ByVal shiftNr As Integer)
        Dim schm As Integer
        Dim s As String = ""
        Dim strShift As String = "TimeShift"
        Dim ende As String = ""
        Dim shiftEnde As Date = Nothing
        Try
            schicht = Nothing
            s = projSettings.item(strShift & shiftNr)
            If s = "" Then Exit Sub

            Try
            ' Accepts either "start" or "start-end"; the end part is optional.
            Dim sap() As String = s.Split("-")
            s = sap(0)
            If sap.GetUpperBound(0) > 0 Then
                ende = sap(1)
            End If
            Catch ex As Exception
            End Try
            Try
                If colSchichtKonfig.Contains(shiftNr) = False Then colSchichtKonfig.Add(shiftNr, shiftNr)
            Catch ex As Exception
            End Try

            If ende = "" Then
                ' With no explicit end, the shift ends where shift shiftNr+1 starts. If there is
                ' no next shift, the end comes from aktTimeShift1 below, so the last shift wraps
                ' around to shift 1.
                ende = projSettings.item(strShift & (shiftNr + 1))
                Try
                    If ende <> "" Then
                        Dim sap() As String = ende.Split("-")
                        ende = sap(0)
                    End If
                Catch ex As Exception
                    schicht = Nothing
                    app.msgBoxComm(ex, "Error invalid shift timeformat (for example use 8:30)! " & strShift & (shiftNr + 1) & "=" & ende)
                    Exit Sub
                End Try
            End If
            If ende <> "" Then
                Try
                    shiftEnde = Convert.ToDateTime(ende)
                Catch ex As Exception
                    schicht = Nothing
                    app.msgBoxComm(ex, "Error invalid shift timeformat (for example use 8:30)! " & strShift & (shiftNr + 1) & "=" & ende)
                    Exit Sub
                End Try
            End If
            ' Example: TimeShift3="22:00" with no TimeShift4 ends at TimeShift1's 06:00, which
            ' makes schm negative and marks a day change.
            If shiftEnde = Nothing Then shiftEnde = aktTimeShift1
            Try
                schicht = Convert.ToDateTime(s)
            Catch ex As Exception
                schicht = Nothing
                app.msgBoxComm(ex, "Error invalid shift timeformat (for example use 8:30)! " & strShift & shiftNr & "=" & s)
                Exit Sub
            End Try

            Try
            ' Shift details are stored only when TimeShift1 is set; without it, only schicht and
            ' aktShift are updated.
            If aktTimeShift1 <> Nothing Then
                schm = DateDiff(DateInterval.Second, schicht, shiftEnde)
                Dim schichtZeit As New clsSchichtzeit
                schichtZeit.shiftNr = shiftNr
                schichtZeit.anfangsUhrzeit = schicht
                schichtZeit.endeUhrzeit = shiftEnde
                ' anfang is the hour before the start (floor 0) and ende the hour after the end
                ' hour (capped at 24). Example: 6:30-14:00 gives 5 and 15.
                If schicht.Hour > 0 Then
                    schichtZeit.anfang = schicht.AddHours(-1).Hour
                Else
                    schichtZeit.anfang = 0
                End If
                If shiftEnde.Hour < 23 Then
                    schichtZeit.ende = shiftEnde.AddHours(1).Hour
                Else
                    schichtZeit.ende = 24
                End If
                ' Minutes since midnight, built from hour and minute only; for example, 6:30 gives
                ' 390.
                schichtZeit.konfigAnfang = DateDiff(DateInterval.Minute, Convert.ToDateTime("00:00:00"), Convert.ToDateTime(schicht.Hour & ":" & schicht.Minute & ":00"))
                schichtZeit.konfigEnde = DateDiff(DateInterval.Minute, Convert.ToDateTime("00:00:00"), Convert.ToDateTime(shiftEnde.Hour & ":" & shiftEnde.Minute & ":00"))
                ' An end earlier in the day than the start means the shift crosses midnight.
                If schm < 0 Then
                    schichtZeit.dayChange = True
                End If
                ' The key is the shift number, which the validation in initProjectSettings looks
                ' up as "1".
                colSchichtAddDay.Add(schichtZeit, shiftNr)
            End If
            Catch ex As Exception
                schicht = Nothing
                app.msgBoxComm(ex, "Error setShift " & strShift & shiftNr & "=" & s)
                Exit Sub
            End Try
            ' A start that has already passed today moves to tomorrow, and this shift becomes the
            ' current one, both locally and in app.
            schm = DateDiff(DateInterval.Second, schicht, Now)
            If schm > 0 Then
                schicht = schicht.AddDays(1)
                aktShift = shiftNr
                app.setCurrendShiftNr(aktShift)
            End If
        Catch ex As Exception
            schicht = Nothing
            app.msgBoxComm(ex, "Error setShift " & strShift & shiftNr & "=" & s)
        End Try
    End Sub

    ''' <summary>
    ''' Parses "HH:mm#minutes" into the next pause start and the next pause end (start plus the
    ''' minutes), each moved to tomorrow once passed. It sets aktPause when now lies between start
    ''' and end.
    ''' </summary>
    Public Sub setPause(ByRef pause As Date, ByRef pausendauer As Date, ByVal s As String, ByVal msg As String)
        Try
            pause = Nothing
            pausendauer = Nothing
            If s <> "" Then
                Dim arrayPA() As String = Split(s, "#")
                ' Only exactly two parts are accepted; any other form leaves both dates Nothing
                ' without a message.
                If arrayPA.GetUpperBound(0) = 1 Then
                    ' Set before parsing, so it stays True even when the conversion below throws.
                    settingsPause = True
                    pause = Convert.ToDateTime(arrayPA(0))
                    pausendauer = Convert.ToDateTime(arrayPA(0))
                    pausendauer = pausendauer.AddMinutes(arrayPA(1))

                    Dim N1 As Integer = DateDiff(DateInterval.Second, pause, Now)
                    If N1 > 0 Then pause = pause.AddDays(1)
                    Dim N2 As Integer = DateDiff(DateInterval.Second, pausendauer, Now)
                    If N2 > 0 Then pausendauer = pausendauer.AddDays(1)

                    ' N1 >= 0 means the start has been reached, and N2 <= 0 means the end is not
                    ' yet past. Example: "12:00#30" at 12:10 gives N1 = 600 and N2 = -1200, so the
                    ' pause is active; at 13:00 N2 is positive and it is not.
                    If N1 >= 0 And N2 <= 0 Then aktPause = True
                End If
            End If
        Catch ex As Exception
            pause = Nothing
            pausendauer = Nothing
            app.msgBoxComm(ex, msg)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the BDA state to .productionConfig PLC variables. The Static flagBDA_ remembers the
    ''' last logging state written across calls, so switching off sends bLogOnOff False only once.
    ''' </summary>
    Friend Sub writeRueckmVal()
        Static flagBDA_ As Integer
        ' Each failing PLC write is skipped and the following writes are still tried.
        On Error Resume Next
        If cADS Is Nothing Then Exit Sub
        If flagBDA > 0 Then
            ' Machine, area, log path and user name are sent only when a machine name is
            ' configured; the area is sent only when it is also non-empty.
            If BDAMachine <> "" Then
                cADS.WriteToPLC(".productionConfig.machine", BDAMachine, False)
                If BDAArea <> "" Then
                    cADS.WriteToPLC(".productionConfig.Area", BDAArea, False)
                End If
                cADS.WriteToPLC(".productionConfig.xmlpath", appPath & "\ProductionLog", False)
                cADS.WriteToPLC(".productionConfig.username", app.getCurrendUserName, False)
            End If
            If aktShift > 0 Then
                cADS.WriteToPLC(".productionConfig.shiftno", aktShift, False)
            End If
            cADS.WriteToPLC(".productionConfig.bLogOnOff", flagBDA <> 0, False)
            flagBDA_ = flagBDA
            ' ApplicationStart is written only once, on the first call with logging on, because
            ' appRun then stays True.
            If appRun = False Then
                appRun = True
                cADS.WriteToPLC(".productionConfig.ApplicationStart", True, False)
            End If
        End If
        ' Reached with logging off. flagBDA_ starts at 0, so nothing is written if logging was
        ' never switched on.
        If flagBDA_ <> flagBDA Then
            cADS.WriteToPLC(".productionConfig.bLogOnOff", flagBDA <> 0, False)
            flagBDA_ = flagBDA
        End If
    End Sub
    ''' <summary>
    ''' Returns the stored date text of the last maintenance test, or "" if the setting cannot be
    ''' read.
    ''' </summary>
    Friend Function letzterWartungsTag()
        Try
            Return projSettings.item("LetzterWartungsTest")
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Friend Sub setLetzterWartungsTag(ByVal S As String)
        Try
            projSettings.item("LetzterWartungsTest") = S
            ' Saving persists the value and, through the SettingsSaved handler, may reload all
            ' settings.
            projSettings.saveToDisk()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub projSettings_SettingsSaved() Handles projSettings.SettingsSaved
        Try
            ' Keeps every derived shared value consistent with the store after any save, including
            ' those from BDAOnOff and setLetzterWartungsTag.
            initProjectSettings()
        Catch ex As Exception
        End Try
    End Sub
    Public Sub close()
        Try
            Try
                ' The connection is closed first, before the forms that may use it are ended.
                connUR.Close()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        Try
            ' frmEnde runs on both forms before they are closed.
            fBDA.frmEnde()
            fBDASum.frmEnde()
            fBDA.Close()
            fBDASum.Close()
        Catch ex As Exception
        End Try
        Try
            If cADS Is Nothing Then Exit Sub
            cADS.close()
            ' Clearing the reference makes the PLC methods above exit early after shutdown, since
            ' they check cADS Is Nothing.
            cADS = Nothing
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cBuild_changeLanguage(ByVal langId As clsConnBuilder.enumLanguageID, ByVal langString As String) Handles cBuild.changeLanguage
        Try
            ' Form and PLC texts are rewritten in the newly selected language.
            writeLanguageTexte()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cBuild_userLogin(ByVal userName As String, ByVal UserRights As clsConnBuilder.enumUserRights, ByVal language As clsConnBuilder.enumLanguageID, ByVal hideSystem As Integer) Handles cBuild.userLogin
        Try
            ' After a login, the shift number is refreshed from app and the new user name and
            ' shift are written to the PLC.
            aktShift = app.getCurrendShiftNr
            writeRueckmVal()
            writeLanguageTexte()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cBuild_changeStyle(ByVal styleID As Integer) Handles cBuild.changeStyle
        Try
            ' Reloads the start form's resources so that it shows the new style.
            fBDA.initFrmResourcen()
        Catch ex As Exception
        End Try
    End Sub
End Class
