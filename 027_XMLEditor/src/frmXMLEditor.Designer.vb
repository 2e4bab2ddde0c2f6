<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmXMLEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmXMLEditor))
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TWinCATToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WriteXMLToPLCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadValuesFromPLCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenerateXMLFileFromSymbolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParsePLCPropertyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.Panel1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(256, 599)
        Me.TreeView1.TabIndex = 6
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(256, 0)
        Me.Splitter1.MinExtra = 10
        Me.Splitter1.MinSize = 10
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(10, 599)
        Me.Splitter1.TabIndex = 8
        Me.Splitter1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.DataGrid1)
        Me.Panel1.Controls.Add(Me.MenuStrip1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(266, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1018, 599)
        Me.Panel1.TabIndex = 9
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.ReloadToolStripMenuItem, Me.ExitToolStripMenuItem, Me.TWinCATToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1018, 26)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(55, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(52, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'ReloadToolStripMenuItem
        '
        Me.ReloadToolStripMenuItem.Name = "ReloadToolStripMenuItem"
        Me.ReloadToolStripMenuItem.Size = New System.Drawing.Size(63, 22)
        Me.ReloadToolStripMenuItem.Text = "Reload"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(43, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'TWinCATToolStripMenuItem
        '
        Me.TWinCATToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WriteXMLToPLCToolStripMenuItem, Me.ReadValuesFromPLCToolStripMenuItem, Me.GenerateXMLFileFromSymbolToolStripMenuItem, Me.ParsePLCPropertyToolStripMenuItem})
        Me.TWinCATToolStripMenuItem.Name = "TWinCATToolStripMenuItem"
        Me.TWinCATToolStripMenuItem.Size = New System.Drawing.Size(93, 22)
        Me.TWinCATToolStripMenuItem.Text = "DataServer"
        '
        'WriteXMLToPLCToolStripMenuItem
        '
        Me.WriteXMLToPLCToolStripMenuItem.Name = "WriteXMLToPLCToolStripMenuItem"
        Me.WriteXMLToPLCToolStripMenuItem.Size = New System.Drawing.Size(282, 22)
        Me.WriteXMLToPLCToolStripMenuItem.Text = "Write XML to PLC"
        '
        'ReadValuesFromPLCToolStripMenuItem
        '
        Me.ReadValuesFromPLCToolStripMenuItem.Name = "ReadValuesFromPLCToolStripMenuItem"
        Me.ReadValuesFromPLCToolStripMenuItem.Size = New System.Drawing.Size(282, 22)
        Me.ReadValuesFromPLCToolStripMenuItem.Text = "Read Values from PLC"
        '
        'GenerateXMLFileFromSymbolToolStripMenuItem
        '
        Me.GenerateXMLFileFromSymbolToolStripMenuItem.Name = "GenerateXMLFileFromSymbolToolStripMenuItem"
        Me.GenerateXMLFileFromSymbolToolStripMenuItem.Size = New System.Drawing.Size(282, 22)
        Me.GenerateXMLFileFromSymbolToolStripMenuItem.Text = "Generate XML File from Symbol"
        '
        'ParsePLCPropertyToolStripMenuItem
        '
        Me.ParsePLCPropertyToolStripMenuItem.Name = "ParsePLCPropertyToolStripMenuItem"
        Me.ParsePLCPropertyToolStripMenuItem.Size = New System.Drawing.Size(282, 22)
        Me.ParsePLCPropertyToolStripMenuItem.Text = "Parse PLC Propertys"
        '
        'DataGrid1
        '
        Me.DataGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid1.GroupByCaption = "Drag a column header here to group by that column"
        Me.DataGrid1.Images.Add(CType(resources.GetObject("DataGrid1.Images"), System.Drawing.Image))
        Me.DataGrid1.Location = New System.Drawing.Point(0, 26)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.DataGrid1.PreviewInfo.ZoomFactor = 75.0R
        Me.DataGrid1.PrintInfo.PageSettings = CType(resources.GetObject("C1TrueDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.DataGrid1.Size = New System.Drawing.Size(1018, 573)
        Me.DataGrid1.TabIndex = 5
        Me.DataGrid1.Text = "C1TrueDBGrid1"
        Me.DataGrid1.PropBag = resources.GetString("DataGrid1.PropBag")
        '
        'frmXMLEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1284, 599)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmXMLEditor"
        Me.Text = "XML-Editor"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TWinCATToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WriteXMLToPLCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GenerateXMLFileFromSymbolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParsePLCPropertyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadValuesFromPLCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid

End Class
