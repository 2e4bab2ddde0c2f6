' Declares the controls, data-access objects and working state of a summary form that shows data
' in grids and a chart. The menu items are declared WithEvents so handler methods can attach to
' them with Handles clauses. Several OleDbDataAdapter fields sit next to one OleDbConnection
' field, and the clsGridRes fields hold the setup for the grids. A bitmap field and a declaration
' of the gdi32 BitBlt function let the form copy its own pixels into an image for printing.
' Dispose releases the designer's component container before the base form.
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain.clsToolKits

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmBDASum
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even when disposing the components throws, so
        ' the form's window handle and child controls are still released.
        Try
            ' When disposing is False the call comes from finalization, so the managed components
            ' container is left alone; it can also be Nothing if no designer component was ever
            ' added to it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers bind to these menu items through Handles clauses, and
    ''' assigning a new object to one of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents mnuTeileanzeigeGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeileanzeigeGroupJob As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeileanzeigeGroupProfil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeileanzeigeGroupColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeileanzeigeGroupCommission As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeileanzeigeGroupDesignation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents C1SuperTooltip1 As C1.Win.C1SuperTooltip.C1SuperTooltip
    Friend WithEvents mnuContextChart As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Scale11ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Scale12ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Scale15ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Scale110ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Scale120ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Scale150ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Scale1100ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintProduktionszeiten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMeldungenSummiert As System.Windows.Forms.ToolStripMenuItem

#Region "    ===  Klassenvariablen  ==="

    '*** Formularklassen

    '*** Griddaten
    Private gResAllg As ProjNetMain.clsGridRes              'Griddaten für den Grid gAllg
    Private gResProd As ProjNetMain.clsGridRes              'Griddaten für den Grid gProd
    Private gResProdStat As ProjNetMain.clsGridRes
    Private gResMeld As ProjNetMain.clsGridRes              'Griddaten für den Grid gMeld  
    Private gResTool As ProjNetMain.clsGridRes
    Private gResToolList As ProjNetMain.clsGridRes
    Private gResPieceReady As ProjNetMain.clsGridRes

    '*** Datenzugriff
    Private conn As OleDb.OleDbConnection
    Private adapFilter As OleDb.OleDbDataAdapter
    Private dsFilter As DataSet
    Private adapProd As OleDb.OleDbDataAdapter
    Private adapMsgDate As OleDb.OleDbDataAdapter
    Private adapMsg As OleDb.OleDbDataAdapter
    Private adapTmp As OleDb.OleDbDataAdapter
    Private adapProdStat As OleDb.OleDbDataAdapter
    Private adapProdTool As OleDb.OleDbDataAdapter
    Private adapProdToollist As OleDb.OleDbDataAdapter
    Private adapPieceReady As OleDb.OleDbDataAdapter

    ''' <summary>
    ''' These scratch objects last as long as the form does, so whatever one method leaves in them
    ''' is still there when another method runs.
    ''' </summary>
    Private com As OleDb.OleDbCommand
    Private ds As DataSet
    Private r As DataRow
    Private t As DataTable


    '*** Formularvariablen
    Private aktDate As Date
    Private prodDauer As Integer
    Private ersterStab As Date
    Private letzterStab As Date
    Private anzTeile As Integer

    '*** Filterlisten
    Private colUser As Collection
    ''' <summary>
    ''' VB Collection objects are indexed from 1, not 0, and looking up an Item by a key that is not
    ''' present throws an exception.
    ''' </summary>
    Private colShift As Collection
    Private colMaschine As Collection
    Private colArea As Collection

    '*** restliche
    Private flagFirstTime As Boolean 'Allererstes Mal wenn der Anwender das Formular öffnet
    ''' <summary>
    ''' This flag is declared as Integer rather than Boolean, so it can hold more than two states.
    ''' </summary>
    Private flagRefresh As Integer

    '*** Chart
    Private series0 As C1.Win.C1Chart.ChartDataSeries
    Private aktSql As String

    '*** Dictionary für ChartSelection
    Private dicWahl As Dictionary(Of String, String)

    '*** Zeitspanne
    Private spanne As enumZeitSpanne


    ' Screenshot of form for the purpose to print.
    Private formImage As System.Drawing.Bitmap
    ' Win32 bitmap copy function
    Private Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Int32, ByVal nYDest As Int32, ByVal nWidth As Int32, ByVal nHeight As Int32, ByVal hdcSrc As IntPtr, ByVal nXSrc As Int32, ByVal nYSrc As Int32, ByVal dwRop As Int32) As Int64

#End Region

End Class
