Imports InstallVB6

''' <summary>
''' The installer's jobs through frmInstall as the program starts it. appPath is the folder of the
''' program's assembly (here the test folder), whose dll\vb6 folder the code spells both as DLL\VB6 and
''' dll\vb6: the tests make dll/vb6 with the other spellings as links. The install runs in the code's
''' own simulation mode, so nothing is copied into the system folder or run.
''' </summary>
Public Class InstallVB6Tests
    Implements IDisposable

    Private ReadOnly baseDir As String = Path.GetDirectoryName(GetType(frmInstall).Assembly.Location)
    Private ReadOnly vb6 As String = Path.Combine(baseDir, "dll", "vb6")
    Private frm As frmInstall

    Public Sub New()
        Directory.CreateDirectory(vb6)
        Link(Path.Combine(baseDir, "DLL"), "dll")
        Link(Path.Combine(baseDir, "dll", "VB6"), "vb6")
        File.WriteAllText(Path.Combine(vb6, "comdlg32.ocx"), "ocx")
        File.WriteAllText(Path.Combine(vb6, "msstdfmt.dll"), "dll")
    End Sub

    Private Shared Sub Link(linkPath As String, target As String)
        If Not Directory.Exists(linkPath) Then
            Process.Start("ln", "-s " & target & " """ & linkPath & """").WaitForExit()
        End If
    End Sub

    Private Sub Open()
        frm = New frmInstall
        frm.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If frm IsNot Nothing Then frm.Dispose()
        modInstall.simulation = False
        For Each d In {Path.Combine(baseDir, "DLL"), Path.Combine(vb6, "..", "VB6")}
            Try
                File.Delete(d)
            Catch
            End Try
        Next
        Try
            Directory.Delete(Path.Combine(baseDir, "dll"), True)
        Catch
        End Try
    End Sub

    <Fact>
    Public Sub ShowsTheInstallValuesAndOffersTheInstall()
        Open()
        Assert.Contains("AppPath: " & baseDir, frm.lblInstall.Text)
        Assert.Contains("2 Files to install... ", frm.lblInstall.Text)
        Assert.DoesNotContain("TwinCat Version", frm.lblInstall.Text)
        Assert.True(frm.btnInstall.Visible)
        Assert.Equal(2, frm.pb.Maximum)
    End Sub

    <Fact>
    Public Sub WithoutTheVb6FolderThereIsNothingToInstall()
        Directory.Delete(Path.Combine(baseDir, "dll"), True)
        Open()
        Assert.StartsWith("Installationpath not found! ", frm.lblInstall.Text)
        Assert.False(frm.btnInstall.Visible)
        Assert.True(frm.btnEnd.Visible)
    End Sub

    <Fact>
    Public Sub InstallRegistersEachComponentAndReportsGreen()
        Open()
        modInstall.simulation = True
        frm.btnInstall.PerformClick()
        Dim lines = frm.lst.Items.Cast(Of String)().ToList()
        ' Each component goes to the system folder (empty under Mono, so the bare file name).
        Assert.Contains("OK => Copy: \comdlg32.ocx", lines)
        Assert.Contains("OK => Copy: \msstdfmt.dll", lines)
        Assert.Equal("Installation End ! Please close Application! ", frm.lblInstall.Text)
        Assert.Equal(Drawing.Color.LightGreen, frm.lst.BackColor)
    End Sub

    ''' <summary>A PreInstallation.cab of which nothing could be unpacked is kept for another run.</summary>
    <Fact>
    Public Sub CabThatWasNotUnpackedIsKept()
        Dim cab As String = Path.Combine(baseDir, "PreInstallation.cab")
        File.WriteAllText(cab, "cab")
        Try
            Open()
            modInstall.simulation = True
            frm.btnInstall.PerformClick()
            Assert.True(File.Exists(cab))
        Finally
            File.Delete(cab)
        End Try
    End Sub
End Class
