' Declares the control fields, state fields and string constants of one part of a Windows Forms
' form class; no methods appear here. The controls include toolstrips, context menus, split
' containers, a list view, a tab page and three C1TrueDBGrid grids, each declared WithEvents. The
' private fields hold the form's current selection and loaded data, such as the batch path,
' quick-call number, tab page and three data tables, and are shared by every member of the class.
' The constants are string key names and type tags. Reference-type fields start as Nothing and
' must be assigned before they are read.
Imports ProjNetMain.clsReadFromXML
Imports ProjNetMain.clsMySettings
Imports ProjNetMain.clsFormRes
Imports C1.Win.C1TrueDBGrid
Imports Microsoft.Win32.TaskScheduler

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Runtime.InteropServices.ProgId("valroLix.frmBackupCfg")>
Partial Public Class frmBackupCfg
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field is WithEvents, so event handlers can attach to it through Handles
    ''' clauses, and Friend, so code elsewhere in the same assembly can reach it.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents tsHeaderFiles As System.Windows.Forms.ToolStrip
    Friend WithEvents lblFileHeader As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsTimerTasks As System.Windows.Forms.ToolStrip
    Friend WithEvents lblTimerTasks As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cMnuStripTasks As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuDeleteTask As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuCallBatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents txtTaskName As System.Windows.Forms.TextBox
    Friend WithEvents cMnuStartTask As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCallWindowsTaskManager As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAddQuickCall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grpTimeManageInput As System.Windows.Forms.GroupBox
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTakeProjPath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuEditBatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditBefehlsCmd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewBatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents grpFavorites As System.Windows.Forms.GroupBox
    Friend WithEvents lvBackupInfo As System.Windows.Forms.ListView
    Friend WithEvents colTxtHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTxtInfo As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblBackupProgs As System.Windows.Forms.Label
    Friend WithEvents mnuDeleteBatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents cMnuStripFavorits As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuDelQuickCall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tabFavorite As System.Windows.Forms.TabPage
    Friend WithEvents btnGetProjNumber As System.Windows.Forms.Button
    Friend WithEvents cMnuStripBackupEntrys As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuNewBAKProg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuEditBAKProg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuDeleteBAKProg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtBatchPath As System.Windows.Forms.TextBox
    Friend WithEvents lblBatchPath As System.Windows.Forms.Label
    ''' <summary>
    ''' These three grids are C1TrueDBGrid controls from the imported C1.Win.C1TrueDBGrid library,
    ''' not standard Windows Forms grids.
    ''' </summary>
    Friend WithEvents gridTimerTasks As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents gridBackupProgs As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents gridBackupBatches As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents cMnuToggleExpand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbTaskRunAs As System.Windows.Forms.ComboBox
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCallWindowsEventViewer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grpSpecPath As System.Windows.Forms.GroupBox
    Friend WithEvents txtSpecPath As System.Windows.Forms.TextBox
    Friend WithEvents btnGetSpecPath As System.Windows.Forms.Button
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel

    ''' <summary>
    ''' A Const is fixed at compile time, so changing the form version means editing and rebuilding
    ''' this line.
    ''' </summary>
    Private Const FRM_VERSION As String = "1.0.0.14"

    Private cBase As ProjNetMain.clsAppData

    ''' <summary>
    ''' Collection here is the Visual Basic Collection type, whose indexes start at 1 rather than 0.
    ''' </summary>
    Private colQuickCallBtn As Collection
    Private aktAppPath As String

    ''' <summary>
    ''' The Integer starts at 0 until it is assigned.
    ''' </summary>
    Private aktTaskSchedulerVersion As Integer

    ' aktuelle Info aus Info-Listview
    Private aktInfoID As LOCAL_TEXTID
    Private aktInfoText As String
    ' aktueler Batchpfad
    Private aktBatchPath As String
    ' aktuelles BatchCall
    Private aktBatchCall As String
    ' aktele QuickCall Nummer
    Private aktQuickCallSel As String
    ' aktele QuickCall Nummer
    Private aktQuickCall As Integer
    ''' <summary>
    ''' Boolean fields start as False and Integer fields as 0, so the edit flag is off and the tab
    ''' index is 0 until code sets them.
    ''' </summary>
    Private aktEditCall As Boolean
    Private aktTabPage As Integer
    ''' <summary>
    ''' A String field starts as Nothing, not as an empty string, until it is assigned.
    ''' </summary>
    Private aktBackupListLanguage As String

    ''' <summary>
    ''' This flag starts False when the form is created.
    ''' </summary>
    Private bFirstDisplayDone As Boolean

    ' Flag für Schemafarben
    Private flag_BeckhoffStyle As Boolean
    ''' <summary>
    ''' This field stays Nothing until a clsColorSchema instance is assigned, so any member access
    ''' before then raises a NullReferenceException.
    ''' </summary>
    Private colorSchemaData As clsColorSchema
    Private frmSchemaName As String

    ' alle Task (XML-Info
    Private dtTasksList As DataTable
    ''' <summary>
    ''' Like the tasks table, these DataTable fields are Nothing until assigned, so code that reads
    ''' them must run after they are filled.
    ''' </summary>
    Private dtBackupProgList As DataTable
    Private dtBackupBatchList As DataTable

    ''' <summary>
    ''' This field is Nothing until an instance is assigned.
    ''' </summary>
    Private colQuickCallData As clsQuickCallData

    ' Backupbefehle sind alle unter  App_Path\<BACKUPCFG_FOLDER>\<BACKUPTYP_>
    Const BACKUPTYP_WINRAR As String = "WINRAR"
    ''' <summary>
    ''' The tag values differ in letter case, with WINRAR and WINZIP in upper case and EventLog in
    ''' mixed case, so any case-sensitive comparison must use them exactly as written.
    ''' </summary>
    Const BACKUPTYP_WINZIP As String = "WINZIP"
    Const BACKUPTYP_EVENTLOG As String = "EventLog"

    ' Überschrift für Headertabelle für Task-XML-Header-Infos

    ' Formular-Res-File-Konstanten
    Const FRMRES_NAME As String = "BackupConfig"
    ' Key's für Pfade (Backup)
    Const FRMRES_BACKUPNAME As String = "Project" ' Prefix für Projektnummer aus Namen
    Const FRMRES_BACKUPCFG As String = "BatchDirectory" ' Batch (in XML wird das als SubKey1 entsprechend weiter unterteilt
    ''' <summary>
    ''' A Const with no access modifier in a class is Private, so these key names are visible only
    ''' inside this form class.
    ''' </summary>
    Const FRMRES_BACKUPDIR As String = "LocalBackupPath" ' lokales BackupVerzeichnis
    Const FRMRES_BACKUPNET As String = "NetBackupPath" ' NET-Verzeichnis für BackupVerzeichnis

    ''' <summary>
    ''' This key name is separate from the local and network backup path keys.
    ''' </summary>
    Const FRMRES_BACKUPSPC As String = "SpecialBackupPath" ' ein weiterer Spezialpfad

    Const FRMRES_QUICKCALL As String = "Favorites" ' Key für Shortcuts (Pfade und Programm-Aufrufe)
    ''' <summary>
    ''' The remaining keys name the color schema and the grid and tab-page font sizes.
    ''' </summary>
    Const FRMRES_DISPLSCHEMA As String = "DisplColorSchema" ' Display Color Schema
    Const FRMRES_GRIDFONTSIZE As String = "GridFontSize" ' Gridfont
    Const FRMRES_FONTTABPAGE As String = "TabPage-FontSize" ' TabPage-Font

    ' Formular-Res-File-Konstanten für FKeys
    Const FRMRESFKEYS_MAIN As String = "BackupConfig" ' Stamm-Key für Befehle im Hauptformular
    ''' <summary>
    ''' This root key has the same value, "BackupConfig", as FRMRESFKEYS_MAIN and FRMRES_NAME, so
    ''' lookups through any of the three constants use the same key name.
    ''' </summary>
    Const FRMRESFKEYS_LOC As String = "BackupConfig" ' Stamm-Key für Befehle im Fromular-Local (LOCAL_TEXTID.FKEY_LOCAL)

    ' FKey Show-Key (für alle gleich)
    Const FRMRESFKEY_SHOW As String = "Show"

    ''' <summary>
    ''' Per their comments, the F2 and F3 keys both start a backup batch; F2 looks it up by project
    ''' name and F3 by project ident.
    ''' </summary>
    Const FRMRESFKEY_BACKUPNAME As String = "CallBackupBatchByName" ' F2-Aufruf - Backup-Batch nach ProjektName
    Const FRMRESFKEY_BACKUPIDENT As String = "CallBackupBatchByIdent" ' F3-Aufruf - Backup-Batch nach ProjektIdent
    Const FRMRESFKEY_SHELL As String = "CallShellBackup" ' F5-Aufruf - Shell-Backup

    ''' <summary>
    ''' The LOCFRMRESFKEY names are the command keys used under the local root key FRMRESFKEYS_LOC.
    ''' </summary>
    Const LOCFRMRESFKEY_WRCONFIG As String = "WriteBAKConfigFiles" ' Write Config Files
    Const LOCFRMRESFKEY_CALLSELBATCH As String = "CallSelectedBatch" ' Batch lt Anzeige ausführen
    Const LOCFRMRESFKEY_CALLFIXBATCH As String = "CallFixBatch" ' festliegenden Batch laden
    Const LOCFRMRESFKEY_CALLBAKPROG As String = "CallBackupProg" ' BakupProg aufrufen
    Const LOCFRMRESFKEY_REFRESHFRM As String = "RefreshForm" ' Formular aktualisieren
    ''' <summary>
    ''' This command key is the literal string "Exit".
    ''' </summary>
    Const LOCFRMRESFKEY_EXIT As String = "Exit" ' Formular verlassen


    ' Langauge-Key-Konstanten
    Const LANGUAGEKEY_NOTE As String = "BackupNote~"

    ' CONST's für Local-Texte

    ' CMD-Array Argumente

End Class
