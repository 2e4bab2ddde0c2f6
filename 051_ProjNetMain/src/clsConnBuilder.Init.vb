' Sets up the application's shared runtime state when the main object is built, and provides
' helpers that place forms on the right monitor. The constructor stores itself in the global
' cBuild and resolves the Windows folders and the application path. It then creates the logger,
' resources, ADS connections, user list, forms and data collections in a fixed order, with most
' steps in their own Try so one failure does not stop the rest. Next it waits for login unless
' auto-login is set, registers a live-variable request with an update callback, and loads dynamic
' forms. The window helpers share getRefForm and InBetween: a form is placed relative to a
' reference form, on the screen whose working area holds that form's horizontal centre.
Imports System
Imports System.IO

Imports projStyleIcons.StyleIcons.DefIconNames

Imports ADODB

Partial Public Class clsConnBuilder

    Dim isClosing As Boolean = False
    Dim resName As String = "ConnBuilder"

    Public StyleIcons As New projStyleIcons.StyleIcons

    Dim colInstRegion As New Collection
    Dim WithEvents cev As New clsRegistryWatcher

    ''' <summary>
    ''' Both names are built in the constructor from a prefix plus Application.ProductName, so each
    ''' product gets its own variable names; only the request name is registered as an ADS
    ''' connection here.
    ''' </summary>
    Private plcLiveVarReq As String = ""
    Private plcLiveVarResp As String = ""

    Dim doEarlyInit As Boolean = False

    ''' <summary>
    ''' Runs the whole start-up sequence. Later steps read globals set by earlier ones (appPath
    ''' before createDirs and clsStartup, cLog before the registration message, res before cAds and
    ''' the forms), so reordering steps can leave a global unset when it is first used.
    ''' </summary>
    Public Sub New(applicationPath As String, ResourceName As String)
        Dim curDomain As AppDomain = AppDomain.CurrentDomain
        Try
            ' A second instance is refused while cBuild is already set; the constructor then
            ' returns before touching any global, leaving the first instance in charge.
            If cBuild IsNot Nothing Then
                cLog.msgBoxComm("Double Initialising not allowed!")
                Exit Sub
            End If
        Catch ex As Exception
            Try
                msgboxEx("Error init connBuilder:" + ex.ToString)
            Catch ex2 As Exception

            End Try
            Exit Sub
        End Try

        Try
            systemPath = Environment.GetFolderPath(Environment.SpecialFolder.System)
            winPath = "C:\WINDOWS"

            ' For a system folder such as C:\Windows\System32, cutting the last 9 characters gives
            ' winPath C:\Windows; systemPath then becomes C:\Windows\SysWOW64 if that folder
            ' exists, otherwise it falls back to the System folder.
            If systemPath.ToUpper.EndsWith("\SYSTEM32") Then
                systemPath = systemPath.Substring(0, systemPath.Length - 9)
                winPath = systemPath

                systemPath = systemPath & "\SysWOW64"
                If Not Directory.Exists(systemPath) Then
                    systemPath = Environment.GetFolderPath(Environment.SpecialFolder.System)
                End If

            End If

        Catch ex As Exception

        End Try

        Try
            ' Set early so that later steps reaching the instance through ProjNetMain.cBuild, such
            ' as the enum overload of getImageDef, find this object during construction.
            cBuild = Me
        Catch ex As Exception

        End Try

        Try
            ' Demo mode is chosen only by an exact, case-sensitive match of the resource name.
            If ResourceName = ".NetAppDemo" Then
                cReg.demo = True
            Else
                cReg.demo = False
            End If
        Catch ex As Exception

        End Try

        Try
            Try
                initException()
            Catch ex As Exception

            End Try
            Try
                regDsoFile()
            Catch ex As Exception

            End Try

            ' A passed path wins; with an empty argument, StartupPath is used only when no
            ' application path was set before.
            If applicationPath = "" Then
                If appPath() = "" Then
                    ProjNetMain.appPath = Application.StartupPath
                End If
            Else
                ProjNetMain.appPath = applicationPath
            End If

            Try
                ' A non-empty StartupPath overrides the path chosen above, including one
                ' passed in; a relative one (".") names a folder from the working folder.
                Dim sp As String = StartupPath
                If sp <> "" Then ProjNetMain.appPath = IO.Path.GetFullPath(sp)
            Catch ex As Exception

            End Try

            Try
                cDefPicture = New clsDefPicture("DefPicture")
            Catch ex As Exception

            End Try

            Try
                createDirs(appPath(), enumRegion.None)
            Catch ex As Exception

            End Try


            ' Clears the message-related globals so messages from this run start with empty state.
            preRes = ""
            flagAddMsgTask = False
            flagInsMsgIdWrite = False
            msgRows = Nothing

            '-------------------------------------
            ' Logger
            '-------------------------------------

            If cLog Is Nothing Then
                cLog = New clsLogdatei
                cLog.msgBoxComm("Application ConBuilder startet!", enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, False, True)
            End If

            Try
                If Not cReg.isRegistrated Then
                    cLog.msgBoxComm("Registration for .Net Application Not found!", enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, False, True)
                End If
            Catch ex As Exception

            End Try

            '-------------------------------------
            ' ConnBuilder-Resume
            '-------------------------------------
            Try
                initProjectSettings()
            Catch ex As Exception

            End Try

            ' The start-up list (System\Startup.xml) starts its programs when it is switched on.
            Try
                If cStartUp Is Nothing Then cStartUp = New clsStartup(appPath)
            Catch ex As Exception

            End Try

            ' The resource object must exist before loadResourceDB and before doCreateFormConstr
            ' adds user functions to it.
            If res Is Nothing Then
                res = New clsResource("")
            End If

            Try
                res.loadResourceDB()
            Catch ex As Exception

            End Try

            ' Three separate ADS objects are kept under the names ConnBuilder, ErrList and
            ' FormRes; each is created only when its global is still Nothing.
            If cAds Is Nothing Then cAds = New clsADS("", 0, "ConnBuilder", False)
            If cXMLDataSvr Is Nothing Then cXMLDataSvr = New clsXMLDataSvr

            If cAdsError Is Nothing Then cAdsError = New clsADS("", 0, "ErrList", False)
            If cAdsForm Is Nothing Then cAdsForm = New clsADS("", 0, "FormRes", False)

            ' The notify window and the culture check are skipped when running under office.
            If Not office Then

                If flagSystemNotifyMsgbox <> enumSysNotifyShow.never Then
                    Try
                        If fNotify Is Nothing Then
                            fNotify = New frmNotify
                            fNotify.Show()
                        End If
                    Catch ex As Exception

                    End Try
                End If


                Try
                    ' If the group separator is not a space, the user is warned and the current
                    ' thread gets a cloned culture whose separator is a space, so number
                    ' formatting on this thread uses spaces afterwards; other threads keep their
                    ' culture.
                    If Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator <> " " Then
                        msgboxEx("Error: Please change your CurrentCulture.NumberFormat.NumberGroupSeparator to Space")
                        Dim cl2 = CType(Threading.Thread.CurrentThread.CurrentCulture.Clone, Globalization.CultureInfo)
                        cl2.NumberFormat.NumberGroupSeparator = " "
                        Threading.Thread.CurrentThread.CurrentCulture = cl2
                    End If

                Catch ex As Exception

                End Try

            End If

            Try

                ' Every form and collection is created only when its global is Nothing. frmMain
                ' receives fRefresh, so fRefresh must be built first.
                If cUser Is Nothing Then cUser = New clsUserList

                If fRefresh Is Nothing Then fRefresh = New frmRefresh(Me)
                If fNumInput Is Nothing Then fNumInput = New frmNumInput

                If fMain Is Nothing Then
                    fMain = New frmMain(fRefresh)
                End If

                If fEditFrmRes Is Nothing Then fEditFrmRes = New frmEditFrmRes
                If fEditGridRes Is Nothing Then fEditGridRes = New frmEditGridRes
                If fEditGridDropDownRes Is Nothing Then fEditGridDropDownRes = New frmEditGridDropDownRes
                If fEditMySettings Is Nothing Then fEditMySettings = New frmEditSettings
                If fPlcMan Is Nothing Then fPlcMan = New frmPlcMan
                If colData Is Nothing Then colData = New Collection
                If colHand Is Nothing Then colHand = New Collection
                If colWatch Is Nothing Then colWatch = New Collection
                If colWindowID Is Nothing Then colWindowID = New Collection

                ' addConnTable runs only when the connection data object is newly created, so an
                ' existing table is not added twice.
                If cConnData Is Nothing Then
                    cConnData = New clsConnData(Me)
                    cConnData.addConnTable()
                End If
            Catch ex As Exception
                msgboxEx(ex)
            End Try
        Catch ex As Exception
            msgboxEx(ex)
        End Try

        Try
            ' Without auto-login this loop blocks the constructor until cUser.login returns True;
            ' it has no exit for repeated failures.
            If Not cUser.autoLogin Then
                Do Until cUser.login
                Loop
            End If
        Catch ex As Exception

        End Try

        Try
            plcLiveVarReq = lifeVarReq + Application.ProductName
            plcLiveVarResp = lifeVarResp + Application.ProductName

            ' The request variable is registered under its own name as key and variable, with
            ' updateCallback receiving its updates.
            cAds.addConnect(plcLiveVarReq, plcLiveVarReq, 1, plcLiveVarReq, AddressOf updateCallback)


        Catch ex As Exception

        End Try


        Try
            doCreateFormConstr()
        Catch ex As Exception

        End Try

        ' The external display (projNetAnzeige) opens when the project setting ExtAnzeigeOnOff is 1.
        Try
            If projSettings.Item("ExtAnzeigeOnOff") = "1" Then CreateObject("projNetAnzeige.frmExtAnzeige").Show()
        Catch ex As Exception

        End Try

        Try
            ' Although named for early settings, it runs after the forms, login and ADS
            ' registration.
            initProjectSettingsEarlys()
        Catch ex As Exception

        End Try


        Try
            ' Access is set first, then tested; the warning appears only when the test fails and
            ' TwinCATVersion is non-zero.
            setRegistryAccess()
            If Not testRegistryAccess() Then
                If TwinCATVersion Then
                    cLog.msgBoxComm("Application must have Registry Access!" & vbCrLf _
                                    & "Please set Access or start as Admin!")
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds dynamic forms only when LangRes\Form\FormConstruction under appPath holds at least
    ''' one .xcon file. Each resulting form name is then registered as a ShowDynForm user function
    ''' with icon value 0. A failure inside the build is swallowed, while one in the folder checks
    ''' is shown by msgboxEx.
    ''' </summary>
    Friend Sub doCreateFormConstr()
        Try
            If Directory.Exists(appPath & "\LangRes\Form\FormConstruction") Then
                If Directory.GetFiles(appPath & "\LangRes\Form\FormConstruction", "*.xcon").Count > 0 Then
                    Try
                        createFormConstr()
                        For Each fName In cConstr.formsCollection
                            res.addUserFkt("ShowDynForm", fName, CType(0, projStyleIcons.StyleIcons.DefIconNames))
                        Next
                    Catch ex As Exception

                    End Try

                End If
            End If
        Catch ex As Exception
            msgboxEx(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the module-level path chosen in the constructor.
    ''' </summary>
    Public Function appPath() As String
        Return ProjNetMain.appPath
    End Function

    ''' <summary>
    ''' Passes through to the logger. Reading returns True when cLog cannot be reached, and writing
    ''' is silently dropped in that case.
    ''' </summary>
    Public Property firstChangeLogOnOff() As Boolean
        Get
            Dim b As Boolean = True
            Try
                b = cLog.firstChangeLogOnOff
            Catch ex As Exception

            End Try
            Return b
        End Get
        Set(value As Boolean)
            Try
                cLog.firstChangeLogOnOff = value
            Catch ex As Exception

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Looks up by string key through the module-level function and returns Nothing if it throws.
    ''' </summary>
    Public Function getImageDef(key As String, Optional reference As String = "") As Image
        Try
            Return ProjNetMain.getImageDef(key, reference)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Takes the image from the style icon list in fktButtonStyle; an iconSize of -1 is passed on
    ''' unchanged, and any failure yields Nothing.
    ''' </summary>
    Friend Function getImageDef(imgName As projStyleIcons.StyleIcons.DefIconNames, Optional iconSize As Integer = -1) As Image
        Dim img As Image = Nothing
        Try
            img = ProjNetMain.cBuild.StyleIcons.GetImageFromStyleImageList(fktButtonStyle, imgName, iconSize)
        Catch
        End Try
        Return img
    End Function

    Friend Function getImageDef(imgName As String, iconSize As Integer) As Image
        Dim img As Image = Nothing
        Try
            img = ProjNetMain.cBuild.StyleIcons.GetImageFromStyleImageList(fktButtonStyle, imgName, iconSize)
        Catch
        End Try
        Return img
    End Function

    Public ReadOnly Property TwinCATVersNo() As Integer
        Get
            Return TwinCATVersion
        End Get
    End Property


    ''' <summary>
    ''' False when res is unavailable, so callers can read it before resources are loaded.
    ''' </summary>
    Public ReadOnly Property isResourceEditAktiv() As Boolean
        Get
            Dim b As Boolean = False
            Try
                b = res.isEditMode
            Catch ex As Exception

            End Try
            Return b
        End Get
    End Property

    ''' <summary>
    ''' A blank or whitespace-only name is ignored. Otherwise autoregisterMain is set on every call,
    ''' but the registration object is added only once per name, keyed by that name, so a repeated
    ''' name keeps its first object.
    ''' </summary>
    Public Sub registration(registrationName As String, autoregisterNetMain As Boolean)
        Try

            If registrationName.Trim <> "" Then
                cReg.autoregisterMain = autoregisterNetMain
                If colReg.Contains(registrationName) = False Then
                    Dim o = New clsAppRegistation(registrationName)
                    colReg.Add(o, registrationName)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Repeats the user-function registration of doCreateFormConstr for already built forms,
    ''' without rebuilding them; nothing happens while cConstr is Nothing.
    ''' </summary>
    Friend Sub addConstrFunk()
        Try
            If cConstr IsNot Nothing Then
                For Each fName In cConstr.formsCollection
                    res.addUserFkt("ShowDynForm", fName, CType(0, projStyleIcons.StyleIcons.DefIconNames))
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows a form and brings it forward. A minimized form is only restored; otherwise it is
    ''' placed by resizeFrm.
    ''' </summary>
    Public Sub showFrm(frm As Form, Optional opt As String = "")
        Try
            If opt <> "" Then
                ' When opt is given, the form must expose a public method named opt taking one
                ' argument; it is called late-bound before the form is shown.
                CallByName(frm, "opt", CallType.Method, opt)
            End If
            frm.Show()
            If frm.WindowState = FormWindowState.Minimized Then
                frm.WindowState = FormWindowState.Normal
            Else
                Me.resizeFrm(frm)
            End If

            ' Switching TopMost on and then off raises the window above others without leaving it
            ' pinned on top.
            frm.TopMost = True
            frm.TopMost = False

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Every call replaces the message-box owner form, but rootForm is set only by the first call
    ''' with a non-null form.
    ''' </summary>
    Public Sub setParent(parentForm As Form)

        Try

            baseFormMsgBox = parentForm

            If rootForm Is Nothing Then
                rootForm = parentForm
            End If


            setDisplayArea(parentForm, Nothing)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the 1-based number of the first screen whose working area horizontally contains the
    ''' form's centre, or 0 if none does. For screens spanning 0 to 1920 and 1920 to 3840, a form at
    ''' Left 2000 with Width 800 has centre 2400 and gives 2. Only the horizontal position is
    ''' checked.
    ''' </summary>
    Public Function getScreenNrFromForm(base As Form) As Integer
        Dim nr As Integer = 0
        Try

            Dim len As Short = Screen.AllScreens.Count - 1

            Dim rectTest As Rectangle
            For i As Short = 0 To len
                rectTest = Screen.AllScreens(i).WorkingArea

                If InBetween(base.Left + (base.Width / 2), rectTest.Left, rectTest.Left + rectTest.Width) Then
                    nr = i + 1

                    Exit For

                End If
            Next

        Catch ex As Exception

        End Try
        Return nr
    End Function

    ''' <summary>
    ''' Maximizes clientFrm on the screen under the centre of base and returns that screen's 1-based
    ''' number, or 0 when no screen matches or a call is already running.
    ''' </summary>
    Public Function setMaxOverBaseForm(base As Form, clientFrm As Form) As Integer
        ' Guards against re-entry, for example from resize events raised while the form is being
        ' moved; a nested call returns 0 at once.
        Static busy As Boolean = False

        Dim nr As Integer = 0

        If busy Then Exit Function
        busy = True
        Try

            Dim len As Short = Screen.AllScreens.Count - 1

            Dim rectTest As Rectangle
            For i As Short = 0 To len
                rectTest = Screen.AllScreens(i).WorkingArea

                If InBetween(base.Left + (base.Width / 2), rectTest.Left, rectTest.Left + rectTest.Width) Then
                    nr = i + 1
                    Dim flagChgFrmSize As Boolean = False

                    ' A difference of up to 30 pixels on each edge counts as already in place, so
                    ' a form at Left 10 on an area starting at 0 is left alone.
                    If Math.Abs(rectTest.Left - clientFrm.Left) > 30 Then flagChgFrmSize = True
                    If Math.Abs(rectTest.Top - clientFrm.Top) > 30 Then flagChgFrmSize = True
                    If Math.Abs(rectTest.Width - clientFrm.Width) > 30 Then flagChgFrmSize = True
                    If Math.Abs(rectTest.Height - clientFrm.Height) > 30 Then flagChgFrmSize = True

                    ' The form is set to Normal before its bounds are changed and maximized
                    ' afterwards, so the maximize happens on the screen just assigned.
                    If flagChgFrmSize Then
                        clientFrm.WindowState = FormWindowState.Normal
                        clientFrm.Left = rectTest.Left
                        clientFrm.Top = rectTest.Top
                        clientFrm.Width = rectTest.Width
                        clientFrm.Height = rectTest.Height
                        clientFrm.WindowState = FormWindowState.Maximized
                    End If

                    Exit For

                End If
            Next

        Catch ex As Exception

        End Try
        busy = False
        Return nr
    End Function

    ''' <summary>
    ''' Picks the form to place frm against. It is lastActiveForm when that is another form. When
    ''' frm is itself the last active form, it is prevActiveForm if that exists and differs.
    ''' Otherwise it is rootForm, and frm itself as the final fallback.
    ''' </summary>
    Private Function getRefForm(frm As Form) As Form

        Dim baseFrm As Form = Nothing

        Try
            If rootForm IsNot Nothing Then baseFrm = rootForm
            If lastActiveForm IsNot Nothing Then
                If lastActiveForm Is frm Then
                    If prevActiveForm IsNot Nothing Then
                        If Not prevActiveForm Is frm Then
                            baseFrm = prevActiveForm
                            Exit Try
                        End If
                    End If

                Else
                    baseFrm = lastActiveForm
                End If
            End If

        Catch ex As Exception

        End Try


        Try
            If baseFrm Is Nothing Then baseFrm = frm
        Catch ex As Exception

        End Try

        Return baseFrm

    End Function
    ''' <summary>
    ''' Restores a minimized form and stops there. Otherwise it places the form against its
    ''' reference form, or on its own display area when it is its own reference.
    ''' </summary>
    Public Sub resizeFrm(frm As Form)

        Dim baseFrm As Form = fMain
        Dim nr As Integer = 0

        Try
            If frm.WindowState = FormWindowState.Minimized Then
                frm.WindowState = FormWindowState.Normal
                Exit Sub
            End If
        Catch

        End Try

        Try

            baseFrm = getRefForm(frm)


        Catch ex As Exception

        End Try


        Try

            ' When no other form can serve as reference, getRefForm returns frm itself, and the
            ' form is placed with no reference form.
            If frm Is baseFrm Then
                setDisplayArea(frm, Nothing)

            Else
                setDisplayArea(frm, baseFrm)
            End If

            frm.BringToFront()

            frm.TopMost = True
            frm.TopMost = False

        Catch ex As Exception

        End Try

    End Sub


    Public Sub showPicture(owner As Form, pic As String, caption As String)
        Try
            ProjNetMain.showPicture(owner, pic, caption)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Inclusive range test that accepts the bounds in either order. On a shared screen edge, such
    ''' as a centre exactly at 1920, the first screen in the loop wins.
    ''' </summary>
    Private Function InBetween(ByVal testNum As Integer, _
                                ByVal num1 As Integer, _
                                ByVal num2 As Integer) As Boolean
        Dim flag As Boolean = False
        Try

            If num1 < num2 Then
                If (testNum >= num1 And testNum <= num2) Then
                    flag = True
                End If
            Else
                If (testNum >= num2 And testNum <= num1) Then
                    flag = True
                End If
            End If

        Catch ex As Exception

        End Try

        Return flag
    End Function

    ''' <summary>
    ''' Centres the form on the screen holding the reference form's horizontal centre. When no
    ''' screen matches, rectTest keeps the working area of the last screen in the loop.
    ''' </summary>
    Public Sub centerToScreen(ByRef pF As Form)

        Dim baseFrm As Form = fMain
        Try
            baseFrm = getRefForm(pF)

        Catch ex As Exception

        End Try


        Dim rectTest As Rectangle

        Try

            If pF Is Nothing Then
                Exit Sub
            End If

            Dim len As Short = Screen.AllScreens.Count - 1

            For i As Short = 0 To len
                rectTest = Screen.AllScreens(i).WorkingArea

                If InBetween(baseFrm.Left + (baseFrm.Width / 2), rectTest.Left, rectTest.Left + rectTest.Width) Then
                    Exit For
                End If
            Next

            If rectTest.Width > 0 Then
                If rectTest.Width > pF.Width Then
                    ' On an area from 0 to 1920, a form of width 800 gets Left 560; a form wider
                    ' than the area is aligned to the left edge instead.
                    pF.Left = rectTest.Left + ((rectTest.Width - pF.Width) / 2)
                Else
                    pF.Left = rectTest.Left
                End If
            End If

            If rectTest.Height > 0 Then
                If rectTest.Height > pF.Height Then
                    pF.Top = rectTest.Top + ((rectTest.Height - pF.Height) / 2)
                Else
                    pF.Top = rectTest.Top
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Like centerToScreen, but a form larger than the working area is also shrunk to the area's
    ''' width or height.
    ''' </summary>
    Friend Sub resizeToScreen(ByRef pF As Form)

        Dim baseFrm As Form = fMain
        Try
            baseFrm = getRefForm(pF)

        Catch ex As Exception

        End Try


        Dim rectTest As Rectangle

        Try

            If pF Is Nothing Then
                Exit Sub
            End If

            Dim len As Short = Screen.AllScreens.Count - 1

            For i As Short = 0 To len
                rectTest = Screen.AllScreens(i).WorkingArea

                If InBetween(baseFrm.Left + (baseFrm.Width / 2), rectTest.Left, rectTest.Left + rectTest.Width) Then
                    Exit For
                End If
            Next

            If rectTest.Width > 0 Then
                If rectTest.Width > pF.Width Then
                    pF.Left = rectTest.Left + ((rectTest.Width - pF.Width) / 2)
                Else
                    ' The form is aligned to the area's left edge and given its full width, so it
                    ' fits on that screen.
                    pF.Left = rectTest.Left
                    pF.Width = rectTest.Width
                End If
            End If

            If rectTest.Height > 0 Then
                If rectTest.Height > pF.Height Then
                    pF.Top = rectTest.Top + ((rectTest.Height - pF.Height) / 2)
                Else
                    pF.Top = rectTest.Top
                    pF.Height = rectTest.Height
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub


End Class
