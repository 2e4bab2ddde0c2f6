''' <summary>
''' These tests exercise StyleIcons: image lookup by style number, icon name and size, the mapping
''' of names to a group and a key, the paths taken for unknown names, and scaling that keeps the
''' aspect ratio. Two styles are compared throughout, one whose default size is 32 px and one whose
''' default is 48 px. Every test builds its own StyleIcons inside Using, so each instance is
''' disposed and no lookup state carries over between tests. The last test opens frmImageViewer and
''' checks that choosing an icon fills its picture and group caption.
''' </summary>
Public Class StyleIconsTests

    Private Const WIN7 As Integer = 1
    Private Const BECKHOFF As Integer = 3

    <Fact>
    Public Sub IconIsFoundByNameStyleAndSize()
        Using icons As New StyleIcons
            ' the style's default size: 32 for Windows 7, 48 for Beckhoff
            Assert.Equal(New Size(32, 32), icons.GetImageFromStyleImageList(WIN7, StyleIcons.DefIconNames.Add).Size)
            Assert.Equal(New Size(48, 48), icons.GetImageFromStyleImageList(BECKHOFF, StyleIcons.DefIconNames.Add).Size)
            ' a grouped name takes its group's list, scaled to the asked size
            Assert.Equal(New Size(24, 24), icons.GetImageFromStyleImageList(True, StyleIcons.DefIconNames.Bda_PauseStart, 24).Size)
            ' These overloads take a Boolean where the others take the style number, and the
            ' returned icon also has the requested 16 px size.
            Assert.Equal(New Size(16, 16), icons.GetIconFromStyleImageList(False, StyleIcons.DefIconNames.Table_Sum, 16).Size)
            ' by the enum's text form, also for the flags list
            Assert.Equal(New Size(16, 16), icons.GetImageFromStyleImageList(WIN7, "Flags_German", 16).Size)
        End Using
    End Sub

    <Fact>
    Public Sub EveryIconNameMapsToAnImageOfItsGroup()
        Using icons As New StyleIcons
            ' names the callers use for an image kept under another key
            Assert.Equal({"Base", "ExitDoor"}, icons.GetImageNameData(StyleIcons.DefIconNames.Exit).Take(2))
            ' The enum member first is stored under another key, ArrowStart in the Media group.
            Assert.Equal({"Media", "ArrowStart"}, icons.GetImageNameData(StyleIcons.DefIconNames.first).Take(2))
            Dim n As StyleIcons.DefIconNames
            ' All members from About up to MAX - 1 must resolve in both styles, while MAX itself
            ' is the not-found case tested below.
            For n = StyleIcons.DefIconNames.About To StyleIcons.DefIconNames.MAX - 1
                Assert.True(icons.GetImageFromStyleImageList(WIN7, n, 16) IsNot Nothing, n.ToString & " (Windows 7)")
                Assert.True(icons.GetImageFromStyleImageList(BECKHOFF, n, 16) IsNot Nothing, n.ToString & " (Beckhoff)")
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UnknownNameTakesTheNotFoundPath()
        Using icons As New StyleIcons
            Assert.Null(icons.GetImageFromStyleImageList(WIN7, "NoSuchIcon"))
            ' MAX lies past the last name, so nothing is found.
            Assert.Null(icons.GetImageFromStyleImageList(WIN7, StyleIcons.DefIconNames.MAX))
            ' A Nothing name gives Nothing back instead of throwing.
            Assert.Null(icons.GetImageFromStyleImageList(WIN7, CStr(Nothing)))
            Dim id As StyleIcons.DefIconNames = StyleIcons.DefIconNames.Add
            ' The id argument is overwritten with NULL for an unknown name, while the name data
            ' still reports the Base group and the given name.
            Assert.Equal({"Base", "NoSuchIcon"}, icons.GetImageNameData("NoSuchIcon", id).Take(2))
            Assert.Equal(StyleIcons.DefIconNames.NULL, id)
            ' an unknown group gives the style's base list
            Assert.Same(icons.ImageListBkhf, icons.GetStyleImageList(BECKHOFF, "NoGroup"))
            ' a language without a flag falls back to the WWF entry
            Assert.NotNull(icons.GetImageFromStyleImageList(WIN7, "Flags_Klingon", 16))
        End Using
    End Sub

    <Fact>
    Public Sub ScalingKeepsTheAspectRatio()
        Using icons As New StyleIcons
            ' For 64x32 into 32x32 the width limits with a factor of 0.5, which gives 32x16.
            Assert.Equal(New Size(32, 16), icons.ImageScalToSize(New Bitmap(64, 32), 32, 32).Size)
            ' For 24x48 the height limits with a factor of 2/3, which gives 16x32.
            Assert.Equal(New Size(16, 32), icons.ImageScalToSize(New Bitmap(24, 48), 32, 32).Size)
            ' a smaller source stays as it is unless stretched
            Assert.Equal(New Size(16, 16), icons.ImageScalToSize(New Bitmap(16, 16), 48, 48).Size)
            ' The extra True enlarges the 16x16 source to the full 48x48.
            Assert.Equal(New Size(48, 48), icons.ImageScalToSize(New Bitmap(16, 16), 48, 48, True).Size)
        End Using
    End Sub

    <Fact>
    Public Sub ViewerOpensAndShowsTheSelectedIcon()
        Using frm As New frmImageViewer
            frm.Show()
            ' DoEvents lets the messages queued by Show be handled before the combo box is read.
            Application.DoEvents()
            Dim cmb As ComboBox = CType(frm.Controls.Find("cmbSelect", True)(0), ComboBox)
            Assert.Equal(CInt(StyleIcons.DefIconNames.MAX) - 1, cmb.Items.Count)
            ' Selecting by the enum's text form fills both pictures and the group caption.
            cmb.SelectedItem = StyleIcons.DefIconNames.Bda_ZoomIn.ToString
            Dim picBkf As PictureBox = CType(frm.Controls.Find("picBkf", True)(0), PictureBox)
            Dim grpPic As Control = frm.Controls.Find("grpPic", True)(0)
            ' The Beckhoff picture keeps that style's default 48 px size.
            Assert.Equal(New Size(48, 48), picBkf.Image.Size)
            Assert.Equal("Piclist-Bda / ZoomIn", grpPic.Text)
            frm.Close()
        End Using
    End Sub

End Class
