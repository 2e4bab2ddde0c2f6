<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.btn_ResourcefileGet = New System.Windows.Forms.Button()
        Me.txt_ResourcefileName = New System.Windows.Forms.TextBox()
        Me.lbl_RecourceFile = New System.Windows.Forms.Label()
        Me.stb_Mainform = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.btn_ResourcefileWrite = New System.Windows.Forms.Button()
        Me.grp_SelectData = New System.Windows.Forms.GroupBox()
        Me.btn_ClearAllData = New System.Windows.Forms.Button()
        Me.btn_BGColor = New System.Windows.Forms.Button()
        Me.chk_SetBGColor = New System.Windows.Forms.CheckBox()
        Me.btn_WriteToSelected = New System.Windows.Forms.Button()
        Me.chk_UserRights = New System.Windows.Forms.CheckedListBox()
        Me.btn_DeselectAll = New System.Windows.Forms.Button()
        Me.tctrl_Kopfdaten = New System.Windows.Forms.TabControl()
        Me.ContextMenuStrip_TabPages = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.KopiereZuSeite1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SortiereNachSpalteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NurDieseSeiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AlleSeitenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SetzeNummerierungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ParameterGrundlegendAbwählenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EntferneVonSeiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LöscheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AktuelleSeiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.AlleAuswählenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllesAbwählenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResourcedatenAusCSVDateiLesenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProfillisteAusDatenbankLesenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ResourcedatenSchreibenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.stb_Mainform.SuspendLayout()
        Me.grp_SelectData.SuspendLayout()
        Me.ContextMenuStrip_TabPages.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_ResourcefileGet
        '
        Me.btn_ResourcefileGet.Location = New System.Drawing.Point(290, 51)
        Me.btn_ResourcefileGet.Name = "btn_ResourcefileGet"
        Me.btn_ResourcefileGet.Size = New System.Drawing.Size(100, 22)
        Me.btn_ResourcefileGet.TabIndex = 0
        Me.btn_ResourcefileGet.Text = "&Suche..."
        Me.btn_ResourcefileGet.UseVisualStyleBackColor = True
        '
        'txt_ResourcefileName
        '
        Me.txt_ResourcefileName.Location = New System.Drawing.Point(12, 51)
        Me.txt_ResourcefileName.Name = "txt_ResourcefileName"
        Me.txt_ResourcefileName.Size = New System.Drawing.Size(229, 20)
        Me.txt_ResourcefileName.TabIndex = 1
        '
        'lbl_RecourceFile
        '
        Me.lbl_RecourceFile.AutoSize = True
        Me.lbl_RecourceFile.Location = New System.Drawing.Point(12, 35)
        Me.lbl_RecourceFile.Name = "lbl_RecourceFile"
        Me.lbl_RecourceFile.Size = New System.Drawing.Size(58, 13)
        Me.lbl_RecourceFile.TabIndex = 12
        Me.lbl_RecourceFile.Text = "Basisdatei:"
        '
        'stb_Mainform
        '
        Me.stb_Mainform.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripProgressBar1})
        Me.stb_Mainform.Location = New System.Drawing.Point(0, 540)
        Me.stb_Mainform.Name = "stb_Mainform"
        Me.stb_Mainform.Size = New System.Drawing.Size(865, 22)
        Me.stb_Mainform.TabIndex = 3
        Me.stb_Mainform.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(100, 17)
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(200, 16)
        '
        'btn_ResourcefileWrite
        '
        Me.btn_ResourcefileWrite.Location = New System.Drawing.Point(493, 390)
        Me.btn_ResourcefileWrite.Name = "btn_ResourcefileWrite"
        Me.btn_ResourcefileWrite.Size = New System.Drawing.Size(100, 27)
        Me.btn_ResourcefileWrite.TabIndex = 9
        Me.btn_ResourcefileWrite.Text = "&Res. schreiben"
        Me.btn_ResourcefileWrite.UseVisualStyleBackColor = True
        '
        'grp_SelectData
        '
        Me.grp_SelectData.BackColor = System.Drawing.SystemColors.Control
        Me.grp_SelectData.Controls.Add(Me.btn_ClearAllData)
        Me.grp_SelectData.Controls.Add(Me.btn_BGColor)
        Me.grp_SelectData.Controls.Add(Me.chk_SetBGColor)
        Me.grp_SelectData.Controls.Add(Me.btn_WriteToSelected)
        Me.grp_SelectData.Controls.Add(Me.chk_UserRights)
        Me.grp_SelectData.Controls.Add(Me.btn_DeselectAll)
        Me.grp_SelectData.Location = New System.Drawing.Point(324, 77)
        Me.grp_SelectData.Name = "grp_SelectData"
        Me.grp_SelectData.Size = New System.Drawing.Size(164, 340)
        Me.grp_SelectData.TabIndex = 10
        Me.grp_SelectData.TabStop = False
        Me.grp_SelectData.Text = "Einstellungsvorgaben:"
        '
        'btn_ClearAllData
        '
        Me.btn_ClearAllData.Location = New System.Drawing.Point(7, 228)
        Me.btn_ClearAllData.Name = "btn_ClearAllData"
        Me.btn_ClearAllData.Size = New System.Drawing.Size(151, 24)
        Me.btn_ClearAllData.TabIndex = 6
        Me.btn_ClearAllData.Text = "Alles &rücksetzen"
        Me.btn_ClearAllData.UseVisualStyleBackColor = True
        '
        'btn_BGColor
        '
        Me.btn_BGColor.Location = New System.Drawing.Point(31, 128)
        Me.btn_BGColor.Name = "btn_BGColor"
        Me.btn_BGColor.Size = New System.Drawing.Size(126, 23)
        Me.btn_BGColor.TabIndex = 5
        Me.btn_BGColor.Text = "&Hintergrundfarbe"
        Me.btn_BGColor.UseVisualStyleBackColor = True
        '
        'chk_SetBGColor
        '
        Me.chk_SetBGColor.AutoSize = True
        Me.chk_SetBGColor.Location = New System.Drawing.Point(9, 105)
        Me.chk_SetBGColor.Name = "chk_SetBGColor"
        Me.chk_SetBGColor.Size = New System.Drawing.Size(135, 17)
        Me.chk_SetBGColor.TabIndex = 4
        Me.chk_SetBGColor.Text = "Setze Hintergrund&farbe"
        Me.chk_SetBGColor.UseVisualStyleBackColor = True
        '
        'btn_WriteToSelected
        '
        Me.btn_WriteToSelected.Location = New System.Drawing.Point(7, 300)
        Me.btn_WriteToSelected.Name = "btn_WriteToSelected"
        Me.btn_WriteToSelected.Size = New System.Drawing.Size(151, 24)
        Me.btn_WriteToSelected.TabIndex = 8
        Me.btn_WriteToSelected.Text = "Über&nahme"
        Me.btn_WriteToSelected.UseVisualStyleBackColor = True
        '
        'chk_UserRights
        '
        Me.chk_UserRights.FormattingEnabled = True
        Me.chk_UserRights.Items.AddRange(New Object() {"No Rights", "Supervisor", "Service Staff", "Chief Staff", "Machine Staff"})
        Me.chk_UserRights.Location = New System.Drawing.Point(6, 19)
        Me.chk_UserRights.Name = "chk_UserRights"
        Me.chk_UserRights.Size = New System.Drawing.Size(149, 79)
        Me.chk_UserRights.TabIndex = 3
        '
        'btn_DeselectAll
        '
        Me.btn_DeselectAll.Location = New System.Drawing.Point(7, 258)
        Me.btn_DeselectAll.Name = "btn_DeselectAll"
        Me.btn_DeselectAll.Size = New System.Drawing.Size(152, 25)
        Me.btn_DeselectAll.TabIndex = 7
        Me.btn_DeselectAll.Text = "Alles &abwählen"
        Me.btn_DeselectAll.UseVisualStyleBackColor = True
        '
        'tctrl_Kopfdaten
        '
        Me.tctrl_Kopfdaten.Location = New System.Drawing.Point(12, 77)
        Me.tctrl_Kopfdaten.Name = "tctrl_Kopfdaten"
        Me.tctrl_Kopfdaten.SelectedIndex = 0
        Me.tctrl_Kopfdaten.Size = New System.Drawing.Size(272, 326)
        Me.tctrl_Kopfdaten.TabIndex = 2
        '
        'ContextMenuStrip_TabPages
        '
        Me.ContextMenuStrip_TabPages.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KopiereZuSeite1ToolStripMenuItem, Me.SortiereNachSpalteToolStripMenuItem, Me.ToolStripSeparator2, Me.SetzeNummerierungToolStripMenuItem, Me.ToolStripSeparator5, Me.ParameterGrundlegendAbwählenToolStripMenuItem, Me.EntferneVonSeiteToolStripMenuItem, Me.LöscheToolStripMenuItem, Me.ToolStripSeparator4, Me.AlleAuswählenToolStripMenuItem, Me.AllesAbwählenToolStripMenuItem})
        Me.ContextMenuStrip_TabPages.Name = "ContextMenuStrip_TabPages"
        Me.ContextMenuStrip_TabPages.Size = New System.Drawing.Size(248, 198)
        Me.ContextMenuStrip_TabPages.Text = "E"
        '
        'KopiereZuSeite1ToolStripMenuItem
        '
        Me.KopiereZuSeite1ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11})
        Me.KopiereZuSeite1ToolStripMenuItem.Image = CType(resources.GetObject("KopiereZuSeite1ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.KopiereZuSeite1ToolStripMenuItem.Name = "KopiereZuSeite1ToolStripMenuItem"
        Me.KopiereZuSeite1ToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.KopiereZuSeite1ToolStripMenuItem.Text = "Kopiere zu Seite"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(107, 22)
        Me.ToolStripMenuItem2.Text = "1"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(107, 22)
        Me.ToolStripMenuItem3.Text = "2"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(107, 22)
        Me.ToolStripMenuItem4.Text = "3"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(107, 22)
        Me.ToolStripMenuItem5.Text = "4"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(107, 22)
        Me.ToolStripMenuItem6.Text = "5"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(107, 22)
        Me.ToolStripMenuItem7.Text = "6"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(107, 22)
        Me.ToolStripMenuItem8.Text = "7"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(107, 22)
        Me.ToolStripMenuItem9.Text = "8"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(107, 22)
        Me.ToolStripMenuItem10.Text = "9"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(107, 22)
        Me.ToolStripMenuItem11.Text = "1 - 9"
        '
        'SortiereNachSpalteToolStripMenuItem
        '
        Me.SortiereNachSpalteToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NurDieseSeiteToolStripMenuItem, Me.AlleSeitenToolStripMenuItem})
        Me.SortiereNachSpalteToolStripMenuItem.Image = CType(resources.GetObject("SortiereNachSpalteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SortiereNachSpalteToolStripMenuItem.Name = "SortiereNachSpalteToolStripMenuItem"
        Me.SortiereNachSpalteToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.SortiereNachSpalteToolStripMenuItem.Text = "Sortiere nach Reihenfolge"
        '
        'NurDieseSeiteToolStripMenuItem
        '
        Me.NurDieseSeiteToolStripMenuItem.Name = "NurDieseSeiteToolStripMenuItem"
        Me.NurDieseSeiteToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.NurDieseSeiteToolStripMenuItem.Text = "nur diese Seite"
        '
        'AlleSeitenToolStripMenuItem
        '
        Me.AlleSeitenToolStripMenuItem.Name = "AlleSeitenToolStripMenuItem"
        Me.AlleSeitenToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.AlleSeitenToolStripMenuItem.Text = "alle Seiten"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(244, 6)
        '
        'SetzeNummerierungToolStripMenuItem
        '
        Me.SetzeNummerierungToolStripMenuItem.Image = CType(resources.GetObject("SetzeNummerierungToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SetzeNummerierungToolStripMenuItem.Name = "SetzeNummerierungToolStripMenuItem"
        Me.SetzeNummerierungToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.SetzeNummerierungToolStripMenuItem.Text = "Fortlaufend Nummerierung"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(244, 6)
        '
        'ParameterGrundlegendAbwählenToolStripMenuItem
        '
        Me.ParameterGrundlegendAbwählenToolStripMenuItem.Name = "ParameterGrundlegendAbwählenToolStripMenuItem"
        Me.ParameterGrundlegendAbwählenToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.ParameterGrundlegendAbwählenToolStripMenuItem.Text = "Parameter grundlegend abwählen"
        '
        'EntferneVonSeiteToolStripMenuItem
        '
        Me.EntferneVonSeiteToolStripMenuItem.Name = "EntferneVonSeiteToolStripMenuItem"
        Me.EntferneVonSeiteToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.EntferneVonSeiteToolStripMenuItem.Text = "Entferne Parameter von Seite"
        '
        'LöscheToolStripMenuItem
        '
        Me.LöscheToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AktuelleSeiteToolStripMenuItem, Me.AllesToolStripMenuItem})
        Me.LöscheToolStripMenuItem.Image = CType(resources.GetObject("LöscheToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LöscheToolStripMenuItem.Name = "LöscheToolStripMenuItem"
        Me.LöscheToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.LöscheToolStripMenuItem.Text = "Lösche"
        '
        'AktuelleSeiteToolStripMenuItem
        '
        Me.AktuelleSeiteToolStripMenuItem.Name = "AktuelleSeiteToolStripMenuItem"
        Me.AktuelleSeiteToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.AktuelleSeiteToolStripMenuItem.Text = "Aktuelle Seite"
        '
        'AllesToolStripMenuItem
        '
        Me.AllesToolStripMenuItem.Name = "AllesToolStripMenuItem"
        Me.AllesToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.AllesToolStripMenuItem.Text = "Alles"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(244, 6)
        '
        'AlleAuswählenToolStripMenuItem
        '
        Me.AlleAuswählenToolStripMenuItem.Image = CType(resources.GetObject("AlleAuswählenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AlleAuswählenToolStripMenuItem.Name = "AlleAuswählenToolStripMenuItem"
        Me.AlleAuswählenToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.AlleAuswählenToolStripMenuItem.Text = "Alle auswählen"
        '
        'AllesAbwählenToolStripMenuItem
        '
        Me.AllesAbwählenToolStripMenuItem.Image = CType(resources.GetObject("AllesAbwählenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AllesAbwählenToolStripMenuItem.Name = "AllesAbwählenToolStripMenuItem"
        Me.AllesAbwählenToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.AllesAbwählenToolStripMenuItem.Text = "Alles abwählen"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem12})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(865, 24)
        Me.MenuStrip1.TabIndex = 8
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResourcedatenAusCSVDateiLesenToolStripMenuItem, Me.ProfillisteAusDatenbankLesenToolStripMenuItem, Me.ToolStripSeparator3, Me.ResourcedatenSchreibenToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(44, 20)
        Me.ToolStripMenuItem1.Text = "Datei"
        '
        'ResourcedatenAusCSVDateiLesenToolStripMenuItem
        '
        Me.ResourcedatenAusCSVDateiLesenToolStripMenuItem.Image = CType(resources.GetObject("ResourcedatenAusCSVDateiLesenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ResourcedatenAusCSVDateiLesenToolStripMenuItem.Name = "ResourcedatenAusCSVDateiLesenToolStripMenuItem"
        Me.ResourcedatenAusCSVDateiLesenToolStripMenuItem.Size = New System.Drawing.Size(257, 22)
        Me.ResourcedatenAusCSVDateiLesenToolStripMenuItem.Text = "Resourcedaten aus CSV-Datei lesen"
        '
        'ProfillisteAusDatenbankLesenToolStripMenuItem
        '
        Me.ProfillisteAusDatenbankLesenToolStripMenuItem.Image = CType(resources.GetObject("ProfillisteAusDatenbankLesenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ProfillisteAusDatenbankLesenToolStripMenuItem.Name = "ProfillisteAusDatenbankLesenToolStripMenuItem"
        Me.ProfillisteAusDatenbankLesenToolStripMenuItem.Size = New System.Drawing.Size(257, 22)
        Me.ProfillisteAusDatenbankLesenToolStripMenuItem.Text = "Profilliste aus Datenbank lesen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(254, 6)
        '
        'ResourcedatenSchreibenToolStripMenuItem
        '
        Me.ResourcedatenSchreibenToolStripMenuItem.Image = CType(resources.GetObject("ResourcedatenSchreibenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ResourcedatenSchreibenToolStripMenuItem.Name = "ResourcedatenSchreibenToolStripMenuItem"
        Me.ResourcedatenSchreibenToolStripMenuItem.Size = New System.Drawing.Size(257, 22)
        Me.ResourcedatenSchreibenToolStripMenuItem.Text = "Resourcedaten schreiben"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(254, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(257, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VersionToolStripMenuItem})
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(24, 20)
        Me.ToolStripMenuItem12.Text = "?"
        '
        'VersionToolStripMenuItem
        '
        Me.VersionToolStripMenuItem.Name = "VersionToolStripMenuItem"
        Me.VersionToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.VersionToolStripMenuItem.Text = "Version"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(865, 562)
        Me.Controls.Add(Me.tctrl_Kopfdaten)
        Me.Controls.Add(Me.grp_SelectData)
        Me.Controls.Add(Me.btn_ResourcefileWrite)
        Me.Controls.Add(Me.stb_Mainform)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.lbl_RecourceFile)
        Me.Controls.Add(Me.btn_ResourcefileGet)
        Me.Controls.Add(Me.txt_ResourcefileName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "Seitengenerator für Profilkopfdaten"
        Me.stb_Mainform.ResumeLayout(False)
        Me.stb_Mainform.PerformLayout()
        Me.grp_SelectData.ResumeLayout(False)
        Me.grp_SelectData.PerformLayout()
        Me.ContextMenuStrip_TabPages.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_ResourcefileGet As System.Windows.Forms.Button
    Friend WithEvents txt_ResourcefileName As System.Windows.Forms.TextBox
    Friend WithEvents lbl_RecourceFile As System.Windows.Forms.Label
    Friend WithEvents stb_Mainform As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btn_ResourcefileWrite As System.Windows.Forms.Button
    Friend WithEvents grp_SelectData As System.Windows.Forms.GroupBox
    Friend WithEvents btn_DeselectAll As System.Windows.Forms.Button
    Friend WithEvents chk_UserRights As System.Windows.Forms.CheckedListBox
    Friend WithEvents btn_WriteToSelected As System.Windows.Forms.Button
    Friend WithEvents chk_SetBGColor As System.Windows.Forms.CheckBox
    Friend WithEvents btn_BGColor As System.Windows.Forms.Button
    Friend WithEvents btn_ClearAllData As System.Windows.Forms.Button
    Friend WithEvents tctrl_Kopfdaten As System.Windows.Forms.TabControl
    Friend WithEvents ContextMenuStrip_TabPages As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents KopiereZuSeite1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EntferneVonSeiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SortiereNachSpalteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllesAbwählenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NurDieseSeiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AlleSeitenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AlleAuswählenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResourcedatenSchreibenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResourcedatenAusCSVDateiLesenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProfillisteAusDatenbankLesenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ParameterGrundlegendAbwählenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LöscheToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AktuelleSeiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SetzeNummerierungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
End Class
