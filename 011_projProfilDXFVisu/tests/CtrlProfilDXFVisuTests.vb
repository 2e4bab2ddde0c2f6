Imports projProfilDXFVisu

''' <summary>
''' The DXF reader behind the profile drawing, on the sample profile of the machine folder.
''' </summary>
Public Class CtrlProfilDXFVisuTests
    ''' <summary>The sample machine folder of the tree.</summary>
    Private Shared Function Machine() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(d.FullName, "machine"))
            d = d.Parent
        End While
        Return Path.Combine(d.FullName, "machine")
    End Function

    <Fact>
    Public Sub ProfileDxfIsReadWithItsEntities()
        Dim m As String = Machine()
        Dim data As New modDxf.dxfData
        Assert.True(modDxf.ImportDXF(Path.Combine(m, "Bilder", "Profile", "P70.dxf"), data, True))
        ' The sample profile: four lines of the outline, the dashed axis, a circle and an arc.
        Assert.Equal(7, data.Entities.Length)
    End Sub

    ''' <summary>
    ''' A drawing longer than the reader's buffer, written with decimal points, read on a machine whose culture writes a
    ''' decimal comma: every entity comes in, the circle keeps its centre (mirrored by its extrusion) and the arc its angles.
    ''' </summary>
    <Fact>
    Public Sub LongDxfIsReadWholeWithItsDecimals()
        Dim m As String = Machine()
        Dim z As New List(Of String)(File.ReadAllLines(Path.Combine(m, "Bilder", "Profile", "P70.dxf")).TakeWhile(Function(s) s <> "ENTITIES"))
        z.Add("ENTITIES")
        For i As Integer = 1 To 60
            z.AddRange({"  0", "LINE", "  8", "0", " 10", i & ".5", " 20", "0", " 11", i & ".5", " 21", "80"})
        Next
        z.AddRange({"  0", "CIRCLE", "  8", "0", " 10", "12.5", " 20", "40", " 40", "15", "230", "-1.0"})
        z.AddRange({"  0", "ARC", "  8", "0", " 10", "35", " 20", "40", " 40", "25", " 50", "30.5", " 51", "150.25", "  0", "ENDSEC", "  0", "EOF"})
        Dim f As String = Path.GetTempFileName()
        File.WriteAllLines(f, z)
        Dim data As New modDxf.dxfData
        Dim kultur As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.True(modDxf.ImportDXF(f, data, True))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = kultur
            File.Delete(f)
        End Try
        Assert.Equal(62, data.Entities.Length)
        Assert.Equal(-12.5, Val(data.Entities(60).Data(0).Value))
        Assert.Equal({30.5, 150.25}, {Val(data.Entities(61).Data(3).Value), Val(data.Entities(61).Data(4).Value)})
    End Sub

    ''' <summary>
    ''' The clamp table of a plant whose module list names Frs, built from that module's tool table with the default
    ''' formula WkzNr/10: clamp tool 125 with depth 30 is written as 12.5.
    ''' </summary>
    <Fact>
    Public Sub ClampTableTakesTheToolNumberByTheFormula()
        Dim m As String = Machine()
        Dim app As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Process.Start("cp", "-a " & m & " " & app).WaitForExit()
        File.WriteAllText(Path.Combine(app, "System", "DxfToolMdl.txt"), "Frs" & vbCrLf)
        Directory.CreateDirectory(Path.Combine(app, "Bilder", "Profile", "SpzBearb"))
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(app, "Maschdat", "Anlage_Frs.mdb"))
            c.Open()
            Call New Mono.Data.Sqlite.SqliteCommand("CREATE TABLE Frs_Wkz (WkzNr INTEGER, OffsetSPZ REAL, Visible BIT); INSERT INTO Frs_Wkz VALUES (125, 30, -1);", c).ExecuteNonQuery()
        End Using
        Dim visu As New projProfilDXFVisu.ctrlProfilDXFVisu With {.UseProperties = True, .ProfildatenDBConnectionString = "", .DataApplicationPath = app, .DxfProfilFilePath = Path.Combine(app, "Bilder", "Profile"), .DxfProfilEditor = 1}
        Dim datei As String = Directory.GetFiles(Path.Combine(app, "Bilder", "Profile", "SpzBearb"), "DxfSpzCfg-*.txt").Single()
        Assert.Contains(CStr(12.5) & ";30;", File.ReadAllLines(datei))
    End Sub
End Class
