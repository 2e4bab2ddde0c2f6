/*
 * Copies prog.mdb into a temporary application folder and adds six bars of lot A1 to StabDaten. It
 * shows a TrueDBGrid of three loading lines on a form and runs clsLoadingVisu in mode 1 over that
 * grid. It then reads PVCLoading.XML back and compares each Line row with counts worked out from
 * the inserted bars.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using C1.Win.C1TrueDBGrid;
using Xunit;

namespace lorriRen.Tests
{
    /// <summary>
    /// The loading display export (mode 1): for the lines of the loading grid (lot, bar, piece length,
    /// piece count) PVCLoading.XML gets the fields of the query SummenBeladungExtern from prog.mdb, the
    /// bar's number among the bars alike and their count.
    /// </summary>
    public class LoadingVisuTests
    {
        [Fact]
        public void Mode1WritesTheLoadingLines()
        {
            // A fresh folder with a System subfolder for the database copy.
            var app = Path.Combine(Path.GetTempPath(), "LoadingVisuTests", Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(app, "System"));
            var d = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (!Directory.Exists(Path.Combine(d.FullName, "machine"))) d = d.Parent;
            var db = Path.Combine(app, "System", "prog.mdb");
            File.Copy(Path.Combine(d.FullName, "machine", "System", "prog.mdb"), db);
            using (var c = new Mono.Data.Sqlite.SqliteConnection("Data Source=" + db))
            {
                c.Open();
                // Bars 1 to 3 share P70 and weiss. Bar 4 alone has P80 and grau. Bars 5 and 6 have
                // no profile name and share rot.
                new Mono.Data.Sqlite.SqliteCommand("INSERT INTO StabDaten (ID, LosName, StabNr, ProfilName, Farbe, RohLaenge) VALUES " +
                    "(1,'A1',1,'P70','weiss',6000),(2,'A1',2,'P70','weiss',6000),(3,'A1',3,'P70','weiss',6000),(4,'A1',4,'P80','grau',6500),(5,'A1',5,NULL,'rot',6000),(6,'A1',6,NULL,'rot',6000)", c).ExecuteNonQuery();
            }

            var t = new DataTable();
            foreach (var n in new[] { "LosName", "StabNr", "Teilelaenge", "TeileZahl" }) t.Columns.Add(n);
            // Grid cells are text. The row for bar 2 has pieces of 1200 with a count of 2.
            t.Rows.Add("A1", "2", "1200", "2");
            t.Rows.Add("A1", "4", "800", "1");
            t.Rows.Add("A1", "6", "500", "1"); // no profile name: the bars alike are those of its other fields
            var grid = new C1TrueDBGrid { DataSource = t };
            var f = new Form();
            f.Controls.Add(grid);
            // The grid is shown on a form before the export reads it.
            f.Show();

            // The name list gives the file name, the data set name and the line table name, as the
            // asserts below read PVC-Loading and Line back.
            var visu = new clsLoadingVisu(app, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + db, "PVCLoading", "PVCLoading, PVC-Loading, Line", 1, "SummenBeladungExtern", 3);
            // The export is attempted only after construction reports OK.
            Assert.Equal((int)clsLoadingVisu.INSTResults.OK, visu.InstResult);
            Assert.True(visu.WriteActualData(grid));
            f.Close();

            var ds = new DataSet();
            // The file is written to a PVCLoading folder under the application folder.
            ds.ReadXml(Path.Combine(app, "PVCLoading", "PVCLoading.XML"));
            Assert.Equal("PVC-Loading", ds.DataSetName);
            var lines = ds.Tables["Line"];
            Assert.Equal(3, lines.Rows.Count);
            string[] Get(DataRow r, params string[] cols) => cols.Select(x => Convert.ToString(r[x])).ToArray();
            // Bar 2 is the second of the three P70 weiss bars 1 to 3, so BarRunNr is 2 and
            // BarCounter 3. LineNr counts grid rows from 1.
            Assert.Equal(new[] { "1", "2", "2", "3", "1200", "2", "P70", "weiss" },
                Get(lines.Rows[0], "LineNr", "StabNr", "BarRunNr", "BarCounter", "PieceLengths", "PieceCounter", "ProfilName", "Farbe"));
            // Bar 4 is the only P80 grau bar, so it is first of one.
            Assert.Equal(new[] { "2", "4", "1", "1", "P80" }, Get(lines.Rows[1], "LineNr", "StabNr", "BarRunNr", "BarCounter", "ProfilName"));
            // Bar 6 has no profile name and matches bar 5 on its other fields, so it is second of
            // two.
            Assert.Equal(new[] { "6", "2", "2" }, Get(lines.Rows[2], "StabNr", "BarRunNr", "BarCounter"));
        }
    }
}
