' Watches a configured data-server folder for production data files with the configured XML or TX
' extensions, loads each one and then moves it. A file that loads goes to a backup folder; a file
' that fails is renamed with an .ERR suffix and gets an _Error.TXT report beside it. The
' constructor sets up a FileSystemWatcher and runs a first scan, and a user-function event can
' copy a file chosen in a dialog into the folder and scan it at once. Every scan goes through
' ScannDir under one shared lock, and LoadDataFile does the reading, optional optimisation and
' database write.
Imports ProjNetMain

Public Class SYRINEX_DataServer

#Region "Eigenschaften"
#Region "Modus"
    ''' <summary>
    ''' Chooses the reader in LoadDataFile: XML files go to ReadXMLFile, while TX files go to
    ''' ReadTxFile and bring a companion file with the ET extension.
    ''' </summary>
    Private Enum E_Mode
        XML
        TX
    End Enum
#End Region
#End Region

#Region "Events"
    ''' <summary>
    ''' Raised by ScannDir once for each file that failed to load, with the same message that is
    ''' written to that file's _Error.TXT report.
    ''' </summary>
    Public Event XMLServer_Error(ByVal err As String)
#End Region

#Region "Domain Specific Code"
#Region "Membervariablen"
    ''' <summary>
    ''' Declared WithEvents, so assigning a tab page (done once in the VisibleChanged handler) hooks
    ''' up the Enter and Leave handlers below.
    ''' </summary>
    Private WithEvents _tabPage As TabPage
    Public Property tabPage As TabPage
        Get
            Return _tabPage
        End Get
        Set(ByVal value As TabPage)
            _tabPage = value
            cApp.msgBoxComm("SYRINEX TabPage wurde gesetzt")
        End Set
    End Property
    Private WithEvents frmMain As Form
    Private WithEvents resSet As clsMySettings

#End Region

