Partial Class frmBDAStart
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuPrintUebersicht As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintMeldungen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintProduktionszahlen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProdanzeigeTeilezahlen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gPieceReady As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuProdanzeigeGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProdanzeigeGroupJob As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProdanzeigeGroupProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProdanzeigeGroupColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeileanzeigeGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeileanzeigeGroupJob As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeileanzeigeGroupProfil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeileanzeigeGroupColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeileanzeigeGroupCommission As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeileanzeigeGroupDesignation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSystem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditFaultMsgTexte As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProdanzeigeGroupTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWartung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInsNewMachineFilename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInsNewMachineConnectionstring As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerAktDay As System.Windows.Forms.Timer
    Friend WithEvents prg As System.Windows.Forms.ProgressBar
    Friend WithEvents lblPrg As System.Windows.Forms.Label
    Friend WithEvents C1SuperTooltip1 As C1.Win.C1SuperTooltip.C1SuperTooltip
    Friend WithEvents mnuContextChart As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Scale11ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Scale12ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Scale15ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Scale110ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Scale120ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Scale150ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Scale1100ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMinDate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPlusDate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMinusDate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMaxDate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPlusEintrag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMinusEintrag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuErsterEintrag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLetzterEintrag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintProduktionszeiten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMeldungenSummiert As System.Windows.Forms.ToolStripMenuItem

End Class
