' Declares the state of the frmBDAStart form. It holds an OLE DB connection and one
' OleDbDataAdapter per data area: filter, production, production status, messages, message dates,
' tools, tool list and finished pieces. Alongside these sit the datasets they fill, a clsGridRes
' for each grid, and the current date range, WHERE and GROUP text, filter collections and lookup
' dictionaries. It also imports the GDI BitBlt function for copying pixel blocks between device
' contexts.
Imports ProjNetMain
Imports ADODB
Imports DAO
Imports C1.C1Excel


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmBDAStart
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies an nWidth by nHeight pixel rectangle from hdcSrc at (nXSrc, nYSrc) to hdcDest at
    ''' (nXDest, nYDest), combining source and destination pixels by the raster-operation code in
    ''' dwRop.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Long

#Region " Windows Form Designer generated code "

    'Benötigt für den Windows Form-Designer
    Private components As System.ComponentModel.IContainer

#End Region

    Private gResAllg As clsGridRes
    Private gResProd As clsGridRes
    Private gResProdStat As clsGridRes
    Private gResMeld As clsGridRes
    Private gResTool As clsGridRes
    Private gResToolList As clsGridRes
    Private gResPieceReady As clsGridRes

    Private conn As OleDb.OleDbConnection

    Private adapFilter As OleDb.OleDbDataAdapter
    Private dsFilter As DataSet

    Private dsMsgDate As DataSet

    Private adapProd As OleDb.OleDbDataAdapter
    Private adapTmp As OleDb.OleDbDataAdapter

    Private adapMsgDate As OleDb.OleDbDataAdapter
    Private adapMsg As OleDb.OleDbDataAdapter
    Private adapProdStat As OleDb.OleDbDataAdapter
    Private adapProdTool As OleDb.OleDbDataAdapter
    Private adapProdToollist As OleDb.OleDbDataAdapter
    Private adapPieceReady As OleDb.OleDbDataAdapter

    Private com As OleDb.OleDbCommand
    Private dsAnz As DataSet
    Private oldDsAnz As DataSet
    Private r As DataRow
    Private t As DataTable

    Private aktDate As Date
    Private aktMinDate As Date
    Private aktMaxDate As Date
    Private aktSetDate As Date

    Private aktWhere As String
    Private aktGroup As String

    Private prodDauer As Integer
    Private ersterStab As Date
    Private letzterStab As Date
    Private anzTeile As Integer

    Private colUser As Collection
    Private colShift As Collection
    Private colMaschine As Collection
    Private colArea As Collection

    ''' <summary>
    ''' Friend, unlike the other three dictionaries, so other code in the same assembly can read and
    ''' change it directly.
    ''' </summary>
    Friend dicDay As Dictionary(Of String, String)
    Private dicWoche As Dictionary(Of String, String)
    Private dicMonat As Dictionary(Of String, String)
    Private dicJahr As Dictionary(Of String, String)

    Private verfuegbarkeit As Integer

    Private series0 As C1.Win.C1Chart.ChartDataSeries

    Private dsMsg As DataSet
    Private tMsg As DataTable

    Private hr As TimeSpan

    Private dicMachine As Dictionary(Of String, String)
    Private dicIndex As Dictionary(Of String, Long)
    Private aktMachine As String

    Private flagRefresh As Integer

    Private formImage As Bitmap

    Private wzb As Integer    'Wartezeit Bediener Min.
    Private anzErr As String
    Private sBediener As String
    Private sSchicht As String
    Private sMachine As String
    Private sArea As String


End Class
