Partial Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKopfdaten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents gridPara As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents gridKopf As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuProfilliste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CtrlNetSlideNC As projNetSlide.ctrlNetSlide
    Friend WithEvents CtrlNetSlideProfil As projNetSlide.ctrlNetSlide
    Friend WithEvents SplitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitKopf As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitProfilBild As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitGrind As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitParam As System.Windows.Forms.SplitContainer
    Friend WithEvents mnuGridParaContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuEditParameter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLoescheParameter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportPara As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGridBearbContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNeueBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLoescheBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportBearbeitung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportBearbWert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportKopfBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGridKopfContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpKopfExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportKopfWert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportGridKopfKopfBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportGridKopfKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportGridKopfBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportParamWert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportAllParamWert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpEditUPR As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents mnuFarbkorrektur As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnuPopUpBearbFormel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormel As System.Windows.Forms.ToolStripMenuItem
End Class
