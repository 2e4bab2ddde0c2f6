Imports projFIp.FiBAPInfo_ModAllg
Imports ProjNetMain
Imports projStyleIcons

''' <summary>
''' Hosts a WebBrowser for operator pages. Opening a page with a controller request runs as a state
''' machine in tmrRequestTc3HMI: aktWebSide is the page being handled, and nxtWebSide is a page
''' queued until the controller has switched its own display back.
''' </summary>
Public Class frmWebbrowser
    Private Const FRM_VERSION As String = "1.0.0.2"
    Private cBase As clsAppData

    '--- own settings
    Private WithEvents FormSettings As clsMySettings
    Private WithEvents ProjSettings As clsMySettings

    '--- res
    Private WithEvents ResF As clsFormRes

    Private aktAppPath As String
    ''' <summary>
    ''' Both are replaced, not just cleared, when a queued page is promoted or the browser is
    ''' closed. Each new instance must get the timeout from the settings in seconds.
    ''' </summary>
    Private aktWebSide As clsWebSideInfo
    Private nxtWebSide As clsWebSideInfo

    Private bFirstDisplayDone As Boolean

    Private colorSchemaData As clsColorSchema       'Displayparameter dieses Form
    Private frmSchemaName As String

    Private flag_BeckhoffStyle As Boolean
    Private iMode_DisplaySize As Integer

    Private cPLCCom As New clsCommWithPLC("")
    Private cBrowserReq As clsBrowserReq

#Region "Const Form / Resource"
    'Ressourcen
    Const FRMRES_NAME As String = "InternalWebbrowser"

    'settingsparameter
    Const FRMRES_STARTSIDEADDRESS As String = "StartSideAddress"
    Const FRMRES_STARTSIZE As String = "StartSize"
    Const FRMRES_PLCREQVAR As String = "PLCStructureNameBrowserReq"
    Const FRMRES_PLCREQTIMEOUT As String = "PLCReqTimeout"
    Const FRMRES_DISPLSCHEMA As String = "DisplColorSchema"


    Const FRMRESFKEYS_MAIN As String = "InternalWebbrowser"
    Const FRMRESFKEYS_LOC As String = "InternalWebbrowser"
    Const FRMRESFKEY_SHOW As String = "Show"
    Const FRMRESFKEY_SHOWWL As String = "ShowWithLicense"
    Const FRMRESFKEY_SHOWSL As String = "ShowWithSingleLicense"
#End Region

#Region "Const for PLCStructures"
    Const DEF_PLCVARNAME As String = ".callTc3Hmi"

    'Const for form
    Const DEFVIEWWIDTH As Integer = 1024
    Const DEFVIEWHEIGHT As Integer = 768
#End Region

#Region "Local Enum"
    ''' <summary>
    ''' These numbers are written as FuncNumber into the controller request. In this form,
    ''' CALL_NEXTSIDE is only ever set as a timer state for opening the queued page.
    ''' </summary>
    Enum TC3HMIFUNC
        NO_FUNCTION = 0
        WAIT_HMIBROWSER_SWITCHOFF = 1
        WAIT_HMIBROWSER_SWITCHON = 2
        CALL_NEXTSIDE = 100
    End Enum

    ''' <summary>
    ''' Indexes into Local_Text, so the order must match the default texts. MAX points at the
    ''' trailing empty entry. A new text needs an enum member before MAX and a string before the
    ''' empty one.
    ''' </summary>
    Enum LOCAL_TEXTID
        MNU_HEADER
        HINT_REQINUSE
        HINT_TIMEOUT
        TXT_SIDELOADING
        TXT_SIDELOADED
        HINT_INTERNALERR
        MAX
    End Enum
#End Region

#Region "Const Default Text-Mapping for Ressource (language)"

    'Defaulttexte für die Ressource
    Private Local_Text() As String = {"Webbrowser", "Webbrowseranforderung ist noch aktiv?", "Gegenseite ist nicht erreichbar!!", "Seite wird geladen:", "Seite geladen", "Interner Fehler / Funktion nicht möglich! (siehe Details)", ""}
#End Region

