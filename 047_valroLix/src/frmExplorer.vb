' Declares the explorer form frmExplorer: a Dispose override, WithEvents references to its menus,
' status labels, toolbar, grid, timer, image lists and background worker, private fields for form
' state, constants used as setting and resource key names, and Win32 shell and user32 function
' declarations. The control fields are declared WithEvents, so event handlers in this class can
' attach to them with Handles clauses. Dispose releases the designer's component container first
' and then hands over to the base form.
Imports System.IO
Imports System.Runtime.InteropServices

Imports C1.Win.C1TrueDBGrid

Imports Microsoft.Win32.TaskScheduler

Imports ProjNetMain

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmExplorer
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the container throws, so the
        ' form's window handle and child controls are still released.
        Try
            ' Managed components are disposed only when disposing is True, which is the explicit
            ' Dispose call. On the finalizer path they may already be collected, so they are left
            ' alone. The Nothing check covers a form whose container was never assigned.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passes the same flag so the base Form follows the same managed-versus-finalizer
            ' rule.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents mnuShowFolders As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFolderUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyToProd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip2 As System.Windows.Forms.StatusStrip
    Friend WithEvents stlActualDir As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeselectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtFind As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents mnuSetBasePath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetTargetPath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowTrgPath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowSrcPath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyAllToProd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblInfo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lblBack As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuEditData As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents cMnuDelelectAll As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The grid type comes from the imported C1.Win.C1TrueDBGrid library, not from
    ''' System.Windows.Forms.
    ''' </summary>
    Friend WithEvents gridProductionFiles As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents mnuDeleteFilter As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers can touch controls
    ''' directly without Invoke.
    ''' </summary>
    Friend WithEvents UpdateTimer As System.Windows.Forms.Timer
    Friend WithEvents mnuRelaeaseToProd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptiToProd As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' BackgroundWorker raises DoWork on a thread-pool thread. When RunWorkerAsync is started from
    ''' the UI thread, ProgressChanged and RunWorkerCompleted are raised back on that thread, which
    ''' is where controls such as progressBar may be updated.
    ''' </summary>
    Friend WithEvents fileBgWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents progressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ImageListCyvelin As System.Windows.Forms.ImageList
    Friend WithEvents stlActualCall As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuCopyToProd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuDeleteFilter As System.Windows.Forms.ToolStripMenuItem

#Region "declaration form splash info"
    Private Const FRM_VERSION As String = "1.0.0.15"
#End Region

#Region "declaration form class data"
    ''' <summary>
    ''' WithEvents on these class-level objects lets Handles clauses bind to events those classes
    ''' raise. The bindings switch automatically whenever a new instance is assigned.
    ''' </summary>
    Private WithEvents cBase As clsAppData
    Private WithEvents FormSettings As clsMySettings
    Private WithEvents ProjSettings As clsMySettings
    Private WithEvents ResF As clsFormRes

    ''' <summary>
    ''' The array stays Nothing until it is assigned, so code reading it must handle the unassigned
    ''' case. Class-level Dim fields are Private.
    ''' </summary>
    Dim aktSelExtension() As String                'rahmen selected extension
    Dim aktSelAppPath As String                       'rahmen dest path
    Dim aktSrcPath As String
    Dim aktTrgPath As String

    Dim progBakPath As String                           'program backup path
    Dim aktOrdner As String                               'rahmen current opened path
    Dim aktBaseDir As String                              'rahmen start path of the explorer

    ''' <summary>
    ''' SortOrder is the System.Windows.Forms enumeration, whose default value is None.
    ''' </summary>
    Dim aktSortingOrder As SortOrder            'rahmen sorting order
    Dim aktSortingColumn As Integer              'rahmen sorting column

    Dim aktDelcode As Integer                           'rahmen code for itemtracking delete

    Dim baseDelCode As Integer
    Dim dtFileList As DataTable

    Dim iSelectOverText As Integer ' initial select all text

    ''' <summary>
    ''' An Integer field starts at 0, which matches neither documented value until it is set.
    ''' </summary>
    Dim iFocusTo As Integer         ' 1:= tree ; 2:= grid
    ''' <summary>
    ''' Starts False when the form is constructed.
    ''' </summary>
    Dim bFirstDisplayDone As Boolean

    Const DEF_DATESORTCOLUMN As Integer = 3
    Const DEF_TEXTSELECT_DELAY As Integer = 2

    Private txtEditor As TextBox
#End Region

