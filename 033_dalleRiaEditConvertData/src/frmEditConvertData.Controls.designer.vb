Partial Class frmEditConvertData
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents lblInfo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents gridConvertData As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents gridProfile As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents gridAVBearb As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuEditOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuProfile As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuProfilDelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAVBearb As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuConvData As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuAVBearbDelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuConvDataDelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuConvDataAddNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAVBearbAddNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuConvDataDelLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuConvDataCopyToAVBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuProfilDelLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuProfilAddNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAVBearbDelLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAVBearbCopyToProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuConvDataCopyToBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAVBearbCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuProfileCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuProfilRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuAVBearbRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuServiceTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormelTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gridFormeln As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents cMnuAdditionalTab As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuAdditionalTabDelFilter As System.Windows.Forms.ToolStripMenuItem
End Class