#Region "public Funktions for Client"


    ''' <summary>
    ''' initForm must follow InitializeComponent, because it navigates the WebBrowser and uses the
    ''' designer controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        cBase = New clsAppData
        initForm(cBase.appPath())
    End Sub

    ''' <summary>
    ''' Aufruf eines externen Browsers
    '''     enableNoRequestsFunc:=True
    '''         Es wird direkt auf die angegebene WEBsite verzweigt, eventuelle COntrollerfunktionen, etwa Auswahl von Maschine, nicht möglich
    '''         Es wird nur der Browser beendet
    '''     enableNoRequestsFunc:=False
    '''         Es wird auf WEBsite verzweigt und es kann ein Controller (SPS) einen Instanzentausch mit diesem Browser machen:
    '''         - Es wird de uebergebene ADresse in erlaubte SPS-WEBsite abgebildet (etwa Menu für Maschinenauswahl)
    '''         - Anschließend wird über DB-Anforderung (globalAccessStruct.ExternalFuncRequest.status.WEBBROWSER) der WEBbrowser angefordert.
    '''           Nun wird der bisherige Browser als "Displaybereit" quittiert (in JOB "HMI" (Remotemethode)
    '''           und dann wird auf die Seite auf WEBsite verzweigt, von wo Web-Browser-Aufruf übergeben wurde
    ''' </summary>
    ''' <param name="applPath">Pfad der Applikation für aktuell geöffnete Anwendung</param>
    ''' <param name="webSide">Name der zu öffnenden Website</param>
    ''' <param name="withPlcReq">Aufruf mit oder ohne Anforderung-Browser über Steuerung</param>
    ''' <remarks></remarks>
    Public Overloads Sub ShowWebBrowser(Optional ByVal applPath As String = Nothing, Optional ByVal webSide As String = "", Optional ByVal withPlcReq As Boolean = False)
        Try
            Dim bExec_active As Boolean = False

            ' The controller flag is read only when the new call or the current page uses a
            ' request. Otherwise bExec_active stays False and the page opens at once.
            If withPlcReq OrElse aktWebSide.bWithRequest Then
                'Abfrage ob eine andere Anforderung noch aktiv steht
                Call cPLCCom.ReadVarFromPLC(cBrowserReq.plcVarName + ".bReq", bExec_active, False)
            End If
            If Not bExec_active Then
                ' Funktion-Browser auf Timer setzen und starten
                Call selectWebSideCall(webSide, withPlcReq)
            Else
                ' A request still pending on the controller blocks the new page, and nothing is
                ' queued in that case.
                Call ShowHintMsgBox(getResText(LOCAL_TEXTID.HINT_REQINUSE), Nothing, getResText(LOCAL_TEXTID.MNU_HEADER), Me, "$1000$", 20)
            End If


        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <IWEBB:11>")
        End Try
    End Sub

    ''' <summary>
    ''' Errors while closing the connection or the resource are ignored, so the form is still hidden
    ''' and closed.
    ''' </summary>
    Public Sub CloseForm()
        If Not cBase Is Nothing Then cBase.msgBoxComm("Closing: SubClose WebBrowser", False)

        Try
            Call cPLCCom.Close_Connection()

            If Not ResF Is Nothing Then ResF.close()
        Catch
            'do not anything
        End Try

        ' Hiding first makes FormClosing let the close go through instead of cancelling it and
        ' only hiding the form.
        Me.Visible = False
        Me.Close()
    End Sub

#End Region

#Region "private functions and subs"
    ''' <summary>
    ''' Form-Closing für eingebettetes Browserformular
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmWebbrowser_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not cBase Is Nothing Then cBase.msgBoxComm("FrmClosing: WebBrowser", False)
        Try
            ' Runs for every close, cancelled or not. The page goes blank, and a switch-back
            ' request is sent if the current page uses the controller.
            Call closeWebBrowser()

            ' A user close of a visible form only hides it, so the instance, its settings and the
            ' controller connection stay for the next call.
            If e.CloseReason = CloseReason.UserClosing AndAlso Me.Visible Then
                e.Cancel = True
                Me.Hide()
            End If
        Catch
            'do not anything
        End Try
    End Sub

    ''' <summary>
    ''' Abwicklung des Browserwechsels über Anforderung im Tc3Hmi
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tmrRequestTc3HMI_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRequestTc3HMI.Tick
        Dim bExec_active As Boolean
        Dim i_errNr As Integer

        Try
            ' While bReq is still set, the controller is busy with the last request, and only the
            ' elapsed time is counted.
            Call cPLCCom.ReadVarFromPLC(cBrowserReq.plcVarName + ".bReq", bExec_active, False)
            If Not bExec_active Then        '--- last request was finished - so new Action is allowed
                Select Case aktWebSide.iReqFunction
                    Case TC3HMIFUNC.WAIT_HMIBROWSER_SWITCHOFF
                        'Browserseite enblended--- else raising of error
                        Call cPLCCom.ReadVarFromPLC(cBrowserReq.plcVarName + ".errNumber", i_errNr, False)
                        ' ErrNumber is written as 0 with every request, so a nonzero value here
                        ' was set after this request was sent.
                        If i_errNr = 0 Then
                            Call setWebBrowserConfiguration(aktWebSide)
                            Call setMnuVisible()
                            Call Me.BringToFront()
                        Else
                            Call aktWebSide.ClearWebSideData()
                            Call ShowHintMsgBox(getResText(LOCAL_TEXTID.HINT_TIMEOUT) + " (HMI-Error:1)", Nothing, getResText(LOCAL_TEXTID.MNU_HEADER), Me, "$1000$", 20)
                        End If
                        ' The timer stops after a switch-off in both the success and the error
                        ' case.
                        Me.tmrRequestTc3HMI.Enabled = False
                    Case TC3HMIFUNC.WAIT_HMIBROWSER_SWITCHON
                        'Browserseite quittierung, dass Seite aus dem Bild gefahren wurde  --- else raising of error

                        Call cancelRequestOnHmi(aktWebSide)
                        ' With a page queued, the timer keeps running and the next tick with bReq
                        ' cleared opens it. cancelRequestOnHmi has just cleared bWithRequest, so
                        ' the queued state carries False and the elapsed time restarts at 0.
                        If Not String.IsNullOrEmpty(nxtWebSide.sWebSideAddress) Then  'next webbrowser wait
                            aktWebSide.SetPlcRequestFunction(TC3HMIFUNC.CALL_NEXTSIDE, aktWebSide.bWithRequest)
                        Else        'no further waiting
                            Me.tmrRequestTc3HMI.Enabled = False
                        End If
                    Case TC3HMIFUNC.CALL_NEXTSIDE
                        'nun die neue Webside aufrufen
                        Me.tmrRequestTc3HMI.Enabled = False
                        ' The queued page becomes current, and a fresh empty instance takes its
                        ' place with the timeout from the settings.
                        aktWebSide = nxtWebSide
                        nxtWebSide = New clsWebSideInfo(GetCheckedSettingParameter(FormSettings.item(FRMRES_PLCREQTIMEOUT, 30), 30, "15#180"))
                        Call callWebSide(aktWebSide)
                End Select
            Else
                ' Adds the timer interval to the elapsed time. With 1000 ms ticks and a 30 s
                ' timeout, it returns True on the 31st tick, at 31000 ms.
                If aktWebSide.CheckPlcRequesttime(Me.tmrRequestTc3HMI.Interval) Then
                    ' On timeout the request is withdrawn on the controller and the timer is
                    ' stopped before any further step.
                    Call cancelRequestOnHmi(aktWebSide)
                    Me.tmrRequestTc3HMI.Enabled = False

                    ' A queued page is still opened after a timeout, without waiting for the
                    ' controller.
                    If aktWebSide.iReqFunction = TC3HMIFUNC.CALL_NEXTSIDE Then
                        'nun die neue Webside aufrufen
                        Me.tmrRequestTc3HMI.Enabled = False
                        aktWebSide = nxtWebSide
                        nxtWebSide = New clsWebSideInfo(GetCheckedSettingParameter(FormSettings.item(FRMRES_PLCREQTIMEOUT, 30), 30, "15#180"))
                        Call callWebSide(aktWebSide)
                    ElseIf aktWebSide.iReqFunction <> TC3HMIFUNC.WAIT_HMIBROWSER_SWITCHON Then
                        'wenn kein automatischers Wiedereinschalten des Browsers, dann hier anzeigen
                        Call ShowHintMsgBox(getResText(LOCAL_TEXTID.HINT_TIMEOUT) + " (HMI-Error:" + CStr(aktWebSide.iReqFunction) + ")", Nothing, getResText(LOCAL_TEXTID.MNU_HEADER), Me, "$1000$", 20)
                    End If
                End If
            End If

        Catch
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Polls every 800 ms and switches the loading display only on a change between busy and idle,
    ''' so the label and bar are not reset on each tick. The blank page never counts as loading.
    ''' </summary>
    Private Sub tmrBrowserCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrBrowserCheck.Tick
        Try
            ' Url can be Nothing before the first navigation has completed; the exception is
            ' caught below.
            If Not Me.WebBrowser.Url.Equals("about:blank") Then
                If Me.WebBrowser.IsBusy AndAlso Not pBarInfo.Visible Then
                    Call setLoadingInfo(True)
                ElseIf Not Me.WebBrowser.IsBusy AndAlso pBarInfo.Visible Then
                    Call setLoadingInfo(False)
                End If
            End If

        Catch ex As Exception
            'unexpected while web-frame is not initializeted
        End Try
    End Sub

    ''' <summary>
    ''' Setting ReturnValue to False suppresses the browser's own context menu for the page
    ''' document.
    ''' </summary>
    Private Sub WebContextMenuShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.HtmlElementEventArgs)
        e.ReturnValue = False
    End Sub

    ''' <summary>
    ''' Attaches the context menu handler to the document of the page that has finished loading.
    ''' </summary>
    Private Sub WebBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser.DocumentCompleted
        Try
            RemoveHandler Me.WebBrowser.Document.ContextMenuShowing, AddressOf WebContextMenuShowing
            AddHandler Me.WebBrowser.Document.ContextMenuShowing, AddressOf WebContextMenuShowing
        Catch
            'not Important
        End Try
    End Sub
