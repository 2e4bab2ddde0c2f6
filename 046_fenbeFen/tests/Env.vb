Imports Mono.Data.Sqlite

' The part keeps one form and one settings set per process, so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The input maintenance as 019 starts it: a copy of the sample machine folder (German culture, as on
''' the machine), the connection builder over it and clsABInpMaintenance. Message boxes are answered (and
''' kept) by a timer; DialogAction answers the next modal dialog.
''' </summary>
Friend Module Env
    Friend cBuild As ProjNetMain.clsConnBuilder
    Friend cInp As fenbeFen.clsABInpMaintenance
    Friend appPath As String
    Friend ReadOnly Meldungen As New List(Of String)
    Friend DialogAction As Action(Of Form)
    Private WithEvents Zeitgeber As Timer

    Friend Function Start() As fenbeFen.clsABInpMaintenance
        If cInp Is Nothing Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            appPath = Path.Combine(Path.GetTempPath(), "fenbeFenTests", Guid.NewGuid.ToString("N"))
            copyDir(machineDir(), appPath)
            Process.Start("ln", "-s System " & Path.Combine(appPath, "system")).WaitForExit()
            Directory.SetCurrentDirectory(appPath)
            Zeitgeber = New Timer With {.Interval = 50}
            Zeitgeber.Start()
            cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
            cInp = New fenbeFen.clsABInpMaintenance
            cInp.ShowDataMenu(True)
        End If
        Return cInp
    End Function

    ''' <summary>The part's window, as 019's menu shows it.</summary>
    Friend Function Frm() As Form
        Return Application.OpenForms.Cast(Of Form)().First(Function(f) f.GetType().Name = "frmInpMaintenance")
    End Function

    Friend Function Feld(Of T)(f As Object, name As String) As T
        Dim fld = f.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return CType(fld.GetValue(f), T)
    End Function

    Friend Function Tabelle() As DataTable
        Return Feld(Of DataTable)(Frm(), "dtInpMaintenance")
    End Function

    Friend Function Zeile(eingang As String) As DataRow
        Return Tabelle().Select("Eingang = '" & eingang & "'").FirstOrDefault()
    End Function

    ''' <summary>Rewrites one value of the part's settings file and reloads it as the settings editor does.</summary>
    Friend Sub SetSetting(name As String, value As String)
        Dim xse As String = Path.Combine(appPath, "System", "InpMaintenance.xse")
        Dim doc As New Xml.XmlDocument
        doc.Load(xse)
        For Each n As Xml.XmlNode In doc.SelectNodes("//InpMaintenance")
            If n("Setting").InnerText = name Then n("Value").InnerText = value
        Next
        doc.Save(xse)
        cBuild.reloadSettings("InpMaintenance")
    End Sub

    Friend Function Sql(db As String, text As String) As DataTable
        Dim t As New DataTable
        Using c As New SqliteConnection("Data Source=" & Path.Combine(appPath, "System", db))
            c.Open()
            Using a As New SqliteDataAdapter(text, c)
                a.Fill(t)
            End Using
        End Using
        Return t
    End Function

    Friend Sub WarteAuf(bedingung As Func(Of Boolean), Optional ms As Integer = 10000)
        Dim ende As Date = Now.AddMilliseconds(ms)
        While Not bedingung() AndAlso Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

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
            If Path.GetFileName(d) <> "schema" AndAlso Path.GetFileName(d) <> "system" Then copyDir(d, Path.Combine(trg, Path.GetFileName(d)))
        Next
    End Sub

    ''' <summary>Answers open message boxes with OK and keeps their text; hands a modal dialog to DialogAction.</summary>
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
            End If
        Next
    End Sub
End Module
