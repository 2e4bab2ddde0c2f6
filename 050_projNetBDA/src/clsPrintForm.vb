' Prints a form as a captured bitmap, either directly or through a maximized preview dialog,
' optionally under a one-line header with today's date at the right, and can also save a form as a
' JPEG. The constructor stores the form, the margins converted from millimetres to hundredths of
' an inch, the header font and the page orientation. It also binds the preview dialog to the same
' PrintDocument. Print stores zoom and centering choices and starts printing, and the PrintPage
' handler then reads all these fields to capture, scale and draw the form. Print must therefore
' run before any page is rendered so those fields are set.
Imports System.Drawing.Imaging
Imports System.Drawing.Printing

''' <summary>
''' Print VB Form
''' </summary>

Class clsPrintForm

    Private WithEvents Doc As New System.Drawing.Printing.PrintDocument
    Private WithEvents PrnPreview As New PrintPreviewDialog

    Private m_Frm As Form
    Private m_LeftMargin As Single
    Private m_TopMargin As Single
    Private m_Header As String
    Private m_Zoom As Single
    Private m_AutoZoom As Boolean = True
    Private m_FontName As String
    Private m_FontSize As Integer
    Private m_FontBold As Boolean
    Private m_ImageHorizontalCenter As Boolean

    ''' <summary>
    ''' Initialize printing
    ''' </summary>
    ''' <param name="mFrm">Form to print</param>
    ''' <param name="mLeftMargin">Document left margin in mm</param>
    ''' <param name="mTopMargin">Document top margin in mm</param>
    ''' <param name="mLandscape">Page landscape orientation</param>
    ''' <param name="mHeader">Text in document header, set Nothing for no header</param>
    ''' <param name="mHeaderFontName">Header font name</param>
    ''' <param name="mHeaderFontSize">Header font size</param>
    ''' <param name="mHeaderFontBold">Header font bold</param>
    Public Sub New(ByVal mFrm As Form, Optional ByVal mLeftMargin As Single = 20, Optional ByVal mTopMargin As Single = 30, Optional ByVal mLandscape As Boolean = False, Optional ByVal mHeader As String = Nothing, Optional ByVal mHeaderFontName As String = "Arial", Optional ByVal mHeaderFontSize As Integer = 10, Optional ByVal mHeaderFontBold As Boolean = True)
        Me.m_Frm = mFrm
        ' Dividing millimetres by 0.254 gives hundredths of an inch, the unit the page drawing
        ' uses, so the default 20 mm becomes about 78.74.
        Me.m_LeftMargin = mLeftMargin / 0.254
        Me.m_TopMargin = mTopMargin / 0.254
        Me.m_Header = mHeader
        Me.m_FontName = mHeaderFontName
        Me.m_FontSize = mHeaderFontSize
        Me.m_FontBold = mHeaderFontBold

        Doc.DefaultPageSettings.Landscape = mLandscape
        Doc.DocumentName = "PrintForm_" + m_Frm.Name
        ' Sharing Doc lets the preview dialog raise the same PrintPage handler as a direct print.
        PrnPreview.Document = Doc
    End Sub

    ''' <summary>
    ''' Print Form
    ''' </summary>
    ''' <param name="mZoom">Zoom %</param>
    ''' <param name="mZoomAutomatic">Auto zoom, down only</param>
    ''' <param name="mImageHorizontalCenter">Set printed image as horizontal center</param>
    ''' <param name="AsPreview">Print as preview or as direct print</param>
    Public Sub Print(Optional ByVal mZoom As Single = 100, Optional ByVal mZoomAutomatic As Boolean = True, Optional ByVal mImageHorizontalCenter As Boolean = True, Optional ByVal AsPreview As Boolean = False, Optional ByVal PrinterName As String = Nothing)
        ' These fields are read only by Doc_PrintPage, which runs during the ShowDialog or Print
        ' call below.
        Me.m_Zoom = mZoom
        Me.m_AutoZoom = mZoomAutomatic
        Me.m_ImageHorizontalCenter = mImageHorizontalCenter
        ' An empty or Nothing name keeps whatever printer the document's settings already hold.
        If Not String.IsNullOrEmpty(PrinterName) Then Doc.PrinterSettings.PrinterName = PrinterName
        If AsPreview Then
            PrnPreview.ShowDialog()
        Else
            Doc.Print()
        End If
    End Sub

    ''' <summary>
    ''' Save Form as Jpg Image Quality
    ''' </summary>
    ''' <param name="mFrm">Form to save</param>
    ''' <param name="Filename">Jpg file name</param>
    ''' <param name="Ratio">Jpg quality</param>
    Public Sub SaveAsJpg(ByVal mFrm As Form, ByVal Filename As String, Optional ByVal Ratio As Integer = 85)
        Try
            ' Captures the form passed here, not the one given to the constructor, at its full
            ' outer size.
            Using Bm As Bitmap = New Bitmap(mFrm.Width, mFrm.Height)
                Dim r As New Rectangle
                r.Size = mFrm.Size
                mFrm.DrawToBitmap(Bm, r)
                Dim myEncoderParameters As New EncoderParameters(1)
                ' The quality value is passed to the JPEG encoder as a Long, 85 by default.
                myEncoderParameters.Param(0) = New EncoderParameter(Encoder.Quality, CLng(Ratio))
                Dim jgpEncoder As ImageCodecInfo
                jgpEncoder = GetEncoderInfo("image/jpeg")
                Bm.Save(Filename, jgpEncoder, myEncoderParameters)
            End Using
        Catch ex As Exception
            ' Any failure is shown in a message box and not rethrown, so callers cannot tell
            ' whether the file was written.
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first installed image encoder whose MIME type matches exactly, or Nothing when
    ''' none does.
    ''' </summary>
    Private Function GetEncoderInfo(ByVal mimeType As String) As ImageCodecInfo
        Dim j As Integer
        Dim encoders As ImageCodecInfo()
        encoders = ImageCodecInfo.GetImageEncoders()
        For j = 0 To encoders.Length
            If encoders(j).MimeType = mimeType Then
                Return encoders(j)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens the preview maximized at a fixed 100% zoom, and turning AutoZoom off keeps the control
    ''' from refitting the page.
    ''' </summary>
    Private Sub PrnPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrnPreview.Load
        PrnPreview.WindowState = FormWindowState.Maximized
        PrnPreview.PrintPreviewControl.Zoom = 1
        PrnPreview.PrintPreviewControl.AutoZoom = False
    End Sub

    Private Sub Doc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles Doc.PrintPage
        Dim g As Graphics = e.Graphics

        ' Existing margin
        g.PageUnit = GraphicsUnit.Display
        ' Hard margins mark the unprintable edge where a printer's drawing origin sits, so
        ' subtracting them places content at the requested distance from the paper edge. The
        ' preview draws from the paper corner, so they are zeroed there.
        Dim ExistingMarginX As Single = Doc.DefaultPageSettings.HardMarginX
        Dim ExistingMarginY As Single = Doc.DefaultPageSettings.HardMarginY
        If Doc.PrintController IsNot Nothing AndAlso Doc.PrintController.IsPreview Then
            ExistingMarginX = 0
            ExistingMarginY = 0
        End If
        ' Page bounds
        Dim PageRect As Rectangle = Doc.DefaultPageSettings.Bounds
        ' Font bold
        Dim myFS As FontStyle
        ' When bold is off, myFS keeps its default value, the regular style.
        If m_FontBold Then
            myFS = FontStyle.Bold
        End If
        Using myFont As Font = New Font(m_FontName, m_FontSize, myFS)

            ' Header print
            Dim HeaderHeight As Single = 0
            If Not String.IsNullOrEmpty(m_Header) Then
                g.DrawString(m_Header, myFont, Brushes.Black, m_LeftMargin - ExistingMarginX, m_TopMargin - ExistingMarginY)
                ' The header reserves three line heights of this font, and the image is pushed
                ' down by that amount.
                HeaderHeight = g.MeasureString("x", myFont).Height * 3
                ' Print Date on right header
                Dim DateCurrent As String = Date.Now.ToString("dd.MM.yyyy")
                Dim DateRight As Single = PageRect.Width - g.MeasureString(DateCurrent, myFont).Width
                ' The date starts at the page width minus its own width, then moves left by the
                ' left margin, so it ends as far from the right edge as the header starts from the
                ' left.
                g.DrawString(DateCurrent, myFont, Brushes.Black, DateRight - m_LeftMargin - ExistingMarginX, m_TopMargin - ExistingMarginY)
            End If
            Using frmBMP As Bitmap = New Bitmap(m_Frm.Width, m_Frm.Height)
                Dim r As New Rectangle
                r.Size = m_Frm.Size
                ' The form is captured again for every page that is rendered.
                m_Frm.DrawToBitmap(frmBMP, r)
                ' Zoom
                Dim imgWidth As Single = frmBMP.Width * (m_Zoom / 100)
                Dim imgHeight As Single = frmBMP.Height * (m_Zoom / 100)
                ' Automatic zoom auto downzoom
                If m_AutoZoom Then
                    Dim myZoomActive As Single = 0 'zoom value
                    ' Check widht up-down zoom
                    Dim _NewWidth As Single = PageRect.Width - (m_LeftMargin * 2)
                    ' Auto zoom only shrinks the image, and a capture that already fits keeps its
                    ' manual size. For example, a 1000-wide capture at 100% on an 827-wide page
                    ' with 78.74 margins has 669.52 available, which gives a ratio of 0.66952.
                    If imgWidth > _NewWidth Then
                        myZoomActive = _NewWidth / frmBMP.Width
                    End If
                    ' Check height up-down zoom
                    Dim _NewHeight As Single = PageRect.Height - m_TopMargin - HeaderHeight - 50
                    If imgHeight > _NewHeight Then
                        ' Zero means the width did not need shrinking, so the height ratio is
                        ' taken; otherwise it replaces the width ratio only when it is tighter.
                        If myZoomActive = 0 Or _NewHeight / frmBMP.Height < myZoomActive Then
                            myZoomActive = _NewHeight / frmBMP.Height
                        End If
                    End If
                    ' Dimensions down zoom
                    If myZoomActive > 0 Then
                        ' Adjust downzoom with a slightly reduction
                        myZoomActive = myZoomActive - 0.02
                        ' After the 0.02 cut, the example ratio of 0.66952 becomes 0.64952, and
                        ' the capture is drawn about 649.5 units wide. This ratio replaces the
                        ' manual zoom instead of multiplying it.
                        imgWidth = frmBMP.Width * myZoomActive
                        imgHeight = frmBMP.Height * myZoomActive
                    End If
                End If
                ' Image start position
                Dim imgX As Single = m_LeftMargin - ExistingMarginX
                ' Image horizontal center
                If m_ImageHorizontalCenter Then imgX = (PageRect.Width - imgWidth) / 2 - ExistingMarginX
                ' Draw image
                g.DrawImage(frmBMP, imgX, m_TopMargin - ExistingMarginY + HeaderHeight, imgWidth, imgHeight)
            End Using
        End Using
    End Sub

End Class
