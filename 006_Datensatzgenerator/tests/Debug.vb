Public Class DebugTests
    <Fact>
    Public Sub Dbg()
        Dim s As New Text.StringBuilder
        Dim Datei = Path.Combine(Path.GetTempPath(), "bsp_dbg.xml")
        File.Copy("/work/main/machine/Projekte/Beispiel.xml", Datei, True)
        Using u As New Umgebung(New Dictionary(Of String, String) From {{"Pfad_Dataset", Datei}})
            Try
                Dim f = u.Hauptfenster()
                s.AppendLine("rows=" & f.dgvStabdaten.RowCount & " teile=" & f.dgvTeiledaten.RowCount & " bs=" & f.StabdatenBindingSource.Count & " tbs=" & f.TeiledatenBindingSource.Count & " bearb=" & f.dgvBearbeitungen.RowCount)
                f.lststabeinfügen.SelectedItem = "P70"
                f.cmdstabhinzufügen.PerformClick()
                Application.DoEvents()
                s.AppendLine("after add rows=" & f.dgvStabdaten.RowCount & " bs=" & f.StabdatenBindingSource.Count & " pos=" & f.StabdatenBindingSource.Position & " sel=" & f.dgvStabdaten.SelectedCells.Count)
                f.txtteilelaenge.Text = "1000"
                f.cmdteilhinzufuegen.PerformClick()
                Application.DoEvents()
                s.AppendLine("after teil rows=" & f.dgvTeiledaten.RowCount & " teile=" & f.DataSet1.Teiledaten.Count & " stahl=" & f.DataSet1.Stahldaten.Count & " tbs=" & f.TeiledatenBindingSource.Count)
            Catch ex As Exception
                s.AppendLine(ex.ToString())
            End Try
            s.AppendLine("msgs=" & String.Join("|", u.Meldungen))
        End Using
        Assert.Fail(s.ToString())
    End Sub
End Class
