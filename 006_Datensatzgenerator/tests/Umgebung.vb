''' <summary>
''' A fresh Form1 on a sample machine folder in a temporary directory (Data\, Etiketten\, Profil\,
''' Bilder\Profile\, Projekte\), and the answers to the message boxes the program shows.
''' </summary>
Public Class Umgebung
    Implements IDisposable

    Public ReadOnly Ordner As String
    Public ReadOnly Meldungen As New List(Of String)
    ''' <summary>Answer given to the next message boxes.</summary>
    Public Antwort As DialogResult = DialogResult.Yes
    ''' <summary>File name entered into the next file dialog.</summary>
    Public Dateiname As String
    Private ReadOnly Arbeitsordner As String
    Private WithEvents Zeitgeber As New Timer With {.Interval = 50}

    Public Sub New(Optional ByVal Einstellungen As Dictionary(Of String, String) = Nothing)
        Ordner = Path.Combine(Path.GetTempPath(), "dsg_" & Guid.NewGuid().ToString("N"))
        Dim Quelle As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "machine")
        For Each Unterordner As String In {"Data", "Etiketten", "Profil", "Bilder/Profile", "Projekte"}
            Directory.CreateDirectory(Path.Combine(Ordner, Unterordner))
        Next
        File.Copy(Path.Combine(Quelle, "dataset2.xml"), Path.Combine(Ordner, "Data/dataset2.xml"))
        File.Copy(Path.Combine(Quelle, "Template.xlsx"), Path.Combine(Ordner, "Data/Template.xlsx"))
        File.Copy(Path.Combine(Quelle, "ZebraEtkProdformat.txt"), Path.Combine(Ordner, "Etiketten/ZebraEtkProdformat.txt"))
        File.Copy(Path.Combine(Quelle, "P70.dxf"), Path.Combine(Ordner, "Bilder/Profile/P70.dxf"))
        Using Verbindung As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(Ordner, "Profil/Profildatenbank.mdb"))
            Verbindung.Open()
            Using Befehl = Verbindung.CreateCommand()
                Befehl.CommandText = File.ReadAllText(Path.Combine(Quelle, "Profildatenbank.sql"))
                Befehl.ExecuteNonQuery()
            End Using
        End Using

        ' The sample settings, with the paths pointing into this folder.
        Dim Werte As New Dictionary(Of String, String) From {
            {"PfadDatenbank", Path.Combine(Ordner, "Profil")}, {"PfadDatensatz", Path.Combine(Ordner, "Projekte")},
            {"Pfad_Dataset", Path.Combine(Ordner, "Projekte/keins.xml")}, {"PfadProd", Path.Combine(Ordner, "Projekte")}}
        If Einstellungen IsNot Nothing Then
            For Each e In Einstellungen
                Werte(e.Key) = e.Value
            Next
        End If
        Dim Zeilen As New List(Of String)
        For Each Zeile As String In File.ReadAllLines(Path.Combine(Quelle, "Settings.safe"))
            Dim Schluessel As String = Zeile.Split(";"c)(0)
            Zeilen.Add(If(Werte.ContainsKey(Schluessel), Schluessel & ";" & Werte(Schluessel), Zeile))
        Next
        File.WriteAllLines(Path.Combine(Ordner, "Data/Settings.safe"), Zeilen)

        ' started from the machine folder, as the README does (cd machine), where the relative paths point
        Arbeitsordner = Environment.CurrentDirectory
        Environment.CurrentDirectory = Ordner
        Variablen.AppPath = Ordner
        Variablen._CopyValid = False
        Zeitgeber.Start()
    End Sub

    ''' <summary>The program's main window (its default instance), loaded and shown.</summary>
    Public Function Hauptfenster() As Form1
        Global.Datensatzgenerator.My.MyProject.Forms.FormToDo = Nothing
        Variablen.FormToDo_show = False
        Global.Datensatzgenerator.My.MyProject.Forms.Form1 = Nothing
        Dim f As Form1 = Global.Datensatzgenerator.My.MyProject.Forms.Form1
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Closes every open message box with Antwort and keeps its text.</summary>
    Private Sub Zeitgeber_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Zeitgeber.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                Dim Text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Meldungen.Add(If(Text Is Nothing, f.Text, CStr(Text.GetValue(f))))
                f.DialogResult = Antwort
            ElseIf f.GetType().Name = "DialogForm" AndAlso Dateiname IsNot Nothing Then
                ' Mono's file dialog: its name box and its Open/Save button
                Dim Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                Dim Dialog As Object = f.GetType().GetField("owner", Flags).GetValue(f)
                CType(GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(Dialog), ComboBox).Text = Dateiname
                Dateiname = Nothing
                CType(GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(Dialog), Button).PerformClick()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Zeitgeber.Stop()
        Environment.CurrentDirectory = Arbeitsordner
        Global.Datensatzgenerator.My.MyProject.Forms.FormToDo = Nothing
        Global.Datensatzgenerator.My.MyProject.Forms.Form1 = Nothing
        Try
            Directory.Delete(Ordner, True)
        Catch ex As Exception
        End Try
    End Sub
End Class
