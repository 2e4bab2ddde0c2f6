' Runs a modal dialog for choosing an image and a linked PLC variable name, and reports the choice
' back through public fields once the dialog closes. The caller invokes edit, which fills the
' controls, shows the dialog and returns only after it closes; OK copies the edited values into
' fnameImage, plcImage and ImgSize, while Cancel leaves the values edit stored. An image is named
' either by a path (relative to appPath\Bilder unless it contains ":") or by a "$$$\" prefix plus
' a style icon name. showImage and releaseImage share btnImage, aktImg and aktImgFile to track the
' preview.
Imports System.Windows.Forms
Imports System.IO
Partial Friend Class frmEditImage
    Public cFormRes As clsFormRes
    Public fnameImage As String
    Public plcImage As String
    Public ImgSize As Integer

    Private cAppData As clsAppData
    ''' <summary>
    ''' Image name as it will be returned: relative, absolute or "$$$\" name; empty when nothing is
    ''' shown.
    ''' </summary>
    Private aktImg As String
    ''' <summary>
    ''' Resolved path (or "$$$\" name) of the previewed image; releaseImage reads it to decide
    ''' whether to dispose.
    ''' </summary>
    Private aktImgFile As String
   
    ''' <summary>
    ''' Blocks until the dialog closes, so callers read the public fields after it returns.
    ''' </summary>
    Public Sub edit(ByVal fnImg As String, ByVal plcImg As String, imageSize As Integer)

        Try
            fnameImage = fnImg
            plcImage = plcImg
            txtPlcVar.Text = plcImg
            aktImg = fnImg
            aktImgFile = ""

            ImgSize = imageSize
            ' A size of zero or less is shown as an empty box, which OK turns back into 0 through
            ' Val.
            txtImageSize.Text = ""
            If imageSize > 0 Then
                txtImageSize.Text = imageSize.ToString
            End If
            cAppData = New clsAppData()
            Dim imageName As String = fnImg
            Try
                ' Lists the names of enum values 1 to 300 so the combo items match the lookup in
                ' cboDefImages_SelectedIndexChanged.
                For i As projStyleIcons.StyleIcons.DefIconNames = 1 To 300
                    cboDefImages.Items.Add(i.ToString)
                Next
                If fnImg <> "" Then
                    If fnImg.StartsWith("$$$") Then
                        Try
                            ' Substring(4) skips the four characters "$$$\", leaving the bare icon
                            ' name.
                            cboDefImages.SelectedItem = fnImg.Substring(4)
                        Catch ex As Exception

                        End Try
                    End If

                End If
            Catch ex As Exception

            End Try
            showImage(fnImg)

        Catch ex As Exception

        End Try
        Try
            Me.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSelectImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectImage.Click

        Try
            Dim cOpen As New OpenFileDialog
            Dim cErg As DialogResult
            Dim s As String = ""
            cOpen.InitialDirectory = appPath & "\Bilder"
            Try
                s = aktImg
                If s <> "" Then
                    If Not s.Contains(":") Then
                        ' Style icons have no file, so only relative file names preset the
                        ' dialog's file and folder.
                        If Not s.StartsWith("$$$") Then
                            s = appPath & "\Bilder\" & s
                            cOpen.FileName = s
                            s = System.IO.Path.GetDirectoryName(s)
                            cOpen.InitialDirectory = s
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
           
            cErg = cOpen.ShowDialog
            If cErg = Windows.Forms.DialogResult.OK Then
                s = cOpen.FileName
                If s <> "" Then
                    ' Stores images inside the Bilder folder relatively, compared without case;
                    ' for example, with appPath "C:\App", "C:\App\Bilder\icons\a.png" becomes
                    ' "icons\a.png", while files elsewhere keep their absolute path.
                    s = Replace(s, appPath & "\Bilder\", "", 1, -1, CompareMethod.Text)
                    showImage(s)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            ' Val reads the leading number, so "32px" gives 32 and an empty box gives 0.
            ImgSize = Val(txtImageSize.Text.Trim)
            fnameImage = aktImg
            plcImage = txtPlcVar.Text
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnDelImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelImg.Click
        Try
            releaseImage()
            ' aktImgFile keeps its old value; with aktImg empty, OK returns an empty image name.
            aktImg = ""
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmEditImage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            releaseImage()
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmEditImage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cFormRes = New clsFormRes(Me, "EditImage", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try

        ' aktImg holds the name that edit last loaded successfully, so the preview is
        ' rebuilt from it.
        showImage(aktImg)
    End Sub
    Private Sub frmEditImage_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If Me.WindowState = FormWindowState.Minimized Then
                ' A modal dialog that gets minimized is restored at once.
                If Me.Modal Then
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cboDefImages_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDefImages.SelectedIndexChanged
        Try
            If cboDefImages.SelectedItem.ToString.Length > 0 Then
                For i = 1 To 300
                    Dim name As String = CType(i, projStyleIcons.StyleIcons.DefIconNames).ToString
                    If name = cboDefImages.SelectedItem Then
                        showImage("$$$\" & CType(i, projStyleIcons.StyleIcons.DefIconNames).ToString)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub showImage(ByVal imgPath As String)
        Try
            ' Must run before aktImgFile is overwritten, since releaseImage decides by the
            ' previous image's entry.
            releaseImage()
            If imgPath <> "" Then
                aktImg = imgPath
                If imgPath.StartsWith("$$$") Then
                    Try
                        btnImage.Image = cAppData.GetImageFromStyleImageList(imgPath.Substring(4), -1)
                    Catch ex As Exception

                    End Try
                Else
                    If Not imgPath.Contains(":") Then
                        ' Relative names resolve under appPath\Bilder, matching how
                        ' btnSelectImage_Click strips that prefix.
                        imgPath = appPath & "\Bilder\" & imgPath
                    End If

                    If File.Exists(imgPath) Then
                        Try
                            ' Image.FromFile keeps the file locked until the image is disposed,
                            ' which releaseImage does for file images.
                            btnImage.Image = Image.FromFile(imgPath, True)
                        Catch ex As Exception

                        End Try
                    End If
                End If

                If Not btnImage.Image Is Nothing Then
                    aktImgFile = imgPath
                Else
                    ' A failed load clears the returned name but leaves aktImgFile unchanged.
                    aktImg = ""
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub releaseImage()
        Dim oldImg As Image = btnImage.Image
        btnImage.Image = Nothing
        ' Style-list images are shared and not disposed; only images loaded from files are.
        If oldImg IsNot Nothing AndAlso Not aktImgFile.StartsWith("$$$") Then
            oldImg.Dispose()
        End If
    End Sub
End Class
