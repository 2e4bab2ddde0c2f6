Imports ProjNetMain
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmEditConvertData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is always disposed, even if disposing the
        ' component list throws. When disposing is False the call comes from the finalizer, so the
        ' component list is left alone.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cMnuAdditionalTabDelFormel As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler can use the grids and the
    ''' dataset directly without marshalling.
    ''' </summary>
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents mnuMacroNameTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gridMacroName As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents cMnuAdditionalTabDelMacroName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAdditionalAddMacro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAVBearbCopyToSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuConvDataDelAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAdditionalTabDelKonvert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAdditionalRenMacro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAdditionalNewFormel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAdditionalRenFormel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAdditionalCopyMacro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAdditionalCopyFormel As System.Windows.Forms.ToolStripMenuItem

#Region " Formularbeschreibung"
    '################################################################################################################
    'zugehörige Dateien:
    '
    'frmEditConvertData.vb               erzeugt: frmEditConvertData                       Hauptformular Formulareditor
    '################################################################################################################

#End Region

#Region " Versionstexte"
    '################################################################################################################
    'Formularspezifische Const
    Private Const FRM_VERSION As String = "1.0.0.21"
    '################################################################################################################
    '0.0.33    =  das letzte Digit "ABXX" bestimmt die History
    '1.-       =  Release-Version, Archiv:   aktuell/Release
    '0.0.X      =  Releasesign:
    '#################################################################################################

#End Region

#Region " Declarations"
    Private cBase As clsAppData

    ''' <summary>
    ''' This field is not WithEvents, so none of its events can be handled through Handles clauses.
    ''' </summary>
    Private txtEditor As System.Windows.Forms.TextBox

    Private aktAppPath As String
    Private aktConn As System.Data.OleDb.OleDbConnection

    Private aktEditGrid As String                          'aktuelles Edit Grid auf dem grad geparsed wird

    Private bFirstDisplayDone As Boolean
    Private flag_PrivalixStyle As Boolean

    'Dataset-files
    Private Const dsConvertProfilTabName As String = "TAB_Profile"
    ''' <summary>
    ''' The five table constants, the five adapters and the five loaded flags follow the same order:
    ''' profiles, machining steps, conversion rows, formulas and macro names. Keep the three lists
    ''' aligned when adding or removing a table.
    ''' </summary>
    Private Const dsConvertAVBearbTabName As String = "TAB_AVBearb"
    Private Const dsConvertDataTabName As String = "TAB_Konvert"
    Private Const dsConvertFormelTabName As String = "TAB_Formeln"
    Private Const dsConvertMacroNameTabName As String = "TAB_MacroName"
    Private Const dsConvertTempTab As String = "TempTable"

    Private Const dsCaptionHeight As Integer = 46

    Private dsConvertData As DataSet
    Private adapProfilData As OleDbDataAdapter
    Private adapAVBearbData As OleDbDataAdapter
    Private adapConvertData As OleDbDataAdapter
    Private adapFormelnData As OleDbDataAdapter
    Private adapMacroNameData As OleDbDataAdapter
    ''' <summary>
    ''' Like every Boolean field, these flags are False until code sets them, so a fresh form starts
    ''' with every table flagged as not loaded.
    ''' </summary>
    Private flagProfileLoaded As Boolean
    Private flagAVBearbLoaded As Boolean
    Private flagConvDataLoaded As Boolean
    Private flagFormelnLoaded As Boolean
    Private flagMacroNameLoaded As Boolean

    ''' <summary>
    ''' This also starts as False, so data input is off until it is switched on explicitly.
    ''' </summary>
    Private flagDataInputEnabled As Boolean                 'Enable Data input

    Private flag_BeckhoffStyle As Boolean                   'Beckhoff Filter/Sort/Refresh style
    Private sflagRefreshGridStyle As String                 'eintrag je nach refresh via timer bzw manuell

    Private sLoadedProfil As String
    Private sLoadedColor As String
    Private sLoadedAVBearb As String

    Private flag_LockSizing As Boolean 'form with lock/unlock

    Private infoText As String

    Private colorSchemaData As valroLix.clsColorSchema
    Private frmSchemaName As String

    'FormResourceFilenames1)
    'Section for FormRes Name, 
    Private Const FRMRES_NAME As String = "EditConvertData"
    '2) Section for Formres SearchWordnames
    Private Const FRMRES_DISPLSCHEMA As String = "DisplColorSchema"
    Private Const FRMRES_GRIDFONTSIZE As String = "GridFontSize"

    '3) Shared Filename for FormRes Descriptions: download file Res_file
    '3a) Main FormRes constant for SHARED RES-file
    '(sollte in allen Formularen verwendet werden)
    Private Const FRMRESFKEYS_MAIN As String = "EditConvertData"                    'aus Filename!!
    '3b) Loc FormRes constant for SHARED RES-file
    '(kann in den einzelnen Formularen mehrfach verwendet werden)
    Private Const FRMRESFKEYS_LOC As String = "EditConvertData"                     'aus Filename!!

    '3c) searchWords im Filename (für evtl. Spracherweiterung!!) 
    '(für Forms: Form-oder Modulname!!; kann mehrfach verwendet werden)
    Private Const FRMRESFKEY_SHOW As String = "Show"

    ''' <summary>
    ''' These values are key strings, not display text. Changing one changes which resource entry is
    ''' looked up, not the caption that is shown.
    ''' </summary>
    Private Const LOCFRMRESFKEY_DELFILTER As String = "DelFilter"
    Private Const LOCFRMRESFKEY_REFRESHFRM As String = "RefreshForm"
    Private Const LOCFRMRESFKEY_EXIT As String = "Exit"

    Private Const LOCFRMRESFKEY_ADDPROFIL As String = "AddProfil"
    Private Const LOCFRMRESFKEY_ADDAVBEARB As String = "AddAvBearb"
    Private Const LOCFRMRESFKEY_ADDBEARB As String = "AddBearb"

    Private Const LOCFRMRESFKEY_EDIT As String = "EditCell"
    Private Const LOCFRMRESFKEY_COPY As String = "EditCopy"
    Private Const LOCFRMRESFKEY_DEL As String = "EditDelete"
    Private Const LOCFRMRESFKEY_ENDTAB As String = "ExitSpecialTab"

#End Region

End Class
