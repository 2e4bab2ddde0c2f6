<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formParameterGrid
    Inherits ProjNetMain.clsFormManager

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
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Projektföderer", 1, 1)
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Projektauswahl", 1, 1)
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Projektübersicht", 1, 1)
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Parameter", 0, 0)
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Listen", 1, 1)
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Schema", 1, 1)
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Masken", 1, 1)
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Templates", 1, 1)
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Projektlayout", 0, 0, New System.Windows.Forms.TreeNode() {TreeNode4, TreeNode5, TreeNode6, TreeNode7, TreeNode8})
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formParameterGrid))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tvStructTest = New System.Windows.Forms.TreeView()
        Me.TreeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.btnAddParamToTreeview = New System.Windows.Forms.ToolStripButton()
        Me.btnRemoveParamFromTreeview = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tlpFltsValues = New System.Windows.Forms.TableLayoutPanel()
        Me.cUC_GridData1 = New valroLix.cUC_GridData()
        Me.cUC_SplitGridListe1 = New valroLix.cUC_SplitGridListe()
        Me.GroupBox1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.tlpFltsValues.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ToolStrip1)
        Me.GroupBox1.Controls.Add(Me.tvStructTest)
        Me.GroupBox1.Controls.Add(Me.ToolStrip2)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupBox1.Location = New System.Drawing.Point(0, 30)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(328, 575)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "projektstruktur"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStrip1.Location = New System.Drawing.Point(283, 17)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(42, 528)
        Me.ToolStrip1.TabIndex = 7
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tvStructTest
        '
        Me.tvStructTest.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvStructTest.ImageIndex = 0
        Me.tvStructTest.ImageList = Me.TreeImages
        Me.tvStructTest.Location = New System.Drawing.Point(3, 17)
        Me.tvStructTest.Name = "tvStructTest"
        TreeNode1.ImageIndex = 1
        TreeNode1.Name = "Knoten0"
        TreeNode1.SelectedImageIndex = 1
        TreeNode1.Text = "Projektföderer"
        TreeNode2.ImageIndex = 1
        TreeNode2.Name = "Knoten1"
        TreeNode2.SelectedImageIndex = 1
        TreeNode2.Text = "Projektauswahl"
        TreeNode3.ImageIndex = 1
        TreeNode3.Name = "Knoten2"
        TreeNode3.SelectedImageIndex = 1
        TreeNode3.Text = "Projektübersicht"
        TreeNode4.ImageIndex = 0
        TreeNode4.Name = "Knoten5"
        TreeNode4.SelectedImageIndex = 0
        TreeNode4.Text = "Parameter"
        TreeNode5.ImageIndex = 1
        TreeNode5.Name = "Knoten6"
        TreeNode5.SelectedImageIndex = 1
        TreeNode5.Text = "Listen"
        TreeNode6.ImageIndex = 1
        TreeNode6.Name = "Knoten8"
        TreeNode6.SelectedImageIndex = 1
        TreeNode6.Text = "Schema"
        TreeNode7.ImageIndex = 1
        TreeNode7.Name = "Knoten7"
        TreeNode7.SelectedImageIndex = 1
        TreeNode7.Text = "Masken"
        TreeNode8.ImageIndex = 1
        TreeNode8.Name = "Knoten9"
        TreeNode8.SelectedImageIndex = 1
        TreeNode8.Text = "Templates"
        TreeNode9.ImageIndex = 0
        TreeNode9.Name = "Knoten3"
        TreeNode9.SelectedImageIndex = 0
        TreeNode9.Text = "Projektlayout"
        Me.tvStructTest.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode9})
        Me.tvStructTest.SelectedImageIndex = 0
        Me.tvStructTest.Size = New System.Drawing.Size(322, 528)
        Me.tvStructTest.TabIndex = 6
        '
        'TreeImages
        '
        Me.TreeImages.ImageStream = CType(resources.GetObject("TreeImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeImages.TransparentColor = System.Drawing.Color.Transparent
        Me.TreeImages.Images.SetKeyName(0, "Important_Obj_1041.png")
        Me.TreeImages.Images.SetKeyName(1, "Dir_Obj_32.png")
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAddParamToTreeview, Me.btnRemoveParamFromTreeview})
        Me.ToolStrip2.Location = New System.Drawing.Point(3, 17)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(25, 528)
        Me.ToolStrip2.TabIndex = 6
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'btnAddParamToTreeview
        '
        Me.btnAddParamToTreeview.Image = Global.valroLix.My.Resources.BtnAddItem.XP_Normal_32
        Me.btnAddParamToTreeview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAddParamToTreeview.Name = "btnAddParamToTreeview"
        Me.btnAddParamToTreeview.Size = New System.Drawing.Size(22, 18)
        '
        'btnRemoveParamFromTreeview
        '
        Me.btnRemoveParamFromTreeview.Image = Global.valroLix.My.Resources.BtnRemoveItem.XP_Normal_32
        Me.btnRemoveParamFromTreeview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemoveParamFromTreeview.Name = "btnRemoveParamFromTreeview"
        Me.btnRemoveParamFromTreeview.Size = New System.Drawing.Size(22, 18)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.tlpFltsValues)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(328, 30)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(465, 575)
        Me.Panel1.TabIndex = 1
        '
        'tlpFltsValues
        '
        Me.tlpFltsValues.ColumnCount = 2
        Me.tlpFltsValues.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpFltsValues.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpFltsValues.Controls.Add(Me.cUC_GridData1, 0, 0)
        Me.tlpFltsValues.Controls.Add(Me.cUC_SplitGridListe1, 0, 0)
        Me.tlpFltsValues.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpFltsValues.Location = New System.Drawing.Point(0, 0)
        Me.tlpFltsValues.Name = "tlpFltsValues"
        Me.tlpFltsValues.RowCount = 1
        Me.tlpFltsValues.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpFltsValues.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpFltsValues.Size = New System.Drawing.Size(465, 575)
        Me.tlpFltsValues.TabIndex = 1
        '
        'cUC_GridData1
        '
        Me.cUC_GridData1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cUC_GridData1.enableGridFilter = True
        Me.cUC_GridData1.enableGridFirstColumn = False
        Me.cUC_GridData1.enableGridSettingBtn = False
        Me.cUC_GridData1.enableGridStatusLine = True
        Me.cUC_GridData1.Location = New System.Drawing.Point(3, 3)
        Me.cUC_GridData1.Name = "cUC_GridData1"
        Me.cUC_GridData1.ShowProgress = True
        Me.cUC_GridData1.Size = New System.Drawing.Size(226, 281)
        Me.cUC_GridData1.TabIndex = 1
        '
        'cUC_SplitGridListe1
        '
        Me.cUC_SplitGridListe1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cUC_SplitGridListe1.enableGridFilter = False
        Me.cUC_SplitGridListe1.enableGridFirstColumn = False
        Me.cUC_SplitGridListe1.enableGridSettingBtn = True
        Me.cUC_SplitGridListe1.enableGridStatusLine = True
        Me.cUC_SplitGridListe1.Location = New System.Drawing.Point(235, 3)
        Me.cUC_SplitGridListe1.Name = "cUC_SplitGridListe1"
        Me.cUC_SplitGridListe1.ShowProgress = True
        Me.cUC_SplitGridListe1.Size = New System.Drawing.Size(227, 281)
        Me.cUC_SplitGridListe1.TabIndex = 0
        '
        'formParameterGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(793, 605)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "formParameterGrid"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Titel der Form"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.tlpFltsValues.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tlpFltsValues As TableLayoutPanel
    Friend WithEvents cUC_SplitGridListe1 As cUC_SplitGridListe
    Friend WithEvents cUC_GridData1 As cUC_GridData
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents tvStructTest As TreeView
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents btnAddParamToTreeview As ToolStripButton
    Friend WithEvents btnRemoveParamFromTreeview As ToolStripButton
    Friend WithEvents TreeImages As ImageList
End Class
