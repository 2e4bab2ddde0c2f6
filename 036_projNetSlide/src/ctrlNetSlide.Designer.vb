<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlNetSlide
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlNetSlide))
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cad = New AxCADViewLib.AxCADViewX
        Me.sld = New AxSLIDELib.AxSlide
        Me.tmrCompare = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.cad, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sld, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cad)
        Me.Panel1.Controls.Add(Me.sld)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(410, 346)
        Me.Panel1.TabIndex = 2
        '
        'cad
        '
        Me.cad.Location = New System.Drawing.Point(0, 0)
        Me.cad.Name = "cad"
        Me.cad.OcxState = CType(resources.GetObject("cad.OcxState"), System.Windows.Forms.AxHost.State)
        Me.cad.Size = New System.Drawing.Size(95, 85)
        Me.cad.TabIndex = 4
        Me.cad.TabStop = False
        Me.cad.Visible = False
        '
        'sld
        '
        Me.sld.Enabled = True
        Me.sld.Location = New System.Drawing.Point(0, 0)
        Me.sld.Name = "sld"
        Me.sld.OcxState = CType(resources.GetObject("sld.OcxState"), System.Windows.Forms.AxHost.State)
        Me.sld.Size = New System.Drawing.Size(126, 97)
        Me.sld.TabIndex = 2
        Me.sld.TabStop = False
        Me.sld.Visible = False
        '
        'tmrCompare
        '
        Me.tmrCompare.Enabled = True
        Me.tmrCompare.Interval = 1000
        '
        'ctrlNetSlide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Controls.Add(Me.Panel1)
        Me.Enabled = False
        Me.Name = "ctrlNetSlide"
        Me.Size = New System.Drawing.Size(410, 346)
        Me.Panel1.ResumeLayout(False)
        CType(Me.cad, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sld, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents sld As AxSLIDELib.AxSlide
    Friend WithEvents cad As AxCADViewLib.AxCADViewX
    Friend WithEvents tmrCompare As System.Windows.Forms.Timer


End Class
