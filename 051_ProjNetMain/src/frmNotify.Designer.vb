<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNotify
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNotify))
        Me.AxAdsOcx1 = New AxADSOCXLib.AxAdsOcx
        CType(Me.AxAdsOcx1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AxAdsOcx1
        '
        Me.AxAdsOcx1.Enabled = True
        Me.AxAdsOcx1.Location = New System.Drawing.Point(162, 110)
        Me.AxAdsOcx1.Name = "AxAdsOcx1"
        Me.AxAdsOcx1.OcxState = CType(resources.GetObject("AxAdsOcx1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxAdsOcx1.Size = New System.Drawing.Size(34, 36)
        Me.AxAdsOcx1.TabIndex = 0
        '
        'frmNotify
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(282, 253)
        Me.Controls.Add(Me.AxAdsOcx1)
        Me.KeyPreview = True
        Me.Name = "frmNotify"
        Me.ShowInTaskbar = False
        Me.Text = "frmNotify"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        CType(Me.AxAdsOcx1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AxAdsOcx1 As AxADSOCXLib.AxAdsOcx
End Class
