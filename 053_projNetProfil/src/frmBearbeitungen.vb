' Holds the state shared by this form's event handlers: menu items and a timer whose events are
' handled through WithEvents, flags for refreshing two grids, data views behind the grids, the
' current selections and a DXF visualisation control.
Imports ProjNetMain
Imports projFIp.clsParaDB
Imports projFIp.clsProfileDB
Imports projNetProfil.clsParameter
Imports projNetProfil.clsEinstellung
Imports projNetProfil.clsConfig
Imports projStyleIcons.clsStyleIcons
Imports projFIp.clsMaterialDB
Imports C1.Win.C1TrueDBGrid
Imports projNetSlide.ctrlNetSlide
Imports projProfilDXFVisu.ctrlProfilDXFVisu.eDXFtool
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents mnuPopUpBearbFormelCalcAllProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelKopieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormelKopieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormelEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents mnuPopUpBearbDelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelCalcProfilKomplettAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLoescheFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUpdateAllZusatzbemerkung As System.Windows.Forms.ToolStripMenuItem

    Private Const focusedDXF As Boolean = True

    Private bRefreshGridKopf As Boolean
    Private bRefreshGridPara As Boolean

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses receive events from these objects; resG and
    ''' resGPara are separate instances of one class.
    ''' </summary>
    Private WithEvents resF As clsFormRes
    Private WithEvents resG As clsGridRes
    Private WithEvents resGPara As clsGridRes

    ''' <summary>
    ''' Starts as an empty string, not Nothing, so comparisons and concatenation work before any
    ''' value is assigned.
    ''' </summary>
    Private aktHersteller As String = ""

    Private gridViewKopf As DataView
    ''' <summary>
    ''' Of the three views, only this one is declared WithEvents, so only its DataView events can be
    ''' handled through Handles clauses.
    ''' </summary>
    Private WithEvents gridViewTab As DataView
    Private gridViewPara As DataView

    ' Pfad
    Private aktPic As String 'selektiert in Bearbeitungstabelle
    Private aktProfPic As String 'selektiert in Profiltabelle

    Private idBearbeitung As String

    Private vBeforeColUpdateArgs As BeforeColUpdateEventArgs

    ''' <summary>
    ''' Not declared WithEvents, so any of its events would need AddHandler.
    ''' </summary>
    Private ctrlProfilDXFVisu As projProfilDXFVisu.ctrlProfilDXFVisu

End Class
