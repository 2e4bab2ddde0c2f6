Partial Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuMacroeditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpEditOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStdParameter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelDeleteCell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelDeleteZeile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelDeleteAllBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelDeleteAllKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelDeleteProfil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelDeleteAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelCalc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelCalcCell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelCalcZeile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelCalcAllBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelCalcAllKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelCalcProfilAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpParaFormelOrganize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuParaEditOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKopfEditOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStdParaErgaenzen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStdParaAngleichen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpErgaenzeStdParameterBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpErgaenzeStdParameterProfil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpErgaenzeStdParameterAllProfil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStdParaAngleichenBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStdParaAngleichenProfil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStdParaAngleichenAllProfil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStahlkorrektur As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNeueEinzelbearbeitung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDupliziereEinzelbearbeitung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpBearbFormelEditSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAendereKontur As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitProfilBildBearb As System.Windows.Forms.SplitContainer
    Friend WithEvents CtrlNetSlideBearb As projNetSlide.ctrlNetSlide
    Friend WithEvents CtrlNetSlideInfo As projNetSlide.ctrlNetSlide
    Friend WithEvents mnuDupliziereEinzelbearbeitungMitPara As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpFormelKopieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpFormelEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
End Class