#End Region

#Region "Ressourcefunktionen"
    ''' <summary>
    ''' Errorhandling für FAux (aktiviert durch Anzeige am SPS)
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles ResF.errLine
        Try
            ' Error lines are only shown while the form is visible.
            If Me.Visible Then
                Call ShowErrorInLine(e, lblSPS, BackColor)


            End If
        Catch
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Verarbeitung FAux
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles ResF.evUserFkt
        Try
            ' Only the button-up event runs the function, so one press does not open the page
            ' twice.
            If Not e.buttonUp Then
                Exit Sub
            End If
        Catch ex As Exception
            'do not anything
        End Try

        Try
            ' Both names are currently the same string.
            If e.fktName = FRMRES_NAME OrElse e.fktName = FRMRESFKEYS_LOC Then

                Select Case e.subFktName
                    ' Show and ShowWithLicense open the page directly, while ShowWithSingleLicense
                    ' goes through the controller request.
                    Case FRMRESFKEY_SHOW, FRMRESFKEY_SHOWWL
                        Call ShowWebBrowser(aktAppPath, e.parameter)
                        e.handled = True
                    Case FRMRESFKEY_SHOWSL
                        Call ShowWebBrowser(aktAppPath, e.parameter, True)
                        e.handled = True
                    ' Unknown subfunctions of this form are marked handled in any state, so they
                    ' are not reported as errors.
                    Case Else
                        If Me.Visible Then
                            '-- nothing supported for this function --> not as an Error to handle
                            e.handled = True
                        Else
                            e.handled = True
                        End If
                End Select
            End If
        Catch
            'do nothing 
        End Try

    End Sub

    ''' <summary>
    ''' SubRoutine für Main-FormRes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub resF_refreshForm() Handles ResF.refreshForm
        Call setLanguage()
    End Sub

    ''' <summary>
    ''' Events werden nach Click des OK_Buttons in OptionForm getriggert
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub projSettings_SettingsSaved() Handles ProjSettings.SettingsSaved
        Try

            ' Refresh only when the grid display format for this form has changed.
            If BaseGridDisplFormat.HasChanged(FRMRES_NAME) Then
                Call refreshForm()
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Verarbeitung eigene Formulareinstellungen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub formSettings_SettingsSaved() Handles FormSettings.SettingsSaved
        'Refresh form data

        Try
            If Not cBrowserReq Is Nothing Then
                ' Only an existing request object gets the new controller variable name.
                Call GetChangedSettingParameter(FormSettings.item(FRMRES_PLCREQVAR), DEF_PLCVARNAME, cBrowserReq.plcVarName)
            End If
            ' The setting is in seconds, default 30, checked against "15#180", and stored in
            ' milliseconds, e.g. 30 -> 30000. Both pages keep the same timeout.
            aktWebSide.iRequestTimeout = GetCheckedSettingParameter(FormSettings.item(FRMRES_PLCREQTIMEOUT, 30), 30, "15#180") * 1000
            nxtWebSide.iRequestTimeout = aktWebSide.iRequestTimeout

            '-- Farbschema aktualisieren
            Call setFrmColorSchema()

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <IWEBB: 90>")
        End Try

    End Sub

