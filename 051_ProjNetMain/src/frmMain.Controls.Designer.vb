Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuNCIKanal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents flex As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents SplitMain As SplitContainer
    Friend WithEvents SplitGridPic As SplitContainer
    Friend WithEvents TabMain As TabControl
    Friend WithEvents TabPageMaschdat As TabPage
    Friend WithEvents grid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents TabPageMaschkonst As TabPage
    Friend WithEvents TabPageSPSHand As TabPage
    Friend WithEvents gridDrop As C1.Win.C1TrueDBGrid.C1TrueDBDropdown
    Friend WithEvents mnuContextTree As ContextMenuStrip
    Friend WithEvents mnuContextTreeDelSelect As ToolStripMenuItem
    Friend WithEvents mnuContextExportSelection As ToolStripMenuItem
    Friend WithEvents mnuContextImportDataFromMedia As ToolStripMenuItem
    Friend WithEvents mnuVisibleOnOff As ToolStripMenuItem
    Friend WithEvents mnuEditOnOff As ToolStripMenuItem
    Friend WithEvents mnuContextGrid As ContextMenuStrip
    Friend WithEvents mnuPopUpEditOnOff As ToolStripMenuItem
    Friend WithEvents mnuCNC As ToolStripMenuItem
End Class
