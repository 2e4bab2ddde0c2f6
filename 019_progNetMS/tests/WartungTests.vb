''' <summary>
''' /SHOWWARTUNG, the chart's menu "Table", the table's menu "New tool" (frmInsToolNo): the number 0 and the number
''' of a stored tool are refused with the code's messages, and the other windows are usable afterwards.
''' </summary>
Public Class WartungTests
    <Fact>
    Public Sub NewToolRefusesZeroAndAStoredNumber()
        Schalter("/SHOWWARTUNG")
        Assert.True(WarteAuf(Function() Offen("frmShowWartungChart")), String.Join(" // ", Meldungen))
        Sql("ProductionLog.mdb", "INSERT INTO ToolReady (Machine, Area, ToolNo, ToolDescription, TreatmentNo, Visible) VALUES ('Machine1', 'A1', 10050, 'Fraeser', -1, 1)")
        Dim nummern As New Queue(Of String)({"0", "10050"})
        Antwort = Function(d)
                      If d.GetType.Name <> "frmInsToolNo" Then Return False
                      d.Controls.Find("txtToolNo", True).First.Text = nummern.Dequeue
                      CType(d.Controls.Find("btnOK", True).First, Button).PerformClick()
                      Return True
                  End Function
        Try
            Waehle("frmShowWartungChart", "chart", "mnuTable")
            Waehle("frmShowWartung", "grid", "mnuInsTool")
            Assert.True(WarteAuf(Function() Meldungen.Contains("ToolNo not allowed!")), String.Join(" // ", Meldungen))
            Waehle("frmShowWartung", "grid", "mnuInsTool")
            Assert.True(WarteAuf(Function() Meldungen.Contains("ToolNo : 10050 is already existing!")), String.Join(" // ", Meldungen))
            Assert.True(Application.OpenForms.Cast(Of Form).First(Function(o) o.GetType.Name = "frmShowWartung").Enabled)
        Finally
            Antwort = Nothing
        End Try
    End Sub

    ''' <summary>The entry of the control's menu, as the user picks it with the right mouse button.</summary>
    Private Shared Sub Waehle(form As String, control As String, eintrag As String)
        Dim c = Application.OpenForms.Cast(Of Form).First(Function(o) o.GetType.Name = form).Controls.Find(control, True).First
        c.ContextMenuStrip.Show(c, New Drawing.Point(10, 10))
        ' The user's click raises the menu's ItemClicked (Mono's PerformClick raises only the entry's Click).
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c.ContextMenuStrip, {New ToolStripItemClickedEventArgs(c.ContextMenuStrip.Items(eintrag))})
    End Sub
End Class
