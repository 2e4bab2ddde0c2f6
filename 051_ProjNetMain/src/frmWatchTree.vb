''' <summary>
''' Watch list: the controller variables of the Watch region (colWatch, clsWatchData) in a tree by
''' their area; the variables of the chosen branch are read from the controller every second and can
''' be written where the user has the rights.
''' </summary>
Friend Class frmWatchTree
    Inherits System.Windows.Forms.Form

    Private WithEvents tree As New TreeView
    Private WithEvents grid As New DataGridView
    Private WithEvents tmrRead As New Timer
    Private split As New SplitContainer
    ''' <summary>
    ''' Stays False until fillTree has run, and reInit clears it, so the next Activated or Shown
    ''' builds the tree again.
    ''' </summary>
    Private init As Boolean = False
    ''' <summary>
    ''' Created on the first read in readValues and used for writes too; FormClosing closes it and
    ''' clears it, so reopening creates a new one.
    ''' </summary>
    Private cAdsWatch As clsADS

    Public Sub New()
        Text = "Watch"
        Size = New Size(900, 600)
        split.Dock = DockStyle.Fill
        tree.Dock = DockStyle.Fill
        tree.HideSelection = False
        grid.Dock = DockStyle.Fill
        grid.AllowUserToAddRows = False
        grid.AllowUserToDeleteRows = False
        grid.RowHeadersVisible = False
        grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        grid.Columns.Add("Caption", "Bezeichnung")
        grid.Columns.Add("PlcVar", "Variable")
        grid.Columns.Add("Value", "Wert")
        grid.Columns("Caption").ReadOnly = True
        grid.Columns("PlcVar").ReadOnly = True
        split.Panel1.Controls.Add(tree)
        split.Panel2.Controls.Add(grid)
        Controls.Add(split)
        ' One read per second; Activated starts the timer, and hiding or closing the form stops
        ' it.
        tmrRead.Interval = 1000
    End Sub

    ''' <summary>
    ''' The tree is built again the next time the form is activated (after a rescan).
    ''' </summary>
    Friend Sub reInit()
        init = False
        ' Hiding the form raises VisibleChanged, which stops the read timer.
        Visible = False
    End Sub

    Private Sub fillTree()
        tree.BeginUpdate()
        tree.Nodes.Clear()
        Try
            For Each w As clsWatchData In colWatch
                ' Variables the user may not see get no node at all.
                If Not cUser.getVisibleAccess(w.visibleRights) Then Continue For
                Dim nodes As TreeNodeCollection = tree.Nodes
                Dim node As TreeNode = Nothing
                ' Bereich is a backslash path, each part serving as node key and text; for example
                ' "Achse\X" gives node Achse with child X, and the variable goes into X.
                For Each part As String In w.Bereich.Split("\"c)
                    ' Empty parts from leading or doubled backslashes are skipped; if every part
                    ' is empty, node stays Nothing and the variable is left out.
                    If part = "" Then Continue For
                    node = If(nodes.ContainsKey(part), nodes(part), nodes.Add(part, part))
                    nodes = node.Nodes
                Next
                If node IsNot Nothing Then
                    ' A node's list holds only the variables whose path ends exactly there;
                    ' selecting a parent shows none from its children.
                    If node.Tag Is Nothing Then node.Tag = New List(Of clsWatchData)
                    CType(node.Tag, List(Of clsWatchData)).Add(w)
                End If
            Next
        Catch ex As Exception
            cLog.msgBoxComm(ex, "WatchTree", True)
        End Try
        tree.EndUpdate()
        ' Set even after an exception, so a partly filled tree stays until reInit.
        init = True
    End Sub

    Private Sub frmWatchTree_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.Shown
        If Not init Then fillTree()
        tmrRead.Start()
    End Sub

    Private Sub frmWatchTree_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Visible Then tmrRead.Stop()
    End Sub

    Private Sub tree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tree.AfterSelect
        grid.Rows.Clear()
        If e.Node.Tag Is Nothing Then Exit Sub
        For Each w As clsWatchData In CType(e.Node.Tag, List(Of clsWatchData))
            Dim i As Integer = grid.Rows.Add(w.Caption, w.plcVar, "")
            grid.Rows(i).Tag = w
            ' The Value cell can be edited only with enabled access for the variable's
            ' lockedRights.
            grid.Rows(i).Cells("Value").ReadOnly = Not cUser.getEnabledAccess(w.lockedRights)
        Next
        ' Reads once at once, so values show up without waiting for the next tick.
        readValues()
    End Sub

    Private Sub readValues()
        Try
            If cAdsWatch Is Nothing Then cAdsWatch = New clsADS("", 0, "Watch", False)
            For Each r As DataGridViewRow In grid.Rows
                ' A cell the user is editing is skipped, so the periodic read does not overwrite
                ' the input.
                If r.Cells("Value").IsInEditMode Then Continue For
                Dim w As clsWatchData = CType(r.Tag, clsWatchData)
                Dim val As Object = Nothing
                If cAdsWatch.ReadFromPLC(w.plcVar, val, True) = 0 Then
                    r.Cells("Value").Value = If(val Is Nothing, "", val.ToString)
                Else
                    ' Any nonzero result from ReadFromPLC shows "?".
                    r.Cells("Value").Value = "?"
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub tmrRead_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRead.Tick
        ' When office is set, no periodic reads run; selecting a branch still reads once.
        If office Then Exit Sub
        readValues()
    End Sub

    Private Sub grid_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grid.CellEndEdit
        Try
            Dim w As clsWatchData = CType(grid.Rows(e.RowIndex).Tag, clsWatchData)
            Dim s As String = CStr(grid.Rows(e.RowIndex).Cells("Value").Value)
            Dim val As Object = s
            ' Empty and Object types send the text unchanged; others are converted first, e.g.
            ' "12" with Int16 gives 12. A failed conversion is reported by the Catch, and nothing
            ' is written.
            If w.type <> TypeCode.Empty AndAlso w.type <> TypeCode.Object Then val = Convert.ChangeType(s, w.type)
            cAdsWatch.WriteToPLC(w.plcVar, val, False)
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Watch write", True)
        End Try
    End Sub

    Private Sub frmWatchTree_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The timer stops before the connection closes, so no tick reads through it.
        tmrRead.Stop()
        Try
            If cAdsWatch IsNot Nothing Then cAdsWatch.close()
            cAdsWatch = Nothing
        Catch ex As Exception

        End Try
    End Sub
End Class
