' Shows a background picture in picAnlage inside panAnlage, and keeps the position and size stored
' in each row of tCtrl matched to that picture as it is replaced or refitted. The menu handlers
' save settings or pick a new image, then call setBase. setBase scales every control row to
' pixels, lets setPicPosition refit the picture and record a new base size, then converts the rows
' back and shifts them by how far the picture moved. When there is no image, setBaseImage writes a
' blank metafile to stand in. The rBase row, xBase/yBase and the flags flagSave and flagResize are
' shared across these calls.
Imports System.IO

Partial Friend Class clsHandleRuntimeControls

    Private Sub mnuSaveSettings_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles mnuSaveSettings.Click
        ' Each step sits in its own Try, so a failed save still lets the rebase and redraw steps
        ' run.
        Try
            save()
            flagSave = False
        Catch ex As System.Exception
            ' System.Exception EventArgs - In case of error... do nothing!
        End Try
        ' setBase runs only when a newly selected image set flagResize, and the flag is cleared
        ' first so it runs once per selection.
        Try
            If flagResize Then
                flagResize = False
                setBase()
            End If
        Catch ex As System.Exception
            ' System.Exception EventArgs - In case of error... do nothing!
        End Try
        Try
            mnuVerschiebungOnOff.Checked = False
            flagReadVal = True
            Call resizePic(picAnlage, panAnlage, True)
            picAnlage.Refresh()
        Catch ex As System.Exception
            ' System.Exception EventArgs - In case of error... do nothing!
        End Try
    End Sub

    Private Sub mnuSelectImage_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles mnuSelectImage.Click
        ' select a jpg picture for main form
        Try
            Dim selDialog As New System.Windows.Forms.OpenFileDialog
            Dim pic As String
            ' The stored image path is relative to appPathPicture, so it is joined with that
            ' folder to preset the dialog's folder and file.
            pic = rBase("Anlagenbild")
            selDialog.InitialDirectory = appPathPicture
            If pic <> "" Then
                pic = appPathPicture & "\" & pic
                selDialog.InitialDirectory = Path.GetDirectoryName(pic)
                selDialog.FileName = pic
            End If
            selDialog.CheckFileExists = True
            selDialog.ShowDialog()
            ' The chosen path is read from FileName rather than from the ShowDialog result.
            pic = selDialog.FileName()
            If pic <> "" Then
                picAnlage.Image = Image.FromFile(pic)
                ' Removes the first appPathPicture prefix, ignoring case, so the stored value
                ' stays relative; a path outside that folder is stored unchanged.
                pic = Replace(pic, appPathPicture & "\", "", 1, 1, CompareMethod.Text)
                ' File.Exists receives the relative path here, so flagResize is set only when that
                ' path resolves to a file.
                If File.Exists(pic) Then flagResize = True
                rBase("Anlagenbild") = pic
                flagSave = True
            End If
        Catch ex As System.Exception
            ' System.Exception EventArgs - In case of error... do nothing!
        End Try
        ' The base is recalculated even if the selection step failed.
        Try
            setBase()
        Catch ex As System.Exception
            ' System.Exception EventArgs - In case of error... do nothing!
        End Try
    End Sub

    ''' <summary>
    ''' Makes a transparent placeholder metafile of the given size, but only when picAnlage has no
    ''' image and the stored image is empty or already this placeholder; names are compared in upper
    ''' case.
    ''' </summary>
    Private Sub setBaseImage(ByVal width As Long, ByVal height As Long)
        Dim pic As String = "Machine\~BasePicture-" & frmName & ".wmf"
        Dim p As String
        Try
            Try
                p = CStr(rBase("Anlagenbild"))
                p = p.ToUpper
            Catch ex As Exception
                p = ""
            End Try
            If picAnlage.Image Is Nothing Then
                If p = pic.ToUpper Or p = "" Then ' Metafile create only if really necessary
                    Dim g As Graphics
                    Dim d As Imaging.Metafile
                    g = picAnlage.CreateGraphics
                    Dim dch As IntPtr
                    ' The control's device context is the reference device for the metafile and
                    ' must be released before its Graphics is disposed.
                    dch = g.GetHdc
                    Dim fullPic As String = appPathPicture & "\" & pic
                    If picAnlage.Image IsNot Nothing Then
                        picAnlage.Image.Dispose()
                        picAnlage.Image = Nothing
                    End If
                    ' Deleting any old file first lets the new metafile be written from scratch
                    ' under the same name.
                    If (System.IO.File.Exists(fullPic) = True) Then System.IO.File.Delete(fullPic)
                    ' The frame rectangle is given in pixels, so a 800 by 600 panel gives a 800 by
                    ' 600 frame.
                    d = New Imaging.Metafile(fullPic, dch, New RectangleF(0, 0, width, height), Imaging.MetafileFrameUnit.Pixel)
                    g.ReleaseHdc(dch)
                    g.Dispose()
                    g = Graphics.FromImage(d)
                    ' The only content recorded is a transparent fill, so the picture is blank but
                    ' keeps the given size.
                    g.FillRectangle(Brushes.Transparent, 0, 0, width, height)
                    g.Save()
                    g.Flush()
                    ' The Graphics ends the recording and closes the file, so it goes before the metafile.
                    g.Dispose()
                    d.Dispose()
                    ' The file is reloaded from disk after the recording is closed, and its
                    ' relative name is stored as the current image.
                    picAnlage.Image = Image.FromFile(fullPic)
                    rBase("Anlagenbild") = "Machine\~BasePicture-" & frmName & ".wmf"
                End If
            End If
        Catch ex As System.Exception
            ' Errors here are reported with the file name, not swallowed as in the other methods.
            cForm.msgBoxComm(ex, "Create Metafile:" & pic)
        End Try
    End Sub

    ''' <summary>
    ''' A width code of 1 to 4 first sets frmMain to a fixed screen size, 1920x1080 down to 800x600;
    ''' 0 or any other value keeps the current size.
    ''' </summary>
    Public Sub setBase(Optional ByVal width As Short = 0)
        Dim xBaseOld As Double
        Dim yBaseOld As Double
        Dim yTopOld As Double
        Dim xLeftOld As Double
        Dim xBaseOrg As Double
        Dim yBaseOrg As Double
        Dim yTopOrg As Double
        Dim xLeftOrg As Double
        Dim w As Double
        Dim h As Double
        Dim wpx As Double
        Dim hpx As Double
        Dim rCtrl As DataRow
        Dim pik As Double
        Dim pix As Double
        Dim piy As Double
        Try
            Select Case width
                Case 1
                    frmMain.Width = 1920
                    frmMain.Height = 1080
                Case 2
                    frmMain.Width = 1280
                    frmMain.Height = 1024
                Case 3
                    frmMain.Width = 1024
                    frmMain.Height = 768
                Case 4
                    frmMain.Width = 800
                    frmMain.Height = 600
            End Select
        Catch ex As Exception
        End Try
        ' w and h are pixels per base unit; for example a picture 1000 wide with xBase 800 gives w
        ' = 1.25.
        Try
            wpx = picAnlage.Width
            w = wpx / xBase
            hpx = picAnlage.Height
            h = hpx / yBase
        Catch ex As Exception
        End Try
        ' Correct Picture size
        Try
            ' First pass: turns each row's base values into pixels, so XPos 200 becomes 250 at w =
            ' 1.25; a missing, non-numeric or non-positive value becomes 0.
            For Each rCtrl In tCtrl.Rows
                Try
                    pik = CDbl(rCtrl("XPos"))
                Catch ex As Exception
                    pik = 0
                End Try
                If pik > 0 Then
                    Try
                        pik *= w
                    Catch ex As Exception
                        pik = 0
                    End Try
                End If
                ' CLng rounds to the nearest whole number, with halves going to the even number.
                ' An error outside the inner Try, such as an overflow, ends the whole loop for the
                ' rows left.
                rCtrl("XPos") = CLng(pik)
                Try
                    pik = CDbl(rCtrl("Width"))
                Catch ex As Exception
                    pik = 0
                End Try
                If pik > 0 Then
                    Try
                        pik *= w
                    Catch ex As Exception
                        pik = 0
                    End Try
                End If
                rCtrl("Width") = CLng(pik)
                Try
                    pik = CDbl(rCtrl("YPos"))
                Catch ex As Exception
                    pik = 0
                End Try
                If pik > 0 Then
                    Try
                        pik *= h
                    Catch ex As Exception
                        pik = 0
                    End Try
                End If
                rCtrl("YPos") = CLng(pik)
                Try
                    pik = CDbl(rCtrl("Height"))
                Catch ex As Exception
                    pik = 0
                End Try
                If pik > 0 Then
                    Try
                        pik *= h
                    Catch ex As Exception
                        pik = 0
                    End Try
                End If
                rCtrl("Height") = CLng(pik)
            Next rCtrl
        Catch ex As Exception
        End Try
        ' The picture's old base and place are saved before setPicPosition changes them.
        Try
            xBaseOld = xBase
            yBaseOld = yBase
            yTopOld = picAnlage.Top
            xLeftOld = picAnlage.Left
        Catch ex As Exception
        End Try
        Try
            Call setBaseImage(panAnlage.Width, panAnlage.Height)
        Catch ex As Exception
        End Try
        Try
            ' With setBase True this refits the picture and writes its new size to xBase/yBase,
            ' then saves.
            Call setPicPosition(picAnlage, panAnlage, True)
        Catch ex As Exception
        End Try
        Try
            xBaseOrg = xBase
            yBaseOrg = yBase
            yTopOrg = picAnlage.Top
            xLeftOrg = picAnlage.Left
        Catch ex As Exception
        End Try
        ' Because xBase/yBase now equal the picture size, w and h normally come out as 1 here.
        Try
            wpx = picAnlage.Width
            w = wpx / xBase
            hpx = picAnlage.Height
            h = hpx / yBase
            ' The offset is how far the picture moved; for example old Left 40 and new Left 10
            ' give pix = 30.
            pix = xLeftOld - xLeftOrg
            piy = yTopOld - yTopOrg
        Catch ex As Exception
        End Try
        'correct position of picture
        Try
            ' Second pass: divides the rows back by the new scale and shifts X and Y positions by
            ' the picture's move.
            For Each rCtrl In tCtrl.Rows
                Try
                    pik = CDbl(rCtrl("XPos"))
                Catch ex As Exception
                    pik = 0
                End Try
                If pik > 0 Then
                    Try
                        pik /= w
                    Catch ex As Exception
                        pik = 0
                    End Try
                End If
                ' The offset is added even when XPos was 0, so such a row ends at pix.
                rCtrl("XPos") = CLng(pik + pix)
                Try
                    pik = CDbl(rCtrl("Width"))
                Catch ex As Exception
                    pik = 0
                End Try
                If pik > 0 Then
                    Try
                        pik /= w
                    Catch ex As Exception
                        pik = 0
                    End Try
                End If
                rCtrl("Width") = CLng(pik)
                Try
                    pik = CDbl(rCtrl("YPos"))
                Catch ex As Exception
                    pik = 0
                End Try
                If pik > 0 Then
                    Try
                        pik /= h
                    Catch ex As Exception
                        pik = 0
                    End Try
                End If
                rCtrl("YPos") = CLng(pik + piy)
                Try
                    pik = CDbl(rCtrl("Height"))
                Catch ex As Exception
                    pik = 0
                End Try
                If pik > 0 Then
                    Try
                        pik /= h
                    Catch ex As Exception
                        pik = 0
                    End Try
                End If
                rCtrl("Height") = CLng(pik)
            Next rCtrl
        Catch ex As Exception
        End Try
        ' Redraws with the updated rows.
        Try
            Call resizePic(picAnlage, panAnlage, True)
            picAnlage.Refresh()
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub panAnlage_SizeChanged( _
        ByVal sender As Object, _
        ByVal e As EventArgs) _
        Handles panAnlage.SizeChanged
        Try
            ' Passing False refits the view on a panel resize without recording a new base or
            ' saving.
            Call resizePic(picAnlage, panAnlage, False)
        Catch ex As Exception
            ' System.Exception EventArgs - In case of error... do nothing!
        End Try
    End Sub

    ''' <summary>
    ''' Fits the image into the container without distortion and centers it. When setBase is True,
    ''' it stores the result as the new base and saves it with the form's geometry.
    ''' </summary>
    Private Sub setPicPosition( _
        ByVal pic As PictureBox, _
        ByVal cont As Panel, _
        ByVal setBase As Boolean)
        Dim imageRatio As Single
        Dim containerRatio As Single
        Dim NewHeigth As Single
        Dim NewWidth As Single
        Dim NewTop As Single
        Dim NewLeft As Single
        Try
            ' With no image, a blank placeholder of container size is created, and the picture
            ' fills the container.
            If pic.Image Is Nothing Then
                Call setBaseImage(cont.Width, cont.Height)
                ' This assigns the parameter, which shares the method's name, so the new size is
                ' always recorded as the base.
                setBase = True
                pic.Width = cont.Width
                pic.Height = cont.Height
                pic.Left = 0
                pic.Top = 0
                If pic.Image Is Nothing Then
                    imageRatio = pic.Width / pic.Height
                Else
                    imageRatio = pic.Image.Width / pic.Image.Height
                End If
            Else
                ' The ratio is width over height, so 1600x900 gives about 1.78.
                imageRatio = pic.Image.Width / pic.Image.Height
            End If
            NewTop = 0
            NewLeft = 0
            ' Where the image is wider than the window
            If imageRatio > 1 Then
                NewWidth = cont.Width
                NewHeigth = cont.Width / imageRatio
            Else
                NewHeigth = cont.Height
                NewWidth = cont.Height * imageRatio
            End If
            ' These clamps keep both sides inside the container. For 1600x900 in 800x600 the
            ' result is 800x450, and for a portrait image, 600 high by 600 times the ratio wide.
            If NewHeigth > cont.Height Then
                NewHeigth = cont.Height
                NewWidth = NewHeigth * imageRatio
            End If
            If NewWidth > cont.Width Then
                NewWidth = cont.Width
                NewHeigth = NewWidth / imageRatio
            End If
            ' Spare space is split evenly, so 800x450 in 800x600 gets Top 75 and Left 0.
            If cont.Height > NewHeigth Then
                NewTop = (cont.Height - NewHeigth) / 2
            End If
            If cont.Width > NewWidth Then
                NewLeft = (cont.Width - NewWidth) / 2
            End If
            pic.Top = NewTop
            pic.Left = NewLeft
            pic.Height = NewHeigth
            pic.Width = NewWidth
        Catch ex As Exception
            cForm.msgBoxComm(ex)
        End Try
        Try
            ' The base becomes the fitted picture size, in pixels, and is written to rBase with
            ' the form geometry.
            If setBase Then
                xBase = pic.Width
                yBase = pic.Height
                rBase("XBase") = xBase
                rBase("YBase") = yBase
                ' Without frmMain, the myTop, myLeft, myWidth and myHeight values already held are
                ' stored unchanged.
                If frmMain IsNot Nothing Then
                    myWidth = frmMain.Width
                    myHeight = frmMain.Height
                    myTop = frmMain.Top
                    myLeft = frmMain.Left
                End If
                rBase("MyTop") = myTop
                rBase("MyLeft") = myLeft
                rBase("MyHeight") = myHeight
                rBase("MyWidth") = myWidth
                ' Saving here makes an unsaved-changes flag unnecessary, so flagSave is cleared.
                Call save()
                flagSave = False
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
