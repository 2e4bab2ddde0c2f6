Imports System.Drawing
Imports Xunit
Imports valroLix

Public Class RowColorTests
    ''' <summary>
    ''' A loading screen's grid of a lot's lines (prog.mdb's parts with their bars), coloured by clsTableRowColor
    ''' with the given display code; returns the back colour each row is drawn in, once all are drawn.
    ''' </summary>
    Private Function RowColors(neu As Func(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid, clsTableRowColor)) As Integer()
        Env.Start()
        Env.Sql("prog.mdb", "INSERT INTO StabDaten (ID, LosName, StabNr, RohLaenge) VALUES (71, 'R1', 1, 6000), (72, 'R1', 2, 6000), (73, 'R1', 3, 6000)")
        Env.Sql("prog.mdb", "INSERT INTO TeileDaten (LosName, StabNr, TeileNr, TeileLaenge) VALUES ('R1', 1, 1, 1200), ('R1', 1, 2, 800), ('R1', 2, 3, 950), ('R1', 2, 4, 700), ('R1', 3, 5, 1500)")
        Dim t As Data.DataTable = Env.Sql("prog.mdb", "SELECT T.LosName, T.StabNr, T.TeileNr, S.RohLaenge AS Rohlaenge, '' AS BarInput FROM TeileDaten T JOIN StabDaten S ON S.LosName = T.LosName AND S.StabNr = T.StabNr WHERE T.LosName = 'R1' ORDER BY T.TeileNr")
        Env.Sql("prog.mdb", "DELETE FROM TeileDaten WHERE LosName = 'R1'")
        Env.Sql("prog.mdb", "DELETE FROM StabDaten WHERE LosName = 'R1'")
        t.Rows(1)("BarInput") = "x" : t.Rows(4)("BarInput") = "x"
        Dim grid As New C1.Win.C1TrueDBGrid.C1TrueDBGrid With {.Dock = DockStyle.Fill}
        Dim f As New Form With {.Size = New Size(800, 400)}
        f.Controls.Add(grid)
        grid.DataSource = t
        neu.Invoke(grid)
        f.Show()
        grid.ClearSelection() ' the current row shows the schema's highlight colour over its own
        Dim farben(t.Rows.Count - 1) As Integer
        Try
            Env.WarteAuf(Function()
                             Using b As New Bitmap(grid.Width, grid.Height)
                                 grid.DrawToBitmap(b, New Rectangle(0, 0, b.Width, b.Height))
                                 For i As Integer = 0 To farben.Length - 1
                                     Dim r As Rectangle = grid.GetCellDisplayRectangle(1, i, False)
                                     farben(i) = b.GetPixel(r.Right - 4, r.Y + r.Height \ 2).ToArgb
                                 Next
                             End Using
                             Return farben.Distinct.Count > 1
                         End Function)
        Finally
            f.Close()
        End Try
        Return farben
    End Function

    ''' <summary>
    ''' Display code "B": the lines of one bar share a colour, the next bar takes the schema's other row colour.
    ''' </summary>
    <Fact>
    Public Sub BarwiseLinesAlternateBetweenSchemaColors()
        Dim weiss As Integer = ColorTranslator.FromHtml("#FFFFFF").ToArgb, wechsel As Integer = ColorTranslator.FromHtml("#FFE4B5").ToArgb
        Assert.Equal({weiss, weiss, wechsel, wechsel, weiss}, RowColors(Function(g) New clsTableRowColor(g, "B")))
    End Sub

    ''' <summary>
    ''' Quit mode 1 (QUIT_MAX) with 3 load lines marks only the lines among the first three whose BarInput is set;
    ''' a set line further down keeps its bar's colour.
    ''' </summary>
    <Fact>
    Public Sub QuitModeMarksInputLinesWithinLoadLines()
        Dim weiss As Integer = ColorTranslator.FromHtml("#FFFFFF").ToArgb, wechsel As Integer = ColorTranslator.FromHtml("#FFE4B5").ToArgb
        Assert.Equal({weiss, ColorTranslator.FromHtml("#E0FFFF").ToArgb, wechsel, wechsel, weiss}, RowColors(Function(g) New clsTableRowColor(g, "B", 3, "6000", "", True, 1)))
    End Sub
End Class
