Imports projNetSlide

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The profile picture control on a form: a name is shown on the next refresh tick by the viewer
''' its kind needs (CAD viewer for dxf/dwg, picture box for Windows images), a missing file by its
''' first existing sibling. The start-up messages about the missing controls are answered.
''' </summary>
Public Class CtrlNetSlideTests
    Private WithEvents Zeitgeber As New Timer With {.Interval = 50}
    Private ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), "projNetSlideTests", Guid.NewGuid.ToString("N"))

    Private Sub Zeitgeber_Tick(sender As Object, e As EventArgs) Handles Zeitgeber.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then f.DialogResult = DialogResult.OK
        Next
    End Sub

    Private Function Zeige(name As String) As ctrlNetSlide
        Zeitgeber.Start()
        Dim frm As New Form With {.Size = New Size(400, 300)}
        Dim c As New ctrlNetSlide With {.Dock = DockStyle.Fill}
        frm.Controls.Add(c)
        frm.Show()
        c.FileName = name
        Dim ende As Date = Now.AddMilliseconds(500)
        While Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return c
    End Function

    Private Shared Function Pic(c As ctrlNetSlide) As PictureBox
        Return DirectCast(GetType(ctrlNetSlide).GetField("pic", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(c), PictureBox)
    End Function

    <Fact>
    Public Sub DxfWithPositionCodeGoesToTheCadViewer()
        Directory.CreateDirectory(Ordner)
        Dim dxf As String = Path.Combine(Ordner, "P70.dxf")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "P70.dxf"), dxf)
        Dim c = Zeige(dxf & ":3")
        Assert.True(c.cad.Visible)
        Assert.False(Pic(c).Visible)
        Assert.Equal(dxf, c.cad.FileName)
        Assert.NotNull(c.cad.DXFImage)
    End Sub

    <Fact>
    Public Sub MissingPictureIsReplacedByItsBitmapSibling()
        Directory.CreateDirectory(Ordner)
        Using b As New Bitmap(20, 10)
            b.Save(Path.Combine(Ordner, "F80.bmp"), Imaging.ImageFormat.Bmp)
        End Using
        Dim c = Zeige(Path.Combine(Ordner, "F80.wmf"))
        Assert.True(Pic(c).Visible)
        Assert.False(c.cad.Visible)
        Assert.False(c.sld.Visible)
        Assert.EndsWith("F80.bmp", c.FileName)
    End Sub

    ''' <summary>
    ''' Position code 8 turns the picture a quarter and mirrors it the other way than code 6: the corner that
    ''' is top left in the file stays top left.
    ''' </summary>
    <Fact>
    Public Sub PositionCode8KeepsTheTopLeftCorner()
        Directory.CreateDirectory(Ordner)
        Dim name As String = Path.Combine(Ordner, "F90.bmp")
        Using b As New Bitmap(20, 10)
            Using g As Graphics = Graphics.FromImage(b)
                g.Clear(Color.White)
                g.FillRectangle(Brushes.Red, 0, 0, 10, 5)
            End Using
            b.Save(name, Imaging.ImageFormat.Bmp)
        End Using
        Dim p = Pic(Zeige(name & ":8"))
        Using shot As New Bitmap(p.Width, p.Height)
            p.DrawToBitmap(shot, New Rectangle(0, 0, p.Width, p.Height))
            Dim rot = (From y In Enumerable.Range(0, p.Height \ 4) From x In Enumerable.Range(0, p.Width \ 4)
                       Let c = shot.GetPixel(x * 4, y * 4) Where c.R > 200 AndAlso c.G < 80 Select y * 4).ToList()
            Assert.NotEmpty(rot)
            Assert.True(rot.Average() < p.Height / 2)
        End Using
    End Sub
End Class
