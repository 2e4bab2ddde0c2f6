' Gives a host program one object through which it opens, maximizes and refreshes the production,
' edit, reorder-job, Nachfertigung and directory-list forms, and runs a cut optimization. The
' constructor first builds the shared objects (app, cAds and the forms), then loads two settings
' groups. "Nachfertigung" supplies the folders, database files, OLE DB connections, flags and a
' PLC callback, and "Optimierung" fills cOpti. Each group reloads itself when its SettingsSaved
' event fires, so saved changes are applied at once. A RunOnce registry value works as a one-shot
' signal: prodChanged writes "2", and TestRunOnce resets a "1" or "2" to "0" and reports True.
' Almost every step has its own Try, so one failure does not stop the steps after it.
Imports System.Windows.Forms
Imports System.Data.OleDb

Public Class clsNetProd

    ''' <summary>
    ''' Raised only by prodChanged, which passes the caller's reason code through unchanged; the
    ''' code itself gives the number no meaning.
    ''' </summary>
    Public Event updateProd(ByVal reason As Integer)
    ''' <summary>
    ''' Filled by initOptiSettings and read at each optimize call. A field whose setting fails to
    ''' parse keeps its earlier value, which starts as 0 or False.
    ''' </summary>
    Friend cOpti As STRUCT_OPTI

    ''' <summary>
    ''' Declared WithEvents so the SettingsSaved handlers below can reload the group. Each object is
    ''' created on the first init call and reused on later reloads.
    ''' </summary>
    Private WithEvents projSettingsNachf As ProjNetMain.clsMySettings
    Private WithEvents projSettingsOpti As ProjNetMain.clsMySettings

    ''' <summary>
    ''' The two integers come from settings whose default is "10". The three switches come from
    ''' settings whose default is "0", which converts to False.
    ''' </summary>
    Public Structure STRUCT_OPTI
        Public optiAnschnitt As Integer
        Public optiVerschnitt As Integer
        Public optiFarbeOnOff As Boolean
        Public optiStahlOnOff As Boolean
        Public optiLaufbahnOnOff As Boolean
    End Structure

#Region "Events from Prodform"
    ''' <summary>
    ''' The event and the registry write sit in separate Try blocks, so an exception in a subscriber
    ''' still lets the RunOnce flag be set.
    ''' </summary>
    Public Sub prodChanged(ByVal reason As Integer)
        Try
            RaiseEvent updateProd(reason)

        Catch exc As Exception

        End Try
        Try
            ' "2" marks a change. TestRunOnce reports it but refreshes no forms, which it does
            ' only for "1".
            modRegistry.writeOptionRegistry("XML-Server\Optionen", "RunOnce", "2")
        Catch exc2 As Exception

        End Try

    End Sub
#End Region

