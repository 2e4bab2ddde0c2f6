Imports System.Reflection
Imports Mono.Data.Sqlite
Imports ProfilHeaderResGen

Public Class ProfilHeaderResGenTests

    ''' <summary>
    ''' Five levels up from the test binaries is the machine folder, which holds
    ''' Profil\Profildatenbank.mdb.
    ''' </summary>
    Private Shared ReadOnly Machine As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "machine"))

    ''' <summary>
    ''' Each call returns a new, uniquely named folder, so tests never share a database or csv file.
    ''' The tests do not delete these folders.
    ''' </summary>
    Private Shared Function TempDir() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "phrg" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>A copy of the sample profile database.</summary>
    Private Shared Function CopyDb(dir As String) As String
        Dim f As String = Path.Combine(dir, "Profildatenbank.mdb")
        File.Copy(Path.Combine(Machine, "Profil", "Profildatenbank.mdb"), f)
        Return f
    End Function

    ''' <summary>Loads the database through the form, as its open dialog does with the .mdb filter.</summary>
    Private Shared Function Grid(frm As Form1, fullPath As String) As clsResourceGrid
        ' These field values match what the open dialog would set; loadSelection 2 is the Access
        ' database mode noted in clsGlobalStructs.
        Dim info As New clsGlobalStructs.actual_Fileinfo With {.fullPath = fullPath, .path = Path.GetDirectoryName(fullPath), .fileName = Path.GetFileName(fullPath), .loadSelection = 2}
        ' get_Resourcedata is private, so it is invoked by reflection. The grid it fills is then
        ' read back from the private profildaten field.
        GetType(Form1).GetMethod("get_Resourcedata", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, New Object() {info})
        Return DirectCast(GetType(Form1).GetField("profildaten", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frm), clsResourceGrid)
    End Function

    ''' <summary>
    ''' Collects the first cell of each row, which holds the column name in these pages.
    ''' </summary>
    Private Shared Function Names(g As DataGridView) As List(Of String)
        Dim l As New List(Of String)
        For Each r As DataGridViewRow In g.Rows
            l.Add(CStr(r.Cells(0).Value))
        Next
        Return l
    End Function

    <Fact>
    Public Sub LoadFromDatabase_ListsTheProfileColumnsOnPageZero()
        Dim db As String = CopyDb(TempDir())
        Using frm As New Form1()
            frm.Show()
            Dim g As clsResourceGrid = Grid(frm, db)

            ' After a database load, page 0 lists the ten ProfilKopf columns in view order, and
            ' page 1 stays empty.
            Assert.Equal(New String() {"Profilhersteller", "Profilname", "Bezeichnung", "Rohlaenge", "ProfilBreite", "ProfilHoehe", "Ueberschlag", "ProfilKreisYPos", "ProfilKreisZPos", "ProfilKreisRadius"}, Names(g.ResDataGridView(0)).ToArray())
            Assert.Equal(0, g.ResDataGridView(1).Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub WriteQueries_CreatesAndReplacesProfilKopf()
        Dim db As String = CopyDb(TempDir())
        Dim shown As New List(Of String)
        Using frm As New Form1()
            frm.Show()
            Dim g As clsResourceGrid = Grid(frm, db)
            ' While a modal message box runs its own loop, this timer keeps ticking. On each tick
            ' it records the box's private msgbox_text and closes it, so the write calls never
            ' block.
            Using t As New Timer() With {.Interval = 50}
                AddHandler t.Tick, Sub()
                                       For Each f As Form In Application.OpenForms
                                           If f.GetType().Name = "MessageBoxForm" Then
                                               shown.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                                               f.Close()
                                               Exit For
                                           End If
                                       Next
                                   End Sub
                t.Start()
                ' The test expects no message box from the first write and exactly one, naming
                ' ProfilKopf, from the second; both writes return 0.
                Assert.Equal(0, CInt(g.Write_MDBProfilkopfQuerys(db)))
                Assert.Empty(shown)
                Assert.Equal(0, CInt(g.Write_MDBProfilkopfQuerys(db)))
            End Using
        End Using

        Assert.Equal(New String() {"Write Profilkopfabfragen:" & vbCrLf & "ProfilKopf" & vbCrLf}, shown.ToArray())
        Using c As New SqliteConnection("Data Source=" & db & ";Version=3;")
            c.Open()
            Using cmd As New SqliteCommand("SELECT sql FROM sqlite_master WHERE type = 'view' AND name = 'ProfilKopf'", c)
                Assert.Equal("CREATE VIEW [ProfilKopf] AS SELECT HerstellerListe.Profilhersteller, ProfilListe.Profilname, ProfilListe.Bezeichnung, ProfilListe.Rohlaenge, ProfilListe.ProfilBreite, ProfilListe.ProfilHoehe, ProfilListe.Ueberschlag, ProfilListe.ProfilKreisYPos, ProfilListe.ProfilKreisZPos, ProfilListe.ProfilKreisRadius FROM HerstellerListe INNER JOIN ProfilListe ON HerstellerListe.IDHersteller = ProfilListe.IDHersteller", CStr(cmd.ExecuteScalar()))
            End Using
            ' In SQLite, LIKE without wildcards matches case-insensitively for ASCII, so a count
            ' of 1 also rules out a second view whose name differs only in case.
            Using cmd As New SqliteCommand("SELECT COUNT(*) FROM sqlite_master WHERE type = 'view' AND name LIKE 'ProfilKopf'", c)
                Assert.Equal(1L, CLng(cmd.ExecuteScalar()))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ResourceCsv_WrittenAndReadBack_KeepsRightsOrderAndColour()
        Dim f As String = Path.Combine(TempDir(), "DB-Profilkopfdaten0.csv")
        Dim w As New clsResourceGrid()
        ' The format is written first, then the Breite row is written to the same file, before a
        ' second grid reads it.
        Assert.Equal(0, w.Write_FormatGridData(f))
        Dim row As New clsResourceGrid.ResKopfdaten With {.Name = "Breite", .UserRights = "3", .Order = 7, .Backcolor = Color.FromArgb(255, 128, 0)}
        Assert.Equal(0, w.Write_ColKopfdaten(f, row))

        Dim r As New clsResourceGrid()
        Assert.Equal(0, r.Read_CSVDataToGrid(f, 0))

        Dim g As DataGridView = r.ResDataGridView(0)
        Dim i As Integer = Names(g).IndexOf("Breite")
        Assert.True(i >= 0)
        ' Cells 1 and 2 hold the rights and the order as text. The colour is compared by ToArgb
        ' because Color equality also compares the colour's name.
        Assert.Equal("3", CStr(g.Rows(i).Cells(1).Value))
        Assert.Equal("7", CStr(g.Rows(i).Cells(2).Value))
        Assert.Equal(Color.FromArgb(255, 128, 0).ToArgb(), g.Rows(i).DefaultCellStyle.BackColor.ToArgb())
    End Sub

    <Fact>
    Public Sub ResourceCsv_ReadIntoAFilledPage_KeepsEachCaptionInItsRow()
        Dim dir As String = TempDir()
        ' Keys take the form col.<name>.<property>. a.csv creates the Breite row; b.csv adds Hoehe
        ' and then captions for both, and each caption must land in cell 3 of its own row.
        File.WriteAllLines(Path.Combine(dir, "a.csv"), {"""col.Breite.Order"",""1"""})
        File.WriteAllLines(Path.Combine(dir, "b.csv"), {"""col.Hoehe.Order"",""2""", """col.Breite.Caption"",""Width""", """col.Hoehe.Caption"",""Height"""})
        Dim r As New clsResourceGrid()
        Assert.Equal(0, r.Read_CSVDataToGrid(Path.Combine(dir, "a.csv"), 0))
        Assert.Equal(0, r.Read_CSVDataToGrid(Path.Combine(dir, "b.csv"), 0))

        Dim g As DataGridView = r.ResDataGridView(0)
        Assert.Equal("Width", CStr(g.Rows(Names(g).IndexOf("Breite")).Cells(3).Value))
        Assert.Equal("Height", CStr(g.Rows(Names(g).IndexOf("Hoehe")).Cells(3).Value))
    End Sub

End Class