#End Region

#Region "Init / Load / Refresh Form"
    ''' <summary>
    ''' Allgemeine Initialisierungen des Formulars als Konstruktor
    ''' </summary>
    ''' <remarks>IMPORTANT: Muss aus jedem Konstruktor heraus (falls mehrere) aufgerufen werden</remarks>
    Private Sub initForm(ByVal applPath As String)
        ' The add calls register each setting with its default, and later code reads them with
        ' item. One exception skips all remaining steps, including setting aktAppPath.
        Try

            'Lokale Methode zur Definition der Applikationspezifischer Userfunktionen in Umgebung
            Call setFixProperties()

            '-- Textmapping initialisiert für Mehrsprachigkeit

            Call MyResource_SetText(cBase, Local_Text)

            '-- ResourceForm 
            ResF = New clsFormRes(Me, FRMRES_NAME, FRMRESFKEYS_LOC, Nothing, Nothing, False, Nothing, "", True, 0)

            '-----------------------------------------------------------------
            '-- Basissettings und Sonderfälle
            FormSettings = New clsMySettings(FRMRES_NAME)

            '-1- Farbschema
            frmSchemaName = GetCheckedSettingParameter(FormSettings.add(FRMRES_DISPLSCHEMA, "Base"), "Base")

            '-2- default Seite anzeigen
            Call GetCheckedSettingParameter(FormSettings.add(FRMRES_STARTSIDEADDRESS, "about:blank"), "about:blank")

            '-3- Größenverhalten des Formulars: Main=volle Größe, size:xxxx#yyyyy Absolutgröße, sonst volle Größe abz. Status-Line
            Call GetCheckedSettingParameter(FormSettings.add(FRMRES_STARTSIZE, "Default"), "Default")

            '--- für Screenflow
            '-4- Timeout für Anforderung Webbrowser
            aktWebSide = New clsWebSideInfo(GetCheckedSettingParameter(FormSettings.add(FRMRES_PLCREQTIMEOUT, 30), 30, "15#180"))
            ' The constructor multiplies by 1000, so the milliseconds of aktWebSide are turned
            ' back into seconds first: 30000 \ 1000 = 30.
            nxtWebSide = New clsWebSideInfo(aktWebSide.iRequestTimeout \ 1000)

            '-5- Varname für dataentry der PLC
            cBrowserReq = New clsBrowserReq(GetCheckedSettingParameter(FormSettings.add(FRMRES_PLCREQVAR, DEF_PLCVARNAME), DEF_PLCVARNAME))

            '--- colorschema laden (nur beim ersten Laden (required -> forcedLoad:=True)
            Call setFrmColorSchema(1)

            ' Starts on the blank page, which the loading check ignores.
            Call Me.WebBrowser.Navigate("about:blank")

            ' Stays hidden until setMnuVisible shows a page.
            Me.Visible = False

            aktAppPath = applPath

        Catch ex As Exception
            'do not anything
        End Try
    End Sub

    ''' <summary>
    ''' Aktualisierungsroutine des Formulars
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub refreshForm()
        'Änderung von den Einstellungen, die nicht in der Form-Settings liegen

        Call Me.WebBrowser.Refresh()

        Call ResF.refresh()
    End Sub

#End Region

