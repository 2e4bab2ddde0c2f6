Imports System.Data.OleDb
Imports ProjNetMain
''' <summary>
''' Maintenance table: the tools of ToolReady, sorted by how far their treatment counter has reached
''' its limit (sqlSortToolReady), with the maintenance actions on the selected tool: maintenance
''' done or tool changed (logged by insWartungMsg, then its counters restart), a new limit, and a
''' new tool (frmInsToolNo). frmShowWartungChart shows the same rows as a chart and uses these
''' actions. Closing only hides the form.
''' </summary>
Friend Class frmShowWartung
    Private WithEvents fRes As clsFormRes
    Friend dtTools As DataTable

    Private Sub frmShowWartung_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            fRes = New clsFormRes(Me, Me.Name, "BDA", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Sets the texts; with loadData the tools are read at once.</summary>
    Friend Sub init(ByVal loadData As Boolean)
        Try
            initLstr()
            Me.Text = app.resStr("Maintenance")
            mnuDone.Text = app.resStr("Maintenance done")
            mnuSetMax.Text = app.resStr("Set max counter")
            mnuSetTime.Text = app.resStr("Set max treatment time")
            mnuInsTool.Text = app.resStr("New tool")
            mnuRefresh.Text = app.resStr("Refresh")
        Catch ex As Exception
        End Try
        If loadData Then refreshTools()
    End Sub

    Friend Sub refreshTools()
        Try
            dtTools = readTools()
            grid.DataSource = dtTools
        Catch ex As Exception
            app.msgBoxComm(ex, "Error reading ToolReady")
        End Try
    End Sub

    ''' <summary>ProductionLog.mdb of the program, or the configured MachineDBConnectionString.</summary>
    Friend Shared Function connString() As String
        Dim dbName As String = appPath & "\System\ProductionLog.mdb"
        If BDAConnectionString <> "" Then dbName = BDAConnectionString
        Return getConnStr(dbName)
    End Function

    Friend Shared Function readTools() As DataTable
        Dim dt As New DataTable("ToolReady")
        Using conn As New OleDbConnection(connString())
            Dim adap As New OleDbDataAdapter(sqlSortToolReady, conn)
            adap.Fill(dt)
        End Using
        Return dt
    End Function

    Private Shared Function execToolReady(ByVal sql As String, ByVal toolNo As Long, ByVal treatmNo As Long, ByVal ParamArray values() As Object) As Integer
        Using conn As New OleDbConnection(connString())
            conn.Open()
            Using cmd As New OleDbCommand(sql, conn)
                For Each v As Object In values
                    cmd.Parameters.AddWithValue("?", v)
                Next
                cmd.Parameters.AddWithValue("?", toolNo)
                cmd.Parameters.AddWithValue("?", treatmNo)
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Logs the maintenance (TreatmentNo -1, day-driven) or tool change (any other treatment) into
    ''' ProductionLog, then restarts the counters of the tool from now.
    ''' </summary>
    Friend Sub maintenanceDone(ByVal toolNo As Long, ByVal treatmNo As Long)
        Try
            insWartungMsg(toolNo, treatmNo)
            execToolReady("UPDATE ToolReady SET TreatmentCounter = 0, TreatmentTime = 0, DeleteDate = ? WHERE ToolNo = ? AND TreatmentNo = ?", toolNo, treatmNo, Now)
            app.msgBoxComm(If(treatmNo <= -1, lstr(11), lstr(12)) & toolNo & ") " & lstr(13) & toolNo & ")", True)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        refreshAll()
    End Sub

    ''' <summary>New counter limit: days for a day-driven tool (TreatmentNo -1), otherwise treatments.</summary>
    Friend Sub setMaxCounter(ByVal toolNo As Long, ByVal treatmNo As Long, ByVal value As Long)
        Try
            execToolReady("UPDATE ToolReady SET MaxTreatmentCounter = ? WHERE ToolNo = ? AND TreatmentNo = ?", toolNo, treatmNo, value)
            app.msgBoxComm(lstr(18) & value & ") " & toolNo, True)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        refreshAll()
    End Sub

    ''' <summary>New time limit in hours; TreatmentTime counts tenths of a second (see addWartungsDay).</summary>
    Friend Sub setMaxTime(ByVal toolNo As Long, ByVal treatmNo As Long, ByVal hours As Long)
        Try
            execToolReady("UPDATE ToolReady SET MaxTreatmentTime = ? WHERE ToolNo = ? AND TreatmentNo = ?", toolNo, treatmNo, hours * 36000)
            app.msgBoxComm(lstr(21) & hours & lstr(22), True)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        refreshAll()
    End Sub

    Private Sub refreshAll()
        Try
            If Me.Visible Then refreshTools()
            If fShowWartungChart IsNot Nothing AndAlso fShowWartungChart.Visible Then fShowWartungChart.showWartung(False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The menu actions, asked for the limit where one is needed.</summary>
    Friend Sub toolAction(ByVal item As ToolStripItem, ByVal row As DataRow)
        Try
            If item Is mnuInsTool Then
                fInsToolNo.showWartung()
                refreshAll()
                Exit Sub
            End If
            If item Is mnuRefresh Then
                refreshAll()
                Exit Sub
            End If
            If row Is Nothing Then Exit Sub
            Dim toolNo As Long = CLng(row("ToolNo"))
            Dim treatmNo As Long = CLng(row("TreatmentNo"))
            Dim s As String
            If item Is mnuDone Then
                maintenanceDone(toolNo, treatmNo)
            ElseIf item Is mnuSetMax Then
                If treatmNo = -1 Then
                    s = InputBox(lstr(14), lstr(15) & " " & toolNo, row("MaxTreatmentCounter").ToString())
                Else
                    s = InputBox(lstr(16), lstr(17) & " " & toolNo, row("MaxTreatmentCounter").ToString())
                End If
                If Val(s) > 0 Then setMaxCounter(toolNo, treatmNo, CLng(Val(s)))
            ElseIf item Is mnuSetTime Then
                s = InputBox(lstr(19), lstr(20) & " " & toolNo, CStr(Val(row("MaxTreatmentTime").ToString()) \ 36000))
                If Val(s) > 0 Then setMaxTime(toolNo, treatmNo, CLng(Val(s)))
            End If
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub mnuTools_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles mnuTools.ItemClicked
        Dim row As DataRow = Nothing
        Try
            If grid.CurrentRow IsNot Nothing AndAlso grid.CurrentRow.Index < dtTools.Rows.Count Then row = dtTools.Rows(grid.CurrentRow.Index)
        Catch ex As Exception
        End Try
        mnuTools.Close()
        toolAction(e.ClickedItem, row)
    End Sub

    Private Sub frmShowWartung_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then refreshTools()
    End Sub

    Private Sub frmShowWartung_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                Me.Hide()
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            If Not fRes Is Nothing Then
                fRes.close()
                fRes = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
