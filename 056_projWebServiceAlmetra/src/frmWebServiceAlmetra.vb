' Watches PLC variables for finished pieces, remnant bars and machine state, looks pieces up in
' the production database and reports them to the MX service through its generated client.
' Settings are read in initForm and re-read whenever formSettings raises SettingsSaved; they
' decide the PLC variable names, the database path and query, the station number and how the
' service endpoint is chosen. PLC change callbacks arrive in plc_Web_ConnectionEvent, which parses
' the data and pushes msgData entries into the shared msgFiFo. tmrWriteMsg_Tick pulls one entry
' per tick and passes it to writePieceFeedback, writeRestFeedback or writeStateInfo. Results and
' errors go to the lsvLogs list through logEntryAdd, and the flags bWithoutMx and bTmpWithoutMx
' decide whether any service call is made.
Imports System.Xml
Imports valroLix

Public Class frmWebServiceAlmetra

    Private Const FRM_VERSION As String = "1.0.1.2"

    ''' <summary>
    ''' Shared application object; it supplies the default application path and shows message boxes,
    ''' the form and the resource texts.
    ''' </summary>
    Private cBase As ProjNetMain.clsAppData
    ''' <summary>
    ''' Form resource handler; its evUserFkt event is how the form gets shown, and FormClosing calls
    ''' its close when the form really closes.
    ''' </summary>
    Private WithEvents resF As ProjNetMain.clsFormRes
    ''' <summary>
    ''' Settings store for the WebFeedbackConfig resource; its SettingsSaved event triggers
    ''' formSettings_SettingsSaved, which re-applies every value read here.
    ''' </summary>
    Private WithEvents formSettings As ProjNetMain.clsMySettings

    Private loc_applPath As String ' Application Path

    Private loc_prodDBPath As String ' Path to db (system\prog.mdb)

    Private loc_PieceFeedbackQuery As String ' Query name for piece feedback

    ''' <summary>
    ''' Used only when loc_EndpointMode is 0, together with the fixed binding name passed to the
    ''' client constructor; an empty address means no call is made.
    ''' </summary>
    Private loc_RemoteEndpointAddress As String ' Address for MxS
    ''' <summary>
    ''' Used only when loc_EndpointMode is 1; an empty name means no call is made.
    ''' </summary>
    Private loc_EndpointConfigName As String ' ConfigName for Endpoint 
    Private loc_EndpointMode As Integer ' Mode for Endpoint

    Private loc_MachineProjectCode As String ' Machine-Name (from Projectcode)

    ''' <summary>
    ''' Only its first character is used as the split character in writeRestFeedback; initForm and
    ''' the settings handler replace an empty value with "-".
    ''' </summary>
    Private loc_BarCodeRestSeperator As String ' Restbar-Seperator (in barcode)

    ''' <summary>
    ''' Set to 1 when the setting starts with "B", which makes the state connection use the fixed
    ''' DEF_BDESTATAVAR name instead of the configured PLC variable.
    ''' </summary>
    Private loc_StateDataSource As Integer ' State source (0=SPS-Var / 1=BD-Station-Var)
    ''' <summary>
    ''' When 0, writeStateInfo sends every state message; any other value sends only messages whose
    ''' state differs from lastState.
    ''' </summary>
    Private loc_WriteStateModeToMx As Integer ' State-Mode for writing to MX-Service

    ''' <summary>
    ''' Makes setMnuVisible reset the window state to Normal only the first time the form is shown.
    ''' </summary>
    Private bFirstDisplayDone As Boolean ' Flag first display done
    Private bConfigDone As Boolean ' Flag Config done
    ''' <summary>
    ''' Set from settings; while True, setLogInOutMxService leaves the button alone and nothing is
    ''' sent to the service.
    ''' </summary>
    Private bWithoutMx As Boolean ' Flag without Endpoint in res
    ''' <summary>
    ''' Toggled by btnLogMxService while bWithoutMx is False; a True value also blocks every service
    ''' call.
    ''' </summary>
    Private bTmpWithoutMx As Boolean ' Flag without Endpoint in mnu
    ''' <summary>
    ''' Chooses which of the two time stamps in msgData becomes the realisation or running-mode time
    ''' sent to the service.
    ''' </summary>
    Private bWithLocaltime As Boolean ' Flag  true = write Localtime to MxS / false = write UTC based to MxS

    Private infoText As String ' read only

    ''' <summary>
    ''' The state from the previous state message; writeStateInfo compares against it to decide
    ''' whether to log and, in change-only mode, whether to send.
    ''' </summary>
    Private lastState As msgStateData ' Last state msg

    ''' <summary>
    ''' Created on first push by either producer and drained one entry per timer tick; the
    ''' FIFOBuffer locks internally, so producers and the timer share it.
    ''' </summary>
    Private msgFiFo As FIFOBuffer(Of msgData) ' FiFo for Feedback + State

    '## GLOBAL Section
    '------------------
    Private Const DEF_BDESTATAVAR As String = ".ProductionConfig.InfoState" ' Fixed name for state var
    ''' <summary>
    ''' Default name of the database query read by writePieceFeedback when the setting is empty or
    ''' rejected.
    ''' </summary>
    Private Const DEF_FEEDBACKDATA As String = "FeedbackData" ' Default query name for feedback

    '- Log
    Private Const MSGFUNC_INITPLC As String = "InitPlcConnection" ' Msg Function for Init PLC
    ''' <summary>
    ''' These function names fill the third column of every log row written by logEntryAdd.
    ''' </summary>
    Private Const MSGFUNC_PFEEDBACK As String = "PieceFeedback" ' Msg Function for Piece Feedback
    Private Const MSGFUNC_DBUPDATE As String = "DatabaseUpdate" ' Msg Function for database update
    Private Const MSGFUNC_PLCREQ As String = "PlcRequest" ' Msg Function for Plc-Request + write to MX
    Private Const MSGFUNC_MXREQ As String = "MxRequest" ' Msg Function for MX request
    Private Const MSGFUNC_PLCSTATE As String = "PlcState" ' Msg Function for Plc-State + write to MX
    Private Const MSGFUNC_SETMODE As String = "SetTrgMode" ' Msg Function for set target mode 

    '-Resource
    '----------------------
    'WebFeedbackConfig.res
    Private Const FRMRES_NAME As String = "WebFeedbackConfig" ' Resource Name

    ''' <summary>
    ''' When this setting holds a non-empty path it replaces the application path passed to
    ''' initForm.
    ''' </summary>
    Private Const FRMRES_APPLPATH As String = "ExternalApplPath" ' App-Path (extern path from 'working directory')
    Private Const FRMRES_MASCHNAME As String = "MachineNumber" ' MachineNumber

    Private Const FRMRES_REMODEADDRESS As String = "RemoteEndpointAddress" 'remote Endpoint
    Private Const FRMRES_DISABLEMX As String = "MxServiceClientDisable" ' disable Mx

    Private Const FRMRES_WRITESTATEMODETOMX As String = "MxServiceClientWriteStateMode" ' State mode for writing to MX

    '- Feedback 
    Private Const FRMRES_PIECEFEEDBACKQUERY As String = "PieceFeedbackQueryname"

    '- Piece Feedback (Databse-Date to upload)
    Private Const FRMRES_BARBARCODERESTKENNUNG As String = "BarBarcodeRestSeperator"

    '-  Feedback
    Private Const FRMRES_PLCVAR_PIECEFEEDBACK As String = "PlcVar-PieceFeedback"

    '-  State
    Private Const FRMRES_STATEDATASRC As String = "MachineStateDataSource"
    Private Const FRMRES_PLCVAR_STATUS As String = "PlcVar-MachineRunState"

    '-  Feedback with local time
    Private Const FRMRES_FBWRITELOCALTIMESTAMP As String = "PieceFeedbackWithLoaclTime"

    '-Endpoint (Mode 0: use RemoteEndpointAddress / Mode 1: EndpointConfigurationName)
    Private Const FRMRES_ENDPOINTCONFIG As String = "EndpointConfigurationName"
    ''' <summary>
    ''' Accepted values are 0 and 1, checked through the range string "0#1" wherever the setting is
    ''' read.
    ''' </summary>
    Private Const FRMRES_ENDPOINTMODE As String = "EndpointModus"

    ''' <summary>
    ''' Both keys hold the same text; resF is built with the LOC key and evUserFkt compares against
    ''' the MAIN key.
    ''' </summary>
    Private Const FRMRESFKEYS_MAIN As String = "WebFeedbackConfig" ' Key for res-Fktkey 'Main'
    Private Const FRMRESFKEYS_LOC As String = "WebFeedbackConfig" ' Key for res-Fktkey 'Local'
    Private Const FRMRESFKEY_SHOW As String = "Show" ' Key for res-Fktkey 'Show' = Function to show Forms

    ''' <summary>
    ''' Indexed by LOCAL_TEXTID: 0 start hint, 1 and 2 active or inactive feedback, 3 internal error
    ''' used in ShowMenue's error message.
    ''' </summary>
    Private Local_Text As String() = {"PLC-Connected", _
                                        "WebFeedback aktiv", _
                                        "WebFeedback nicht aktiv", _
                                        "Interner Fehler / Funktion nicht möglich! (siehe Details)"}


    ''' <summary>
    ''' initForm needs cBase in place first, because it takes the default application path from
    ''' cBase.appPath().
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        cBase = New ProjNetMain.clsAppData()
        initForm(cBase.appPath())

    End Sub

    ''' <summary>
    ''' A user close while the form is visible is cancelled and turned into Hide, so the PLC
    ''' connections and the timer keep running; any other close releases resF.
    ''' </summary>
    Private Sub frm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) _
        Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                If Me.Visible Then
                    e.Cancel = True
                    Me.Hide()
                    Exit Sub
                End If
            End If
        Catch
        End Try
        Try
            resF.close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Goes through closeForm, so the FormClosing handler decides between hiding and closing.
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            closeForm()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Sends at most one queued message per tick, so a burst of PLC events is drained over several
    ''' ticks in arrival order; any error is swallowed so the timer keeps running.
    ''' </summary>
    Private Sub tmrWriteMsg_Tick(sender As System.Object, e As System.EventArgs) Handles tmrWriteMsg.Tick

        Try
            ' Is there a message to write ?
            If msgFiFo IsNot Nothing AndAlso msgFiFo.Size <> 0 Then
                Dim msg As msgData
                msg = msgFiFo.Pull()
                Select Case msg.msgTyp
                    Case msgType.msgFeedbackPiece
                        writePieceFeedback(msg)
                    Case msgType.msgFeedbackRest
                        writeRestFeedback(msg)
                    Case msgType.msgStateinfo
                        writeStateInfo(msg)
                    Case Else

                End Select
            End If

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Passes the inverse of the current temporary flag, so each click switches sending off or on;
    ''' it has no effect while the setting disables the service.
    ''' </summary>
    Private Sub btnLogMxService_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogMxService.Click
        Try
            setLogInOutMxService(Not bTmpWithoutMx)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads every setting, then sets up the PLC connections, info text and button; bConfigDone
    ''' becomes True only if all of that completes without an exception.
    ''' </summary>
    Private Sub initForm(applPath As String)
        Try
            resF = New ProjNetMain.clsFormRes(Me, FRMRES_NAME, FRMRESFKEYS_LOC, Nothing, Nothing, False, Nothing, "", True, 0)
            modABTools.MyResource_SetText(cBase, Local_Text)
            formSettings = New ProjNetMain.clsMySettings(FRMRES_NAME)

            bConfigDone = False

            '- Get extern ApplPath
            Dim sApplPath As String = formSettings.add(FRMRES_APPLPATH, "").Trim()
            ' An external path from settings overrides the path from cBase, and this value is also
            ' what initPlcConnection receives.
            If sApplPath.Length > 0 Then
                applPath = sApplPath
            End If
            '- Get Mx-Remote Endpoint
            loc_RemoteEndpointAddress = formSettings.add(FRMRES_REMODEADDRESS, "").Trim()
            loc_EndpointConfigName = formSettings.add(FRMRES_ENDPOINTCONFIG, "").Trim()
            ' The range string "0#1" limits the mode to 0 or 1, with 0 as the fallback.
            loc_EndpointMode = modABTools.GetCheckedSettingParameter(formSettings.add(FRMRES_ENDPOINTMODE, 0), 0, "0#1")

            '- Get PieceFeedbackQueryname
            loc_PieceFeedbackQuery = modABTools.GetCheckedSettingParameter(formSettings.add(FRMRES_PIECEFEEDBACKQUERY, DEF_FEEDBACKDATA), DEF_FEEDBACKDATA)


            '- Get WebFeedback Disabled (default = no)
            bWithoutMx = modABTools.GetCheckedSettingParameter(formSettings.add(FRMRES_DISABLEMX, "No"), False)

            '- Get WebFeedback use local time (default = no)
            bWithLocaltime = modABTools.GetCheckedSettingParameter(formSettings.add(FRMRES_FBWRITELOCALTIMESTAMP, "No"), False)

            '- Get Application Path
            If applPath.Length = 0 Then
                '    M02: No ApplPath, set current path
                loc_applPath = Application.StartupPath
            Else
                loc_applPath = applPath
            End If
            ' The database path is always built below the chosen application path, for example an
            ' application path of D:\App gives D:\App\system\prog.mdb.
            loc_prodDBPath = loc_applPath & "\system\prog.mdb"

            Try
                'get Proj-code
                loc_MachineProjectCode = modABTools.GetCheckedSettingParameter(formSettings.add(FRMRES_MASCHNAME, "1000"), "1000")
            Catch
            Finally
                ' Trimmed in Finally so surrounding spaces never reach CInt when the station
                ' number is built.
                loc_MachineProjectCode = loc_MachineProjectCode.Trim()
            End Try

            Try
                'get BarBarcodeRestKennung
                loc_BarCodeRestSeperator = modABTools.GetCheckedSettingParameter(formSettings.add(FRMRES_BARBARCODERESTKENNUNG, "-"), "-")
            Catch
            Finally
                loc_BarCodeRestSeperator = loc_BarCodeRestSeperator.Trim()
                ' An all-blank separator falls back to "-" so the later CChar always has a
                ' character to take.
                If loc_BarCodeRestSeperator.Length = 0 Then loc_BarCodeRestSeperator = "-"
            End Try

            ' Receives applPath, which is the settings override when one is set, not loc_applPath
            ' with its startup-path fallback.
            initPlcConnection(applPath)

            ' The first part of the info label is always the start hint; the second says whether
            ' web feedback is active.
            setInfoText(LOCAL_TEXTID.HINT_START, IIf(bWithoutMx, LOCAL_TEXTID.HINT_WEBSTOPPED, LOCAL_TEXTID.HINT_WEBSTART))

            ' With bWithoutMx False this sets bTmpWithoutMx to False, so sending starts enabled
            ' and the button offers to switch it off.
            setLogInOutMxService(bWithoutMx)


            ' Logs which endpoint source is in effect, so the log shows how service calls will be
            ' addressed.
            If loc_EndpointMode = 0 Then
                logEntryAdd("", MSGFUNC_SETMODE, "Mode:0 / RemoteEndAddress: " & loc_RemoteEndpointAddress)
            Else
                logEntryAdd("", MSGFUNC_SETMODE, "Mode:1 / EndpointConfigurationName: " & loc_EndpointConfigName)
            End If
            bConfigDone = True
        Catch ex As Exception
            cBase.msgBoxComm(ex.Message & " <WEBSRV:3>", ProjNetMain.clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, True)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the PLC communication object, then registers one connection for piece feedback and one
    ''' for machine state; errors are logged under the InitPlc function name instead of being
    ''' raised.
    ''' </summary>
    Private Sub initPlcConnection(applPath As String)
        Try
            cPlcDataComm = New valroLix.clsCommWithPLC(applPath)

            '- init state data source, default = 0
            loc_StateDataSource = 0
            ' Any value beginning with "B" selects the fixed state variable; an empty value or any
            ' other text keeps source 0.
            Dim stateSrc As String = formSettings.add(FRMRES_STATEDATASRC, "PLC").Trim()
            If stateSrc.Length > 0 Then
                If stateSrc.StartsWith("B") Then
                    loc_StateDataSource = 1
                End If
            End If
            ' The setting goes through GetCheckedSettingParameter with the range 0#99, as it does
            ' after saving settings.
            loc_WriteStateModeToMx = modABTools.GetCheckedSettingParameter(formSettings.add(FRMRES_WRITESTATEMODETOMX, "0"), 0, "0#99")

            '- init PLC-Com
            Dim calc As Boolean = False
            ' plcFeedbackVars.TeileFeedback is passed ByRef, so after the call it holds the
            ' variable name now connected; the callback later looks the connection up by that
            ' name.
            calc = setVarFeedback(formSettings.add(FRMRES_PLCVAR_PIECEFEEDBACK, "").Trim(), plcFeedbackVars.TeileFeedback, PLC_UPDATEHDL.FEEDBACK_PIECE)

            ' Source 1 uses the fixed DEF_BDESTATAVAR variable; source 0 uses the configured PLC
            ' variable, and an empty name registers no state connection.
            Select Case loc_StateDataSource
                Case 1
                    calc = calc Or setVarState(DEF_BDESTATAVAR, plcFeedbackVars.MachineState, PLC_UPDATEHDL.MACHINE_STATE)
                Case Else
                    calc = calc Or setVarState(formSettings.add(FRMRES_PLCVAR_STATUS, "").Trim(), plcFeedbackVars.MachineState, PLC_UPDATEHDL.MACHINE_STATE)
            End Select

        Catch ex As Exception
            logEntryAdd("", MSGFUNC_INITPLC, "Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Triggers FormClosing, which decides whether the form hides or really closes.
    ''' </summary>
    Private Sub closeForm()
        Try

            Me.Close()
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Scans the backslash-separated path from its last segment backwards and takes the first
    ''' upper-cased segment containing "AT" or "BAZ"; without getFixName it returns that segment,
    ''' otherwise getFixName plus the second dash-separated part. Example: "D:\prod\AT-12-X-Y" gives
    ''' "AT-12-X-Y", or with getFixName "M" gives "M12" because the segment has four parts; fewer
    ''' than four parts give "M1". No match or an error returns "".
    ''' </summary>
    Private Function getProjectName(ByVal sPath As String, Optional ByVal getFixName As String = Nothing) As String
        Dim retVal As String = ""
        Try
            Dim Parts() As String = sPath.Split("\")
            ' Check End of sPath for (case insensitive) 'AT' (ath)
            For i As Integer = Parts.Count - 1 To 0 Step -1
                ' Trim, String.Empty might contain spaces
                If Parts(i).Length > 0 Then
                    ' If parts(i) contains \AT (ath) / \BAZ
                    Parts(i) = Parts(i).ToUpper
                    If Parts(i).Contains("AT") OrElse Parts(i).Contains("BAZ") Then
                        If getFixName Is Nothing Then
                            retVal = Parts(i)
                            Exit For
                        Else
                            Parts = Parts(i).Split("-")
                            If Parts.GetUpperBound(0) >= 3 Then
                                retVal = getFixName & Parts(1)
                                Exit For
                            Else
                                retVal = getFixName & "1"
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next

        Catch
        End Try
        Return retVal
    End Function


    ''' <summary>
    ''' Loads the whole file and returns the first node matching xPath, or Nothing when the file
    ''' cannot be loaded or parsed or nothing matches.
    ''' </summary>
    Private Function selectXMLNode(fullPath As String, xPath As String) As XmlNode
        Dim xNode As XmlNode
        Try
            Dim doc As XmlDocument = New XmlDocument()
            ' With no resolver, external resources such as DTDs are not fetched while the file
            ' loads.
            doc.XmlResolver = Nothing
            doc.Load(fullPath)

            xNode = doc.SelectSingleNode(xPath)

        Catch ex As Exception
            xNode = Nothing
        End Try

        Return xNode
    End Function

    ''' <summary>
    ''' Switching TopMost on and straight off brings the window to the front without leaving it
    ''' always on top.
    ''' </summary>
    Public Sub ShowMenue(Optional showMaximized As Boolean = False)
        Me.Cursor = Cursors.WaitCursor
        Try
            setMnuVisible(showMaximized)
            Me.TopMost = True
            Me.TopMost = False
            Exit Sub
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(3) & " <WEBSRV-10>")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    Private Sub resF_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Try
            ' Only the button-up part of a key or button press acts, so one press opens the menu
            ' once.
            If Not e.buttonUp Then Exit Sub
        Catch
        End Try
        Try
            ' Only the Show sub-function of the main key is handled; other function names are
            ' ignored.
            If e.fktName = FRMRESFKEYS_MAIN Then
                Select Case e.subFktName
                    Case FRMRESFKEY_SHOW
                        ShowMenue()
                End Select
            End If
        Catch

        End Try
    End Sub

    Private Sub resF_refreshForm() Handles resF.refreshForm

    End Sub

    ''' <summary>
    ''' Re-applies all settings after they are saved, reconnecting PLC variables only when their
    ''' names or the state source change, and logging a changed endpoint mode.
    ''' </summary>
    Private Sub formSettings_SettingsSaved() Handles formSettings.SettingsSaved
        Try
            Dim actState As String
            '- State
            actState = formSettings.item(FRMRES_STATEDATASRC).Trim()
            If actState.Length > 0 Then
                If actState.StartsWith("B") Then
                    ' resetAll is True when switching from source 0, which forces a reconnect even
                    ' when the variable name itself is unchanged.
                    setVarState(DEF_BDESTATAVAR, plcFeedbackVars.MachineState, PLC_UPDATEHDL.MACHINE_STATE, loc_StateDataSource <> 1)
                    loc_StateDataSource = 1
                Else
                    setVarState(formSettings.item(FRMRES_PLCVAR_STATUS).Trim(), plcFeedbackVars.MachineState, PLC_UPDATEHDL.MACHINE_STATE, loc_StateDataSource <> 0)
                    loc_StateDataSource = 0
                End If
            End If
            ' Re-checked against the same "0#99" range used at start-up, with 0 as the fallback.
            loc_WriteStateModeToMx = modABTools.GetCheckedSettingParameter(formSettings.item(FRMRES_WRITESTATEMODETOMX), 0, "0#99")

            ' M40: PieceFeedback
            setVarFeedback(formSettings.item(FRMRES_PLCVAR_PIECEFEEDBACK).Trim(), plcFeedbackVars.TeileFeedback, PLC_UPDATEHDL.FEEDBACK_PIECE)
            '- Get PieceFeedbackQueryname
            loc_PieceFeedbackQuery = modABTools.GetCheckedSettingParameter(formSettings.item(FRMRES_PIECEFEEDBACKQUERY), DEF_FEEDBACKDATA)

            '- remote Endpoint
            loc_RemoteEndpointAddress = formSettings.item(FRMRES_REMODEADDRESS).Trim()
            loc_EndpointConfigName = formSettings.item(FRMRES_ENDPOINTCONFIG).Trim()
            ' Only a real change of mode is applied and logged; changed address or config name
            ' values take effect without a log entry.
            If loc_EndpointMode <> modABTools.GetCheckedSettingParameter(formSettings.item(FRMRES_ENDPOINTMODE), 0, "0#1") Then
                '- set changed mode
                loc_EndpointMode = modABTools.GetCheckedSettingParameter(formSettings.item(FRMRES_ENDPOINTMODE), 0, "0#1")
                If loc_EndpointMode = 0 Then
                    logEntryAdd("", MSGFUNC_SETMODE, "Mode:0 / RemoteEndAddress: " & loc_RemoteEndpointAddress)
                Else
                    logEntryAdd("", MSGFUNC_SETMODE, "Mode:1 / EndpointConfigurationName: " & loc_EndpointConfigName)
                End If
            End If

            '- WebFeedback-Disabled 
            If bWithoutMx <> modABTools.GetCheckedSettingParameter(formSettings.item(FRMRES_DISABLEMX), False) Then
                ' A change of the disable setting also refreshes the info label and the button;
                ' setLogInOutMxService only acts when the new value is False.
                bWithoutMx = modABTools.GetCheckedSettingParameter(formSettings.item(FRMRES_DISABLEMX), False)
                setInfoText(LOCAL_TEXTID.HINT_START, IIf(bWithoutMx, LOCAL_TEXTID.HINT_WEBSTOPPED, LOCAL_TEXTID.HINT_WEBSTART))
                setLogInOutMxService(bWithoutMx)
            End If

            '- WebFeedback use local time 
            bWithLocaltime = modABTools.GetCheckedSettingParameter(formSettings.item(FRMRES_FBWRITELOCALTIMESTAMP), False)

            '- Application-Path change
            actState = formSettings.item(FRMRES_APPLPATH).Trim()
            ' An empty external path falls back to cBase.appPath(), the same path the constructor
            ' uses.
            If actState.Length = 0 Then
                actState = cBase.appPath()
            End If
            ' The database path is rebuilt only when the effective application path changed.
            If actState <> loc_applPath Then
                If actState.Length = 0 Then
                    ' M12: No ApplPath, set current path
                    loc_applPath = Application.StartupPath
                Else
                    loc_applPath = actState
                End If
                loc_prodDBPath = loc_applPath & "\system\prog.mdb"
            End If

            ' Station number and separator are re-read with the same defaults and trimming as in
            ' initForm.
            Try
                'get Proj-code
                loc_MachineProjectCode = modABTools.GetCheckedSettingParameter(formSettings.item(FRMRES_MASCHNAME), "1000")
            Catch
            Finally
                loc_MachineProjectCode = loc_MachineProjectCode.Trim()
            End Try
            Try
                'get BarBarcodeRestKennung
                loc_BarCodeRestSeperator = modABTools.GetCheckedSettingParameter(formSettings.item(FRMRES_BARBARCODERESTKENNUNG, "-"), "-")
            Catch
            Finally
                loc_BarCodeRestSeperator = loc_BarCodeRestSeperator.Trim()
                If loc_BarCodeRestSeperator.Length = 0 Then loc_BarCodeRestSeperator = "-"
            End Try

        Catch
        End Try
    End Sub

    ' M13: Button-Click event end

    ' F: ---------------  local used functions ------------------
    Private Function getResText(resTextID As Integer, Optional ByVal killPlural As String = Nothing) As String
        ' On any error a placeholder with the numeric ID is returned, so callers always get a
        ' string.
        Try
            getResText = modABTools.MyResource_GetText(cBase, Local_Text, resTextID, killPlural, Me.Text)
        Catch
            getResText = "WebFeedbackResMsgID: " & resTextID & " "
        End Try
    End Function

    ''' <summary>
    ''' The version menu entry shows the product name, then the form name and FRM_VERSION on a
    ''' second line.
    ''' </summary>
    Private Sub setFixFieldText()
        Try
            mnuSubVersion.Text = Me.ProductName & vbCrLf & Me.Name & " / V " & FRM_VERSION
        Catch
        End Try

    End Sub

    Private Sub setLanguage()

        Try

            'SETFORMID = 120/
            ' M10: Set All FixFields (VB-Texts)
            setFixFieldText()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' The first call forces a Normal window state; after that the previous state is kept unless a
    ''' maximized display is requested.
    ''' </summary>
    Private Sub setMnuVisible(Optional showMaximized As Boolean = False)

        Call setLanguage()

        If Not bFirstDisplayDone Then
            bFirstDisplayDone = True
            Me.WindowState = FormWindowState.Normal
        End If

        If Not showMaximized Then
            cBase.showFrm(Me, "")
        Else
            Me.WindowState = FormWindowState.Maximized
            MyBase.Show()
            Me.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Values are positions in Local_Text; MAX equals the number of texts.
    ''' </summary>
    Public Enum LOCAL_TEXTID
        HINT_START = 0
        HINT_WEBSTART
        HINT_WEBSTOPPED
        HINT_INTERNALERR
        MAX
    End Enum

    ''' <summary>
    ''' A textID2 of -1 or any negative value shows only the first text; otherwise both are joined
    ''' by ", ", for example "PLC-Connected, WebFeedback aktiv".
    ''' </summary>
    Private Sub setInfoText(textID1 As Integer, Optional textID2 As Integer = -1)
        Try
            infoText = getResText(textID1)
            If textID2 >= 0 Then
                infoText &= ", " & getResText(textID2)
            End If

            lblInfo.Text = infoText
        Catch
        End Try
    End Sub

    ' PLC
    Public Structure plcVars
        ''' <summary>
        ''' Holds the PLC variable name currently connected for piece feedback; empty or Nothing
        ''' when none is connected.
        ''' </summary>
        Public TeileFeedback As String
        Public MachineState As String
    End Structure
    ''' <summary>
    ''' Both fields are passed ByRef to setVarFeedback and setVarState, which keep them in step with
    ''' plcConnectVars.
    ''' </summary>
    Private plcFeedbackVars As plcVars

    ''' <summary>
    ''' Keyed by PLC variable name, so the feedback and state connections must use different names;
    ''' a duplicate name makes Add throw, and the error is logged.
    ''' </summary>
    Private plcConnectVars As New Dictionary(Of String, clsCommWithPLC.cAdsConnection)
    Private cPlcDataComm As clsCommWithPLC

    ''' <summary>
    ''' Each value is stored as the connection's connectID and updateHdl, and
    ''' plc_Web_ConnectionEvent selects its handling by it.
    ''' </summary>
    Public Enum PLC_UPDATEHDL
        FEEDBACK_PIECE = 10000
        FEEDBACK_ERROR
        MACHINE_STATE = 10010
    End Enum

    ' Messages
    Public Enum msgType
        ''' <summary>
        ''' msgNothing is the default of a new msgData; the timer ignores such entries.
        ''' </summary>
        msgNothing = 0
        msgFeedbackPiece
        msgFeedbackRest
        msgStateinfo
    End Enum

    ''' <summary>
    ''' TeileNr identifies a piece within a LosName batch; StabNr, Laenge, Profil and Farbe are
    ''' filled only for remnant-bar messages.
    ''' </summary>
    Public Structure msgPieceData
        Public LosName As String
        Public TeileNr As ULong
        Public Laenge As Double
        Public Profil As String
        Public Farbe As String
        Public StabNr As ULong
    End Structure

    ''' <summary>
    ''' TimeStamp is local time and TimeStampUTC is UTC, both stored as text and parsed back with
    ''' CDate when sent; stateData is filled only for state messages.
    ''' </summary>
    Public Structure msgData
        Public msgTyp As msgType
        Public TimeStamp As String
        Public TimeStampUTC As String
        Public UserName As String
        Public pieceData As msgPieceData
        Public stateData As msgStateData
    End Structure

    ''' <summary>
    ''' Replaces the connection for varFeedback when the name changes or resetAll is set: the old
    ''' entry is removed and closed, then a new one is added if varName is not empty. Returns 1 when
    ''' a change was attempted, otherwise 0.
    ''' </summary>
    Private Function setVarFeedback(varName As String, ByRef varFeedback As String, conID As Integer, Optional resetAll As Boolean = False) As Integer
        Dim cAdsCon As clsCommWithPLC.cAdsConnection = Nothing
        Dim returnVal As Integer = 0
        Try
            ' Calling again with the same name and no resetAll does nothing, so re-saving
            ' unchanged settings keeps the existing connection.
            If (Not varName = varFeedback) OrElse resetAll Then
                returnVal = 1
                '- Delete Connection
                If varFeedback IsNot Nothing Then
                    If varFeedback.Length > 0 Then
                        ' Only a name that is registered is closed and cleared; an unregistered
                        ' old name stays in varFeedback until the new name overwrites it.
                        If plcConnectVars.ContainsKey(varFeedback) Then
                            plcConnectVars.Remove(varFeedback)
                            '- Close Connection 
                            cPlcDataComm.Close_Connection(varFeedback)
                            varFeedback = ""
                        End If
                    End If
                End If
                '- Add Connection
                ' An empty varname => remove entry from plcList
                If varName.Length > 0 Then
                    ' An empty varName stops here, leaving the variable disconnected and
                    ' varFeedback empty.
                    cAdsCon = New clsCommWithPLC.cAdsConnection()
                    With cAdsCon
                        varFeedback = varName
                        .resName = varFeedback
                        .connectID = conID
                        .plcVarNameStructBase = varFeedback

                        .updateHdl = .connectID
                        ' Every connection reports through the same callback; updateHdl tells the
                        ' callback which kind of data changed.
                        .updateCallBack = New ProjNetMain.clsADS.UpdateCallback(AddressOf plc_Web_ConnectionEvent)
                        .bWithVB6Comm = False
                        cPlcDataComm.Add_Connection(cAdsCon)
                        plcConnectVars.Add(varFeedback, cAdsCon)

                        logEntryAdd("", MSGFUNC_INITPLC, "Var: " & varFeedback)

                    End With
                End If

            End If
        Catch ex As Exception
            logEntryAdd("", MSGFUNC_INITPLC, "VarName: " & varName & " Error: " & ex.Message)
        End Try
        Return returnVal
    End Function

    ''' <summary>
    ''' Same replace-or-add logic as setVarFeedback, but for the machine-state variable, and the new
    ''' connection gets connectType 2.
    ''' </summary>
    Private Function setVarState(varName As String, ByRef varState As String, conID As Integer, Optional resetAll As Boolean = False) As Integer
        Dim cAdsCon As clsCommWithPLC.cAdsConnection = Nothing
        Dim returnVal As Integer = 0
        Try
            If (Not varName = varState) OrElse resetAll Then
                returnVal = 1
                '- Delete Connection
                If varState IsNot Nothing Then
                    If varState.Length > 0 Then
                        If plcConnectVars.ContainsKey(varState) Then
                            plcConnectVars.Remove(varState)
                            '- Close Connection 
                            cPlcDataComm.Close_Connection(varState)
                            varState = ""
                        End If
                    End If
                End If
                '- Add Connection
                ' An empty varname => remove entry from plcList
                If varName.Length > 0 Then
                    cAdsCon = New clsCommWithPLC.cAdsConnection()
                    With cAdsCon
                        varState = varName
                        .resName = varState
                        .connectID = conID
                        .connectType = 2
                        .plcVarNameStructBase = varState

                        .updateHdl = .connectID
                        .updateCallBack = New ProjNetMain.clsADS.UpdateCallback(AddressOf plc_Web_ConnectionEvent)
                        .bWithVB6Comm = False
                        cPlcDataComm.Add_Connection(cAdsCon)
                        plcConnectVars.Add(varState, cAdsCon)

                        logEntryAdd("", MSGFUNC_INITPLC, "Var: " & varState)

                    End With
                End If

            End If
        Catch ex As Exception
            logEntryAdd("", MSGFUNC_INITPLC, "VarName: " & varName & " Error: " & ex.Message)
        End Try
        Return returnVal
    End Function

    ''' <summary>
    ''' Called by the PLC layer with the connection's update handle; returns 1 when handled and 0
    ''' when an exception occurred.
    ''' </summary>
    Private Function plc_Web_ConnectionEvent(ByVal userHDL As Integer, ByVal data As Object) As Integer
        Try
            Select Case userHDL
                Case PLC_UPDATEHDL.FEEDBACK_PIECE
                    ' The piece variable's value is read as a Boolean; only a True change reads
                    ' the feedback string, so the reset to False triggers nothing.
                    If data Then
                        Dim cAdsCon As New clsCommWithPLC.cAdsConnection
                        Dim feedbackMsg As String = ""

                        ' Looks up the connection by the name setVarFeedback stored; throws when
                        ' none is registered, which gives a return value of 0.
                        cAdsCon = plcConnectVars(plcFeedbackVars.TeileFeedback)

                        If cPlcDataComm.ReadVarFromPLC(cAdsCon.plcVarNameStructBase, feedbackMsg, True) Then
                            writePieceFeedbackToFiFo(feedbackMsg)
                        Else
                            ' When the feedback string cannot be read, False is written to the
                            ' connection's plcVarName.
                            cPlcDataComm.WriteVarToPLC(cAdsCon.plcVarName, False, False, "Err: %ld")
                        End If
                    End If
                ' Every change of the state variable reads the whole structure, whatever the new
                ' value is.
                Case PLC_UPDATEHDL.MACHINE_STATE
                    Dim cAdsCon As New clsCommWithPLC.cAdsConnection
                    cAdsCon = plcConnectVars(plcFeedbackVars.MachineState)
                    writeMachineStateToFiFo(cAdsCon.plcVarNameStructBase)
            End Select

            ' In a VB Function, assigning to the function name sets the return value.
            plc_Web_ConnectionEvent = 1
        Catch
            plc_Web_ConnectionEvent = 0
        End Try
    End Function

    ' S: ---------
    ' read part from PLC String to fifo
    ' F: 'value' 
    '     "...#FBCODE#LosName#TeileNr"
    '     or "...#FB_RESTDATA#StabNr#Laenge[#Profil[#Farbe]]"
    Private Sub writePieceFeedbackToFiFo(value As String)
        ' Parses a '#'-separated string and queues one message. Example: "user#FBCODE#L1#42" gives
        ' UserName "user", LosName "L1", TeileNr 42 and a piece message; "x#FB_RESTDATA#7#1250"
        ' gives StabNr 7, Laenge 1250 and a remnant message.
        Try
            Dim msg As New msgData
            Dim correctFormat As Boolean = False
            ' get values
            Dim piecevalues() As String = value.Split("#")
            ' A string without any '#' cannot hold a keyword and values, so it is logged as a
            ' format error.
            If piecevalues.GetLength(0) > 1 Then
                Dim i As Integer = 0
                Dim count As Integer = piecevalues.GetLength(0)
                ' Walks the parts with its own index, so each keyword consumes the values after it
                ' and any other part becomes the user name.
                Do While (i < count)
                    Select Case piecevalues(i).ToUpper
                        Case "FBCODE"
                            i += 1
                            If i < count Then
                                msg.pieceData.LosName = piecevalues(i).Trim()
                                i += 1
                                If i < count Then
                                    ' The implicit String to ULong conversion throws on
                                    ' non-numeric text; the outer Catch then drops the message
                                    ' without the format log.
                                    msg.pieceData.TeileNr = piecevalues(i)
                                    i += 1
                                    msg.msgTyp = msgType.msgFeedbackPiece
                                    correctFormat = True
                                End If
                            End If
                        Case "FB_RESTDATA"
                            i += 1
                            If i < count Then
                                msg.pieceData.StabNr = piecevalues(i)
                                i += 1
                                If i < count Then
                                    ' Laenge is converted from text using the current culture;
                                    ' Profil and Farbe are optional and may be left Nothing.
                                    msg.pieceData.Laenge = piecevalues(i)
                                    i += 1
                                    If i < count Then
                                        msg.pieceData.Profil = piecevalues(i)
                                        i += 1
                                        If i < count Then
                                            msg.pieceData.Farbe = piecevalues(i)
                                            i += 1
                                        End If
                                    End If
                                    msg.msgTyp = msgType.msgFeedbackRest
                                    correctFormat = True
                                End If
                            End If
                        Case Else
                            ' Unknown parts are stored as UserName, so the last unknown part wins.
                            msg.UserName = piecevalues(i)
                            i += 1
                    End Select
                Loop

                ' Only a keyword with its required values queues a message; a later keyword in the
                ' same string overwrites the fields and type from an earlier one.
                If correctFormat Then
                    ' get time
                    msg.TimeStamp = Now.ToString

                    ' The Date is stored through an implicit conversion to String and parsed back
                    ' with CDate when sent.
                    msg.TimeStampUTC = Now.ToUniversalTime()

                    ' The queue is created on first use by whichever producer pushes first.
                    If msgFiFo Is Nothing Then
                        msgFiFo = New FIFOBuffer(Of msgData)
                    End If
                    msgFiFo.Push(msg)
                End If

            End If
            If Not correctFormat Then
                logEntryAdd("", MSGFUNC_PLCREQ, "Error: Format <" & value & ">")
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the piece through loc_PieceFeedbackQuery, reports it to the service as a finished
    ''' non-remnant item, then stamps its Fertig field in Teiledaten. The update runs even when the
    ''' lookup or the report failed.
    ''' </summary>
    Private Sub writePieceFeedback(msgToWrite As msgData)
        Dim cAdoProdConnection As New OleDb.OleDbConnection()
        Dim cAdoProdCommand As New OleDb.OleDbCommand()
        Dim cAdoProdTransaction As OleDb.OleDbTransaction
        Dim drPieceEntry As OleDb.OleDbDataReader

        Dim lokSELL As String = ""

        ' 1: Read Piece from piecedata
        Try

            ' The connection stays open across both the read and the update, and is closed only in
            ' the update's Finally.
            cAdoProdConnection.ConnectionString = modABTools.DB_GetConString(loc_prodDBPath, False)

            cAdoProdConnection.Open()

            cAdoProdCommand.Connection = cAdoProdConnection

            ' TeileNr is a ULong, so only digits can reach the SQL text; LosName goes through a
            ' positional "?" parameter, which OleDb binds by order, not by name.
            cAdoProdCommand.CommandText = "SELECT * from [" & loc_PieceFeedbackQuery & "] WHERE ((LosName=?) AND (TeileNr=" & msgToWrite.pieceData.TeileNr & "));"
            cAdoProdCommand.Parameters.AddWithValue("@LosName", If(msgToWrite.pieceData.LosName, ""))

            Try
                ' Read Piecedata
                ' -------------------------------
                drPieceEntry = cAdoProdCommand.ExecuteReader()

                Try
                    '- def MxS-Message
                    '--------------------
                    Dim mx02RepItem As New projWebServiceAlmetra.MX_Service.MachiningCenterReportItemsOrRemnantsDoneRequest()
                    Try
                        ' set station
                        If msgToWrite.stateData.machineName IsNot Nothing Then
                            If msgToWrite.stateData.machineName.Length > 0 Then
                                ' Piece messages never fill stateData, so the station normally
                                ' comes from loc_MachineProjectCode; a value CInt cannot convert
                                ' gives 1000.
                                mx02RepItem.Station = CInt(msgToWrite.stateData.machineName)
                            Else
                                mx02RepItem.Station = CInt(loc_MachineProjectCode)
                            End If
                        Else
                            mx02RepItem.Station = CInt(loc_MachineProjectCode)
                        End If
                    Catch
                        mx02RepItem.Station = 1000
                    End Try
                    mx02RepItem.Items = New projWebServiceAlmetra.MX_Service.MachiningCenterItemDone(0) {}
                    mx02RepItem.Items(0) = New projWebServiceAlmetra.MX_Service.MachiningCenterItemDone
                    ' Only the first matching row is used; HasRows tells whether any row exists.
                    drPieceEntry.Read()
                    lokSELL = "<Piece: " & msgToWrite.pieceData.LosName & " / " & msgToWrite.pieceData.TeileNr & "> "
                    If drPieceEntry.HasRows Then
                        If drPieceEntry("BarBarcode") Is DBNull.Value OrElse drPieceEntry("BarBarcode").Length = 0 Then
                            lokSELL &= "empty"
                            mx02RepItem.Items(0).BarBarCode = ""
                        Else
                            lokSELL &= drPieceEntry("BarBarcode")
                            mx02RepItem.Items(0).BarBarCode = drPieceEntry("BarBarcode")
                        End If
                        If drPieceEntry("Barcode") Is DBNull.Value OrElse drPieceEntry("Barcode").Length = 0 Then
                            lokSELL &= " - empty"
                            mx02RepItem.Items(0).BarCode = ""
                        Else
                            lokSELL &= " - " & drPieceEntry("Barcode")
                            mx02RepItem.Items(0).BarCode = drPieceEntry("Barcode")
                        End If
                        Try
                            ' Rounds the length to two decimals, converts to an Integer and
                            ' multiplies by 100; for example 1234.5 becomes 1234.5, then 1234
                            ' under CInt's round-half-to-even, then 123400.
                            lokSELL &= " - " & CInt(Format(drPieceEntry("LengthHundredthMM"), "#.##")) * 100
                            mx02RepItem.Items(0).LengthHundredthMM = CInt(Format(drPieceEntry("LengthHundredthMM"), "#.##")) * 100
                        Catch ex As Exception
                        End Try
                        Try
                            lokSELL &= " - " & "OK"
                            mx02RepItem.Items(0).Status = projWebServiceAlmetra.MX_Service.MachiningCenterItemDoneStatusType.OK
                        Catch
                        End Try

                        ' Try datetime from field
                        Try

                            ' bWithLocaltime chooses the local time stamp; otherwise the UTC time
                            ' stamp is sent and also added to the log text.
                            If bWithLocaltime Then
                                mx02RepItem.Items(0).RealisationDate = CDate(msgToWrite.TimeStamp)
                            Else
                                Try
                                    lokSELL &= " - " & "UTC:" & CDate(msgToWrite.TimeStampUTC)
                                Catch
                                End Try
                                mx02RepItem.Items(0).RealisationDate = CDate(msgToWrite.TimeStampUTC)
                            End If
                        Catch
                        End Try
                        Try
                            lokSELL &= " - " & "False"
                            mx02RepItem.Items(0).IsRemnant = False
                        Catch
                        End Try
                        Try
                            lokSELL &= " - " & "Station: " & mx02RepItem.Station.ToString()
                        Catch
                        End Try
                        Dim mx02Msg As projWebServiceAlmetra.MX_Service.InterfacesMachiningCenterToMx02Client = Nothing
                        Try
                            ' The item is built and logged in every case, but sent only when
                            ' neither flag disables the service and the chosen endpoint value is
                            ' not empty.
                            If Not (bWithoutMx Or bTmpWithoutMx) Then
                                If loc_EndpointMode = 0 Then
                                    ' exit if no address
                                    If loc_RemoteEndpointAddress.Length > 0 Then
                                        ' Mode 0 takes the binding settings of the named endpoint
                                        ' configuration and overrides its address with
                                        ' loc_RemoteEndpointAddress.
                                        mx02Msg = New projWebServiceAlmetra.MX_Service.InterfacesMachiningCenterToMx02Client("BasicHttpBinding_IInterfacesMachiningCenterToMx02", loc_RemoteEndpointAddress)
                                        mx02Msg.ReportItemsOrRemnantsDone(mx02RepItem)
                                        ' Closing after each report means one client per message.
                                        mx02Msg.Close()
                                    End If
                                Else
                                    ' exit if no address
                                    If loc_EndpointConfigName.Length > 0 Then
                                        mx02Msg = New projWebServiceAlmetra.MX_Service.InterfacesMachiningCenterToMx02Client(loc_EndpointConfigName)
                                        mx02Msg.ReportItemsOrRemnantsDone(mx02RepItem)
                                        mx02Msg.Close()
                                    End If

                                End If
                            End If
                            ' This log entry is written even when the send was skipped, carrying
                            ' the message's own time stamp.
                            logEntryAdd("", MSGFUNC_PFEEDBACK, lokSELL, msgToWrite.TimeStamp)
                        Catch ex As Exception
                            ' A failed call leaves the client unusable for Close, so it is aborted
                            ' instead.
                            If mx02Msg IsNot Nothing Then mx02Msg.Abort()
                            logEntryAdd("", MSGFUNC_PFEEDBACK, lokSELL & " Error: " & ex.Message, msgToWrite.TimeStamp)
                        End Try
                    Else
                        logEntryAdd("", MSGFUNC_PFEEDBACK, lokSELL & " Error: No piece found", msgToWrite.TimeStamp)
                    End If

                Catch ex As Exception
                    logEntryAdd("", MSGFUNC_PFEEDBACK, lokSELL & " Error: " & ex.Message, msgToWrite.TimeStamp)
                Finally
                    If Not (IsNothing(drPieceEntry)) Then
                        drPieceEntry.Close()
                    End If
                End Try

            Catch ex As Exception
            End Try

        Catch
        End Try

        Try

            ' If the connection never opened, BeginTransaction throws and the outer Catch skips
            ' the update silently.
            cAdoProdTransaction = cAdoProdConnection.BeginTransaction(IsolationLevel.ReadCommitted)
            cAdoProdCommand.Transaction = cAdoProdTransaction

            Try
                Try
                    '- Update time fertig of piecedata
                    '------------------------------------
                    cAdoProdCommand.CommandText = "Update Teiledaten Set Fertig='" & msgToWrite.TimeStamp & "'" & " WHERE ((LosName=?) AND (TeileNr=" & msgToWrite.pieceData.TeileNr & "));"
                    ' The old LosName parameter is cleared before the same one is added again for
                    ' the UPDATE.
                    cAdoProdCommand.Parameters.Clear()
                    cAdoProdCommand.Parameters.AddWithValue("@LosName", If(msgToWrite.pieceData.LosName, ""))
                    cAdoProdCommand.ExecuteNonQuery()
                Catch ex As Exception
                    logEntryAdd("", MSGFUNC_DBUPDATE, lokSELL & " Error: " & ex.Message, msgToWrite.TimeStamp)
                End Try
                ' Commit runs even when the UPDATE failed; that failure was already logged under
                ' the DatabaseUpdate function name.
                cAdoProdTransaction.Commit()
            Catch
            Finally
                cAdoProdConnection.Close()
            End Try
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the parent bar in Stabdaten and reports the remnant with a barcode rebuilt from the
    ''' bar barcode and the remnant length; no database field is updated.
    ''' </summary>
    Private Sub writeRestFeedback(msgToWrite As msgData)
        Dim cAdoProdConnection As New OleDb.OleDbConnection()
        Dim cAdoProdCommand As New OleDb.OleDbCommand()
        Dim drRestbarEntry As OleDb.OleDbDataReader
        Dim lokSELL As String = ""
        Dim restBarcodeParts() As String
        Try

            cAdoProdConnection.ConnectionString = modABTools.DB_GetConString(loc_prodDBPath, False)

            cAdoProdConnection.Open()

            cAdoProdCommand.Connection = cAdoProdConnection

            '- Read restdata from stabdaten 
            '-----------------------------------
            cAdoProdCommand.CommandText = "SELECT * from Stabdaten WHERE ((LosName=?) AND (StabNr=" & msgToWrite.pieceData.StabNr & "));"
            ' The remnant format carries no LosName, so this parameter receives whatever LosName
            ' the message holds, or "".
            cAdoProdCommand.Parameters.AddWithValue("@LosName", If(msgToWrite.pieceData.LosName, ""))

            Try

                drRestbarEntry = cAdoProdCommand.ExecuteReader()

                Try
                    '- Def MxS-Message
                    '-------------------
                    Dim mx02RepItem As New projWebServiceAlmetra.MX_Service.MachiningCenterReportItemsOrRemnantsDoneRequest()
                    Try
                        ' set station
                        If msgToWrite.stateData.machineName IsNot Nothing Then
                            If msgToWrite.stateData.machineName.Length > 0 Then
                                mx02RepItem.Station = CInt(msgToWrite.stateData.machineName)
                            Else
                                mx02RepItem.Station = CInt(loc_MachineProjectCode)
                            End If
                        Else
                            mx02RepItem.Station = CInt(loc_MachineProjectCode)
                        End If
                    Catch
                        mx02RepItem.Station = 1000
                    End Try
                    mx02RepItem.Items = New projWebServiceAlmetra.MX_Service.MachiningCenterItemDone(0) {}
                    mx02RepItem.Items(0) = New projWebServiceAlmetra.MX_Service.MachiningCenterItemDone
                    drRestbarEntry.Read()
                    lokSELL = "<Restbar: " & msgToWrite.pieceData.LosName & " / " & msgToWrite.pieceData.TeileNr & "> "
                    If drRestbarEntry.HasRows Then
                        ' A remnant without a positive length is logged as an error and not sent.
                        If msgToWrite.pieceData.Laenge > 0 Then
                            If drRestbarEntry("Barcode") Is DBNull.Value OrElse drRestbarEntry("Barcode").Length = 0 Then
                                logEntryAdd("", MSGFUNC_PFEEDBACK, lokSELL & " Error: No bar barcode for restbar")
                            Else
                                '- split barcode get first part
                                '------------------------
                                restBarcodeParts = drRestbarEntry("Barcode").ToString.Split(CChar(loc_BarCodeRestSeperator))

                                Try
                                    ' The full bar barcode is sent as BarBarCode, and BarCode is
                                    ' built below from its first part. Example: barcode
                                    ' "4711-6000", separator "-", Laenge 1250 gives BarCode
                                    ' "4711-1250".
                                    mx02RepItem.Items(0).BarBarCode = drRestbarEntry("Barcode")
                                    lokSELL &= drRestbarEntry("Barcode")

                                    Try
                                        ' build barcode (clean SAP-Code)
                                        mx02RepItem.Items(0).BarCode = restBarcodeParts(0) & loc_BarCodeRestSeperator & msgToWrite.pieceData.Laenge
                                        lokSELL &= " - " & restBarcodeParts(0) & loc_BarCodeRestSeperator & msgToWrite.pieceData.Laenge
                                    Catch
                                    End Try
                                    Try
                                        ' Laenge is already in millimetres here, so 1250 becomes
                                        ' 125000 hundredths.
                                        mx02RepItem.Items(0).LengthHundredthMM = CInt(msgToWrite.pieceData.Laenge * 100)
                                        lokSELL &= " - " & CInt(msgToWrite.pieceData.Laenge * 100)
                                    Catch
                                    End Try
                                    Try
                                        mx02RepItem.Items(0).Status = projWebServiceAlmetra.MX_Service.MachiningCenterItemDoneStatusType.OK
                                        lokSELL &= " - " & "OK"
                                    Catch
                                    End Try
                                    '- Try datetime from field
                                    Try
                                        If bWithLocaltime Then
                                            mx02RepItem.Items(0).RealisationDate = CDate(msgToWrite.TimeStamp)
                                        Else
                                            Try
                                                lokSELL &= " - " & "UTC:" & CDate(msgToWrite.TimeStampUTC)
                                            Catch
                                            End Try
                                            mx02RepItem.Items(0).RealisationDate = CDate(msgToWrite.TimeStampUTC)
                                        End If
                                    Catch
                                    End Try
                                    Try
                                        ' IsRemnant True is what separates this report from the
                                        ' piece report.
                                        mx02RepItem.Items(0).IsRemnant = True
                                        lokSELL &= " - " & "True"
                                    Catch
                                    End Try
                                    Try
                                        lokSELL &= " - " & "Station: " & mx02RepItem.Station.ToString()
                                    Catch
                                    End Try
                                    Dim mx02Msg As projWebServiceAlmetra.MX_Service.InterfacesMachiningCenterToMx02Client = Nothing
                                    Try
                                        If Not (bWithoutMx Or bTmpWithoutMx) Then
                                            If loc_EndpointMode = 0 Then
                                                ' exit if no address
                                                If loc_RemoteEndpointAddress.Length > 0 Then
                                                    mx02Msg = New projWebServiceAlmetra.MX_Service.InterfacesMachiningCenterToMx02Client("BasicHttpBinding_IInterfacesMachiningCenterToMx02", loc_RemoteEndpointAddress)
                                                    mx02Msg.ReportItemsOrRemnantsDone(mx02RepItem)
                                                    mx02Msg.Close()
                                                End If
                                            Else
                                                ' exit if no address
                                                If loc_EndpointConfigName.Length > 0 Then
                                                    mx02Msg = New projWebServiceAlmetra.MX_Service.InterfacesMachiningCenterToMx02Client(loc_EndpointConfigName)
                                                    mx02Msg.ReportItemsOrRemnantsDone(mx02RepItem)
                                                    mx02Msg.Close()
                                                End If
                                            End If
                                        End If

                                        ' Logged after the send, or after skipping it when the
                                        ' service is disabled or no endpoint is set.
                                        logEntryAdd("", MSGFUNC_PFEEDBACK, lokSELL, msgToWrite.TimeStamp)
                                    Catch ex As Exception
                                        If mx02Msg IsNot Nothing Then mx02Msg.Abort()
                                        logEntryAdd("", MSGFUNC_PFEEDBACK, lokSELL & " Error: " & ex.Message, msgToWrite.TimeStamp)

                                    End Try
                                Catch
                                End Try
                            End If
                        Else
                            ' Error: missing restbar length
                            logEntryAdd("", MSGFUNC_PFEEDBACK, lokSELL & " Error: missing restbar length", msgToWrite.TimeStamp)

                        End If
                    Else
                        logEntryAdd("", MSGFUNC_PFEEDBACK, lokSELL & " Error: No bar found", msgToWrite.TimeStamp)
                    End If

                Catch ex As Exception
                    logEntryAdd("", MSGFUNC_PFEEDBACK, lokSELL & " Error: " & ex.Message, msgToWrite.TimeStamp)
                Finally
                    If Not (IsNothing(drRestbarEntry)) Then
                        '- Close reader
                        drRestbarEntry.Close()
                    End If
                End Try
            Catch
            End Try

        Catch
        Finally
            ' Closing here also covers the case where Open failed.
            cAdoProdConnection.Close()
        End Try
    End Sub


    '
    ' S: --------- write machine state information

    Private Sub writeMachineStateToFiFo(plcVarName As String)
        ' Dumps the state structure to an XML file, finds the element named after the last part of
        ' the variable name and queues its values. Example: ".ProductionConfig.InfoState" reads
        ' into "~.ProductionConfig.InfoState.xml" under the XML folder and looks for
        ' "//InfoState".
        Try
            ' A name without dots gives one part, so the last part is then the whole name.
            Dim varParts() As String = plcVarName.Split(".")

            Dim varPart As String = "//" & varParts(varParts.Length - 1)

            ' The file name reuses the full variable name, so each variable always overwrites its
            ' own file.
            Dim xmlFilename As String = loc_applPath & "\XML\~" & plcVarName & ".xml"
            ' read data 
            If (cPlcDataComm.ReadStructDataFromPLCToFile(plcVarName, varParts(varParts.Length - 1), xmlFilename)) Then
                ' up to 4 Entries

                Dim xNode As XmlNode = selectXMLNode(xmlFilename, varPart)
                ' Nothing is queued when the file or element cannot be found.
                If Not (IsNothing(xNode)) Then
                    readMachineStateDataFromXmlToFiFo(xNode)
                End If
            End If

        Catch ex As Exception
        End Try

    End Sub
    ' S: ---------
    ' State
    Public Structure msgStateData
        ''' <summary>
        ''' runningMode and stateCode drive writeStateInfo's mapping; machineName, when set,
        ''' replaces the configured station number.
        ''' </summary>
        Public runningMode As Long
        Public stateCode As Long
        Public stateText As String
        Public machineName As String
    End Structure

    ''' <summary>
    ''' Walks the node with a reader; for each element it reaches, it reads known child fields by
    ''' name, case-insensitively, into one message and pushes it with fresh time stamps.
    ''' </summary>
    Private Sub readMachineStateDataFromXmlToFiFo(xmlNode As XmlNode)
        Dim xmlReader As System.Xml.XmlNodeReader = Nothing
        Dim msg As New msgData
        Dim nodeName As String
        Dim i As Integer
        Try
            '- loading stream from xnd xmlDocument
            xmlReader = Nothing
            ' The reader is closed in Finally whether or not parsing failed.
            Try
                'get Reader
                xmlReader = New System.Xml.XmlNodeReader(xmlNode)

                With xmlReader
                    ' Any element reached at this level, including one met after an inner pass,
                    ' starts another push.
                    Do While .Read()
                        If .NodeType = Xml.XmlNodeType.Element Then
                            nodeName = .Name.ToUpper
                            ' Node: value 1
                            .Read()
                            ' ReadElementContentAs... moves past the element it reads, and unknown
                            ' children are skipped with ReadElementString; the loop ends at the
                            ' parent's end tag or once i has counted four known fields.
                            Do
                                If .NodeType = Xml.XmlNodeType.Element Then
                                    Select Case .Name.ToUpper
                                        Case ("iRunningMode").ToUpper
                                            msg.stateData.runningMode = .ReadElementContentAsLong
                                            i += 1
                                        Case ("iStateCode").ToUpper
                                            msg.stateData.stateCode = .ReadElementContentAsLong
                                            i += 1

                                        Case ("sStateText").ToUpper
                                            msg.stateData.stateText = .ReadElementContentAsString
                                            i += 1
                                        Case ("sMachineName").ToUpper
                                            msg.stateData.machineName = .ReadElementContentAsString()
                                            i += 1
                                        Case Else
                                            .ReadElementString()
                                    End Select
                                End If
                            Loop Until .Name.ToUpper = nodeName OrElse i >= 4
                            ' get time
                            msg.TimeStamp = Now.ToString

                            msg.TimeStampUTC = Now.ToUniversalTime()

                            ' msg is reused between pushes, so fields not found again keep their
                            ' earlier values.
                            msg.msgTyp = msgType.msgStateinfo
                            If msgFiFo Is Nothing Then
                                msgFiFo = New FIFOBuffer(Of msgData)()
                            End If
                            msgFiFo.Push(msg)
                        End If
                    Loop
                End With

            Catch ex As Exception
            Finally
                '- Close reader
                If Not (IsNothing(xmlReader)) Then
                    xmlReader.Close()
                End If
            End Try

        Catch
        End Try
    End Sub

    '
    ' S: --------- Mx-Service log in out

    Private Sub setLogInOutMxService(setState As Boolean)
        ' Sets the temporary switch and shows it on the button and info label; when the settings
        ' disable the service it does nothing.
        Try
            ' A green button means sending is off and a click turns it on; a red button means
            ' sending is on.
            If Not bWithoutMx Then
                bTmpWithoutMx = setState
                If bTmpWithoutMx Then
                    btnLogMxService.Text = "Switch:MX-Feedback On"
                    btnLogMxService.BackColor = Color.Green
                    btnLogMxService.ForeColor = Color.White
                Else
                    btnLogMxService.Text = "Switch:MX-Feedback Off"
                    btnLogMxService.BackColor = Color.Red
                    btnLogMxService.ForeColor = Color.Yellow
                End If

                Call setInfoText(LOCAL_TEXTID.HINT_START, IIf(bTmpWithoutMx, LOCAL_TEXTID.HINT_WEBSTOPPED, LOCAL_TEXTID.HINT_WEBSTART))

            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    '
    ' S: --------- write state info

    Private Sub writeStateInfo(msgToWrite As msgData)
        ' Maps the PLC state to the service running mode and to btnHint, logs changes, and sends
        ' the state when writing is enabled and either every message or only changes are to be
        ' sent.
        Try
            Dim machState As String
            Dim mx02RepState As New projWebServiceAlmetra.MX_Service.MachiningCenterReportRunningModeRequest()
            Dim writeState As Boolean
            machState = ""
            '- set Station /Machine 
            '--------------------------
            Try
                ' set station
                If msgToWrite.stateData.machineName IsNot Nothing Then
                    If msgToWrite.stateData.machineName.Length > 0 Then
                        mx02RepState.Station = CInt(msgToWrite.stateData.machineName)
                    Else
                        mx02RepState.Station = CInt(loc_MachineProjectCode)
                    End If
                Else
                    mx02RepState.Station = CInt(loc_MachineProjectCode)
                End If
            Catch
                mx02RepState.Station = 1000
            End Try

            '- set RunningMode with Default to use in Hint,Msg
            '------------------------------------------
            machState = ""
            ' runningMode 0 always maps to Stop and 1 to Automatic or Rest; any other value leaves
            ' btnHint and RunningMode unchanged.
            Select Case msgToWrite.stateData.runningMode
                Case 0

                    ' stateCode 2 in mode 0 shows Pause; any other code shows Stopped.
                    If msgToWrite.stateData.stateCode = 2 Then 'Automatic Pause
                        '- set state
                        machState &= "Pause"
                        '- set hint
                        With btnHint
                            .BackColor = Color.Yellow
                            .ForeColor = Color.Black
                            .Text = "Pause"
                        End With

                    Else 'Manually
                        '- set state
                        machState &= "Automatic OFF"
                        '- set hint
                        With btnHint
                            .BackColor = Color.Red
                            .ForeColor = Color.White
                            .Text = "Stopped"
                        End With

                    End If

                    mx02RepState.RunningMode = projWebServiceAlmetra.MX_Service.MachiningCenterRunningModeType.Stop
                Case 1

                    ' In mode 1 any non-zero code maps to Rest, but only codes 1 and 2 change the
                    ' hint text; other codes keep the previous text in yellow.
                    If msgToWrite.stateData.stateCode <> 0 Then ' Waiting | Standby | Pause

                        '- set hint
                        With btnHint
                            .BackColor = Color.Yellow
                            .ForeColor = Color.Black
                        End With
                        Select Case msgToWrite.stateData.stateCode
                            Case 1 'Waiting
                                btnHint.Text = "Wait"
                                '- set state
                                machState &= "Waiting"
                            Case 2 ' Pause
                                btnHint.Text = "Pause"
                                '- set state
                                machState &= "Pause"
                        End Select
                        'Standby
                        Select Case msgToWrite.stateData.stateCode
                            Case Else
                                mx02RepState.RunningMode = projWebServiceAlmetra.MX_Service.MachiningCenterRunningModeType.Rest
                        End Select
                    Else
                        '- set state
                        machState &= "Automatic ON"
                        '- set Hint
                        With btnHint
                            .BackColor = Color.Green
                            .ForeColor = Color.White
                            .Text = "Runs"
                        End With

                        mx02RepState.RunningMode = projWebServiceAlmetra.MX_Service.MachiningCenterRunningModeType.Automatic
                    End If

            End Select

            ' set DefaultCode for msg

            Try
                ' A non-zero code is sent with its text; for example code 2 with "Door open" logs
                ' "Pause !! <2> Door open".
                If msgToWrite.stateData.stateCode <> 0 Then
                    ' M32:
                    mx02RepState.DefaultCode = CInt(msgToWrite.stateData.stateCode)
                    mx02RepState.DefaultLabel = msgToWrite.stateData.stateText

                    machState &= " !! " & "<" & msgToWrite.stateData.stateCode & "> " & msgToWrite.stateData.stateText
                End If
            Catch
            End Try

            Try
                If bWithLocaltime Then
                    mx02RepState.RunningModeDateTime = CDate(msgToWrite.TimeStamp)
                Else
                    mx02RepState.RunningModeDateTime = CDate(msgToWrite.TimeStampUTC)
                End If
            Catch
            End Try

            ' Mode 0 sends every message; otherwise the change check below decides.
            writeState = (loc_WriteStateModeToMx = 0)
            ' Any change of mode, code or text is logged under the machine name from the PLC or,
            ' if empty, the project code, and is always sent.
            If lastState.runningMode <> msgToWrite.stateData.runningMode _
                OrElse lastState.stateCode <> msgToWrite.stateData.stateCode _
                OrElse lastState.stateText <> msgToWrite.stateData.stateText Then
                ' m21: Write new state text & Logging
                If msgToWrite.stateData.machineName IsNot Nothing Then
                    If msgToWrite.stateData.machineName.Length > 0 Then
                        logEntryAdd(msgToWrite.stateData.machineName, MSGFUNC_PLCSTATE, machState)
                    Else
                        logEntryAdd(loc_MachineProjectCode, MSGFUNC_PLCSTATE, machState)
                    End If
                Else
                    logEntryAdd(loc_MachineProjectCode, MSGFUNC_PLCSTATE, machState)
                End If

                ' write on change
                writeState = True
            End If
            ' Updated before sending, so a failed send is not retried on the next identical state.
            lastState = msgToWrite.stateData

            Dim mx02Msg As projWebServiceAlmetra.MX_Service.InterfacesMachiningCenterToMx02Client = Nothing
            Try
                '- write machState to MxS if endpoint defined and state is to be written
                If Not (bWithoutMx Or bTmpWithoutMx) Then
                    ' Sending also needs both flags off and a non-empty endpoint value for the
                    ' current mode.
                    If writeState Then
                        If loc_EndpointMode = 0 Then
                            ' exit if no address
                            If loc_RemoteEndpointAddress.Length > 0 Then
                                mx02Msg = New projWebServiceAlmetra.MX_Service.InterfacesMachiningCenterToMx02Client("BasicHttpBinding_IInterfacesMachiningCenterToMx02", loc_RemoteEndpointAddress)
                                mx02Msg.ReportRunningMode(mx02RepState)
                                mx02Msg.Close()
                            End If
                        Else
                            ' exit if no address
                            If loc_EndpointConfigName.Length > 0 Then
                                mx02Msg = New projWebServiceAlmetra.MX_Service.InterfacesMachiningCenterToMx02Client(loc_EndpointConfigName)
                                mx02Msg.ReportRunningMode(mx02RepState)
                                mx02Msg.Close()
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                If mx02Msg IsNot Nothing Then mx02Msg.Abort()
                logEntryAdd("", MSGFUNC_MXREQ, "State Error: " & ex.Message)
            End Try

        Catch ex As Exception
        End Try
    End Sub


    ' F: ---------
    ' State

    ' M30: Show Entry to ListView 
    Private Sub logEntryAdd(machine As String, func As String, info As String, Optional msgDate As String = "")
        ' Inserts rows at the top so the newest entry is first; the list holds up to about a
        ' thousand rows.
        Dim lv As ListViewItem
        Try
            ' m12: delete Last Entries if List has > 999 Entries
            If lsvLogs.Items.Count > 999 Then
                ' Removes the 60 bottom rows, which are the oldest because new rows go in at index
                ' 0.
                For i As Integer = 0 To 59
                    lsvLogs.Items.RemoveAt(lsvLogs.Items.Count - 1)
                Next
            End If

            Dim Entry(3) As String
            ' m15: insert split rows if text > 250 char.
            If info.Length > 250 Then
                ' Rows are inserted tail first, so they read top-down in text order. Example: 600
                ' characters gives a 100-character tail from 500, then the chunk from 250, then
                ' the first 250 characters on the full row with date, machine and function.
                Dim split As Integer = info.Length Mod 250
                Entry(3) = info.Substring(info.Length - split, split)
                lv = New ListViewItem(Entry)
                lsvLogs.Items.Insert(0, lv)

                ' The continuation rows carry only the text column, because Entry(0) to Entry(2)
                ' are still empty at this point.
                split = info.Length \ 250 - 1
                For i As Integer = split To 1 Step -1
                    Entry(3) = info.Substring(i * 250, 250)
                    lv = New ListViewItem(Entry)
                    lsvLogs.Items.Insert(0, lv)
                Next

                ' The main row keeps only the first 250 characters; the rest are on the rows
                ' already inserted.
                info = info.Substring(0, 250)

            End If
            If msgDate.Length = 0 Then
                Entry(0) = Now.ToString
            Else
                Entry(0) = msgDate
            End If
            If machine.Length > 0 Then
                Entry(1) = machine
            Else
                Entry(1) = loc_MachineProjectCode
            End If

            Entry(2) = func
            Entry(3) = info

            lv = New ListViewItem(Entry)
            lsvLogs.Items.Insert(0, lv)
            ' A width of -1 sizes each column to its longest item.
            For i As Integer = 0 To lsvLogs.Columns.Count - 2
                lsvLogs.Columns(i).Width = -1
            Next
            ' A width of -2 makes the last column fit its header and fill the remaining width.
            lsvLogs.Columns(lsvLogs.Columns.Count - 1).Width = -2

        Catch
        End Try

    End Sub


    ' Feedback-Pull-Queue, grows as needed
    Public Class FIFOBuffer(Of T)

        ''' <summary>
        ''' Also the step by which the buffer grows when full.
        ''' </summary>
        Private Const INITIAL_CAPACITY As Integer = 10

        ''' <summary>
        ''' Used as a ring: PullIndex marks the oldest entry and PushIndex the next free slot.
        ''' </summary>
        Private Elements() As T = New T(INITIAL_CAPACITY - 1) {}
        Private ElementLock As Object = New Object()

        Private PushIndex As Integer = 0
        ''' <summary>
        ''' -1 marks an empty buffer; Pull sets it back to -1 when the last entry is taken.
        ''' </summary>
        Private PullIndex As Integer = -1

        'Gibt die Anzahl der Objekte im Puffer zurück.
        Public ReadOnly Property Size() As Integer
            Get
                SyncLock ElementLock
                    ' When Pull is ahead of Push the data wraps; for example with capacity 20,
                    ' PullIndex 10 and PushIndex 1 the count is 20 - 10 + 1 = 11.
                    If PullIndex = -1 Then
                        Return 0
                    ElseIf PullIndex < PushIndex Then
                        Return PushIndex - PullIndex
                    ElseIf PushIndex <= PullIndex Then
                        Return Elements.Length - PullIndex + PushIndex
                    End If
                End SyncLock
                Return 0
            End Get
        End Property

        'Fügt einen neuen Eintrag in den Puffer ein.
        Public Sub Push(ByVal arg As T)

            SyncLock ElementLock
                If Not (arg Is Nothing) Then
                    ' Equal indices on a non-empty buffer mean it is full, so it grows before
                    ' storing.
                    If PushIndex = PullIndex Then
                        ' Grows by 10 and moves the block from PullIndex onward up by 10. Example:
                        ' with 10 entries and both indices at 0, entries move to slots 10 to 19,
                        ' slots 0 to 9 are cleared, PullIndex becomes 10 and the new entry goes to
                        ' slot 0, keeping the oldest-first order.
                        ReDim Preserve Elements(Elements.Length + INITIAL_CAPACITY - 1)
                        ' Copies from the top down so no source slot is overwritten before it is
                        ' read.
                        For i As Integer = Elements.Length - 1 To PullIndex + INITIAL_CAPACITY Step -1
                            Elements(i) = Elements(i - INITIAL_CAPACITY)
                        Next
                        For i As Integer = PullIndex To PullIndex + INITIAL_CAPACITY - 1
                            Elements(i) = Nothing
                        Next
                        PullIndex += INITIAL_CAPACITY
                    ElseIf PullIndex = -1 Then
                        PullIndex = PushIndex
                    End If
                    Elements(PushIndex) = arg
                    ' The modulo wraps the write position to slot 0 after the last slot.
                    PushIndex = (PushIndex + 1) Mod Elements.Length
                End If
            End SyncLock

        End Sub

        'Nimmt den ältesten Eintrag aus dem Puffer und löscht ihn dort.
        Public Function Pull() As T
            SyncLock ElementLock
                ' Callers must check Size first; the timer does so before each Pull.
                If (PullIndex = -1) Then
                    Throw (New Exception("Puffer ist leer!"))
                End If
                Dim arg As T = Elements(PullIndex)
                Elements(PullIndex) = Nothing
                PullIndex = (PullIndex + 1) Mod Elements.Length
                ' Taking the last entry resets both indices and shrinks a grown array back to 10
                ' slots.
                If PullIndex = PushIndex Then
                    PullIndex = -1
                    PushIndex = 0
                    If Elements.Length > INITIAL_CAPACITY Then
                        ReDim Elements(INITIAL_CAPACITY - 1)
                    End If
                End If
                Return (arg)
            End SyncLock
        End Function
    End Class

End Class
