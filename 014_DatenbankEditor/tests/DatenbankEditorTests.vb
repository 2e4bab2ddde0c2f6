' Tests the database editor through its main form on a fresh sample database for each test. The
' constructor builds Profildatenbank.mdb from the sample script, stores its folder as the last
' database and opens a new FormMain. Each test then picks a table with a radio button and reads it
' with cmdlesenmain, changes filters, grid cells or the if/then controls, and checks the file with
' its own query in Wert. Module state in Variablen lives across tests, so the column layout is
' cleared before each form opens, and tests never run in parallel.
Imports Mono.Data.Sqlite

Public Class DatenbankEditorTests
    Implements IDisposable

    ''' <summary>
    ''' A new folder for each test instance, so no two tests share a database file.
    ''' </summary>
    Private ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), "dbe_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly f As FormMain

    ''' <summary>A sample Profildatenbank.mdb in its own folder, remembered as the last database.</summary>
    Public Sub New()
        Directory.CreateDirectory(Ordner)
        Using Verbindung As New SqliteConnection("Data Source=" & Path.Combine(Ordner, "Profildatenbank.mdb"))
            Verbindung.Open()
            Using Befehl = Verbindung.CreateCommand()
                ' The sample script creates the tables and rows the tests count on, such as three
                ' profiles, two makers and four NC query rows.
                Befehl.CommandText = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "machine", "Profildatenbank.sql"))
                Befehl.ExecuteNonQuery()
            End Using
        End Using
        ' This is set before the form is created, because the tests expect the form to open this
        ' folder on load and show it as its title.
        Global.DatenbankEditor.My.MySettings.Default.LastDB = Ordner
        ' Clearing the default instance makes the next access to My.Forms.FormMain build a new
        ' form, not reuse the one from the previous test.
        Global.DatenbankEditor.My.MyProject.Forms.FormMain = Nothing
        ' Column layouts stay in the module while the process runs, so without this a layout
        ' stored by an earlier test would be applied to this one.
        Variablen._ColumnProfilliste.Clear()
        f = Global.DatenbankEditor.My.MyProject.Forms.FormMain
        f.Show()
        f.chkNoSQL.Checked = True
        f.chkNoMessage.Checked = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Global.DatenbankEditor.My.MyProject.Forms.FormMain = Nothing
        ' If the folder cannot be deleted, the error is ignored so that cleanup never fails a
        ' test.
        Try
            Directory.Delete(Ordner, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens its own connection for each query, so it reads what the form wrote to the file and not
    ''' the form's DataTable.
    ''' </summary>
    Private Function Wert(ByVal Sql As String) As Object
        Using Verbindung As New SqliteConnection("Data Source=" & Path.Combine(Ordner, "Profildatenbank.mdb"))
            Verbindung.Open()
            Using Befehl = Verbindung.CreateCommand()
                Befehl.CommandText = Sql
                Return Befehl.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Works like a user choosing a table and clicking read: the radio button picks the table, and
    ''' the button loads it into tablemain and dgvMain.
    ''' </summary>
    Private Sub Lesen(ByVal Tabelle As RadioButton)
        Tabelle.Checked = True
        f.cmdlesenmain.PerformClick()
    End Sub

    <Fact>
    Public Sub DatenbankOeffnen_LetzteDatenbankUndTabelleLesen()
        Assert.Equal(Ordner, Variablen.PfadDatenbank)
        Assert.Equal(Ordner, f.Text)
        Lesen(f.optProfilliste)
        ' The grid's empty new row is left out, so only the three stored profiles are counted.
        Assert.Equal(3, f.dgvMain.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow))
        Assert.Contains("Ueberschlag", f.cmbIfSpalte.Items.Cast(Of String)())
        Lesen(f.optHerstellerliste)
        Assert.Equal(2, Variablen.tablemain.Rows.Count)
    End Sub

    <Fact>
    Public Sub Filter_BisZuDreiBedingungen()
        Lesen(f.optProfilliste)
        f.chkFilter1.Checked = True
        f.lstFilter1.Text = "Profilname"
        f.cmbFilter1_vergleich.Text = "="
        f.lstFilter1_vergleich.Text = "P70"
        f.chkFilter2.Checked = True
        f.chkFilter2Or.Checked = True
        f.lstFilter2.Text = "ProfilHoehe"
        f.cmbFilter2_vergleich.Text = "<"
        f.lstFilter2_vergleich.Text = "50"
        f.cmdlesenmain.PerformClick()
        ' With "or", the first two filters give P70 by its name and S50 by a height below 50.
        Assert.Equal({"P70", "S50"}, Variablen.tablemain.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Profilname"))).OrderBy(Function(n) n).ToArray())

        f.chkFilter3.Checked = True
        f.lstFilter3.Text = "IDHersteller"
        f.cmbFilter3_vergleich.Text = "="
        f.lstFilter3_vergleich.Text = "2"
        f.cmdlesenmain.PerformClick()
        ' the third filter joins with "and", as its Or box is not ticked; the numbers go as parameters
        Dim Filter As New FilterBuilder
        ' Text values are written into the SQL with their quotes, while numeric ones become ?
        ' placeholders whose values go, in order, into _Values.
        Assert.Equal(" where  [Profilname] = 'P70' or [ProfilHoehe] < ? and [IDHersteller] = ?", Filter.Filter_setzen(False))
        Assert.Equal(New Object() {50.0, 2.0}, Filter._Values.ToArray())
    End Sub

    <Fact>
    Public Sub ZelleBearbeiten_WirdZurueckgeschrieben()
        Lesen(f.optProfilliste)
        ' F80 is edited and P70 is checked after it, to show that only the edited row is changed
        ' and that an apostrophe in the text is stored as typed.
        Dim Zeile = f.dgvMain.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("Profilname").Value) = "F80")
        f.dgvMain.CurrentCell = Zeile.Cells("Bezeichnung")
        f.dgvMain.BeginEdit(True)
        f.dgvMain.EditingControl.Text = "Flügel O'Neil"
        f.dgvMain.EndEdit()
        Assert.Equal("Flügel O'Neil", Wert("SELECT Bezeichnung FROM ProfilListe WHERE Profilname = 'F80'"))
        Assert.Equal("Rahmen 70", Wert("SELECT Bezeichnung FROM ProfilListe WHERE Profilname = 'P70'"))
    End Sub

    <Fact>
    Public Sub WennDannUndOder_AendernNurPassendeZeilen()
        Lesen(f.optProfilliste)
        f.chkIf.Checked = True
        f.cmbIfSpalte.Text = "Profilname"
        f.cmbIfOperator.Text = "="
        f.cmbIfVergleich.Text = "P70"
        f.cmbThenZielSpalte.Text = "Ueberschlag"
        f.txtThenWert.Text = "12"
        f.cmdIfThen.PerformClick()
        ' Only the row that matches the condition gets the new value; F80 keeps its 8.
        Assert.Equal(12.0, Wert("SELECT Ueberschlag FROM ProfilListe WHERE Profilname = 'P70'"))
        Assert.Equal(8.0, Wert("SELECT Ueberschlag FROM ProfilListe WHERE Profilname = 'F80'"))

        ' "or": the target becomes the reference column calculated with the value
        f.cmbOrBezugsSpalte.Text = "ProfilBreite"
        f.cmbOrOperator.Text = "*"
        f.txtOrWert.Text = "2"
        f.cmbOrZielSpalte.Text = "ProfilHoehe"
        f.cmdOr.PerformClick()
        ' With ProfilBreite as the reference and "* 2", P70's expected 140 is its width of 70
        ' times 2.
        Assert.Equal(140.0, Wert("SELECT ProfilHoehe FROM ProfilListe WHERE Profilname = 'P70'"))
        Assert.Equal(90.0, Wert("SELECT ProfilHoehe FROM ProfilListe WHERE Profilname = 'F80'"))
    End Sub

    <Fact>
    Public Sub NCAbfrage_LiestVerknuepftUndSetztWerte()
        Lesen(f.optNCAbfrage)
        ' The NC query joins tables: it hides the ID and makes the joined Profilname read-only,
        ' yet its if/then still writes Wert to NC-ParameterListe.
        Assert.Equal(4, Variablen.tablemain.Rows.Count)
        Assert.False(f.dgvMain.Columns("ID").Visible)
        Assert.True(f.dgvMain.Columns("Profilname").ReadOnly)
        f.chkIf.Checked = True
        f.cmbIfSpalte.Text = "ParameterName"
        f.cmbIfOperator.Text = "="
        f.cmbIfVergleich.Text = "Drehzahl"
        f.cmbThenZielSpalte.Text = "Wert"
        f.txtThenWert.Text = "7000"
        f.cmdIfThen.PerformClick()
        Assert.Equal(3L, Wert("SELECT COUNT(*) FROM [NC-ParameterListe] WHERE Wert = 7000"))
        ' Only rows named Drehzahl get 7000; the row with IDParameterName 2 keeps its 2.5.
        Assert.Equal(2.5, Wert("SELECT Wert FROM [NC-ParameterListe] WHERE IDParameterName = 2"))
    End Sub

    <Fact>
    Public Sub SubFenster_ZelleDesHauptfenstersGehtInSeineTabelle()
        Lesen(f.optProfilliste)
        f.optHerstellerliste.Checked = True
        ' The maker list is loaded into the sub grid while the main grid still shows the profile
        ' list.
        f.cmdeinlesensub.PerformClick()
        Dim Zeile = f.dgvMain.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("Profilname").Value) = "F80")
        f.dgvMain.CurrentCell = Zeile.Cells("IDHersteller")
        f.dgvMain.BeginEdit(True)
        f.dgvMain.EditingControl.Text = "2"
        f.dgvMain.EndEdit()
        Assert.Equal(2L, Wert("SELECT IDHersteller FROM ProfilListe WHERE Profilname = 'F80'"))
        ' the main grid's layout is not stored under the sub grid's table
        Lesen(f.optStahldaten)
        ' If the main grid's layout had been stored under the maker table, the maker list would
        ' not read back its two rows.
        Lesen(f.optHerstellerliste)
        Assert.Equal(2, Variablen.tablemain.Rows.Count)
    End Sub

    <Fact>
    Public Sub Spalten_FixierenAusblendenUndMerken()
        Lesen(f.optProfilliste)
        ' This sets the column that a right-click would have recorded, and the freeze menu item
        ' uses it.
        Variablen.dgvMain_Fix(2) = f.dgvMain.Columns("Profilname").Index
        f.mnuDGVMainFixieren.PerformClick()
        f.dgvMain.Columns("Bezeichnung").Visible = False
        f.dgvMain.Columns("Ueberschlag").DisplayIndex = 4
        Dim Position As Integer = f.dgvMain.Columns("Ueberschlag").DisplayIndex

        ' Switching to another table and back applies the layout kept in _ColumnProfilliste: the
        ' frozen column, the hidden column and the display order.
        Lesen(f.optHerstellerliste)
        Assert.True(f.dgvMain.Columns("Hersteller").Visible)
        Lesen(f.optProfilliste)

        Assert.True(f.dgvMain.Columns("Profilname").Frozen)
        Assert.False(f.dgvMain.Columns("Bezeichnung").Visible)
        Assert.Equal(Position, Variablen._ColumnProfilliste.Single(Function(c) c._ColumnName = "Ueberschlag")._Order)
        ' The column check list follows the hidden column, so Bezeichnung shows unchecked there.
        Assert.Equal(CheckState.Unchecked, f.chkColumn.GetItemCheckState(f.chkColumn.FindString("Bezeichnung")))
    End Sub

End Class
