<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenses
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicenses))
        Me.C1SuperTooltip1 = New C1.Win.C1SuperTooltip.C1SuperTooltip(Me.components)
        Me.C1SuperErrorProvider1 = New C1.Win.C1SuperTooltip.C1SuperErrorProvider(Me.components)
        Me.C1Report1 = New C1.C1Report.C1Report
        Me.C1RdlReport1 = New C1.C1Rdl.Rdl2008.C1RdlReport
        Me.C1PrintPreviewDialog1 = New C1.Win.C1Preview.C1PrintPreviewDialog
        Me.C1PrintDocument1 = New C1.C1Preview.C1PrintDocument
        Me.C1WordDocument1 = New C1.C1Word.C1WordDocument
        Me.C1MultiDocument1 = New C1.C1Preview.C1MultiDocument
        Me.C1PdfDocument1 = New C1.C1Pdf.C1PdfDocument
        CType(Me.C1SuperErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Report1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1PrintPreviewDialog1.PrintPreviewControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1PrintPreviewDialog1.PrintPreviewControl.PreviewPane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1PrintPreviewDialog1.PrintPreviewControl.SuspendLayout()
        Me.C1PrintPreviewDialog1.SuspendLayout()
        CType(Me.C1PrintDocument1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1SuperTooltip1
        '
        Me.C1SuperTooltip1.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.C1SuperTooltip1.RightToLeft = System.Windows.Forms.RightToLeft.Inherit
        '
        'C1SuperErrorProvider1
        '
        Me.C1SuperErrorProvider1.ContainerControl = Me
        Me.C1SuperErrorProvider1.ToolTip = Me.C1SuperTooltip1
        '
        'C1Report1
        '
        Me.C1Report1.ReportDefinition = resources.GetString("C1Report1.ReportDefinition")
        Me.C1Report1.ReportName = "C1Report1"
        '
        'C1RdlReport1
        '
        Me.C1RdlReport1.Author = Nothing
        Me.C1RdlReport1.AutoRefresh = 0
        Me.C1RdlReport1.Code = Nothing
        Me.C1RdlReport1.ConsumeContainerWhitespace = False
        Me.C1RdlReport1.DataElementName = Nothing
        Me.C1RdlReport1.DataElementStyle = C1.C1Rdl.Rdl2008.DataElementStyle.AttributeNormal
        Me.C1RdlReport1.DataSchema = Nothing
        Me.C1RdlReport1.DataTransform = Nothing
        Me.C1RdlReport1.DeferVariableEvaluation = False
        Me.C1RdlReport1.Description = Nothing
        Me.C1RdlReport1.RdlVersion = C1.C1Rdl.RdlFormatVersion.RdlFormatVersion2008
        Me.C1RdlReport1.ReportDefinition = resources.GetString("C1RdlReport1.ReportDefinition")
        '
        'C1PrintPreviewDialog1
        '
        Me.C1PrintPreviewDialog1.ClientSize = New System.Drawing.Size(716, 543)
        Me.C1PrintPreviewDialog1.Icon = CType(resources.GetObject("C1PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.C1PrintPreviewDialog1.Name = "C1PrintPreviewDialog"
        Me.C1PrintPreviewDialog1.PrintPreviewControl.PreviewPane.Document = Me.C1RdlReport1
        Me.C1PrintPreviewDialog1.PrintPreviewControl.PreviewPane.IntegrateExternalTools = True
        Me.C1PrintPreviewDialog1.PrintPreviewControl.PreviewPane.TabIndex = 0
        Me.C1PrintPreviewDialog1.PrintPreviewControl.Text = "c1PrintPreviewControl1"
        Me.C1PrintPreviewDialog1.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Auto
        Me.C1PrintPreviewDialog1.Text = "C1PrintPreviewDialog"
        '
        'C1WordDocument1
        '
        Me.C1WordDocument1.CurrentCulture = New System.Globalization.CultureInfo("de-DE")
        Me.C1WordDocument1.Info.CreationTime = New Date(2017, 2, 1, 6, 50, 35, 60)
        Me.C1WordDocument1.Info.Keywords = New String(-1) {}
        Me.C1WordDocument1.LeftIndent = 85.05!
        Me.C1WordDocument1.LeftMargin = 0.0!
        '
        'C1MultiDocument1
        '
        Me.C1MultiDocument1.DocumentName = Nothing
        '
        'C1PdfDocument1
        '
        Me.C1PdfDocument1.DocumentInfo.Author = ""
        Me.C1PdfDocument1.DocumentInfo.CreationDate = New Date(CType(0, Long))
        Me.C1PdfDocument1.DocumentInfo.Creator = ""
        Me.C1PdfDocument1.DocumentInfo.Keywords = ""
        Me.C1PdfDocument1.DocumentInfo.Producer = "ComponentOne C1Pdf"
        Me.C1PdfDocument1.DocumentInfo.Subject = ""
        Me.C1PdfDocument1.DocumentInfo.Title = ""
        Me.C1PdfDocument1.MaxHeaderBookmarkLevel = 0
        Me.C1PdfDocument1.RotateAngle = 0.0!
        Me.C1PdfDocument1.UseFastTextOut = True
        '
        'frmLicenses
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(282, 253)
        Me.Name = "frmLicenses"
        Me.Text = "frmLicenses"
        CType(Me.C1SuperErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Report1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1PrintPreviewDialog1.PrintPreviewControl.PreviewPane, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1PrintPreviewDialog1.PrintPreviewControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1PrintPreviewDialog1.PrintPreviewControl.ResumeLayout(False)
        Me.C1PrintPreviewDialog1.PrintPreviewControl.PerformLayout()
        Me.C1PrintPreviewDialog1.ResumeLayout(False)
        CType(Me.C1PrintDocument1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1SuperTooltip1 As C1.Win.C1SuperTooltip.C1SuperTooltip
    Friend WithEvents C1SuperErrorProvider1 As C1.Win.C1SuperTooltip.C1SuperErrorProvider
    Friend WithEvents C1Report1 As C1.C1Report.C1Report
    Friend WithEvents C1RdlReport1 As C1.C1Rdl.Rdl2008.C1RdlReport
    Friend WithEvents C1PrintPreviewDialog1 As C1.Win.C1Preview.C1PrintPreviewDialog
    Friend WithEvents C1PrintDocument1 As C1.C1Preview.C1PrintDocument
    Friend WithEvents C1WordDocument1 As C1.C1Word.C1WordDocument
    Friend WithEvents C1MultiDocument1 As C1.C1Preview.C1MultiDocument
    Friend WithEvents C1PdfDocument1 As C1.C1Pdf.C1PdfDocument
End Class