#Region "manageSettings"
    Dim iMode_ShowApplMsg As Integer

    Dim flag_PathFromExtern As Boolean
    Dim flag_FolderTreeDisplay As Boolean
    Dim flag_EnableFolderSelect As Boolean
    Dim flag_EnableDeletefunc As Boolean
    Dim flag_LockSizing As Boolean
    Dim flag_NoShowInfo As Boolean

    Dim flag_PrivalixStyle As Boolean
    Dim colorSchemaData As clsColorSchema
    Dim frmSchemaName As String
    Dim gridAltRowColorSetting As String

    Const NACHF_SETTINGS As String = "Nachfertigung"
    Const EXT_RENCOPY_TEMP As String = ".$$$"

    ''' <summary>
    ''' FRMRES_NAME, FRMRESFKEYS_MAIN and FRMRESFKEYS_LOC all hold the same string, so lookups made
    ''' with any of them address the same key.
    ''' </summary>
    Const FRMRES_NAME As String = "ProdFileExplorer"
    Const FRMRES_MSGDISPL As String = "ShowAppMsg"

    Const FRMRES_FOLDERSELECT As String = "EnableFolderSelect"
    Const FRMRES_ENABLEDEL As String = "EnableFileDelete"
    Const FRMRES_FOCUSTO As String = "SetStartFocusTo"
    Const FRMRES_FILEEXT As String = "FileExtension"
    Const FRMRES_FOLDERTREEDISPL As String = "ShowFoldertree"

    Const FRMRES_COPYANDDEL As String = "CopyAndDelete"
    Const FRMRES_GRIDFONTSIZE As String = "GridFontSize"

    Const FRMRES_DISPLSCHEMA As String = "DisplColorSchema"
    Const FRMRES_GRIDALTERNATING As String = "GridAlternatingRowColor"

    Const FRMRESFKEYS_MAIN As String = "ProdFileExplorer"
    Const FRMRESFKEYS_LOC As String = "ProdFileExplorer"
    Const FRMRESFKEY_SHOW As String = "Show"

    Const LOCFRMRESFKEY_SELECTPATH As String = "SelectPath"
    Const LOCFRMRESFKEY_SELECTBASE As String = "SelectBasepath"
    Const LOCFRMRESFKEY_SELECTUSB As String = "SelectUSB"
    Const LOCFRMRESFKEY_SHOWTARGET As String = "ShowTargetpath"
    Const LOCFRMRESFKEY_COPYTOPROD As String = "CopyToProduction"
    Const LOCFRMRESFKEY_COPYALL As String = "CopyAllToProduction"
    Const LOCFRMRESFKEY_FUNCTOPROD As String = "WriteToProduction"

    Const LOCFRMRESFKEY_REFRESHFRM As String = "RefreshForm"
    Const LOCFRMRESFKEY_DESELECTALL As String = "DeSelectAll"
    Const LOCFRMRESFKEY_DELFILTER As String = "DelFilter"
    Const LOCFRMRESFKEY_PATH_UP As String = "PathUp"
    Const LOCFRMRESFKEY_EXIT As String = "Exit"



#End Region

#Region "shell api"
    ''' <summary>
    ''' These are bit flags that are ORed together. For example, SHGFI_ICON Or SHGFI_SMALLICON gives
    ''' &amp;H101 and asks for the small icon handle. SHGFI_LARGEICON is 0, so ORing it in changes
    ''' nothing and large icons are the default. An icon handle returned this way must be released
    ''' with DestroyIcon.
    ''' </summary>
    Private Const SHGFI_ICON As Integer = &H100
    Private Const SHGFI_SMALLICON As Integer = &H1
    Private Const SHGFI_TYPENAME As Integer = &H400
    Private Const SHGFI_LARGEICON As Integer = &H0

    ''' <summary>
    ''' Declare Auto selects the Unicode entry point on Windows NT-based systems. cbFileInfo must be
    ''' the marshalled size of the SHFILEINFO structure, which is filled through the ByRef argument.
    ''' A zero return value signals failure.
    ''' </summary>
    Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr

    ''' <summary>
    ''' Passing a window handle suspends drawing in that window, and passing 0 resumes it. Only one
    ''' window can be locked at a time across the whole system.
    ''' </summary>
    Public Declare Function LockWindowUpdate Lib "user32" (ByVal hwndLock As Integer) As Integer
    ''' <summary>
    ''' Returns the handle of the desktop window.
    ''' </summary>
    Public Declare Function GetDesktopWindow Lib "user32" () As Integer
#End Region

End Class
