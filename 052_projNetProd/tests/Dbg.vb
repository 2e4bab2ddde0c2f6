Public Class Dbg
    <Fact>
    Public Sub Dump()
        Dim p = Start()
        p.showProddaten()
        p.editProddaten()
        p.showNachf()
        p.showReorderJob()
        Dim sb As New Text.StringBuilder
        sb.AppendLine("prodFile=" & projNetProd.modNetProd.prodFile & " prodDir=" & projNetProd.modNetProd.prodDir)
        For Each r As DataRow In Sql("prog.mdb", "SELECT type, name, sql FROM sqlite_master").Rows
            sb.AppendLine(r(0) & " " & r(1) & " :: " & Convert.ToString(r(2)))
        Next
        sb.AppendLine("prod caption=" & projNetProd.modNetProd.fProdDaten.gridProd.Caption & " rows=" & projNetProd.modNetProd.fProdDaten.gridProd.Rows.Count)
        sb.AppendLine("edit caption=" & projNetProd.modNetProd.fEditProd.gridList.Caption & " rows=" & projNetProd.modNetProd.fEditProd.gridList.Rows.Count)
        sb.AppendLine("nachf caption=" & projNetProd.modNetProd.fNachf.gridWahl.Caption & " rows=" & projNetProd.modNetProd.fNachf.gridWahl.Rows.Count)
        sb.AppendLine("reorder caption=" & projNetProd.modNetProd.fReorderJob.gridWahl.Caption & " rows=" & projNetProd.modNetProd.fReorderJob.gridWahl.Rows.Count)
        For Each m In Meldungen
            sb.AppendLine("MSG: " & m)
        Next
        File.WriteAllText("/tmp/prod.log", sb.ToString)
    End Sub
End Class