#Region "Allgemeine private Funktionen"
    ''' <summary>
    ''' Sprachinformationen für Form besorgen
    ''' </summary>
    ''' <param name="resTextID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getResText(ByVal resTextID As Integer, Optional ByVal killPlural As String = Nothing) As String
        Try
            Return MyResource_GetText(cBase, Local_Text, resTextID, killPlural, Me.Text)

        Catch
            ' Fallback when the text lookup fails, e.g. "WebBrowserMsgID: 2 " for HINT_TIMEOUT.
            Return "WebBrowserMsgID: " + CStr(resTextID) + " "

        End Try
    End Function

    ''' <summary>
    ''' colorSchema einstellen für grundsätzliche Initialisierung als auch bei Veränderung der Einstellungen
    ''' </summary>
    ''' <param name="funcCall">forceLoading = (parameter And 1) = 1  oder  forceLoading = (parameter And 2) = 2</param>
    ''' <remarks></remarks>
    Private Overloads Sub setFrmColorSchema(Optional ByVal funcCall As Integer = 0)
        'Farbschema selbst laden
        'aufgrund Auswertung von funcCall 
        '     forceLoading = (parameter And 1) = 1  oder  forceLoading = (parameter And 2) = 2

        Try
            ' Bit 1 or bit 2 reloads unconditionally. With 0, the schema is reloaded only when the
            ' schema setting has changed.
            If (funcCall And 1) <> 0 Then
                colorSchemaData = New clsColorSchema(cBase.appPath(), FRMRES_NAME, frmSchemaName)
            Else
                If (funcCall And 2) <> 0 OrElse _
                    GetChangedSettingParameter(FormSettings.item(FRMRES_DISPLSCHEMA), "Base", frmSchemaName) Then

                    colorSchemaData = New clsColorSchema(cBase.appPath(), FRMRES_NAME, frmSchemaName)
                End If
            End If
        Catch
            '--- not important
        End Try
    End Sub

    ''' <summary>
    ''' Labeltexte setzen, die nicht über Sprachkonfiguration zur Verfügung stehen und nicht durch External verworfen werden sollen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setFixFieldText()
        Try
            'hier sind nur Textinitialisierungen, die unabhängig von Ressource sind
            Call setBeckhoffStyle()

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Feste Eigenschaften für Ressource-Creation und in Resource eintragen für Langzeitdefinition
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setFixProperties()
        Try
            Call cBase.resAddUserFkt(FRMRES_NAME, FRMRESFKEY_SHOW,
                                                StyleIcons.DefIconNames.DONAU)

            Call cBase.resAddUserFkt(FRMRES_NAME, FRMRESFKEY_SHOWSL,
                                                StyleIcons.DefIconNames.LICENSE)

            Call cBase.resAddUserFkt(FRMRES_NAME, FRMRESFKEY_SHOWWL,
                                                StyleIcons.DefIconNames.LICENSE)


        Catch
            '--- not important
        End Try
    End Sub

    Private Sub setBeckhoffStyle()
        Try
            ' The icon is set again only when the style flag changed or before the first display.
            If flag_BeckhoffStyle <> VisuInBeckhoffstyle(cBase, -1) OrElse Not bFirstDisplayDone Then

                flag_BeckhoffStyle = VisuInBeckhoffstyle(cBase, -1)

                '-- special set items
                Me.lblInfo.Image = cBase.GetImageFromStyleImageList(StyleIcons.DefIconNames.BROWSER, 16)

            End If
        Catch
            '--- not important
        End Try
    End Sub

    ''' <summary>
    ''' Labeltexte setzen, die nicht über Sprachkonfiguration zur Verfügung stehen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setLanguage()

        Try
            Me.Text = getResText(LOCAL_TEXTID.MNU_HEADER) + ": " + aktWebSide.sWebSideAddress

            Call setFixFieldText()

        Catch

        End Try
    End Sub

    Private Sub setMnuVisible()
        Call setLanguage()

        ' WindowState is reset only once, on the first display.
        If Not bFirstDisplayDone Then
            bFirstDisplayDone = True
            Me.WindowState = FormWindowState.Normal
        End If

        'wird hier gemacht, weil es bei Öffnen eine Größenänderung gibt
        Select Case iMode_DisplaySize
            ' iMode_DisplaySize is set by setWebBrowserConfiguration, which must run before this.
            Case 1 'iMode_DisplaySize = ""Main"
                Call cBase.showFrm(Me, "")
            Case 0, 2  'iMode_DisplaySize = "Default" oder "SIZE:....."
                Me.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Information aktualisieren, die die Browserinformation zeigt
    ''' </summary>
    ''' <param name="switchOn">Information ON/OFF</param>
    ''' <remarks></remarks>
    Private Sub setLoadingInfo(ByVal switchOn As Boolean)
        Try
            If switchOn Then
                Call ShowProgressBar(pBarInfo.ProgressBar, True, True, 100, 50, True)
                pBarInfo.Visible = True
                lblInfo.Text = getResText(LOCAL_TEXTID.TXT_SIDELOADING)
            Else
                Call ShowProgressBar(pBarInfo.ProgressBar, False, False, 100, 1, False)
                pBarInfo.Visible = False
                lblInfo.Text = getResText(LOCAL_TEXTID.TXT_SIDELOADED)
            End If


        Catch
            'nicht so kritisch
        End Try
    End Sub

    ''' <summary>
    ''' Aufruf des CallFunc im Tc3-HMI  incl. der Abwicklung über Timer bei
    '''   wenn über Tc3-HMI (callTc3Hmi) die Berechtigungen mitsteuert werden
    '''   Dabei wird beim Callaufnicht auf WebSide gesprungen, sondern auf die application-seite zurückgesprungen und bei der nächsten Callfunc (Maschine usw.) vom Tc3Hmi zurückeschaltet
    '''   und dann bei der ersten Rückgabe des Tc3Hmi der WebBrowser (also Applikation) angezeigt
    '''   Es kann auch Reihenfolge umgekehrt sein oder auch bei nur einer Seite
    ''' </summary>
    ''' <param name="webSide">Paramter Callfunc</param>
    ''' <remarks></remarks>
    Private Sub selectWebSideCall(ByVal webSide As String, ByVal withPlcReq As Boolean)

        Try
            ' While a request function is active on the current page, the new page is queued in
            ' nxtWebSide and the controller is first asked to switch back. The timer then opens
            ' the queued page.
            If aktWebSide.iReqFunction <> TC3HMIFUNC.NO_FUNCTION Then
                'Tc3Hmi ist hochgefahren und auf WebSide, also noch keine Anforderung möglich
                'Da keine Tc3Hmi-Aktivitäten, dann setzen der Dialogbrowserseite auf HMI
                'setzen der Seite, die gezeigt werden soll
                Call setWebInfoToCalled(webSide, nxtWebSide, withPlcReq)
                'und die anderen warten mit der aktuellen Anforderung (Screenseitenumschaltung)
                aktWebSide.iReqFunction = TC3HMIFUNC.WAIT_HMIBROWSER_SWITCHON
                Call callWebSide(aktWebSide)
            Else
                ' Otherwise the new page replaces the current one directly.
                Call setWebInfoToCalled(webSide, aktWebSide, withPlcReq)
                Call callWebSide(aktWebSide)
            End If
        Catch
            ' Rethrown so ShowWebBrowser reports it as an internal error.
            Throw
        End Try
    End Sub

    Private Sub callWebSide(ByVal webSide As clsWebSideInfo)
        Try
            ' 0 means a request was written and the timer waits for the controller. 1 means no
            ' request, so the page is shown at once. A failed write also returns 0 and ends in the
            ' timer timeout.
            Select Case sendRequestToHmi(webSide)
                Case 0
                    Me.tmrRequestTc3HMI.Enabled = True
                Case 1
                    Call setWebBrowserConfiguration(webSide)
                    Call setMnuVisible()
                    Call Me.BringToFront()
            End Select
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Setzen der 
    ''' </summary>
    ''' <param name="webSide">WebBrowser-URL</param>
    ''' <param name="trgWebSide">clsWebSideInfo des Zielbrowsers</param>
    ''' <param name="bWithRequest">Ausnutzung der Call-HMI-Anforderung</param>
    ''' <remarks></remarks>
    Private Sub setWebInfoToCalled(ByVal webSide As String, ByRef trgWebSide As clsWebSideInfo, ByVal bWithRequest As Boolean)
        Dim trgInfo As clsWebSideInfo
        Dim ipStartAddrPos As Integer

        ' The caller's instance is changed in place; trgInfo is only a local alias.
        Try
            trgInfo = trgWebSide

            trgInfo.ClearWebSideData()

            'Settings der nächsten Formulare zuweisen
            trgInfo.sWebSideInput = webSide

            '--- Adresse ermitteln
            If Not webSide Is Nothing AndAlso webSide.Length > 0 Then
                trgInfo.sWebSideAddress = webSide
            Else
                ' An empty or missing input falls back to the start address setting, default
                ' "about:blank".
                trgInfo.sWebSideAddress = GetCheckedSettingParameter(FormSettings.item(FRMRES_STARTSIDEADDRESS), "about:blank")
            End If

            ' The blank page gets no host and no request function, so it is never coordinated with
            ' the controller.
            If Not trgInfo.sWebSideAddress.Equals("about:blank") Then
                'wenn nicht "about:blank" als Seite angefordert
                If Not trgInfo.sWebSideAddress.StartsWith("http://") AndAlso
                    Not trgInfo.sWebSideAddress.StartsWith("https://") AndAlso
                    Not trgInfo.sWebSideAddress.StartsWith("//") Then

                    trgInfo.sWebSideAddress = "http://" + trgInfo.sWebSideAddress
                    ipStartAddrPos = 7
                Else
                    If trgInfo.sWebSideAddress.StartsWith("http://") Then
                        ipStartAddrPos = 7
                    ElseIf trgInfo.sWebSideAddress.StartsWith("https://") Then
                        ipStartAddrPos = 8
                    ElseIf trgInfo.sWebSideAddress.StartsWith("//") Then
                        ipStartAddrPos = 2

                    End If
                End If

                'IP aus Adresse extrahieren
                If trgInfo.sWebSideAddress.Substring(ipStartAddrPos).Contains(":") Then
                    trgInfo.sWebSideIPAddress = trgInfo.sWebSideAddress.Substring(ipStartAddrPos, trgInfo.sWebSideAddress.Substring(ipStartAddrPos).IndexOf(":"))
                Else
                    trgInfo.sWebSideIPAddress = trgInfo.sWebSideAddress.Substring(ipStartAddrPos)
                End If
                If trgInfo.sWebSideIPAddress.Contains("/") Then
                    trgInfo.sWebSideIPAddress = trgInfo.sWebSideIPAddress.Substring(0, trgInfo.sWebSideIPAddress.IndexOf("/"))
                End If

                ' With a request, the controller must first switch its display off before this
                ' page is shown.
                If bWithRequest Then
                    trgInfo.SetPlcRequestFunction(TC3HMIFUNC.WAIT_HMIBROWSER_SWITCHOFF, bWithRequest)
                End If
            End If

            trgInfo = Nothing

        Catch
            'do nothing
        End Try

    End Sub

    Private Sub setWebBrowserConfiguration(ByVal webSide As clsWebSideInfo)
        Try
            'Content festlegen
            Dim sizeArray() As String
            Dim sizeSet As String

            ' "MAIN..." keeps the size set by the main frame, and "SIZE:" takes a width and a
            ' height. Anything else, and any unparsable or incomplete size, uses 1024 x 768.
            sizeSet = GetCheckedSettingParameter(FormSettings.item(FRMRES_STARTSIZE), "Default").Trim.ToUpper

            If sizeSet.StartsWith("MAIN") Then
                'Hauptanzeige, dann bereits fest vergebene Größe nutzen
                iMode_DisplaySize = 1
            ElseIf sizeSet.StartsWith("SIZE:") Then
                'absolute Angabe der Größe
                sizeArray = sizeSet.Substring(5).Split(SPLIT_CHARS)
                If sizeArray.Length >= 2 Then
                    Try
                        Me.Size = New Size(CInt(sizeArray(0)), CInt(sizeArray(1)))
                    Catch ex As Exception
                        Me.Size = New Size(DEFVIEWWIDTH, DEFVIEWHEIGHT)
                    End Try
                Else
                    Me.Size = New Size(DEFVIEWWIDTH, DEFVIEWHEIGHT)
                End If
                iMode_DisplaySize = 2
            Else
                Me.Size = New Size(DEFVIEWWIDTH, DEFVIEWHEIGHT)
                iMode_DisplaySize = 0
            End If
            Try
                ' Navigation errors are ignored so the loading display and the context menu
                ' handler are still set up.
                Call Me.WebBrowser.Navigate(webSide.sWebSideAddress)
            Catch
                'not Important
            End Try

            Call setLoadingInfo(True)

            'deaktivieren Kontextmenus
            AddHandler Me.WebBrowser.Document.ContextMenuShowing, AddressOf WebContextMenuShowing

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <IWEBB: 20>")
        End Try
    End Sub

    Private Function sendRequestToHmi(ByVal webSide As clsWebSideInfo) As Integer
        '-- sendRequestToHmi= 0 ..Anforderung gesetzt
        Dim result As Integer = 0

        Try
            ' The address is always taken from aktWebSide, whichever page is passed in.
            If webSide.bWithRequest Then
                cBrowserReq.FunktionsNr = webSide.iReqFunction
                cBrowserReq.IPAdresse = aktWebSide.sWebSideIPAddress

                Call cPLCCom.WriteStructDataToPLC(cBrowserReq.plcVarName,
                                                  cBrowserReq.GetXMLDataSrvString,
                                                  "/dataentry", True)
            Else
                ' 1 tells callWebSide to show the page without waiting.
                result = 1
            End If

        Catch

        End Try

        Return result
    End Function

    Private Sub cancelRequestOnHmi(ByVal webSide As clsWebSideInfo)

        Try
            ' The cancel record is only written for pages with a request, but the request state is
            ' cleared in every case.
            If webSide.bWithRequest Then
                Call cPLCCom.WriteStructDataToPLC(cBrowserReq.plcVarName,
                                                  cBrowserReq.GetXMLDataSrvCancelString,
                                                  "/dataentry", False)
            End If
            webSide.ClearPlcRequest()

        Catch

        End Try
    End Sub

    Private Sub closeWebBrowser()
        Dim sendRetValue As Integer

        Try
            ' The page is blanked before the controller is asked to switch back.
            Call Me.WebBrowser.Navigate("about:blank")

            If Not aktWebSide Is Nothing Then
                If aktWebSide.bWithRequest Then
                    ' The controller gets a switch-on request, and the timer then finishes the
                    ' hand-back and clears it.
                    aktWebSide.iReqFunction = TC3HMIFUNC.WAIT_HMIBROWSER_SWITCHON
                    sendRetValue = sendRequestToHmi(aktWebSide)

                    If sendRetValue <> 0 Then
                    Else
                        Me.tmrRequestTc3HMI.Enabled = True
                    End If
                Else
                    'Reset des aktuellen Browsers
                    aktWebSide = New clsWebSideInfo(GetCheckedSettingParameter(FormSettings.item(FRMRES_PLCREQTIMEOUT, 30), 30, "15#180"))
                End If

                'zurückstellen des nächsten Browsers
                nxtWebSide = New clsWebSideInfo(GetCheckedSettingParameter(FormSettings.item(FRMRES_PLCREQTIMEOUT, 30), 30, "15#180"))
            End If
        Catch
            'not important

        End Try
    End Sub
