' Tests the job list form on real folders: each test makes a source folder with three job XML
' files and one plain text file, plus an empty production folder, and opens frmListDir on them.
' Helpers filter the grid down to one job and make it the current cell. The Copy and Release
' buttons are then checked by what they leave in the production folder. A further test starts the
' program the normal way with relative folders, and another checks that the window opens again at
' the position where it was closed.
Imports ListJobs

''' <summary>
''' The job list's jobs through frmListDir as the program runs it: the form is shown under Xvfb on a
''' source and a destination folder made by each test.
''' </summary>
Public Class ListJobsTests
    Implements IDisposable

    ''' <summary>
    ''' A new root for each test instance; Dispose deletes it with everything in it.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "listjobs_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly src As String = Path.Combine(root, "src")
    Private ReadOnly dst As String = Path.Combine(root, "prod")
    Private frm As frmListDir

    Public Sub New()
        Directory.CreateDirectory(src)
        Directory.CreateDirectory(dst)
        For Each job In {"A100", "A101", "B200"}
            File.WriteAllText(Path.Combine(src, job & ".xml"),
                "<?xml version=""1.0"" standalone=""yes""?><Datei><OptiData><Job>" & job & "</Job></OptiData>" &
                "<Stabdaten><StabID>1</StabID></Stabdaten></Datei>")
        Next
        ' This file is not a job, so the grid is expected to list only the three XML files.
        File.WriteAllText(Path.Combine(src, "notes.txt"), "no job")
        frm = Open()
    End Sub

    ''' <summary>
    ''' Also used to open the form again after it was closed, as in the window position test.
    ''' </summary>
    Private Function Open() As frmListDir
        ' The program's start (doCommand) sets the folders before the form loads.
        modListDir.sDir = src
        modListDir.dDir = dst
        Dim f As New frmListDir
        f.Show()
        Application.DoEvents()
        ' DoEvents before and after lets the form finish loading and fill its grid before a test
        ' reads it.
        f.showIt(src, "", dst)
        Application.DoEvents()
        Return f
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Close()
        frm.Dispose()
        Try
            Directory.Delete(root, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The filter has to leave the given job as the first row, so the name must not also match
    ''' another job.
    ''' </summary>
    Private Sub SelectJob(job As String)
        frm.mnuFilter.Text = job
        Application.DoEvents()
        frm.grid.CurrentCell = frm.grid.Rows(0).Cells("Job")
    End Sub

    <Fact>
    Public Sub ListsTheJobFilesAndFiltersThemByName()
        Assert.Equal(3, frm.grid.Rows.Count)
        frm.mnuFilter.Text = "A10"
        Assert.Equal(2, frm.grid.Rows.Count)
        ' The title gives the total number of jobs and then the number left after the filter, here
        ' 3 and 2 for "A10".
        Assert.Equal("3  Jobs!    2 filtered!", frm.Text)
        frm.mnuFilter.Text = "[x"
        ' An invalid pattern such as "[x" clears the filter box, and the full list comes back.
        Assert.Equal("", frm.mnuFilter.Text)
        Assert.Equal(3, frm.grid.Rows.Count)
    End Sub

    <Fact>
    Public Sub CopyPutsTheJobUnchangedIntoProductionAndDropsItFromTheList()
        SelectJob("B200")
        frm.btnCopy.PerformClick()
        Dim copied = Path.Combine(dst, "B200.xml")
        Assert.True(File.Exists(copied))
        ' A copy leaves the file as it was: no Release mark, the source file kept, and no .tmp
        ' file left behind.
        Assert.DoesNotContain("Release", File.ReadAllText(copied))
        Assert.True(File.Exists(Path.Combine(src, "B200.xml")))
        Assert.False(File.Exists(copied & ".tmp"))
        frm.mnuFilter.Text = ""
        ' Once the filter is cleared, B200 is gone from the list because it is already in
        ' production.
        Assert.Equal(2, frm.grid.Rows.Count)
    End Sub

    <Fact>
    Public Sub ReleaseMarksTheOptiDataRowsWithReleaseAttribute()
        SelectJob("A101")
        frm.btnFreigabe.PerformClick()
        Dim doc = Xml.Linq.XDocument.Load(Path.Combine(dst, "A101.xml"))
        Dim opti = doc.Root.Element("OptiData")
        Assert.Equal("1", opti.Attribute("Release").Value)
        Assert.Equal("A101", opti.Element("Job").Value)
        ' Only the OptiData element gets Release="1"; its content stays, and Stabdaten gets no
        ' mark.
        Assert.Null(doc.Root.Element("Stabdaten").Attribute("Release"))
    End Sub

    <Fact>
    Public Sub ReleaseInLoadOnlyModeCopiesWithoutTheFlag()
        ' With this flag set, Release only copies the job, the same as Copy.
        frm.flagLoadOnly = True
        SelectJob("A100")
        frm.btnFreigabe.PerformClick()
        Assert.DoesNotContain("Release", File.ReadAllText(Path.Combine(dst, "A100.xml")))
    End Sub

    ''' <summary>
    ''' As the README starts the program: folders relative to the working folder (/S=JOBS /D=PROD) go through
    ''' MyApplication's start; F1 copies a job into PROD, F2 releases another there, and no error box comes up.
    ''' </summary>
    <Fact>
    Public Sub FromTheStartWithRelativeFoldersCopyAndReleaseReachProd()
        ' The form from the constructor is closed because this test opens its own after the
        ' program's startup.
        frm.Close()
        Directory.Move(src, Path.Combine(root, "JOBS"))
        Directory.Move(dst, Path.Combine(root, "PROD"))
        Directory.SetCurrentDirectory(root)
        ' MyApplication has no public constructor, so reflection creates it and calls its Startup
        ' handler with the two relative folder arguments.
        Dim app As Object = Activator.CreateInstance(GetType(frmListDir).Assembly.GetType("ListJobs.My.MyApplication"), True)
        app.GetType().GetMethod("MyApplication_Startup", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(app,
            {app, New ApplicationServices.StartupEventArgs(New ObjectModel.ReadOnlyCollection(Of String)({"/S=JOBS", "/D=PROD"}))})
        Dim boxes As New List(Of String)
        ' The timer closes every message box and records its title, so an error box cannot block
        ' the test and the test can check that none appeared.
        Using t As New Timer With {.Interval = 50, .Enabled = True}
            AddHandler t.Tick, Sub()
                                   For Each b As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                                       boxes.Add(b.Text)
                                       b.DialogResult = DialogResult.OK
                                   Next
                               End Sub
            ' No folders are set here; the form has to use the ones from the startup arguments,
            ' resolved against the working folder.
            frm = New frmListDir
            frm.Show()
            Application.DoEvents()
            Assert.Equal(3, frm.grid.Rows.Count)
            SelectJob("B200")
            frm.btnCopy.PerformClick()
            SelectJob("A101")
            frm.btnFreigabe.PerformClick()
        End Using
        Assert.Empty(boxes)
        Assert.DoesNotContain("Release", File.ReadAllText(Path.Combine(root, "PROD", "B200.xml")))
        Assert.Equal("1", Xml.Linq.XDocument.Load(Path.Combine(root, "PROD", "A101.xml")).Root.Element("OptiData").Attribute("Release").Value)
        ' Copy and Release must both finish writing, with no .tmp file left in PROD.
        Assert.Empty(Directory.GetFiles(Path.Combine(root, "PROD"), "*.tmp"))
    End Sub

    <Fact>
    Public Sub TheWindowComesBackWhereItWasClosed()
        frm.StartPosition = FormStartPosition.Manual
        ' Manual start position lets the bounds take effect, so the values stored on close can be
        ' checked.
        frm.SetBounds(37, 41, 700, 455)
        frm.Close()
        frm.Dispose()
        frm = Open()
        Assert.Equal(455, frm.Height)
        Assert.Equal(41, frm.Top)
        Assert.Equal(37, frm.Left)
    End Sub
End Class