#Region "Methoden"
#Region "INI + RES"
    ''' <summary>
    ''' Each set-up step has its own Try, so a failure in application or settings initialisation
    ''' does not stop the watcher from being created. The watcher is enabled before the first scan,
    ''' so files that arrive while that scan runs still raise events.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            InitializeComponent()
            Try
                initApp()
            Catch ex As Exception

            End Try
            Try
                init(resSet)
            Catch ex As Exception

            End Try
            Try
                cApp.msgBoxComm("SYRINEX InitializeComponent")
            Catch ex As Exception
                cApp.msgBoxComm(ex)
            End Try
            AddHandler cBuild.evUserFkt, AddressOf cBuild_evUserFkt
            ' If Settings.DataServerPath does not exist, ScannDir creates it first where possible;
            ' otherwise the rest of the setup is skipped and the outer Catch reports it.
            If Not IO.Directory.Exists(Settings.DataServerPath) Then ScannDir(Settings.DataServerPath)
            Me.FolderViewer = New IO.FileSystemWatcher(Settings.DataServerPath)
            AddHandler Me.FolderViewer.Renamed, AddressOf NewFileInXmlScannfolder
            AddHandler Me.FolderViewer.Changed, AddressOf NewFileInXmlScannfolder
            AddHandler Me.FolderViewer.Created, AddressOf NewFileInXmlScannfolder
            Me.FolderViewer.EnableRaisingEvents = True
            ' Picks up files that were already waiting in the folder before the watcher existed.
            ScannDir(Settings.DataServerPath)
            Mod_Main.Notifyer.AddNotify(Texte.Item("SYRINEX_DataServer"), Texte.Item("SYRINEX_DataServer Version {0} gestartet!", Mod_Resourcen.GetVersionFromResource), False, False)
            If frmMain IsNot Nothing Then cApp.msgBoxComm("frmMain übergeben")

        Catch ex As Exception
            Mod_Main.Notifyer.AddNotify(Texte.Item("SYRINEX_DataServer"), ex.Message, True, True)
        End Try

    End Sub

    ''' <summary>
    ''' Both names are upper-cased before comparing, so the match ignores case; any other function
    ''' name is ignored.
    ''' </summary>
    Private Sub cBuild_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs)
        If e.fktName.ToUpper = "NordaRa".ToUpper AndAlso e.subFktName.ToUpper = "LoadDataFile".ToUpper Then
            LoadFromUI()
        End If
    End Sub

    Private Sub LoadFromUI()
        Dim ofDlg As New OpenFileDialog
        ' Dots are stripped and the extensions upper-cased, so a configured ".tx" shows as "TX" in
        ' the filter.
        ofDlg.Filter = Texte.Item("Produktionsdaten (*.{0};*.{1})|*.{0};*.{1}", Settings.DataServerExtensionTX.Replace(".", "").ToUpper, Settings.DataServerExtensionXML.Replace(".", "").ToUpper)
        ' The last chosen path is stored per product in the registry and is preselected only if
        ' that file still exists.
        Dim ProposedPath As String = GetSetting(Application.ProductName, "Settings", "LastOpenedDatafile", "")
        If Not String.IsNullOrEmpty(ProposedPath) Then
            Dim fi As New IO.FileInfo(ProposedPath)
            If fi.Exists Then
                ofDlg.FileName = fi.FullName
            End If
        End If
        If ofDlg.ShowDialog = DialogResult.OK Then
            SaveSetting(Application.ProductName, "Settings", "LastOpenedDatafile", ofDlg.FileName)
            Dim SelectedFi As New IO.FileInfo(ofDlg.FileName)
            If SelectedFi.Exists Then
                If SelectedFi.Extension.Replace(".", "").ToUpper = Settings.DataServerExtensionTX.Replace(".", "").ToUpper Then
                    ' For a TX file, the ET companion with the same base name is copied first, so
                    ' it is already in the folder when the TX file arrives and triggers the
                    ' watcher, which reacts only to XML and TX extensions.
                    Dim ETfi As New IO.FileInfo(SelectedFi.DirectoryName & "\" & IO.Path.GetFileNameWithoutExtension(SelectedFi.Name) & "." & Settings.DataServerExtensionET.Replace(".", ""))
                    If ETfi.Exists Then
                        Dim destFi As New IO.FileInfo(Settings.DataServerPath & "\" & ETfi.Name)
                        ' FileInfo.CopyTo without overwrite throws if the target exists, so the
                        ' target is deleted first.
                        If destFi.Exists Then destFi.Delete()
                        ETfi.CopyTo(destFi.FullName)
                    End If
                End If
                Dim destFiName As New IO.FileInfo(Settings.DataServerPath & "\" & SelectedFi.Name)
                If destFiName.Exists Then destFiName.Delete()
                SelectedFi.CopyTo(destFiName.FullName)
                ' The scan is run directly here rather than waiting for the watcher. A second scan
                ' triggered by the watcher finds the file already moved and skips it. While a
                ' watcher's scan runs (it may wait for this thread to refresh the offcut list), this
                ' thread does not wait for it: the watcher's scan for the copied file follows.
                If System.Threading.Monitor.TryEnter(_scanLock) Then
                    Try
                        ScannDir(Settings.DataServerPath)
                    Finally
                        System.Threading.Monitor.Exit(_scanLock)
                    End Try
                End If
            End If

        End If
    End Sub

    Private WithEvents FolderViewer As IO.FileSystemWatcher
    ''' <summary>
    ''' Used by the SyncLock in ScannDir and by the TryEnter in LoadFromUI. Monitor locks are
    ''' re-entrant, so LoadFromUI can hold the lock and still call ScannDir on the same thread.
    ''' </summary>
    Private ReadOnly _scanLock As New Object
    ''' <summary>
    ''' Renamed, Changed and Created all come here, so one file can cause several calls; the lock
    ''' serialises them, and a later scan no longer finds files that were already moved. The scan
    ''' covers the whole folder, not just the reported file. Errors are logged, not rethrown,
    ''' because this runs on the watcher's thread.
    ''' </summary>
    Private Sub NewFileInXmlScannfolder(ByVal source As System.Object, ByVal e As System.IO.FileSystemEventArgs)
        Dim cFi As New IO.FileInfo(e.FullPath)
        'Warten bis File wieder freigegeben ist :
        If cFi.Exists AndAlso (IO.Path.GetExtension(e.FullPath).Replace(".", "").ToUpper = Settings.DataServerExtensionXML.Replace(".", "").ToUpper _
                               OrElse IO.Path.GetExtension(e.FullPath).Replace(".", "").ToUpper = Settings.DataServerExtensionTX.Replace(".", "").ToUpper) Then
            System.Threading.Thread.Sleep(100)
            Try
                ScannDir(Settings.DataServerPath)
            Catch ex As Exception
                Log.Add(ex.Message, E_MachineID.BRALANOR, CLS_Log.E_LogType.Error)
            End Try
        End If
    End Sub

    Public Sub ScannDir(ByVal path As String)
        SyncLock _scanLock
        Try
            Dim Mode As E_Mode
            Dim di As New IO.DirectoryInfo(path)
            ' A missing directory is created only on a fixed drive. Otherwise, after the message
            ' box, GetFiles throws and the outer Catch turns that into the generic exception.
            If Not di.Exists Then
                Dim dri As New IO.DriveInfo(di.Root.Name)
                If dri.DriveType = IO.DriveType.Fixed Then
                    di.Create()
                Else
                    MessageBox.Show(Texte.Item("Das angegebene Verzeichniss {0} existiert nicht und kann auch nicht angelegt werden", di.FullName), Texte.Item("Fehler XMLData-Server"))
                End If
            End If
            For Each Fi As IO.FileInfo In di.GetFiles
                ' A file qualifies only if its extension matches a file type whose loading is
                ' enabled in the settings.
                If ((Fi.Extension.Replace(".", "").ToUpper = Settings.DataServerExtensionXML.Replace(".", "").ToUpper And Settings.DataServerLoadXML) Or (Fi.Extension.Replace(".", "").ToUpper = Settings.DataServerExtensionTX.Replace(".", "").ToUpper And Settings.DataServerLoadTX)) AndAlso Fi.Exists Then
                    Log.Add(Texte.Item("Neue Datei in Dataserver-Path gefunden: {0}", Fi.FullName), E_MachineID.BRALANOR, CLS_Log.E_LogType.Information)
                    Dim result As String = Nothing
                    ' The qualifying test ensures that one of these branches always sets Mode, so
                    ' no value is carried over from an earlier file; if both configured extensions
                    ' were the same, XML would win.
                    If Fi.Extension.Replace(".", "").ToUpper = Settings.DataServerExtensionXML.Replace(".", "").ToUpper Then
                        Mode = E_Mode.XML
                    ElseIf Fi.Extension.Replace(".", "").ToUpper = Settings.DataServerExtensionTX.Replace(".", "").ToUpper Then
                        Mode = E_Mode.TX
                    End If
                    Dim ETFi As IO.FileInfo = Nothing
                    If Mode = E_Mode.TX Then
                        ETFi = New IO.FileInfo(Fi.DirectoryName & "\" & IO.Path.GetFileNameWithoutExtension(Fi.FullName) & "." & Settings.DataServerExtensionET.Replace(".", ""))
                    End If
                    Notifyer.AddNotify(Texte.Item("SYRINEX-Produktionsdatenserver"), Texte.Item("Beginne mit dem einlesen der Datei: ""{0}""", Fi.FullName), True, True)
                    result = LoadDataFile(Fi, Mode)
                    ' Saved before any move, because FileInfo.MoveTo changes FullName to the new
                    ' location and the messages below must name the original path.
                    Dim FiN As String = Fi.FullName
                    If result IsNot Nothing Then
                        Log.Add(Fi.Name & " : " & result, E_MachineID.BRALANOR, CLS_Log.E_LogType.Error)
                        ' The report overwrites any earlier one and is written as UTF-16 through
                        ' Encoding.Unicode.
                        Dim sw As New IO.StreamWriter(Fi.DirectoryName & "\" & IO.Path.GetFileNameWithoutExtension(Fi.Name) & "_Error.TXT", False, System.Text.Encoding.Unicode)
                        sw.WriteLine(result)
                        sw.Close()
                        ' Adding .ERR changes the extension, so later scans no longer select the
                        ' file; the ET companion is renamed the same way.
                        FiMoveTo(Fi, Fi.FullName & ".ERR")
                        If Mode = E_Mode.TX And ETFi IsNot Nothing Then
                            FiMoveTo(ETFi, ETFi.FullName & ".ERR")
                        End If
                        RaiseEvent XMLServer_Error(result)
                        Notifyer.AddNotify(Texte.Item("SYRINEX-Produktionsdatenserver"), Texte.Item("Fehler beim Einlesen der Datei: " & Chr(34) & "{0}" & Chr(34) & "{1}Meldetext: {2}", FiN, vbNewLine, result), True, True)

                    Else
                        Dim BackupDir As New IO.DirectoryInfo(Settings.DataServerBackupPath)
                        If Not BackupDir.Exists Then BackupDir.Create()
                        ' Leftovers from an earlier failed load of a file with the same name, the
                        ' .ERR copies and the _Error.TXT report, are removed before the file goes
                        ' to backup.
                        Dim FiERR As New IO.FileInfo(Fi.FullName & ".ERR")
                        If FiERR.Exists Then FiERR.Delete()
                        If Mode = E_Mode.TX AndAlso ETFi IsNot Nothing Then
                            Dim ETFiERR As New IO.FileInfo(ETFi.FullName & ".ERR")
                            If ETFiERR.Exists Then ETFiERR.Delete()
                        End If
                        Dim FiERR2 As New IO.FileInfo(Fi.DirectoryName & "\" & IO.Path.GetFileNameWithoutExtension(Fi.Name) & "_Error.TXT")
                        If FiERR2.Exists Then FiERR2.Delete()
                        FiMoveTo(Fi, BackupDir.FullName & "\" & Fi.Name)
                        If Mode = E_Mode.TX AndAlso ETFi IsNot Nothing Then
                            FiMoveTo(ETFi, BackupDir.FullName & "\" & ETFi.Name)
                        End If
                        ' After each successful load, files older than the configured number of
                        ' days are removed from the backup folder.
                        LoescheDateienAelterAlsXTage(BackupDir.FullName, "*.*", Settings.DataServerBackupHaltedauer)
                        Notifyer.AddNotify(Texte.Item("SYRINEX-Produktionsdatenserver"), Texte.Item("Einlesen der Datei erfolgt: " & Chr(34) & "{0}" & Chr(34), FiN), False, True)
                    End If
                End If
            Next
        Catch ex As Exception
            Log.Add(ex.ToString, E_MachineID.BRALANOR, CLS_Log.E_LogType.Error)
            Throw Texte.AsException("[90] unbekannter Fehler im XML-Data Server")
        End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns Nothing on success, or a message saying why loading stopped; ScannDir treats any
    ''' value other than Nothing as a failure. A file that no longer exists also returns Nothing.
    ''' </summary>
    Private Overloads Function LoadDataFile(ByVal Fi As IO.FileInfo, ByVal Mode As E_Mode) As String
        Dim strResult As String = Nothing, strMessage As String
        Try

            If Fi.Exists Then
                Dim cDatei As New CLS_Datei
                Dim [try] As Integer = 0
                ' The text read is thrown away; the loop only waits until the file can be opened
                ' and read to the end. Each failure waits one second, and the tenth failure
                ' throws, so a locked file gets about ten seconds before the outer Catch turns
                ' this into a message.
                While [try] >= 0
                    Try
                        Dim sr As New IO.StreamReader(Fi.FullName)
                        Dim readAll As String = sr.ReadToEnd
                        sr.Close()
                        [try] = -1
                    Catch ex As Exception
                        [try] += 1
                        System.Threading.Thread.Sleep(1000)
                        If [try] = 10 Then
                            Throw Texte.AsException("Fehler beim Öffnen der Datei ""{0}"". Kann nach 10 Versuchen immer noch nicht eingelesen werden!", Fi.FullName)
                        End If
                    End Try
                End While
                If Mode = E_Mode.XML Then
                    ' Only the TX reader returns an error string here.
                    cDatei.ReadXMLFile(Fi.FullName)
                ElseIf Mode = E_Mode.TX Then
                    strResult = cDatei.ReadTxFile(Fi.FullName)
                    If strResult IsNot Nothing Then
                        strMessage = Texte.Item("XML_Server: {0}", strResult)
                        Return strMessage
                    End If
                End If
                If Settings.EnableAddTeileNummerZuBarcode Then
                    cDatei.AddTeileNummerZuBarcode()
                End If
                ' Stays at its default, DialogResult.None, when no optimisation runs, so the
                ' offcut step further down is then skipped.
                Dim Ergebnis As DialogResult
                ' Optimisation runs only in BRALANOR mode with offcut management switched on; a
                ' Cancel from it stops the load with a message.
                If dataServerModus = E_MachineID.BRALANOR AndAlso Settings.ResteVerwaltenUndOptimieren Then
                    Dim Bestand As Double = 4.4
                    Ergebnis = cDatei.Optimieren(Settings.Path_Profil, Bestand, E_MachineID.BRALANOR, True)
                    If Ergebnis = DialogResult.Cancel Then
                        strMessage = Texte.Item("Abbruch des Datenladens auf Benutzerwunsch")
                        Return strMessage
                    End If
                End If
                Dim writeProgMdbFlags As New CLS_Datei.S_WriteProgMdbFlags(CLS_Datei.E_WriteLevel.Full, Settings.DataServerSetzeFreigabe, True, True)
                If strResult IsNot Nothing Then
                    strMessage = Texte.Item("BRALANOR: {0}", strResult)
                    Return strMessage
                End If
                ' A non-Nothing result from writing the production data gets a prefix and is
                ' returned as the failure message.
                strResult = cDatei.WriteProgMdb(Settings.Path_Prog, writeProgMdbFlags)
                If strResult IsNot Nothing Then
                    strMessage = Texte.Item("BRALANOR: {0}", strResult)
                    Return strMessage
                End If

                ' Runs only when optimisation ran and ended with OK.
                If Settings.ResteVerwaltenUndOptimieren And Ergebnis = DialogResult.OK Then
                    cDatei.SetzeVerplantStatus()
                    CLS_Rest.DeleteReste(New List(Of Integer))
                    OnUpdateResteverwaltung()
                End If
                Try
                    ' Errors while writing this registry flag are ignored, so they cannot turn a
                    ' finished load into a failure.
                    cApp.writeAppRegistry("XML-Server\Optionen", "RunOnce", "1")
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception
            ' Includes the class name and the exception text, so the cause appears in the
            ' _Error.TXT report.
            strMessage = Texte.Item("Allgemeiner Fehler beim schreiben von Fertigungsdaten in die Prog.MDB(Ebene:{0}, Msg:{1}", Me.GetType.Name, ex.Message)
            Return strMessage
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Does nothing if the source is gone. It creates the target folder and deletes any existing
    ''' target, because FileInfo.MoveTo does not overwrite.
    ''' </summary>
    Private Sub FiMoveTo(ByVal Fi As IO.FileInfo, ByVal NewName As String)
        If Not Fi.Exists Then Exit Sub
        Dim fi2 As New IO.FileInfo(NewName)
        If Not fi2.Directory.Exists Then fi2.Directory.Create()
        If fi2.Exists Then fi2.Delete()
        Fi.MoveTo(fi2.FullName)
    End Sub

    ''' <summary>
    ''' Creates the settings object only while the field passed in by reference is still Nothing;
    ''' after that, further calls leave it unchanged.
    ''' </summary>
    Private Sub init(ByRef resSet As clsMySettings)
        Try
            If resSet Is Nothing Then
                resSet = New clsMySettings("MyIndividualSettingName")
            End If
        Catch ex As Exception
            cApp.msgBoxComm(ex)
        End Try
    End Sub
    Private Sub resSet_SettingsSaved() Handles resSet.SettingsSaved
        Try
            cApp.msgBoxComm("Settings saved")
            Me.init(resSet)
        Catch ex As Exception
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' On the first visibility change with a parent, the parent becomes the tab page and the parent
    ''' form is stored. If there is no parent yet, building the message throws, the Catch reports
    ''' it, and the capture waits for a later change.
    ''' </summary>
    Private Sub userCtrl_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Try
            cApp.msgBoxComm("SYRINEX Vis changed: " & Visible.ToString & " Parent:" & ParentForm.Name & " ParentCtrl:" & Parent.Name)
            If tabPage Is Nothing Then
                tabPage = Parent
                frmMain = ParentForm
            End If
        Catch ex As Exception
            cApp.msgBoxComm(ex)
        End Try

    End Sub

    ''' <summary>
    ''' This handler and the Leave handler below only report entering and leaving the tab through
    ''' msgBoxComm.
    ''' </summary>
    Private Sub tabPage_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tabPage.Enter
        cApp.msgBoxComm("SYRINEX Enter TabPage")
    End Sub

    Private Sub tabPage_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tabPage.Leave
        cApp.msgBoxComm("SYRINEX Leave TabPage")
    End Sub
#End Region
#End Region

End Class
