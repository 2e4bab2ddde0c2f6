// Stand-in for ComponentOne C1.C1Report, C1.C1Rdl, C1.C1Preview, C1.Win.C1Preview, C1.C1Word, C1.C1Pdf
// and C1.Win.C1ReportDesigner: the report and document components the forms hold, with the
// properties their designers set. A print document prints through System.Drawing.Printing.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.Windows.Forms;

namespace C1.C1Report
{
    public class C1Report : Component, ISupportInitialize
    {
        public string ReportDefinition { get; set; } = "";
        public string ReportName { get; set; } = "";
        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace C1.C1Rdl
{
    public enum RdlFormatVersion { RdlFormatVersion2005, RdlFormatVersion2008 }
}

namespace C1.C1Rdl.Rdl2008
{
    public enum DataElementStyle { Auto, AttributeNormal, ElementNormal }

    public class C1RdlReport : Component
    {
        public string Author { get; set; }
        public int AutoRefresh { get; set; }
        public string Code { get; set; }
        public bool ConsumeContainerWhitespace { get; set; }
        public string DataElementName { get; set; }
        public DataElementStyle DataElementStyle { get; set; }
        public string DataSchema { get; set; }
        public string DataTransform { get; set; }
        public bool DeferVariableEvaluation { get; set; }
        public string Description { get; set; }
        public RdlFormatVersion RdlVersion { get; set; }
        public string ReportDefinition { get; set; }
    }
}

namespace C1.C1Preview
{
    /// <summary>A document printed through a PrintDocument, page by page from the PrintPage handlers.</summary>
    public class C1PrintDocument : Component, ISupportInitialize
    {
        public PrintDocument PrintDocument { get; } = new PrintDocument();
        public void BeginInit() { }
        public void EndInit() { }
        public void Print() => PrintDocument.Print();
    }

    public class C1MultiDocument : Component
    {
        public string DocumentName { get; set; }
    }
}

namespace C1.Win.C1Preview
{
    public class C1PreviewPane : Component, ISupportInitialize
    {
        public object Document { get; set; }
        public bool IntegrateExternalTools { get; set; }
        public int TabIndex { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class C1PrintPreviewControl : Panel, ISupportInitialize
    {
        public C1PreviewPane PreviewPane { get; } = new C1PreviewPane();
        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>A preview dialog: shows a PrintDocument given as the pane's document.</summary>
    public class C1PrintPreviewDialog : Form
    {
        public C1PrintPreviewControl PrintPreviewControl { get; } = new C1PrintPreviewControl();

        public C1PrintPreviewDialog()
        {
            PrintPreviewControl.Dock = DockStyle.Fill;
            Controls.Add(PrintPreviewControl);
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            // In this stub only a PrintDocument, or the PrintDocument inside a C1PrintDocument, is
            // shown; any other document, such as a C1Report, leaves the dialog empty, while the C1
            // preview renders reports itself.
            var doc = PrintPreviewControl.PreviewPane.Document as PrintDocument ?? (PrintPreviewControl.PreviewPane.Document as C1.C1Preview.C1PrintDocument)?.PrintDocument;
            if (doc != null) PrintPreviewControl.Controls.Add(new System.Windows.Forms.PrintPreviewControl { Document = doc, Dock = DockStyle.Fill });
        }
    }
}

namespace C1.C1Word
{
    public class WordDocumentInfo
    {
        public DateTime CreationTime { get; set; }
        public string[] Keywords { get; set; } = new string[0];
    }

    public class C1WordDocument : Component
    {
        public CultureInfo CurrentCulture { get; set; } = CultureInfo.CurrentCulture;
        public WordDocumentInfo Info { get; } = new WordDocumentInfo();
        public float LeftIndent { get; set; }
        public float LeftMargin { get; set; }
    }
}

namespace C1.C1Pdf
{
    public class DocumentInfo
    {
        public string Author { get; set; } = "";
        public DateTime CreationDate { get; set; }
        public string Creator { get; set; } = "";
        public string Keywords { get; set; } = "";
        public string Producer { get; set; } = "";
        public string Subject { get; set; } = "";
        public string Title { get; set; } = "";
    }

    public class C1PdfDocument : Component
    {
        public DocumentInfo DocumentInfo { get; } = new DocumentInfo();
        public int MaxHeaderBookmarkLevel { get; set; }
        public float RotateAngle { get; set; }
        public bool UseFastTextOut { get; set; }
    }
}

namespace C1.Win.C1ReportDesigner
{
    public class C1ReportDesigner : Control
    {
        public float ZoomFactor { get; set; } = 1f;
    }
}
