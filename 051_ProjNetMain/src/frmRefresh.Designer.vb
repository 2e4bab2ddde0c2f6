<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRefresh
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRefresh))
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip
        Me.WatchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoginToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LogdateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.imgHand = New System.Windows.Forms.ImageList
        Me.imgMnuFkt01 = New System.Windows.Forms.ImageList
        Me.tmrRefresh = New System.Windows.Forms.Timer
        Me.tmrRegister = New System.Windows.Forms.Timer
        Me.imgMnuFkt02 = New System.Windows.Forms.ImageList
        Me.C1ReportDesigner1 = New C1.Win.C1ReportDesigner.C1ReportDesigner
        Me.imgMnu3 = New System.Windows.Forms.ImageList
        Me.imgEditFrm = New System.Windows.Forms.ImageList
        Me.imgCtrl = New System.Windows.Forms.ImageList
        Me.imgMaschdat = New System.Windows.Forms.ImageList
        Me.imgMaschdat24 = New System.Windows.Forms.ImageList
        Me.imgMaschdat20 = New System.Windows.Forms.ImageList
        Me.imgMaschdat16 = New System.Windows.Forms.ImageList
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = ".Net HMI"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WatchToolStripMenuItem, Me.LoginToolStripMenuItem, Me.LogdateiToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(147, 70)
        '
        'WatchToolStripMenuItem
        '
        Me.WatchToolStripMenuItem.Name = "WatchToolStripMenuItem"
        Me.WatchToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.WatchToolStripMenuItem.Text = "Watchlist"
        '
        'LoginToolStripMenuItem
        '
        Me.LoginToolStripMenuItem.Name = "LoginToolStripMenuItem"
        Me.LoginToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.LoginToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.LoginToolStripMenuItem.Text = "Login"
        '
        'LogdateiToolStripMenuItem
        '
        Me.LogdateiToolStripMenuItem.Name = "LogdateiToolStripMenuItem"
        Me.LogdateiToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.LogdateiToolStripMenuItem.Text = "Logdatei"
        '
        'imgHand
        '
        Me.imgHand.ImageStream = CType(resources.GetObject("imgHand.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgHand.TransparentColor = System.Drawing.Color.Transparent
        Me.imgHand.Images.SetKeyName(0, "Tastend.png")
        Me.imgHand.Images.SetKeyName(1, "Rastend.png")
        Me.imgHand.Images.SetKeyName(2, "Rastend100.png")
        Me.imgHand.Images.SetKeyName(3, "Tastend100.png")
        Me.imgHand.Images.SetKeyName(4, "Pfeil")
        Me.imgHand.Images.SetKeyName(5, "HFTSETBIT")
        Me.imgHand.Images.SetKeyName(6, "Freigabe0")
        Me.imgHand.Images.SetKeyName(7, "Freigabe1")
        Me.imgHand.Images.SetKeyName(8, "Freigabe2")
        Me.imgHand.Images.SetKeyName(9, "Freigabe3")
        Me.imgHand.Images.SetKeyName(10, "Freigabe4")
        Me.imgHand.Images.SetKeyName(11, "Freigabe5")
        Me.imgHand.Images.SetKeyName(12, "Freigabe6")
        Me.imgHand.Images.SetKeyName(13, "Freigabe7")
        Me.imgHand.Images.SetKeyName(14, "Leer")
        Me.imgHand.Images.SetKeyName(15, "Input.png")
        Me.imgHand.Images.SetKeyName(16, "Rastend")
        Me.imgHand.Images.SetKeyName(17, "Tastend")
        '
        'imgMnuFkt01
        '
        Me.imgMnuFkt01.ImageStream = CType(resources.GetObject("imgMnuFkt01.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgMnuFkt01.TransparentColor = System.Drawing.Color.Transparent
        Me.imgMnuFkt01.Images.SetKeyName(0, "HFTSETBIT")
        Me.imgMnuFkt01.Images.SetKeyName(1, "Table")
        Me.imgMnuFkt01.Images.SetKeyName(2, "Folder")
        Me.imgMnuFkt01.Images.SetKeyName(3, "FolderBlue")
        Me.imgMnuFkt01.Images.SetKeyName(4, "FolderYellow")
        Me.imgMnuFkt01.Images.SetKeyName(5, "AchsMinFast")
        Me.imgMnuFkt01.Images.SetKeyName(6, "AchsMinSlow")
        Me.imgMnuFkt01.Images.SetKeyName(7, "AchsMaxSlow")
        Me.imgMnuFkt01.Images.SetKeyName(8, "AchsMaxFast")
        Me.imgMnuFkt01.Images.SetKeyName(9, "AchsStart")
        Me.imgMnuFkt01.Images.SetKeyName(10, "AchsStop")
        Me.imgMnuFkt01.Images.SetKeyName(11, "AchsReset")
        Me.imgMnuFkt01.Images.SetKeyName(12, "AchsEichen")
        Me.imgMnuFkt01.Images.SetKeyName(13, "Ende")
        Me.imgMnuFkt01.Images.SetKeyName(14, "Freigabe0")
        Me.imgMnuFkt01.Images.SetKeyName(15, "Stop")
        Me.imgMnuFkt01.Images.SetKeyName(16, "Starttext")
        Me.imgMnuFkt01.Images.SetKeyName(17, "GrPos")
        Me.imgMnuFkt01.Images.SetKeyName(18, "Ein")
        Me.imgMnuFkt01.Images.SetKeyName(19, "Start")
        Me.imgMnuFkt01.Images.SetKeyName(20, "Autom")
        Me.imgMnuFkt01.Images.SetKeyName(21, "StepEinAus")
        Me.imgMnuFkt01.Images.SetKeyName(22, "StepWeiter")
        Me.imgMnuFkt01.Images.SetKeyName(23, "OK")
        Me.imgMnuFkt01.Images.SetKeyName(24, "Help")
        Me.imgMnuFkt01.Images.SetKeyName(25, "Minus")
        Me.imgMnuFkt01.Images.SetKeyName(26, "Plus")
        Me.imgMnuFkt01.Images.SetKeyName(27, "Plus10")
        Me.imgMnuFkt01.Images.SetKeyName(28, "Minus10")
        Me.imgMnuFkt01.Images.SetKeyName(29, "Download1")
        Me.imgMnuFkt01.Images.SetKeyName(30, "NOK")
        Me.imgMnuFkt01.Images.SetKeyName(31, "Detail")
        Me.imgMnuFkt01.Images.SetKeyName(32, "Info")
        Me.imgMnuFkt01.Images.SetKeyName(33, "Warn")
        Me.imgMnuFkt01.Images.SetKeyName(34, "Error")
        Me.imgMnuFkt01.Images.SetKeyName(35, "User")
        Me.imgMnuFkt01.Images.SetKeyName(36, "Language")
        Me.imgMnuFkt01.Images.SetKeyName(37, "Login")
        Me.imgMnuFkt01.Images.SetKeyName(38, "ScanTPY")
        Me.imgMnuFkt01.Images.SetKeyName(39, "Logdatei")
        Me.imgMnuFkt01.Images.SetKeyName(40, "Resource")
        Me.imgMnuFkt01.Images.SetKeyName(41, "About")
        Me.imgMnuFkt01.Images.SetKeyName(42, "Watch")
        Me.imgMnuFkt01.Images.SetKeyName(43, "Print")
        Me.imgMnuFkt01.Images.SetKeyName(44, "ShutDown")
        Me.imgMnuFkt01.Images.SetKeyName(45, "update")
        Me.imgMnuFkt01.Images.SetKeyName(46, "checked")
        Me.imgMnuFkt01.Images.SetKeyName(47, "unchecked")
        Me.imgMnuFkt01.Images.SetKeyName(48, "EditToolTips")
        Me.imgMnuFkt01.Images.SetKeyName(49, "Exit")
        Me.imgMnuFkt01.Images.SetKeyName(50, "Favorites")
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 1000
        '
        'tmrRegister
        '
        Me.tmrRegister.Enabled = True
        Me.tmrRegister.Interval = 4000
        '
        'imgMnuFkt02
        '
        Me.imgMnuFkt02.ImageStream = CType(resources.GetObject("imgMnuFkt02.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgMnuFkt02.TransparentColor = System.Drawing.Color.Transparent
        Me.imgMnuFkt02.Images.SetKeyName(0, "mnuTmpHelp")
        Me.imgMnuFkt02.Images.SetKeyName(1, "mnuEnde")
        Me.imgMnuFkt02.Images.SetKeyName(2, "mnuAchshand")
        Me.imgMnuFkt02.Images.SetKeyName(3, "mnuSave")
        Me.imgMnuFkt02.Images.SetKeyName(4, "mnuMaschine")
        Me.imgMnuFkt02.Images.SetKeyName(5, "mnuExit")
        Me.imgMnuFkt02.Images.SetKeyName(6, "mnuProfildaten")
        Me.imgMnuFkt02.Images.SetKeyName(7, "mnuTeileverfolgung")
        Me.imgMnuFkt02.Images.SetKeyName(8, "mnuBDA")
        Me.imgMnuFkt02.Images.SetKeyName(9, "mnuNachfertigung")
        Me.imgMnuFkt02.Images.SetKeyName(10, "mnuProduktionsdaten")
        Me.imgMnuFkt02.Images.SetKeyName(11, "mnuMeldungen")
        Me.imgMnuFkt02.Images.SetKeyName(12, "mnuMaschdat")
        Me.imgMnuFkt02.Images.SetKeyName(13, "mnuSPSHand")
        Me.imgMnuFkt02.Images.SetKeyName(14, "mnuMaschKonst")
        Me.imgMnuFkt02.Images.SetKeyName(15, "mnuSpsError")
        Me.imgMnuFkt02.Images.SetKeyName(16, "mnuWatch")
        Me.imgMnuFkt02.Images.SetKeyName(17, "mnuResource")
        Me.imgMnuFkt02.Images.SetKeyName(18, "mnuAnlagenStatus")
        Me.imgMnuFkt02.Images.SetKeyName(19, "mnuLadeAuftrag")
        Me.imgMnuFkt02.Images.SetKeyName(20, "System")
        Me.imgMnuFkt02.Images.SetKeyName(21, "Login")
        Me.imgMnuFkt02.Images.SetKeyName(22, "Language")
        Me.imgMnuFkt02.Images.SetKeyName(23, "Logdatei")
        Me.imgMnuFkt02.Images.SetKeyName(24, "mnuRegisterVB6")
        Me.imgMnuFkt02.Images.SetKeyName(25, "mnuPLC")
        Me.imgMnuFkt02.Images.SetKeyName(26, "mnuPLCComm")
        Me.imgMnuFkt02.Images.SetKeyName(27, "mnuSave")
        Me.imgMnuFkt02.Images.SetKeyName(28, "mnuDynForms")
        Me.imgMnuFkt02.Images.SetKeyName(29, "mnuSettings")
        Me.imgMnuFkt02.Images.SetKeyName(30, "mnuGrid")
        Me.imgMnuFkt02.Images.SetKeyName(31, "mnuLanguageResource")
        Me.imgMnuFkt02.Images.SetKeyName(32, "mnuSoftwareUpdate")
        Me.imgMnuFkt02.Images.SetKeyName(33, "ScanTPY")
        Me.imgMnuFkt02.Images.SetKeyName(34, "PLCError")
        Me.imgMnuFkt02.Images.SetKeyName(35, "PLCHand")
        Me.imgMnuFkt02.Images.SetKeyName(36, "Resource")
        Me.imgMnuFkt02.Images.SetKeyName(37, "Login")
        '
        'C1ReportDesigner1
        '
        Me.C1ReportDesigner1.Location = New System.Drawing.Point(0, 0)
        Me.C1ReportDesigner1.Name = "C1ReportDesigner1"
        Me.C1ReportDesigner1.Size = New System.Drawing.Size(0, 0)
        Me.C1ReportDesigner1.TabIndex = 0
        Me.C1ReportDesigner1.Text = "C1ReportDesigner1"
        Me.C1ReportDesigner1.ZoomFactor = 1.0!
        '
        'imgMnu3
        '
        Me.imgMnu3.ImageStream = CType(resources.GetObject("imgMnu3.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgMnu3.TransparentColor = System.Drawing.Color.Transparent
        Me.imgMnu3.Images.SetKeyName(0, "About.png")
        Me.imgMnu3.Images.SetKeyName(1, "AchsEichen.png")
        Me.imgMnu3.Images.SetKeyName(2, "AchsMaxFast.png")
        Me.imgMnu3.Images.SetKeyName(3, "AchsMaxSlow.png")
        Me.imgMnu3.Images.SetKeyName(4, "AchsMinFast.png")
        Me.imgMnu3.Images.SetKeyName(5, "AchsMinSlow.png")
        Me.imgMnu3.Images.SetKeyName(6, "AchsReset.png")
        Me.imgMnu3.Images.SetKeyName(7, "AchsStart.png")
        Me.imgMnu3.Images.SetKeyName(8, "AchsStop.png")
        Me.imgMnu3.Images.SetKeyName(9, "AddFormula.png")
        Me.imgMnu3.Images.SetKeyName(10, "AddKey.png")
        Me.imgMnu3.Images.SetKeyName(11, "addpart.png")
        Me.imgMnu3.Images.SetKeyName(12, "AddRow.png")
        Me.imgMnu3.Images.SetKeyName(13, "AddSelection.png")
        Me.imgMnu3.Images.SetKeyName(14, "BDA.png")
        Me.imgMnu3.Images.SetKeyName(15, "Bearb.png")
        Me.imgMnu3.Images.SetKeyName(16, "BearbeitungsZahlen.png")
        Me.imgMnu3.Images.SetKeyName(17, "ButtonCheck.png")
        Me.imgMnu3.Images.SetKeyName(18, "ButtonOK.png")
        Me.imgMnu3.Images.SetKeyName(19, "CalcAllProfil.png")
        Me.imgMnu3.Images.SetKeyName(20, "CalcProfil.png")
        Me.imgMnu3.Images.SetKeyName(21, "Calculator.png")
        Me.imgMnu3.Images.SetKeyName(22, "CalendarDayView.png")
        Me.imgMnu3.Images.SetKeyName(23, "CalendarMonthview.png")
        Me.imgMnu3.Images.SetKeyName(24, "CalendarYearView.png")
        Me.imgMnu3.Images.SetKeyName(25, "Chart.png")
        Me.imgMnu3.Images.SetKeyName(26, "checked.png")
        Me.imgMnu3.Images.SetKeyName(27, "CNC.png")
        Me.imgMnu3.Images.SetKeyName(28, "Copy.png")
        Me.imgMnu3.Images.SetKeyName(29, "CopyRelease.png")
        Me.imgMnu3.Images.SetKeyName(30, "DataBars.png")
        Me.imgMnu3.Images.SetKeyName(31, "DataEdit.png")
        Me.imgMnu3.Images.SetKeyName(32, "DataEnable.png")
        Me.imgMnu3.Images.SetKeyName(33, "DataJobs.png")
        Me.imgMnu3.Images.SetKeyName(34, "DataJobsFertig.png")
        Me.imgMnu3.Images.SetKeyName(35, "DataProfiles.png")
        Me.imgMnu3.Images.SetKeyName(36, "DataStorno.png")
        Me.imgMnu3.Images.SetKeyName(37, "DatenFreigeben.png")
        Me.imgMnu3.Images.SetKeyName(38, "DayBegin.png")
        Me.imgMnu3.Images.SetKeyName(39, "DayEnd.png")
        Me.imgMnu3.Images.SetKeyName(40, "DayLeft.png")
        Me.imgMnu3.Images.SetKeyName(41, "DayRight.png")
        Me.imgMnu3.Images.SetKeyName(42, "delete.png")
        Me.imgMnu3.Images.SetKeyName(43, "DeleteBroken.png")
        Me.imgMnu3.Images.SetKeyName(44, "DeleteMissing.png")
        Me.imgMnu3.Images.SetKeyName(45, "DeleteRow.png")
        Me.imgMnu3.Images.SetKeyName(46, "DeleteSelection.png")
        Me.imgMnu3.Images.SetKeyName(47, "DelMachine.png")
        Me.imgMnu3.Images.SetKeyName(48, "DeselectAll.png")
        Me.imgMnu3.Images.SetKeyName(49, "Download.png")
        Me.imgMnu3.Images.SetKeyName(50, "Download1.png")
        Me.imgMnu3.Images.SetKeyName(51, "Drucken.png")
        Me.imgMnu3.Images.SetKeyName(52, "edit.png")
        Me.imgMnu3.Images.SetKeyName(53, "EditFile.png")
        Me.imgMnu3.Images.SetKeyName(54, "EditFormula.png")
        Me.imgMnu3.Images.SetKeyName(55, "EditList.png")
        Me.imgMnu3.Images.SetKeyName(56, "EditRow.png")
        Me.imgMnu3.Images.SetKeyName(57, "EditToolTips.png")
        Me.imgMnu3.Images.SetKeyName(58, "Einfuegen.png")
        Me.imgMnu3.Images.SetKeyName(59, "Ende.png")
        Me.imgMnu3.Images.SetKeyName(60, "Error.png")
        Me.imgMnu3.Images.SetKeyName(61, "Excel.png")
        Me.imgMnu3.Images.SetKeyName(62, "Exit.png")
        Me.imgMnu3.Images.SetKeyName(63, "ExportData (2).png")
        Me.imgMnu3.Images.SetKeyName(64, "ExportData.png")
        Me.imgMnu3.Images.SetKeyName(65, "ExportData1.png")
        Me.imgMnu3.Images.SetKeyName(66, "Favorites.png")
        Me.imgMnu3.Images.SetKeyName(67, "FileCopy.png")
        Me.imgMnu3.Images.SetKeyName(68, "Filter.png")
        Me.imgMnu3.Images.SetKeyName(69, "FilterDelete.png")
        Me.imgMnu3.Images.SetKeyName(70, "Folder.png")
        Me.imgMnu3.Images.SetKeyName(71, "Formel.png")
        Me.imgMnu3.Images.SetKeyName(72, "FormFilling.png")
        Me.imgMnu3.Images.SetKeyName(73, "GenerateJob.png")
        Me.imgMnu3.Images.SetKeyName(74, "GrPos.png")
        Me.imgMnu3.Images.SetKeyName(75, "Help.png")
        Me.imgMnu3.Images.SetKeyName(76, "HFTSETBIT.png")
        Me.imgMnu3.Images.SetKeyName(77, "ImportConvert.png")
        Me.imgMnu3.Images.SetKeyName(78, "ImportData.png")
        Me.imgMnu3.Images.SetKeyName(79, "Info.png")
        Me.imgMnu3.Images.SetKeyName(80, "InsMachine.png")
        Me.imgMnu3.Images.SetKeyName(81, "JobsDelete.png")
        Me.imgMnu3.Images.SetKeyName(82, "JobsSum.png")
        Me.imgMnu3.Images.SetKeyName(83, "Kopf.png")
        Me.imgMnu3.Images.SetKeyName(84, "KopfBearb.png")
        Me.imgMnu3.Images.SetKeyName(85, "LadeAuftrag.png")
        Me.imgMnu3.Images.SetKeyName(86, "Language.png")
        Me.imgMnu3.Images.SetKeyName(87, "LoescheFilter.png")
        Me.imgMnu3.Images.SetKeyName(88, "Logdatei.png")
        Me.imgMnu3.Images.SetKeyName(89, "Login.png")
        Me.imgMnu3.Images.SetKeyName(90, "Machine.png")
        Me.imgMnu3.Images.SetKeyName(91, "MacroEdit.png")
        Me.imgMnu3.Images.SetKeyName(92, "Maschdat1.png")
        Me.imgMnu3.Images.SetKeyName(93, "Maschdat2.png")
        Me.imgMnu3.Images.SetKeyName(94, "Maschdat3.png")
        Me.imgMnu3.Images.SetKeyName(95, "Maschdat4.png")
        Me.imgMnu3.Images.SetKeyName(96, "Maschdat5.png")
        Me.imgMnu3.Images.SetKeyName(97, "Maschdat6.png")
        Me.imgMnu3.Images.SetKeyName(98, "Maschdat7.png")
        Me.imgMnu3.Images.SetKeyName(99, "MaxCounter.png")
        Me.imgMnu3.Images.SetKeyName(100, "MaxTime.png")
        Me.imgMnu3.Images.SetKeyName(101, "Mdb.png")
        Me.imgMnu3.Images.SetKeyName(102, "MeldeSummen.png")
        Me.imgMnu3.Images.SetKeyName(103, "Meldungen.png")
        Me.imgMnu3.Images.SetKeyName(104, "Memo.png")
        Me.imgMnu3.Images.SetKeyName(105, "MessageError.png")
        Me.imgMnu3.Images.SetKeyName(106, "mnuAchsHand.png")
        Me.imgMnu3.Images.SetKeyName(107, "mnuAnlagenstatus.png")
        Me.imgMnu3.Images.SetKeyName(108, "mnuBDA.png")
        Me.imgMnu3.Images.SetKeyName(109, "mnuColumnStyle.png")
        Me.imgMnu3.Images.SetKeyName(110, "mnuDelete.png")
        Me.imgMnu3.Images.SetKeyName(111, "mnuDeleteFilter.png")
        Me.imgMnu3.Images.SetKeyName(112, "mnuDeleteUnusedColumns.png")
        Me.imgMnu3.Images.SetKeyName(113, "mnuDeleteUser.png")
        Me.imgMnu3.Images.SetKeyName(114, "mnuDynForms.png")
        Me.imgMnu3.Images.SetKeyName(115, "mnuEdit.png")
        Me.imgMnu3.Images.SetKeyName(116, "mnuEditUser.png")
        Me.imgMnu3.Images.SetKeyName(117, "mnuEnde.png")
        Me.imgMnu3.Images.SetKeyName(118, "mnuExit.png")
        Me.imgMnu3.Images.SetKeyName(119, "mnuExport.png")
        Me.imgMnu3.Images.SetKeyName(120, "mnuGrid.png")
        Me.imgMnu3.Images.SetKeyName(121, "mnuGridStyle.png")
        Me.imgMnu3.Images.SetKeyName(122, "mnuImport.png")
        Me.imgMnu3.Images.SetKeyName(123, "mnuLadeAuftrag.png")
        Me.imgMnu3.Images.SetKeyName(124, "mnuLanguageResource.png")
        Me.imgMnu3.Images.SetKeyName(125, "mnuMaschdat.png")
        Me.imgMnu3.Images.SetKeyName(126, "mnuMaschine.png")
        Me.imgMnu3.Images.SetKeyName(127, "mnuMaschKonst.png")
        Me.imgMnu3.Images.SetKeyName(128, "mnuMeldungen.png")
        Me.imgMnu3.Images.SetKeyName(129, "mnuNachfertigung.png")
        Me.imgMnu3.Images.SetKeyName(130, "mnuNewUser.png")
        Me.imgMnu3.Images.SetKeyName(131, "mnuPLC.png")
        Me.imgMnu3.Images.SetKeyName(132, "mnuPLCComm.png")
        Me.imgMnu3.Images.SetKeyName(133, "mnuPrint.png")
        Me.imgMnu3.Images.SetKeyName(134, "mnuProduktionsdaten.png")
        Me.imgMnu3.Images.SetKeyName(135, "mnuProfildaten.png")
        Me.imgMnu3.Images.SetKeyName(136, "mnuRefresh.png")
        Me.imgMnu3.Images.SetKeyName(137, "mnuRegisterCB6.png")
        Me.imgMnu3.Images.SetKeyName(138, "mnuResource.png")
        Me.imgMnu3.Images.SetKeyName(139, "mnuSave.png")
        Me.imgMnu3.Images.SetKeyName(140, "mnuSave1.png")
        Me.imgMnu3.Images.SetKeyName(141, "mnuSettings.png")
        Me.imgMnu3.Images.SetKeyName(142, "mnuSoftwareUpdate.png")
        Me.imgMnu3.Images.SetKeyName(143, "mnuSPSError.png")
        Me.imgMnu3.Images.SetKeyName(144, "mnuSPSHand.png")
        Me.imgMnu3.Images.SetKeyName(145, "mnuTeileverfolgung.png")
        Me.imgMnu3.Images.SetKeyName(146, "mnuTmpHelp.png")
        Me.imgMnu3.Images.SetKeyName(147, "mnuWatch.png")
        Me.imgMnu3.Images.SetKeyName(148, "Nachfertigung.png")
        Me.imgMnu3.Images.SetKeyName(149, "NachfertigungDelete.png")
        Me.imgMnu3.Images.SetKeyName(150, "NCI.png")
        Me.imgMnu3.Images.SetKeyName(151, "NeueFarbe.png")
        Me.imgMnu3.Images.SetKeyName(152, "NeuesProfil.png")
        Me.imgMnu3.Images.SetKeyName(153, "NewBar.png")
        Me.imgMnu3.Images.SetKeyName(154, "NewMaint.png")
        Me.imgMnu3.Images.SetKeyName(155, "NewPiece.png")
        Me.imgMnu3.Images.SetKeyName(156, "NOK.png")
        Me.imgMnu3.Images.SetKeyName(157, "Ok.png")
        Me.imgMnu3.Images.SetKeyName(158, "Organize.png")
        Me.imgMnu3.Images.SetKeyName(159, "PageDown.png")
        Me.imgMnu3.Images.SetKeyName(160, "PageUp.png")
        Me.imgMnu3.Images.SetKeyName(161, "PauseStart.png")
        Me.imgMnu3.Images.SetKeyName(162, "picture.png")
        Me.imgMnu3.Images.SetKeyName(163, "Plotter.png")
        Me.imgMnu3.Images.SetKeyName(164, "Plus.png")
        Me.imgMnu3.Images.SetKeyName(165, "Print.png")
        Me.imgMnu3.Images.SetKeyName(166, "PrintAgain.png")
        Me.imgMnu3.Images.SetKeyName(167, "Produktionsdaten.png")
        Me.imgMnu3.Images.SetKeyName(168, "ProduktionsdatenZahlen.png")
        Me.imgMnu3.Images.SetKeyName(169, "Profildaten.png")
        Me.imgMnu3.Images.SetKeyName(170, "ProfildatenEditBearb.png")
        Me.imgMnu3.Images.SetKeyName(171, "ProfildatenEditFarbe.png")
        Me.imgMnu3.Images.SetKeyName(172, "ProfildatenEditKopf.png")
        Me.imgMnu3.Images.SetKeyName(173, "ProfildatenStahl.png")
        Me.imgMnu3.Images.SetKeyName(174, "ProfilListe.png")
        Me.imgMnu3.Images.SetKeyName(175, "refresh.png")
        Me.imgMnu3.Images.SetKeyName(176, "RefreshZusatzbem.png")
        Me.imgMnu3.Images.SetKeyName(177, "Rename.png")
        Me.imgMnu3.Images.SetKeyName(178, "Resource.png")
        Me.imgMnu3.Images.SetKeyName(179, "Save.png")
        Me.imgMnu3.Images.SetKeyName(180, "SaveData.png")
        Me.imgMnu3.Images.SetKeyName(181, "SaveToDisk.png")
        Me.imgMnu3.Images.SetKeyName(182, "ScanTPY.png")
        Me.imgMnu3.Images.SetKeyName(183, "select.png")
        Me.imgMnu3.Images.SetKeyName(184, "SelectAll.png")
        Me.imgMnu3.Images.SetKeyName(185, "SetMachine.png")
        Me.imgMnu3.Images.SetKeyName(186, "Shutdown.png")
        Me.imgMnu3.Images.SetKeyName(187, "Shutdown1.png")
        Me.imgMnu3.Images.SetKeyName(188, "SortierungLos.png")
        Me.imgMnu3.Images.SetKeyName(189, "SortierungProfil.png")
        Me.imgMnu3.Images.SetKeyName(190, "SortToolNo.png")
        Me.imgMnu3.Images.SetKeyName(191, "SortWartung.png")
        Me.imgMnu3.Images.SetKeyName(192, "Start.png")
        Me.imgMnu3.Images.SetKeyName(193, "Step.png")
        Me.imgMnu3.Images.SetKeyName(194, "StepEinAus.png")
        Me.imgMnu3.Images.SetKeyName(195, "Stepweiter.png")
        Me.imgMnu3.Images.SetKeyName(196, "Stop.png")
        Me.imgMnu3.Images.SetKeyName(197, "Suche.png")
        Me.imgMnu3.Images.SetKeyName(198, "SummTrend.png")
        Me.imgMnu3.Images.SetKeyName(199, "System.png")
        Me.imgMnu3.Images.SetKeyName(200, "TeileZahlen.png")
        Me.imgMnu3.Images.SetKeyName(201, "TerminDelete.png")
        Me.imgMnu3.Images.SetKeyName(202, "Trend.png")
        Me.imgMnu3.Images.SetKeyName(203, "unchecked.png")
        Me.imgMnu3.Images.SetKeyName(204, "User.png")
        Me.imgMnu3.Images.SetKeyName(205, "ViewDetails.png")
        Me.imgMnu3.Images.SetKeyName(206, "Wartung.png")
        Me.imgMnu3.Images.SetKeyName(207, "Wartung1.png")
        Me.imgMnu3.Images.SetKeyName(208, "Wartung32.png")
        Me.imgMnu3.Images.SetKeyName(209, "WartungDone.png")
        Me.imgMnu3.Images.SetKeyName(210, "WartungDone1.png")
        Me.imgMnu3.Images.SetKeyName(211, "WartungsZahlen.png")
        Me.imgMnu3.Images.SetKeyName(212, "WartungsZahlen1.png")
        Me.imgMnu3.Images.SetKeyName(213, "Watch.png")
        Me.imgMnu3.Images.SetKeyName(214, "Wert.png")
        Me.imgMnu3.Images.SetKeyName(215, "Zelle.png")
        Me.imgMnu3.Images.SetKeyName(216, "ZoomIn.png")
        Me.imgMnu3.Images.SetKeyName(217, "ZoomOneToOne.png")
        '
        'imgEditFrm
        '
        Me.imgEditFrm.ImageStream = CType(resources.GetObject("imgEditFrm.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgEditFrm.TransparentColor = System.Drawing.Color.Transparent
        Me.imgEditFrm.Images.SetKeyName(0, "ButtonOld")
        Me.imgEditFrm.Images.SetKeyName(1, "Button")
        Me.imgEditFrm.Images.SetKeyName(2, "ButtonPLCFkt")
        Me.imgEditFrm.Images.SetKeyName(3, "PLCFkt")
        Me.imgEditFrm.Images.SetKeyName(4, "Visible")
        Me.imgEditFrm.Images.SetKeyName(5, "ButtonDown")
        Me.imgEditFrm.Images.SetKeyName(6, "LICHTEIN")
        Me.imgEditFrm.Images.SetKeyName(7, "Form")
        Me.imgEditFrm.Images.SetKeyName(8, "Image")
        Me.imgEditFrm.Images.SetKeyName(9, "Locked")
        Me.imgEditFrm.Images.SetKeyName(10, "UserFkt")
        Me.imgEditFrm.Images.SetKeyName(11, "Menu")
        Me.imgEditFrm.Images.SetKeyName(12, "UserRights")
        Me.imgEditFrm.Images.SetKeyName(13, "Msg")
        Me.imgEditFrm.Images.SetKeyName(14, "SubMenu")
        '
        'imgCtrl
        '
        Me.imgCtrl.ImageStream = CType(resources.GetObject("imgCtrl.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgCtrl.TransparentColor = System.Drawing.Color.Transparent
        Me.imgCtrl.Images.SetKeyName(0, "HFTSETBIT")
        Me.imgCtrl.Images.SetKeyName(1, "Ende")
        Me.imgCtrl.Images.SetKeyName(2, "OK")
        Me.imgCtrl.Images.SetKeyName(3, "Help")
        Me.imgCtrl.Images.SetKeyName(4, "Minus")
        Me.imgCtrl.Images.SetKeyName(5, "Plus")
        Me.imgCtrl.Images.SetKeyName(6, "Plus10")
        Me.imgCtrl.Images.SetKeyName(7, "Minus10")
        Me.imgCtrl.Images.SetKeyName(8, "NOK")
        Me.imgCtrl.Images.SetKeyName(9, "Detail")
        Me.imgCtrl.Images.SetKeyName(10, "Info")
        Me.imgCtrl.Images.SetKeyName(11, "Warn")
        Me.imgCtrl.Images.SetKeyName(12, "Error")
        '
        'imgMaschdat
        '
        Me.imgMaschdat.ImageStream = CType(resources.GetObject("imgMaschdat.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgMaschdat.TransparentColor = System.Drawing.Color.Transparent
        Me.imgMaschdat.Images.SetKeyName(0, "Maschdat1.png")
        Me.imgMaschdat.Images.SetKeyName(1, "Maschdat2.png")
        Me.imgMaschdat.Images.SetKeyName(2, "Maschdat3.png")
        Me.imgMaschdat.Images.SetKeyName(3, "Maschdat4.png")
        Me.imgMaschdat.Images.SetKeyName(4, "Maschdat5.png")
        Me.imgMaschdat.Images.SetKeyName(5, "Maschdat6.png")
        Me.imgMaschdat.Images.SetKeyName(6, "Maschdat7.png")
        Me.imgMaschdat.Images.SetKeyName(7, "ButtonDown")
        '
        'imgMaschdat24
        '
        Me.imgMaschdat24.ImageStream = CType(resources.GetObject("imgMaschdat24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgMaschdat24.TransparentColor = System.Drawing.Color.Transparent
        Me.imgMaschdat24.Images.SetKeyName(0, "Maschdat1.png")
        Me.imgMaschdat24.Images.SetKeyName(1, "Maschdat2.png")
        Me.imgMaschdat24.Images.SetKeyName(2, "Maschdat3.png")
        Me.imgMaschdat24.Images.SetKeyName(3, "Maschdat4.png")
        Me.imgMaschdat24.Images.SetKeyName(4, "Maschdat5.png")
        Me.imgMaschdat24.Images.SetKeyName(5, "Maschdat6.png")
        Me.imgMaschdat24.Images.SetKeyName(6, "Maschdat7.png")
        Me.imgMaschdat24.Images.SetKeyName(7, "ButtonDown")
        '
        'imgMaschdat20
        '
        Me.imgMaschdat20.ImageStream = CType(resources.GetObject("imgMaschdat20.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgMaschdat20.TransparentColor = System.Drawing.Color.Transparent
        Me.imgMaschdat20.Images.SetKeyName(0, "Maschdat1.png")
        Me.imgMaschdat20.Images.SetKeyName(1, "Maschdat2.png")
        Me.imgMaschdat20.Images.SetKeyName(2, "Maschdat3.png")
        Me.imgMaschdat20.Images.SetKeyName(3, "Maschdat4.png")
        Me.imgMaschdat20.Images.SetKeyName(4, "Maschdat5.png")
        Me.imgMaschdat20.Images.SetKeyName(5, "Maschdat6.png")
        Me.imgMaschdat20.Images.SetKeyName(6, "Maschdat7.png")
        Me.imgMaschdat20.Images.SetKeyName(7, "ButtonDown")
        '
        'imgMaschdat16
        '
        Me.imgMaschdat16.ImageStream = CType(resources.GetObject("imgMaschdat16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgMaschdat16.TransparentColor = System.Drawing.Color.Transparent
        Me.imgMaschdat16.Images.SetKeyName(0, "Maschdat1.png")
        Me.imgMaschdat16.Images.SetKeyName(1, "Maschdat2.png")
        Me.imgMaschdat16.Images.SetKeyName(2, "Maschdat3.png")
        Me.imgMaschdat16.Images.SetKeyName(3, "Maschdat4.png")
        Me.imgMaschdat16.Images.SetKeyName(4, "Maschdat5.png")
        Me.imgMaschdat16.Images.SetKeyName(5, "Maschdat6.png")
        Me.imgMaschdat16.Images.SetKeyName(6, "Maschdat7.png")
        Me.imgMaschdat16.Images.SetKeyName(7, "ButtonDown")
        '
        'frmRefresh
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(219, 217)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmRefresh"
        Me.ShowInTaskbar = False
        Me.Text = "frmRefresh"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents WatchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoginToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogdateiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents imgHand As System.Windows.Forms.ImageList
    Friend WithEvents imgMnuFkt01 As System.Windows.Forms.ImageList
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents tmrRegister As System.Windows.Forms.Timer
    Friend WithEvents imgMnuFkt02 As System.Windows.Forms.ImageList
    Friend WithEvents C1ReportDesigner1 As C1.Win.C1ReportDesigner.C1ReportDesigner
    Friend WithEvents imgMnu3 As System.Windows.Forms.ImageList
    Friend WithEvents imgEditFrm As System.Windows.Forms.ImageList
    Friend WithEvents imgCtrl As ImageList
    Friend WithEvents imgMaschdat As ImageList
    Friend WithEvents imgMaschdat24 As ImageList
    Friend WithEvents imgMaschdat20 As ImageList
    Friend WithEvents imgMaschdat16 As ImageList
End Class
