Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Public Class clsBuildImage
    Inherits Object

    Private printDoc As PrintDocument
    Private mFile As String
    Private errRet As String
    Private errOut As Boolean


    ''' <summary>
    ''' Print the graphic or pdf file f.
    ''' Drucken des Anhangs
    ''' </summary>
    ''' <param name="f">File to print (graphic files .emf/.wmf/... or .pdf)</param>
    ''' <param name="drucker">Printer name to be addressed. If empty dafult printer is addressed by the respective application</param>
    ''' <param name="errTxt">If an error occurs an error message is returned in this string.</param>
    ''' <returns >Error number or 0 on success</returns>
    ''' <remarks></remarks>
    Public Function printImage(ByVal f As String, _
                               Optional ByVal drucker As String = "", _
                               Optional ByRef errTxt As String = "") As Int16
        Dim retVal As Int16 = 0
        Dim errCode As Long = 0 'OK
        Dim Ext As String

        Try
            ' Fehler zurücksetzen
            errRet = ""
            ' Message boxes appear only when the caller passes Nothing for errTxt; the default
            ' empty string keeps them off.
            errOut = IsNothing(errTxt)

            ' A missing file returns 0 with an empty errTxt and prints nothing.
            If System.IO.File.Exists(f) Then
                Ext = System.IO.Path.GetExtension(f).ToUpper()
                Select Case Ext
                    Case ".PDF"
                        errCode = printProcess(f, drucker)
                    Case ".WMF"
                        errCode = printProcess(f, drucker)
                    Case ".EMF"
                        errCode = printProcess(f, drucker)
                    Case Else
                        errCode = printProcess(f, drucker)
                End Select
            End If

        Catch exp As Exception
            errRet = exp.Message
            errCode = Err.Number
            If errOut Then MsgBox(exp.Message)
        End Try
        errTxt = errRet
        Return errCode

    End Function ' printImage  Ende ------------------------------------------------------

    ' Print the file with the application registered for its type
    Public Function printProcess(ByVal f As String, Optional ByVal drucker As String = "") As Int16
        Dim retVal As Int16 = 0

        Try
            Dim info As ProcessStartInfo = New ProcessStartInfo
            ' Verbs work only through the shell, so this must stay True.
            info.UseShellExecute = True
            info.CreateNoWindow = True
            info.WindowStyle = ProcessWindowStyle.Hidden
            If drucker = "" Then
                info.Verb = "print"
            Else
                info.Verb = "printto"
                ' The quotes keep a printer name with spaces as one argument.
                info.Arguments = """" & drucker & """"
            End If
            info.FileName = f
            ' This returns once the application has launched, so 0 does not mean the page was
            ' printed.
            Process.Start(info)
        Catch exp As Exception
            errRet = exp.Message
            retVal = Err.Number
            ' errOut keeps its value from the last printImage call and is False before the first
            ' one.
            If errOut Then MsgBox(exp.Message)
        End Try

        Return retVal
    End Function ' printProcess

    Public Function printMetafile(ByVal f As String) As Int16
        Dim retVal As Int16

        Try
            retVal = 1
            If System.IO.File.Exists(f) Then
                ' PrintPage reads mFile while Print runs, so it must be set before printing.
                mFile = f
                If printDoc Is Nothing Then
                    printDoc = New PrintDocument
                    ' The handler is attached only when the document is created, so repeated
                    ' calls do not print each page twice.
                    AddHandler printDoc.PrintPage, AddressOf Me.PrintPage
                    ' This replaces the default controller so that no printing progress dialog
                    ' is shown.
                    printDoc.PrintController = New StandardPrintController
                    If Not printDoc.PrinterSettings.IsValid Then
                        errRet = "Error: cannot find the default printer."
                        MsgBox("Error: cannot find the default printer.")
                    Else
                        printDoc.Print()
                        retVal = 0
                    End If
                Else
                    If Not printDoc.PrinterSettings.IsValid Then
                        errRet = "Error: cannot find the default printer."
                        MsgBox("Error: cannot find the default printer.")
                    Else
                        printDoc.Print()
                        retVal = 0
                    End If
                End If
            End If

        Catch exp As Exception
            errRet = exp.Message
            If errOut Then MsgBox(exp.Message)
        End Try
        Return retVal
    End Function ' printMetafile

    Private Sub PrintPage(ByVal sender As Object, ByVal ev As Printing.PrintPageEventArgs)
        Dim m As Drawing.Imaging.Metafile = New Drawing.Imaging.Metafile(mFile)
        ' This draws a single page at the top-left, since HasMorePages stays False.
        ev.Graphics.DrawImage(m, New Point(0, 0))
        m.Dispose()
    End Sub

    ''' <summary>
    ''' Zeigt Dateiname und Parameter der gewünschten Graphik an (Debug)
    ''' </summary>
    ''' <param name="f">File name of output.</param>
    ''' <param name="para">Parameter der Ausgabe (input).</param>
    ''' <returns>0 bei success.</returns>
    Public Function genImage(ByVal f As String, ByVal para() As String) As Int16
        Dim retVal As Int16 = 0          ' success
        Dim s As String = ""
        For Each v As String In para
            s = s & v                ' Debug Meldung
        Next
        MsgBox(f & s)
        Return retVal
    End Function ' genImage

    Public Function genRestImageBMP(ByVal f As String, ByVal para() As String) As Int16
        Dim retVal As Int16 = 0          ' success
        Dim p() As String = para
        ' Der Anhang please okeD
        On Error Resume Next ' Ignore the errors our asumption Error = Dynamisches Feld

        ' Resize copies into a new array, so the caller's array is untouched. Missing entries stay
        ' Nothing and show as empty text, and entries past ten are dropped.
        Array.Resize(p, 10)
        Dim x As Integer = 397
        Dim y As Integer = 113
        Dim bmp As New Bitmap(x, y)

        Dim imgGraphics As Graphics

        imgGraphics = Graphics.FromImage(bmp)


        imgGraphics.FillRectangle(Brushes.White, 0, 0, bmp.Width, bmp.Height)

        Dim Font As New Font("Arial", 16, FontStyle.Bold)
        Dim s As String = "Rest: " & p(0) & " mm" & vbNewLine & "Profile: " & p(1) & vbNewLine & "Color: " & p(2)
        Dim format As New StringFormat
        format.Alignment = StringAlignment.Center

        ' The text is centred on x/2 = 198.5 px and starts 4 px from the top.
        imgGraphics.DrawString(s, Font, Brushes.Black, CSng(x / 2), 4, format)
        Dim Font2 As New Font("Arial", 10)

        ' *Select Case
        Select Case UCase(IO.Path.GetExtension(f))
            ' Extensions other than those listed save nothing and return 1, and ".TIF" and ".JPEG"
            ' are not matched. A failed step also returns 1.
            Case ".EMF"
                retVal = genRestImage(f, para)
            Case ".WMF"
                retVal = genRestImage(f, para)
            Case ".JPG"
                bmp.Save(f, System.Drawing.Imaging.ImageFormat.Jpeg)
            Case ".BMP"
                bmp.Save(f, System.Drawing.Imaging.ImageFormat.Bmp)
            Case ".PNG"
                bmp.Save(f, System.Drawing.Imaging.ImageFormat.Png)
            Case ".GIF"
                bmp.Save(f, System.Drawing.Imaging.ImageFormat.Gif)
            Case ".ICO"
                bmp.Save(f, System.Drawing.Imaging.ImageFormat.Icon)
            Case ".TIFF"
                bmp.Save(f, System.Drawing.Imaging.ImageFormat.Tiff)
            Case Else
                retVal = 1
        End Select
        If Err.Number <> 0 Then retVal = 1
        imgGraphics.Dispose()
        Font.Dispose()
        Font2.Dispose()
        bmp.Dispose()
        Err.Clear()
        '####################################################################
        Return retVal
    End Function ' genRestImageBMP

    Public Function genRestImage(ByVal f As String, ByVal para() As String) As Int16
        Dim form As New frmRefresh()        ' form for metafile
        Dim retVal As Int16 = 0          ' success
        Dim p() As String = para
        ' Der Anhang please okeD
        On Error Resume Next ' Ignore the errors our asumption Error = Dynamisches Feld

        Array.Resize(p, 10)
        Dim x As Integer = 397
        Dim y As Integer = 113
        ' The hidden form only supplies a reference device context for the metafile.
        Dim grafic As Graphics = form.CreateGraphics()
        Dim hdc As Long = grafic.GetHdc
        Dim frame As New RectangleF(0, 0, x, y)
        ' The file f is created here with a frame of 397 x 113 pixels, and its extension is not
        ' checked.
        Dim myMetafile As New Imaging.Metafile(f, hdc, frame, Imaging.MetafileFrameUnit.Pixel)

        ' GetHdc locks the form's Graphics, so it must be released before that Graphics is
        ' disposed.
        grafic.ReleaseHdc(hdc)
        grafic.Dispose()


        Dim imgGraphics As Graphics
        imgGraphics = Graphics.FromImage(myMetafile)
        imgGraphics.FillRectangle(Brushes.White, 0, 0, x, y)
        Dim Font As New Font("Arial", 16, FontStyle.Bold)
        Dim s As String = "Rest: " & p(0) & " mm" & vbNewLine & "Profile: " & p(1) & vbNewLine & "Color: " & p(2)
        Dim format As New StringFormat
        format.Alignment = StringAlignment.Center

        imgGraphics.DrawString(s, Font, Brushes.Black, CSng(x / 2), 4, format)
        Dim Font2 As New Font("Arial", 10)

        imgGraphics.Save()
        imgGraphics.Dispose()
        myMetafile.Dispose()
        Font.Dispose()
        Font2.Dispose()
        form.Dispose()

        ' On Error Resume Next skips any failed step, and a failed step makes this return 1.
        If Err.Number <> 0 Then retVal = 1
        Err.Clear()
        '####################################################################
        Return retVal
    End Function ' genRestImage

End Class
