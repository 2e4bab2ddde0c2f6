' The program keeps its state in modules (appPath, resources, user functions), so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The running program as its host starts it: a copy of the sample machine folder (its links made anew) and the
''' connection builder over it. Message boxes are answered with OK by a timer and their texts kept; DialogAction answers the next modal dialog.
''' One file for the tests of the hosted parts (linked into their test projects); a project's own setup goes into
''' Vorbereiten (before the builder) and Gestartet (after it) in a Partial Module Env of its own.
''' The plug-in start (Start, OpenForm, Taste) stands in EnvStart.vb; a test project with a Start of its own links
''' only this file: the folder copy, the waits, Sql and the timer, which hands the forms it does not answer to its Formular.
''' </summary>
Partial Friend Module Env
    Friend cBuild As ProjNetMain.clsConnBuilder
    Friend appPath As String
    Friend ReadOnly Meldungen As New List(Of String)
    Friend DialogAction As Action(Of Form)
    Private WithEvents Zeitgeber As Timer

    Partial Private Sub Formular(f As Form)
    End Sub

    ''' <summary>
    ''' A new copy of the sample machine folder in the temp folder (its links system, SYSTEM and c: made anew), made the
    ''' working folder, with the message box timer running. The folder's name holds no dot: programs take the
    ''' first dot of a path for the one of its extension.
    ''' </summary>
    Friend Function Kopie() As String
        appPath = Path.Combine(Path.GetTempPath(), GetType(Env).Assembly.GetName().Name.Replace(".", ""), Guid.NewGuid.ToString("N"))
        copyDir(machineDir(), appPath)
        Process.Start("ln", "-s System " & Path.Combine(appPath, "system")).WaitForExit()
        Process.Start("ln", "-s System " & Path.Combine(appPath, "SYSTEM")).WaitForExit()
        Process.Start("ln", "-s . " & Path.Combine(appPath, "c:")).WaitForExit()
        Directory.SetCurrentDirectory(appPath)
        Zeitgeber = New Timer With {.Interval = 50}
        Zeitgeber.Start()
        Return appPath
    End Function

    ''' <summary>
    ''' A Mono timer ticks only on the thread that started it: a test that runs on another thread arms it anew. The
    ''' test's thread gets the Forms context that the program's thread has (xunit's own hides it), so a background
    ''' worker's completion and the PLC's notifications come back on it instead of on a pool thread.
    ''' </summary>
    Friend Sub ZeitgeberHier()
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        If Zeitgeber IsNot Nothing Then
            Zeitgeber.Stop()
            Zeitgeber.Start()
        End If
    End Sub

    Friend Sub Warte(Optional ms As Integer = 300)
        Dim ende As Date = Now.AddMilliseconds(ms)
        While Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Pumps the message loop until the condition holds or the time is up; a condition that can't be read yet
    ''' (a row not there yet) doesn't hold.
    ''' </summary>
    Friend Function WarteAuf(bedingung As Func(Of Boolean), Optional ms As Integer = 30000) As Boolean
        Dim ende As Date = Now.AddMilliseconds(ms)
        While Not Gilt(bedingung) AndAlso Now < ende
            Warte(20)
        End While
        Return Gilt(bedingung)
    End Function

    Private Function Gilt(bedingung As Func(Of Boolean)) As Boolean
        Try
            Return bedingung()
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Runs SQL on a database of the test folder's System folder (or on the one a full path names); returns what a query reads.</summary>
    Friend Function Sql(db As String, text As String) As Data.DataTable
        Dim t As New Data.DataTable
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(appPath, "System", db))
            c.Open()
            Using a As New Mono.Data.Sqlite.SqliteDataAdapter(text, c)
                a.Fill(t)
            End Using
        End Using
        Return t
    End Function

    Friend Function machineDir() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing AndAlso Not Directory.Exists(Path.Combine(d.FullName, "machine"))
            d = d.Parent
        End While
        Return Path.Combine(d.FullName, "machine")
    End Function

    Private Sub copyDir(src As String, trg As String)
        Directory.CreateDirectory(trg)
        For Each f As String In Directory.GetFiles(src)
            File.Copy(f, Path.Combine(trg, Path.GetFileName(f)), True)
        Next
        For Each d As String In Directory.GetDirectories(src)
            ' Linked folders (system, c:) are names of other folders; schema holds no run-time data.
            If Path.GetFileName(d) <> "schema" AndAlso (File.GetAttributes(d) And FileAttributes.ReparsePoint) = 0 Then copyDir(d, Path.Combine(trg, Path.GetFileName(d)))
        Next
    End Sub

    Private Sub Zeitgeber_Tick(sender As Object, e As EventArgs) Handles Zeitgeber.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                Dim t = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Meldungen.Add(If(t Is Nothing, f.Text, CStr(t.GetValue(f))))
                f.DialogResult = DialogResult.OK
            ElseIf f.Modal AndAlso DialogAction IsNot Nothing Then
                Dim a = DialogAction
                DialogAction = Nothing
                a(f)
            Else
                Formular(f)
            End If
        Next
    End Sub
End Module
