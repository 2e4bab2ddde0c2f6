<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNetProd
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuAnsicht = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStaebe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAlle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFreigabe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStornierung = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFertig = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelJob = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelTermin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAuftragLaden = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.dtpTermin = New System.Windows.Forms.DateTimePicker()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.gridProd = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.gridProd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(848, 23)
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSPS.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAnsicht, Me.mnuFreigabe, Me.mnuStornierung, Me.mnuFertig, Me.mnuDelJob, Me.mnuDelTermin, Me.mnuAuftragLaden, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(848, 24)
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuAnsicht
        '
        Me.mnuAnsicht.AccessibleName = "Ansicht"
        Me.mnuAnsicht.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLose, Me.mnuProfile, Me.mnuStaebe, Me.mnuAlle})
        Me.mnuAnsicht.Name = "mnuAnsicht"
        Me.mnuAnsicht.Text = "Ansicht"
        '
        'mnuLose
        '
        Me.mnuLose.AccessibleName = "Lose"
        Me.mnuLose.Name = "mnuLose"
        Me.mnuLose.Text = "Lose"
        '
        'mnuProfile
        '
        Me.mnuProfile.AccessibleName = "Profile"
        Me.mnuProfile.Name = "mnuProfile"
        Me.mnuProfile.Text = "Profile"
        '
        'mnuStaebe
        '
        Me.mnuStaebe.AccessibleName = "Staebe"
        Me.mnuStaebe.Name = "mnuStaebe"
        Me.mnuStaebe.Text = "Stäbe"
        '
        'mnuAlle
        '
        Me.mnuAlle.AccessibleName = "Alle"
        Me.mnuAlle.CheckOnClick = True
        Me.mnuAlle.Name = "mnuAlle"
        Me.mnuAlle.Text = "Fertige anzeigen"
        '
        'mnuFreigabe
        '
        Me.mnuFreigabe.AccessibleName = "Freigabe"
        Me.mnuFreigabe.Name = "mnuFreigabe"
        Me.mnuFreigabe.Text = "Freigabe"
        '
        'mnuStornierung
        '
        Me.mnuStornierung.AccessibleName = "Stornierung"
        Me.mnuStornierung.Name = "mnuStornierung"
        Me.mnuStornierung.Text = "Stornierung"
        '
        'mnuFertig
        '
        Me.mnuFertig.AccessibleName = "Fertig"
        Me.mnuFertig.Name = "mnuFertig"
        Me.mnuFertig.Text = "Fertig"
        '
        'mnuDelJob
        '
        Me.mnuDelJob.AccessibleName = "delJob"
        Me.mnuDelJob.Name = "mnuDelJob"
        Me.mnuDelJob.Text = "Delete Job"
        '
        'mnuDelTermin
        '
        Me.mnuDelTermin.AccessibleName = "delTermin"
        Me.mnuDelTermin.Name = "mnuDelTermin"
        Me.mnuDelTermin.Text = "Delete Termin"
        '
        'mnuAuftragLaden
        '
        Me.mnuAuftragLaden.AccessibleName = "AuftragLaden"
        Me.mnuAuftragLaden.Name = "mnuAuftragLaden"
        Me.mnuAuftragLaden.Text = "Auftrag laden"
        '
        'mnuExit
        '
        Me.mnuExit.AccessibleName = "Ende"
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Text = "Ende"
        '
        'dtpTermin
        '
        Me.dtpTermin.Dock = System.Windows.Forms.DockStyle.Top
        Me.dtpTermin.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpTermin.Name = "dtpTermin"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(848, 65)
        '
        'gridProd
        '
        Me.gridProd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridProd.Name = "gridProd"
        Me.gridProd.Size = New System.Drawing.Size(848, 510)
        Me.gridProd.Text = "C1TrueDBGrid1"
        '
        'frmNetProd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(848, 646)
        Me.Controls.Add(Me.gridProd)
        Me.Controls.Add(Me.dtpTermin)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmNetProd"
        Me.Text = "Produktionsdaten"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.gridProd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuAnsicht As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStaebe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAlle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFreigabe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStornierung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFertig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelJob As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelTermin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAuftragLaden As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dtpTermin As System.Windows.Forms.DateTimePicker
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents gridProd As C1.Win.C1TrueDBGrid.C1TrueDBGrid
End Class
