' Shows the icons held by a StyleIcons object in a viewer form. The constructor fills a combo box
' with one entry per DefIconNames value. Picking an entry loads that icon in two sets: the flag
' False fills the Win boxes and the flag True fills the Bkf boxes, each at full and fixed sizes.
' The arrow pictures only move the combo selection, so every picture change runs through the
' combo's SelectedIndexChanged handler. A button toggles a tiled view of all icons at 32 pixels,
' with bShowAll recording which state is active.
Option Explicit On
Option Infer Off

Public Class frmImageViewer
    ''' <summary>
    ''' One StyleIcons instance serves every lookup in the form, both for the single-icon boxes and
    ''' for the tiled lists.
    ''' </summary>
    Private picLists As New StyleIcons
    ''' <summary>
    ''' True while the tiled view is shown; Button1_Click flips it on each click to choose between
    ''' building and tearing down the lists.
    ''' </summary>
    Private bShowAll As Boolean

    Public Sub New()
        InitializeComponent()
        Call initControls()
    End Sub
    Private Sub initControls()
        Try
            Text = My.Application.Info.AssemblyName.ToString + " - V " + My.Application.Info.Version.ToString
            Call initDropDownSelections()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub initDropDownSelections()
        Try
            Dim iconName As StyleIcons.DefIconNames

            ' Cleared first so that a second call does not duplicate the entries.
            cmbSelect.Items.Clear()

            ' The list runs from About to the last member before MAX, so a combo index maps to About plus that
            ' index. A value with no named member is listed as its number.
            For iconName = StyleIcons.DefIconNames.About To StyleIcons.DefIconNames.MAX - 1
                cmbSelect.Items.Add(iconName.ToString)
            Next

        Catch ex As Exception

        End Try
    End Sub
    Private Sub cmbSelect_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbSelect.SelectedIndexChanged
        Try
            Dim strA() As String
            Dim iconName As StyleIcons.DefIconNames

            ' All boxes and size labels are blanked first, so an icon that fails to load in either
            ' set shows as empty rather than keeping the previous selection's picture.
            picWin.Image = Nothing
            picWin32.Image = Nothing
            picWin16.Image = Nothing
            lblWinPic.Text = ""

            picBkf.Image = Nothing
            picBkf48.Image = Nothing
            picBkf32.Image = Nothing
            picBkf16.Image = Nothing
            lblBkfPic.Text = ""


            ' A Nothing selection (index -1, as set by picToEnd on an empty list) throws here and
            ' ends in the outer Catch with all boxes blank.
            If cmbSelect.SelectedItem.ToString.Length > 0 Then

                ' Finds the enum value whose name equals the selected text. If nothing matches,
                ' iconName is left at MAX - 1 when the loop ends.
                For iconName = StyleIcons.DefIconNames.About To StyleIcons.DefIconNames.MAX - 2
                    If iconName.ToString = cmbSelect.SelectedItem Then
                        Exit For
                    End If
                Next
                ' The False set is loaded in its own Try, so a failure there does not stop the
                ' True set below. Within it, a Nothing full-size image makes the Size access throw
                ' and skips the 32 and 16 pixel boxes.
                Try
                    ' Size -1 fills the large box, and the label then reports whatever width and
                    ' height came back, such as "48 x 48".
                    picWin.Image = picLists.GetImageFromStyleImageList(False, iconName, -1)
                    lblWinPic.Text = picWin.Image.Size.Width.ToString + " x " + picWin.Image.Size.Height.ToString

                    picWin32.Image = picLists.GetImageFromStyleImageList(False, iconName, 32)
                    picWin16.Image = picLists.GetImageFromStyleImageList(False, iconName, 16)
                Catch ex As Exception

                End Try
                ' The True set follows the same pattern, with an extra 48 pixel box.
                Try
                    picBkf.Image = picLists.GetImageFromStyleImageList(True, iconName, -1)
                    lblBkfPic.Text = picBkf.Image.Size.Width.ToString + " x " + picBkf.Image.Size.Height.ToString

                    picBkf48.Image = picLists.GetImageFromStyleImageList(True, iconName, 48)
                    picBkf32.Image = picLists.GetImageFromStyleImageList(True, iconName, 32)
                    picBkf16.Image = picLists.GetImageFromStyleImageList(True, iconName, 16)

                Catch ex As Exception

                End Try

                ' The group caption joins the first two entries returned for the icon name; fewer
                ' than two entries throw and leave the caption unchanged.
                strA = picLists.GetImageNameData(iconName.ToString)
                grpPic.Text = "Piclist-" & strA(0) + " / " & strA(1)

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub picUp_Click(sender As System.Object, e As System.EventArgs) Handles picUp.Click
        Try
            ' Moves one entry toward the end, and nothing happens at the last entry. Setting
            ' SelectedIndex raises SelectedIndexChanged, which reloads the pictures.
            If cmbSelect.SelectedIndex < cmbSelect.Items.Count - 1 Then
                cmbSelect.SelectedIndex += 1
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub picDown_Click(sender As System.Object, e As System.EventArgs) Handles picDown.Click
        Try
            ' Moves one entry toward About, stopping at index 0.
            If cmbSelect.SelectedIndex > 0 Then
                cmbSelect.SelectedIndex -= 1
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub picToEnd_Click(sender As Object, e As EventArgs) Handles picToEnd.Click
        Try
            ' With an empty list this sets -1, which clears the selection.
            cmbSelect.SelectedIndex = cmbSelect.Items.Count - 1
        Catch ex As Exception

        End Try
    End Sub

    Private Sub picToFirst_Click(sender As Object, e As EventArgs) Handles picToFirst.Click
        Try
            ' On an empty list this throws, and the exception is swallowed.
            cmbSelect.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Try
            Dim boundsSize As Size
            Dim imgList32Win7 As ImageList
            Dim imgList32Bkf As ImageList
            Dim iconName As StyleIcons.DefIconNames

            ' Turning the tiled view on maximizes the form and gives each list view a fresh 32x32,
            ' 32-bit ImageList, which it holds until the view is turned off.
            If bShowAll = False Then
                boundsSize.Height = 32
                boundsSize.Width = 32

                Me.WindowState = FormWindowState.Maximized

                imgList32Win7 = New ImageList
                imgList32Win7.ImageSize = boundsSize
                imgList32Win7.ColorDepth = ColorDepth.Depth32Bit
                imgList32Win7.Images.Clear()

                ListViewWin7.Clear()
                ListViewWin7.LargeImageList = imgList32Win7
                ListViewWin7.Dock = DockStyle.Fill
                ListViewWin7.GridLines = True
                imgList32Bkf = New ImageList
                imgList32Bkf.ImageSize = boundsSize
                imgList32Bkf.ColorDepth = ColorDepth.Depth32Bit
                imgList32Bkf.Images.Clear()

                ListViewBkf.Clear()
                ListViewBkf.LargeImageList = imgList32Bkf
                ListViewBkf.Dock = DockStyle.Fill

                ListViewBkf.Visible = True
                ListViewWin7.Visible = True

                ' Each value from About to MAX - 2 gets an image keyed by its name and an item
                ' whose image key is that same name, which is how the item finds its picture. The
                ' image is added before the item, so a failed fetch adds no item to that list. The
                ' other list is tried independently.
                For iconName = StyleIcons.DefIconNames.About To StyleIcons.DefIconNames.MAX - 2
                    Try
                        Try
                            imgList32Win7.Images.Add(iconName.ToString, picLists.GetImageFromStyleImageList(False, iconName, 32))
                            ListViewWin7.Items.Add(iconName.ToString, iconName.ToString)
                        Catch ex As Exception

                        End Try
                        Try
                            imgList32Bkf.Images.Add(iconName.ToString, picLists.GetImageFromStyleImageList(True, iconName, 32))
                            ListViewBkf.Items.Add(iconName.ToString, iconName.ToString)
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception

                    End Try

                Next

                ' Scrolls both lists back to their first item.
                ListViewWin7.EnsureVisible(0)
                ListViewBkf.EnsureVisible(0)

                Button1.Text = "Kachel Off"
                bShowAll = True

            Else
                ' Turning the view off hides the lists and detaches their ImageLists before
                ' disposing them, so no list view keeps a reference to a disposed list.
                bShowAll = False
                ListViewWin7.Visible = False
                ListViewBkf.Visible = False
                imgList32Win7 = ListViewWin7.LargeImageList
                imgList32Bkf = ListViewBkf.LargeImageList
                ListViewWin7.LargeImageList = Nothing
                ListViewBkf.LargeImageList = Nothing
                If imgList32Win7 IsNot Nothing Then imgList32Win7.Dispose()
                If imgList32Bkf IsNot Nothing Then imgList32Bkf.Dispose()
                Me.WindowState = FormWindowState.Normal
                Button1.Text = "Kachel On"
            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