#Region "Dll Interface"
    ''' <summary>
    ''' Any exception, such as fProdDaten being Nothing, is reported as not visible.
    ''' </summary>
    Public Function prodVisible() As Boolean
        Dim bIsVisible As Boolean
        Try
            bIsVisible = fProdDaten.Visible
        Catch exc As Exception
            bIsVisible = False
        End Try
        prodVisible = bIsVisible
    End Function

    ''' <summary>
    ''' Returns True at most once per signal: when RunOnce holds "1" or "2", it writes "0" and
    ''' returns True only if reading the value back gives "0".
    ''' </summary>
    Public Function TestRunOnce() As Boolean
        Dim bIsVisible As Boolean = False
        Dim sRunOnceOld As String
        Try
            sRunOnceOld = app.readAppRegistry("XML-Server\Optionen", "RunOnce")

            If sRunOnceOld = "1" Or sRunOnceOld = "2" Then
                app.writeAppRegistry("XML-Server\Optionen", "RunOnce", "0")
                ' The read-back confirms the reset. If the write did not take, False is returned
                ' and the flag is left for a later call.
                Dim sRunOnce As String = app.readAppRegistry("XML-Server\Optionen", "RunOnce")
                If sRunOnce = "0" Then
                    Try
                        ' Example: "1" refreshes both forms and returns True, while "2" returns
                        ' True with no refresh.
                        If sRunOnceOld = "1" Then
                            If Not fProdDaten Is Nothing Then
                                fProdDaten.refreshSceen()
                            End If
                            If Not fNachf Is Nothing Then
                                fNachf.refreshSceen()
                            End If
                        End If
                    Catch exc4 As Exception

                    End Try
                    ' Set even when a refresh threw, because exc4 is caught just above.
                    bIsVisible = True
                End If
            End If

        Catch exc As Exception

        End Try
        TestRunOnce = bIsVisible
    End Function

    ''' <summary>
    ''' Uses the same consume-once handshake on RunOnceProfil, with no form refresh.
    ''' </summary>
    Public Function TestRunOnceProfil() As Boolean
        Dim bIsVisible As Boolean = False
        Dim sRunOnceOld As String
        Try
            sRunOnceOld = app.readAppRegistry("XML-Server\Optionen", "RunOnceProfil")

            If sRunOnceOld = "1" Or sRunOnceOld = "2" Then
                app.writeAppRegistry("XML-Server\Optionen", "RunOnceProfil", "0")
                Dim sRunOnce As String = app.readAppRegistry("XML-Server\Optionen", "RunOnceProfil")
                If sRunOnce = "0" Then
                    bIsVisible = True
                End If
            End If

        Catch exc As Exception

        End Try
        TestRunOnceProfil = bIsVisible
    End Function

    ''' <summary>
    ''' Loads the data before showing the form, so the window opens filled. Any error is swallowed.
    ''' </summary>
    Public Sub showProddaten()
        Try
            fProdDaten.showProd()
            app.showFrm(fProdDaten, "")
        Catch exc As Exception

        End Try
    End Sub

    Public Sub maximizeProddaten()
        Try
            ' Switching TopMost on and then off brings the window to the front without leaving it
            ' pinned above others. The other maximize methods use the same pattern.
            fProdDaten.WindowState = Windows.Forms.FormWindowState.Maximized
            fProdDaten.TopMost = True
            fProdDaten.TopMost = False
        Catch exc As Exception

        End Try
    End Sub

    Public Sub editProddaten()
        Try
            fEditProd.editProd()
            app.showFrm(fEditProd, "")
        Catch exc As Exception

        End Try
    End Sub

    ''' <summary>
    ''' An empty filter is passed on unchanged to showProdData.
    ''' </summary>
    Public Sub showFlexProdanzeige(Optional ByVal filter As String = "")
        Try
            fFlexProdanzeige.showProdData(filter)
        Catch exc As Exception

        End Try
    End Sub

    Public Sub showListDir(Optional ByVal source As String = "", _
                           Optional ByVal extension As String = "", _
                           Optional ByVal destination As String = "")
        Try
            fListDir.showIt(source, extension, destination)
        Catch exc As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The text is handed to the form as a where clause without any checks.
    ''' </summary>
    Public Sub showFlexProdanzeigeClause(ByVal where As String)
        Try
            fFlexProdanzeige.showWhereClauseProdData(where)
        Catch exc As Exception

        End Try
    End Sub

    Public Sub maximizeEditProddaten()
        Try
            fEditProd.WindowState = Windows.Forms.FormWindowState.Maximized
            fEditProd.TopMost = True
            fEditProd.TopMost = False
        Catch exc As Exception

        End Try
    End Sub

    Public Sub showNachf()
        Try
            fNachf.showNachf()
            app.showFrm(fNachf, "")
        Catch exc As Exception

        End Try
    End Sub

    Public Sub showReorderJob()
        Try
            fReorderJob.showReorderJob()
            app.showFrm(fReorderJob, "")
        Catch exc As Exception

        End Try
    End Sub

    Public Sub maximizeReorderJob()
        Try
            fReorderJob.WindowState = Windows.Forms.FormWindowState.Maximized
            fReorderJob.TopMost = True
            fReorderJob.TopMost = False
        Catch exc As Exception

        End Try
    End Sub

    Public Sub maximizeNachf()
        Try
            fNachf.WindowState = Windows.Forms.FormWindowState.Maximized
            fNachf.TopMost = True
            fNachf.TopMost = False
        Catch exc As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The order matters. app must exist before the forms, because their catch blocks report
    ''' through app.msgBoxComm. The forms and cAds must exist before initNachfSettings, which calls
    ''' initFrm on the forms and registers a PLC callback on cAds.
    ''' </summary>
    Public Sub New()
        Try
            initException()
        Catch exc As Exception
        End Try
        Try
            ' Created only when still Nothing, so a later instance reuses the existing refresh
            ' form.
            If fRefresh Is Nothing Then
                fRefresh = New frmRefresh
            End If
        Catch exc0 As Exception
        End Try
        Try
            ' appPath becomes the base for every relative folder resolved in initNachfSettings.
            app = New ProjNetMain.clsAppData("Proddaten")
            appPath = app.appPath
        Catch exc As Exception
        End Try
        Try
            cAds = New ProjNetMain.clsADS("", 0, "Production", False)
        Catch exc As Exception
        End Try

        Try
            fProdDaten = New frmNetProd
            ' Exposes this instance through clsP. The same assignment is repeated after fEditProd.
            clsP = Me
        Catch exc As Exception
            app.msgBoxComm(exc)
        End Try
        Try
            fEditProd = New frmEditProd
            clsP = Me
        Catch exc As Exception
            app.msgBoxComm(exc)
        End Try
        Try
            fFlexProdanzeige = New frmFlexProdanzeige
        Catch exc As Exception
            app.msgBoxComm(exc)
        End Try
        Try
            fListDir = New frmListDir
        Catch exc As Exception
            app.msgBoxComm(exc)
        End Try
        Try
            fNachf = New frmNachfertigung
        Catch exc As Exception
            app.msgBoxComm(exc)
        End Try
        Try
            fReorderJob = New frmReorderJob
        Catch exc As Exception
            app.msgBoxComm(exc)
        End Try
        Try
            ' Runs before the settings are loaded, so fixed form properties are set before initFrm
            ' runs.
            setFixProperties()
        Catch exc As Exception
        End Try
        Try
            initNachfSettings()
        Catch exc As Exception
        End Try
        Try
            initOptiSettings()
        Catch exc As Exception

        End Try
    End Sub

    ''' <summary>
    ''' cAds is set to Nothing after closing, so a second close skips it. conn is closed in its own
    ''' Try, so a failure with cAds does not stop it.
    ''' </summary>
    Public Sub close()
        Try
            If Not cAds Is Nothing Then
                cAds.close()
                cAds = Nothing
            End If
        Catch exc As Exception

        End Try
        Try
            conn.Close()
        Catch exc As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs at construction and after every save of the "Nachfertigung" group. It always returns 1.
    ''' Each add call gives the stored text, with its second argument as the default.
    ''' </summary>
    Public Function initNachfSettings() As Long
        Dim sTemp As String
        initNachfSettings = 1
        Try
            If projSettingsNachf Is Nothing Then
                projSettingsNachf = New ProjNetMain.clsMySettings("Nachfertigung")
            End If

            sTemp = projSettingsNachf.add("ProduktionsDatenDir", "Prod")
            If sTemp = "Prod" Then
                prodDir = appPath & "\" & "Prod"
            End If
            ' A value without ":" is taken as relative to appPath. For example, "Prod" becomes
            ' appPath\Prod and "D:\Prod" or a share "\\srv\Prod" is used as is.
            If InStr(sTemp, ":") = 0 AndAlso Not sTemp.StartsWith("\\") Then
                prodDir = appPath & "\" & sTemp
            Else
                prodDir = sTemp
            End If
            Try
                ' A failed MkDir is ignored, so prodDir can name a folder that does not exist, and
                ' later copies into it will fail.
                If Not IO.Directory.Exists(prodDir) Then
                    MkDir(prodDir)
                End If
            Catch exc As Exception
            End Try

            sTemp = projSettingsNachf.add("ProduktionsDatenDirBackup", "Server\Prog.bak")
            If sTemp = "Server\Prog.bak" Then
                prodBakDir = appPath & "\" & "Server\Prog.bak"
            End If
            If InStr(sTemp, ":") = 0 AndAlso Not sTemp.StartsWith("\\") Then
                prodBakDir = appPath & "\" & sTemp
            Else
                prodBakDir = sTemp
            End If
            Try
                If Not IO.Directory.Exists(prodBakDir) Then
                    MkDir(prodBakDir)
                End If
            Catch exc As Exception
            End Try

            sTemp = projSettingsNachf.add("ProduktionsDatenDirReload", "Server\Prog.bak")
            If sTemp = "Server\Prog.bak" Then
                prodBakDirReload = appPath & "\" & "Server\Prog.bak"
            End If
            ' Any value containing ":" is used as is. Any other value is appended to appPath.
            If InStr(sTemp, ":") = 0 Then
                prodBakDirReload = appPath & "\" & sTemp
            Else
                prodBakDirReload = sTemp
            End If
            Try
                If Not IO.Directory.Exists(prodBakDirReload) Then
                    MkDir(prodBakDirReload)
                End If
            Catch exc As Exception
            End Try
            Try
                ' A value that is not a number sets the day count to 0.
                sTemp = projSettingsNachf.add("TermintageDeleteProgBak", "0")
                terminProgBak = Convert.ToInt32(sTemp)
            Catch exc As Exception
                terminProgBak = 0
            End Try

            Try
                sTemp = projSettingsNachf.add("ProgDatenbankDir", "System")
                If sTemp = "System" Then
                    sysDir = appPath & "\" & "System"
                End If
                If InStr(sTemp, ":") = 0 Then
                    sysDir = appPath & "\" & sTemp
                Else
                    sysDir = sTemp
                End If
            Catch exc As Exception

            End Try

            Try
                sTemp = projSettingsNachf.add("ProfilDatenbankDir", "Profil")
                If sTemp = "Profil" Then
                    profDir = appPath & "\" & "Profil"
                End If
                If InStr(sTemp, ":") = 0 Then
                    profDir = appPath & "\" & sTemp
                Else
                    profDir = sTemp
                End If
            Catch exc As Exception

            End Try

            ' Taken verbatim with no path resolution. ladeAuftrag opens its dialog here when no
            ' path is given.
            sTemp = projSettingsNachf.add("ProduktionsDatenAVDir", "A:")
            avDir = sTemp

            Try
                If Not IO.Directory.Exists(sysDir) Then
                    MkDir(sysDir)
                End If
            Catch exc As Exception
            End Try

            Try
                If Not IO.Directory.Exists(profDir) Then
                    MkDir(profDir)
                End If
            Catch exc As Exception
            End Try
            Try
                ' Unlike the neighbouring settings, a parse failure has no fallback, so flagFachNr
                ' keeps its previous value.
                sTemp = projSettingsNachf.add("OriginalFachWagenNr", "0")
                flagFachNr = Convert.ToInt32(sTemp)
            Catch exc As Exception

            End Try

            ' Only the folders can be configured; the database file names are fixed.
            prodFile = sysDir & "\prog.mdb"

            profFile = profDir & "\Profildatenbank.mdb"

            Try
                ' Only the connection string is set here. The connection is not opened.
                conn = New OleDbConnection
                conn.ConnectionString = getConString(prodFile)
            Catch exc As Exception
                app.msgBoxComm(exc, "Build Connection: ")
            End Try

            Try
                connProf = New OleDbConnection
                connProf.ConnectionString = getConString(profFile)

            Catch exc As Exception
                app.msgBoxComm(exc, "Build Connection: ")
            End Try

            Try
                ' This runs again on every settings save, so the "CtrlProd" group is closed before
                ' the .bReq variable is registered with callBackReCut. An empty name registers
                ' nothing.
                sTemp = projSettingsNachf.add("PLCStructureNameReCut", "")
                plcRecut = sTemp
                If plcRecut <> "" Then
                    cAds.close("CtrlProd")
                    cAds.addConnect(plcRecut & ".bReq", "ReCutScann", 1, "CtrlProd", AddressOf callBackReCut)
                End If

            Catch exc As Exception

            End Try
            Try
                ' The flag is reset before parsing, so a value such as "abc" leaves it at 0.
                flagGenStahl = 0
                sTemp = projSettingsNachf.add("GenerateStahl", "0")
                flagGenStahl = CType(sTemp, Integer)
            Catch exc As Exception

            End Try
            Try
                flagOptiRecut = 0
                sTemp = projSettingsNachf.add("OptimizeRecut", "1")
                flagOptiRecut = CType(sTemp, Integer)
            Catch exc As Exception

            End Try

            Try
                flagConvertRecut = 0
                sTemp = projSettingsNachf.add("ConvertReCutOnOff", "0")
                flagConvertRecut = CType(sTemp, Integer)
            Catch exc As Exception

            End Try

            ' One leading backslash is removed and a "\\" share prefix is kept. Example:
            ' "\NCDaten" becomes "NCDaten", then appPath\NCDaten. "\\srv\nc" and "D:\nc" are kept
            ' as they are. An empty value keeps appPath\NCDaten.
            Try
                prodBakNCDir = appPath & "\NCDaten"
                sTemp = projSettingsNachf.add("NC-DatenServerDir", "NCDaten")
                If sTemp <> "" Then
                    If sTemp.StartsWith("\") Then
                        If Not sTemp.StartsWith("\\") Then
                            sTemp = sTemp.Substring(1)
                        End If
                    End If
                    prodBakNCDir = sTemp
                    If InStr(prodBakNCDir, ":") = 0 AndAlso Not prodBakNCDir.StartsWith("\\") Then
                        prodBakNCDir = appPath & "\" & prodBakNCDir
                    End If
                End If
            Catch exc As Exception

            End Try
            Try
                sTemp = projSettingsNachf.add("TermintageDeleteNCDaten", "0")
                terminNCDaten = Convert.ToInt32(sTemp)
            Catch exc As Exception
                terminNCDaten = 0
            End Try
            Try
                cadPath = appPath & "\prod\images"
                sTemp = projSettingsNachf.add("CAD-PrintPath", "prod\images")
                If sTemp <> "" Then
                    If sTemp.StartsWith("\") Then
                        If Not sTemp.StartsWith("\\") Then
                            sTemp = sTemp.Substring(1)
                        End If
                    End If
                    cadPath = sTemp
                    ' The value is made relative to appPath only when it has neither ":" nor "\\"
                    ' anywhere. Example: "prod\images" becomes appPath\prod\images.
                    If InStr(cadPath, ":") = 0 Then
                        If InStr(cadPath, "\\") = 0 Then
                            cadPath = appPath & "\" & cadPath
                        End If
                    End If
                End If
            Catch exc As Exception

            End Try
            Try
                sTemp = projSettingsNachf.add("TermintageDeleteCADImages", "0")
                terminCADImages = Convert.ToInt32(sTemp)
            Catch exc As Exception
                terminCADImages = 0
            End Try
            Try
                ' Example: "wmf" becomes ".wmf". Any value that already contains "." is kept
                ' unchanged. An empty setting keeps ".wmf".
                cadExtension = ".wmf"
                sTemp = projSettingsNachf.add("CAD-PrintExtension", ".wmf")
                If sTemp <> "" Then
                    cadExtension = sTemp
                    If InStr(cadExtension, ".") = 0 Then
                        cadExtension = "." & cadExtension
                    End If
                End If
            Catch exc As Exception

            End Try
            Try
                ' An empty setting falls back to " - ", so the mark is never blank.
                nachfFilterMark = " - "
                sTemp = projSettingsNachf.add("NachfertigungFilterText", " - ")
                If sTemp <> "" Then
                    nachfFilterMark = sTemp
                End If
            Catch exc As Exception

            End Try

            Try
                sTemp = projSettingsNachf.add("ProfilBildanzeigeZelle", "0")
                flagProfBildZelle = CType(sTemp, Integer)
            Catch exc As Exception
                flagProfBildZelle = 0
            End Try
        Catch exc As Exception
            app.msgBoxComm(exc)
        End Try
        ' The forms are re-initialized after the settings are read so they pick up the new
        ' folders. This runs even if the settings block above failed.
        Try
            fNachf.initFrm()
        Catch exc As Exception
        End Try
        Try
            fEditProd.initFrm()
        Catch exc As Exception
        End Try
        Try
            fProdDaten.initFrm()
        Catch exc As Exception
        End Try
        Try
            fReorderJob.initFrm()
        Catch exc As Exception
        End Try
    End Function

    ''' <summary>
    ''' Always returns 1. Each field is parsed in its own Try, so one bad value leaves only that
    ''' field at its previous value.
    ''' </summary>
    Public Function initOptiSettings() As Long
        Dim sTemp As String
        initOptiSettings = 1
        Try
            If projSettingsOpti Is Nothing Then
                projSettingsOpti = New ProjNetMain.clsMySettings("Optimierung")
            End If

            Try
                sTemp = projSettingsOpti.add("Anschnitt", "10")
                cOpti.optiAnschnitt = Convert.ToInt32(sTemp)
            Catch exc As Exception

            End Try

            Try
                sTemp = projSettingsOpti.add("Verschnitt", "10")
                cOpti.optiVerschnitt = Convert.ToInt32(sTemp)
            Catch exc As Exception

            End Try
            Try
                sTemp = projSettingsOpti.add("FarbeOnOff", "0")
                ' CType from String to Boolean accepts "True"/"False" or numbers: "0" gives False
                ' and any other number gives True.
                cOpti.optiFarbeOnOff = CType(sTemp, Boolean)
            Catch exc As Exception

            End Try

            Try
                sTemp = projSettingsOpti.add("StahlOnOff", "0")
                cOpti.optiStahlOnOff = CType(sTemp, Boolean)
            Catch exc As Exception

            End Try

            Try
                sTemp = projSettingsOpti.add("LaufbahnOnOff", "0")
                cOpti.optiLaufbahnOnOff = CType(sTemp, Boolean)
            Catch exc As Exception

            End Try

        Catch exc As Exception
            app.msgBoxComm(exc)
        End Try
    End Function

    ''' <summary>
    ''' The cut-length optimisation (projNetOpti) of one profile and colour of a lot, on prog.mdb and the
    ''' profile database, with the "Optimierung" settings (cOpti); rest is the length left on the
    ''' first bar. The optimiser runs only on a registered installation. Returns "" or its error text.
    ''' </summary>
    Public Function optimize(ByVal los As String, ByVal profil As String, ByVal farbe As String, ByVal rest As Integer) As String
        ' Reads cOpti and the file paths at call time, so a reload after SettingsSaved applies to
        ' the next call. A new clsOpti is created for each call.
        Dim conf As New projNetOpti.clsNetOpti.struct_config With {.app = app, .regOk = app.ConnBuilder.regCodeAppl,
            .serverPath = prodFile, .profilPath = profFile, .optiAnschnitt = cOpti.optiAnschnitt, .optiVerschnitt = cOpti.optiVerschnitt,
            .flagOptiFarbe = cOpti.optiFarbeOnOff, .flagStahl = cOpti.optiStahlOnOff, .flagOptiLaufbahn = cOpti.optiLaufbahnOnOff}
        Dim prod As New projNetOpti.clsNetOpti.struct_prodDat With {.losName = los, .profilName = profil, .farbe = farbe, .rohLaenge = rest}
        Return New projNetOpti.clsOpti().doOptimize(conf, prod)
    End Function

    ''' <summary>
    ''' One Try covers all three forms, so an exception from the first skips the rest. Forms that
    ''' are Nothing are skipped.
    ''' </summary>
    Private Sub setFixProperties()
        Try
            If Not fNachf Is Nothing Then
                fNachf.SetFixProperties()
            End If
            If Not fProdDaten Is Nothing Then
                fProdDaten.setFixProperties()
            End If
            If Not fReorderJob Is Nothing Then
                fReorderJob.setFixProperties()
            End If
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the whole group: folders, connections, the PLC registration and the initFrm calls on
    ''' the forms.
    ''' </summary>
    Private Sub projSettingsNachf_SettingsSaved() Handles projSettingsNachf.SettingsSaved
        Try
            initNachfSettings()
        Catch exc As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reloads cOpti so later optimize calls use the saved values.
    ''' </summary>
    Private Sub projSettingsOpti_SettingsSaved() Handles projSettingsOpti.SettingsSaved
        Try
            initOptiSettings()
        Catch exc As Exception
        End Try
    End Sub

    Private Function getDrive() As String
        Dim Laufwerke() As String
        getDrive = "A:\"

        Try
            Dim drive As String
            Laufwerke = System.Environment.GetLogicalDrives()
            For Each drive In Laufwerke
                Dim n As String
                n = Left(drive, 1) & ":\"

                Dim type As DRIVE_TYPE = GetDriveType(n)

                Select Case type
                    Case DRIVE_TYPE.DRIVE_UNKNOWN
                    Case DRIVE_TYPE.DRIVE_NO_ROOT_DIR
                    Case DRIVE_TYPE.DRIVE_REMOVABLE
                    Case DRIVE_TYPE.DRIVE_FIXED
                    Case DRIVE_TYPE.DRIVE_REMOTE
                    Case DRIVE_TYPE.DRIVE_CDROM
                    Case DRIVE_TYPE.DRIVE_RAMDISK
                End Select
            Next
        Catch exc As Exception

        End Try
        Return getDrive
    End Function

    ''' <summary>
    ''' Copies each chosen file into prodDir under its own file name. The result is set to True at
    ''' the start and never changed, so cancel or an error still returns True.
    ''' </summary>
    Public Function ladeAuftrag(Optional ByVal path As String = "", Optional ByVal extension As String = "") As Boolean
        ladeAuftrag = True
        Try
            Using dlgOpen As New System.Windows.Forms.OpenFileDialog
            Dim Result As DialogResult
            If path <> "" Then
                ' A path with no drive and no "\\" or "//" share is taken as relative to the
                ' application folder. An empty path opens in avDir, whose default is "A:".
                If InStr(path, ":") = 0 And InStr(path, "//") = 0 And InStr(path, "\\") = 0 Then
                    path = app.appPath & "\" & path
                End If
                dlgOpen.InitialDirectory = path
            Else
                dlgOpen.InitialDirectory = avDir
            End If
            If extension = "" Then
                dlgOpen.Filter = "(*.xml)|*.xml"
            Else
                ' Dots and asterisks are removed before the filter is built. Example: "*.csv"
                ' becomes "csv", which gives the filter "(*.csv)|*.csv". An empty extension shows
                ' *.xml.
                extension = extension.Replace(".", "")
                extension = extension.Replace("*", "")
                dlgOpen.Filter = "(*." & extension & ")|*." & extension
            End If

            Result = dlgOpen.ShowDialog()
            ' When the dialog is cancelled, no files are copied.
            If Result = DialogResult.OK Then
                For Each cFile As String In dlgOpen.FileNames
                    FileCopy(cFile, _
                             prodDir & "\" & System.IO.Path.GetFileName(cFile))
                Next

            End If
            End Using

        Catch exc As Exception
            ' Copy or dialog errors are reported here, and the function still returns True.
            app.msgBoxComm(exc)
        End Try

    End Function


End Class
