' Checks that clsBuildImage writes a label image in the format its file extension names, and
' returns 1 when the extension is unknown or the save fails. It also checks that both print calls
' report a failure on a machine without a print setup. Each test instance gets its own temporary
' folder, created in the constructor and deleted in Dispose.
Imports projBuildImage

Public Class BuildImageTests
    Implements IDisposable

    ''' <summary>
    ''' A new Guid per test instance keeps concurrently running tests from sharing files.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "buildimage_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' The recursive delete's errors are swallowed, so cleanup can never fail a test.
            Directory.Delete(dir, True)
        Catch ex As Exception
        End Try
    End Sub

    <Theory>
    <InlineData("rest.png")>
    <InlineData("rest.bmp")>
    <InlineData("rest.jpg")>
    Public Sub GenRestImageBMP_DrawsLabelInFormatOfExtension(name As String)
        Dim f = Path.Combine(dir, name)

        Assert.Equal(0S, New clsBuildImage().genRestImageBMP(f, {"1250", "P-4711", "white"}))

        Using img = Image.FromFile(f)
            Assert.Equal(New Size(397, 113), img.Size)
            ' Black label text on the white ground.
            Dim bmp As New Bitmap(img)
            Dim dark = 0
            ' Sampling every second pixel on both axes quarters the GetPixel calls. The 20 to 5000
            ' range passes any readable text but rejects a blank or a mostly dark image.
            For x = 0 To bmp.Width - 1 Step 2
                For y = 0 To bmp.Height - 1 Step 2
                    If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then dark += 1
                Next
            Next
            Assert.InRange(dark, 20, 5000)
        End Using
    End Sub

    <Fact>
    Public Sub GenRestImageBMP_UnknownExtensionSavesNothing()
        Dim f = Path.Combine(dir, "rest.jpeg")
        Assert.Equal(1S, New clsBuildImage().genRestImageBMP(f, {"1250"}))
        Assert.False(File.Exists(f))
    End Sub

    <Fact>
    Public Sub GenRestImageBMP_FailedSaveReturnsError()
        ' The "missing" subfolder is never created, so the save cannot succeed.
        Assert.Equal(1S, New clsBuildImage().genRestImageBMP(Path.Combine(dir, "missing", "rest.png"), {"1250"}))
    End Sub

    <Fact>
    Public Sub PrintImage_ReportsErrorWhenNoProgramPrintsTheFile()
        Dim f = Path.Combine(dir, "label.png")
        Call New clsBuildImage().genRestImageBMP(f, {"1"})
        Dim errTxt As String = ""

        Dim ret = New clsBuildImage().printImage(f, "", errTxt)

        ' This machine has no program registered to print files through the shell.
        Assert.NotEqual(0S, ret)
        Assert.NotEqual("", errTxt)
    End Sub

    <Fact>
    Public Sub PrintMetafile_WithoutPrinterSaysSo()
        ' libgdiplus records no metafile (genRestImage writes none here), so any file stands in.
        Dim f = Path.Combine(dir, "label.emf")
        File.WriteAllBytes(f, {0})
        Dim shown As String = Nothing
        ' printMetafile blocks in a modal message box. The timer ticks through that box's message
        ' loop, records the caption of the visible form and closes it so the call can return.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                     If frm.Visible Then
                                         tmr.Stop()
                                         shown = frm.Text
                                         frm.Close()
                                     End If
                                 Next
                             End Sub
        tmr.Start()

        Assert.Equal(1S, New clsBuildImage().printMetafile(f))
        ' Stopped here too in case no form ever appeared.
        tmr.Stop()

        ' The message box about the missing default printer was shown.
        Assert.NotNull(shown)
    End Sub
End Class