#End Region

End Class

#Region "Sub-Classes, -Enums"
Partial Class frmWebbrowser
    ''' <summary>
    ''' Class für Datenaustausch mit Tc3Hmi beim Browseraufruf
    ''' </summary>
    ''' <remarks></remarks>
    Public Class clsBrowserReq
        ''' <summary>
        ''' Element names of the controller data entry; they must match the member names there.
        ''' </summary>
        Private Const SE_BREQ As String = "bReq"
        Private Const SE_FUNCTION As String = "FuncNumber"
        Private Const SE_IPADDRESS As String = "IPAddress"
        Private Const SE_ERRNO As String = "ErrNumber"
        Private Const SE_ERRTEXT As String = "ErrText"

        '-- globale Struktur
        Public FunktionsNr As Integer
        Public IPAdresse As String

        '-- locale Struktur
        Public bWithVB6Format As Boolean

        '-- Name der globalen Struktur
        Public plcVarName As String


        Public Sub New(ByVal plc_VarName As String, Optional ByVal bSetWithVB6Fmt As Boolean = False)
            FunktionsNr = TC3HMIFUNC.NO_FUNCTION
            IPAdresse = ""
            plcVarName = plc_VarName
            bWithVB6Format = bSetWithVB6Fmt
        End Sub

        ''' <summary>
        ''' Erzeugen des Strings für XMl-Writing files für simulation und "/dataentry" für Read bei realem XML-Client zu Write/datentry von Tc3-Client (
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetXMLDataSrvString() As String
            Try
                GetXMLDataSrvString = ""
                GetXMLDataSrvString += "<dataentry>" + vbCrLf
                GetXMLDataSrvString += "<" + SE_FUNCTION + ">" + CStr(FunktionsNr) + "</" + SE_FUNCTION + ">" + vbCrLf
                ' The address is wrapped in CDATA, so characters like & or < need no escaping.
                GetXMLDataSrvString += "<" + SE_IPADDRESS + "><![CDATA[" + IPAdresse + "]]></" + SE_IPADDRESS + ">" + vbCrLf
                GetXMLDataSrvString += "<" + SE_ERRNO + ">0</" + SE_ERRNO + ">" + vbCrLf
                GetXMLDataSrvString += "<" + SE_ERRTEXT + "></" + SE_ERRTEXT + ">" + vbCrLf
                GetXMLDataSrvString += "</dataentry>" + vbCrLf

            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Erzeugen des Strings für XMl-Writing files für simulation und "/dataentry" für Read bei realem XML-Client zu Write/datentry von Tc3-Client (
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetXMLDataSrvString(ByVal funcNo As Integer, ByVal ipAddress As String) As String
            ' Same record as above, with the function and address passed in instead of taken from
            ' the fields.
            Try
                GetXMLDataSrvString = ""
                GetXMLDataSrvString += "<dataentry>" + vbCrLf
                GetXMLDataSrvString += "<" + SE_FUNCTION + ">" + CStr(funcNo) + "</" + SE_FUNCTION + ">" + vbCrLf
                GetXMLDataSrvString += "<" + SE_IPADDRESS + "><![CDATA[" + ipAddress + "]]></" + SE_IPADDRESS + ">" + vbCrLf
                GetXMLDataSrvString += "<" + SE_ERRNO + ">0</" + SE_ERRNO + ">" + vbCrLf
                GetXMLDataSrvString += "<" + SE_ERRTEXT + "></" + SE_ERRTEXT + ">" + vbCrLf
                GetXMLDataSrvString += "</dataentry>" + vbCrLf

            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Erzeugen des Strings für XMl-Writing files für simulation und "/dataentry" für Read bei realem XML-Client zu Write/datentry von Tc3-Client (
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetXMLDataSrvCancelString() As String
            Try
                GetXMLDataSrvCancelString = ""
                GetXMLDataSrvCancelString += "<dataentry>" + vbCrLf

                ' bReq is written only by the cancel record, as 0; the request records leave it
                ' out.
                GetXMLDataSrvCancelString += "<" + SE_BREQ + ">0</" + SE_BREQ + ">" + vbCrLf
                GetXMLDataSrvCancelString += "<" + SE_FUNCTION + ">0</" + SE_FUNCTION + ">" + vbCrLf
                GetXMLDataSrvCancelString += "<" + SE_IPADDRESS + "></" + SE_IPADDRESS + ">" + vbCrLf
                GetXMLDataSrvCancelString += "<" + SE_ERRNO + ">0</" + SE_ERRNO + ">" + vbCrLf
                GetXMLDataSrvCancelString += "<" + SE_ERRTEXT + "></" + SE_ERRTEXT + ">" + vbCrLf

                GetXMLDataSrvCancelString += "</dataentry>" + vbCrLf

            Catch ex As Exception
                Return ""
            End Try
        End Function
    End Class
    ''' <summary>
    ''' Webside Properties
    ''' </summary>
    ''' <remarks></remarks>
    Public Class clsWebSideInfo
        Public sWebSideInput As String
        Public sWebSideAddress As String
        Public sWebSideIPAddress As String
        Public iRequestTime As Integer
        Public iRequestTimeout As Integer
        Public bWithRequest As Boolean
        Public iReqFunction As Integer

        ''' <summary>
        ''' The timeout is given in seconds and kept in milliseconds: 30 -&gt; 30000.
        ''' </summary>
        Public Sub New(ByVal reqTimeout As Integer)
            Try
                iRequestTimeout = reqTimeout * 1000

            Catch

            End Try
        End Sub

        Public Sub ClearWebSideData()
            sWebSideInput = ""
            sWebSideAddress = ""
            sWebSideIPAddress = ""
            iReqFunction = 0
            iRequestTime = 0
            bWithRequest = False
        End Sub

        Public Sub ClearPlcRequest()
            bWithRequest = False
            iRequestTime = 0
        End Sub

        ''' <summary>
        ''' Resets the elapsed time, so each step of the state machine gets the full timeout.
        ''' </summary>
        Public Sub SetPlcRequestFunction(ByVal funcNo As Integer, ByVal withRequest As Boolean)
            iRequestTime = 0
            iReqFunction = funcNo
            bWithRequest = withRequest
        End Sub

        ''' <summary>
        ''' True, wenn Intervall zu groß, dann Fehlerausstieg
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckPlcRequesttime(ByVal intervall As Integer) As Boolean
            Try
                iRequestTime += intervall
                ' Strictly greater, so a 30000 ms timeout is passed at 31000 with 1000 ms steps.
                If iRequestTime > iRequestTimeout Then
                    Return True
                Else
                    Return False
                End If
            Catch
                ' An overflow of the elapsed time counts as a timeout.
                Return True
            End Try
        End Function

    End Class

End Class
#End Region
