Partial Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuPopUpBearbFormelEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelCalc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelCalcCell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelCalcAllBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelCalcBearbKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormelEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormelCalc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormelCalcCell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormelCalcKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormelCalcKopfBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelCalcKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelCalcRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyWert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyKopfBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyAllBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKopfCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKopfCopyWert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKopfCopyKopfBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKopfCopyKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKopfCopyAllBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuParaCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyParamWert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyAllParamWert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuParaImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKopfImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBearbImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormelDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelDeleteCell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelDeleteRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelDeleteBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelDeleteKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormelDeleteCell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormelDeleteKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelDeleteAlles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelDeleteAllesVonDiesemProfil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelOrganize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormelOrganuze As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditOnOff As System.Windows.Forms.ToolStripMenuItem
End Class
