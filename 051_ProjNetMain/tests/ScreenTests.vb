Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports ProjNetMain

''' <summary>ProjNetMain's screens as the running program opens them, on a copy of machine/.</summary>
Public Class ScreenTests

    ''' <summary>
    ''' Machine data: the Maschdat connection file becomes the tree of frmMain, a click on its table shows
    ''' the values in the grid.
    ''' </summary>
    <Fact>
    Public Sub MachineDataTreeAndGridFromTheConnectionFiles()
        Directory.CreateDirectory(Path.Combine(Env.Folder(), "Maschdat"))
        File.WriteAllText(Path.Combine(Env.Folder(), "Maschdat", "MData.xml"),
            "<dataentry><MAIN><Speed>100</Speed><Accel>5</Accel></MAIN></dataentry>")
        Dim b = Env.Start()
        b.addRegion(clsConnBuilder.enumRegion.Maschdat)
        b.showMachine()
        Env.Warte()
        Dim f = Application.OpenForms.OfType(Of frmMain)().First()
        Dim txt As New List(Of String)
        For r As Integer = 0 To f.flex.Rows.Count - 1
            For c As Integer = 0 To f.flex.Cols.Count - 1
                txt.Add(Convert.ToString(f.flex(r, c)))
            Next
        Next
        File.WriteAllText("/tmp/scr/flex.txt", String.Join("|", txt) & vbLf & String.Join(vbLf, Env.Meldungen))
        Assert.Contains("MAIN", txt)
        Dim row As Integer = Enumerable.Range(0, f.flex.Rows.Count).First(Function(r) Convert.ToString(f.flex(r, f.flex.Cols.Count - 1)) = "\MAIN")
        f.flex.Row = row
        GetType(frmMain).GetMethod("flex_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.flex, EventArgs.Empty})
        Env.Warte()
        Dim info As New List(Of String)
        info.Add("rows=" & f.grid1.Rows.Count & " cols=" & f.grid1.Columns.Count & " ro=" & f.grid1.ReadOnly & " ds=" & Convert.ToString(f.grid1.DataSource))
        Dim dv = TryCast(f.grid1.DataSource, DataView)
        info.Add("dv=" & dv.Table.TableName & " n=" & dv.Count & " filter=" & dv.RowFilter & " tcols=" & String.Join(",", dv.Table.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)) & " vis=" & f.grid1.Visible & " dgv=" & CType(f.grid1, DataGridView).ColumnCount & " dm=" & f.grid1.DataMember & " h=" & f.grid1.IsHandleCreated & " ag=" & CType(f.grid1, DataGridView).AutoGenerateColumns & " fv=" & f.Visible & " par=" & f.grid1.Parent.Name & "/" & f.grid1.Parent.Visible & "/" & f.grid1.Parent.Parent.Name & " tab=" & f.TabMain.SelectedTab.Name)
        For Each c As DataGridViewColumn In CType(f.grid1, DataGridView).Columns
            info.Add(c.Name & "=" & String.Join(",", Enumerable.Range(0, f.grid1.Rows.Count).Select(Function(r) Convert.ToString(f.grid1(r, c.Name)))))
        Next
        f.mnuEditOnOff.PerformClick()
        info.Add("edit=" & f.mnuEditOnOff.Checked & " ro=" & f.grid1.ReadOnly)
        Env.cBuild.writeMaschdat()
        Env.Warte(1000)
        info.Add("plc=" & Convert.ToString(Env.client.ReadSymbol("MAIN.Speed", GetType(Integer), False)))
        File.WriteAllText("/tmp/scr/grid.txt", String.Join(vbLf, info))
        Try
        info.Add("plcRuntime=" & modConnBuilder.plcRuntime & " net=" & modConnBuilder.settingADSAmsNetId)
        Dim cw = modConnBuilder.cWriteMaschdat
        Dim bf = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        info.Add("cw=" & (cw IsNot Nothing))
        If cw IsNot Nothing Then
            Dim ca As clsADS = cw.GetType.GetField("_cAds", bf).GetValue(cw)
            info.Add("xml=" & (cw.GetType.GetField("cXMLDataSvr", bf).GetValue(cw) IsNot Nothing) & " ads=" & (ca IsNot Nothing) & " colMasch=" & CType(cw.GetType.GetField("colMasch", bf).GetValue(cw), Collection).Count)
            If ca IsNot Nothing Then info.Add("running=" & ca.isRunning & " port=" & ca.adsPortNr & " dbg=" & modConnBuilder.flagDebug & " zyk=" & modConnBuilder.settingConnectZyklus & " off=" & modConnBuilder.office & " err=" & modConnBuilder.adsInitErr)
        End If
        For Each r As DataRow In modConnBuilder.cConnData.dataSet.Rows
            info.Add("conn: " & String.Join(";", r.ItemArray.Select(Function(o) Convert.ToString(o))))
        Next
        Catch ex As Exception
            info.Add(ex.ToString)
        End Try
        info.AddRange(Env.Meldungen)
        File.WriteAllText("/tmp/scr/grid.txt", String.Join(vbLf, info))
    End Sub
End Class
