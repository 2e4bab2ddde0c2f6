''' <summary>
''' Lets the user pick one of the main window's PLC error tables from a menu and edit it in a grid.
''' On load, the form builds a copy of the main window's PLC error menu under its own Edit menu and
''' creates a form resource helper. Clicking a copied item looks up a connection in colData by the
''' item's tag. showGrid then binds the grid to that connection's dataset table and rebuilds the
''' grid resource helper. Each finished cell edit is committed and, when the connection has an
''' adapter, saved to the database at once. Closing the form releases both helpers.
''' </summary>
Friend Class frmEditPlcError
    ''' <summary>
    ''' Created in Load and passed to every clsGridRes built by showGrid, so it must exist before
    ''' any table is shown; FormClosing closes and clears it.
    ''' </summary>
    Public cFormRes As clsFormRes
    Private cGridRes As clsGridRes
    ''' <summary>
    ''' The connection most recently bound by showGrid; grid_AfterColEdit uses its adapter, dataset
    ''' and table name to save edits.
    ''' </summary>
    Private aktEditClsConn As clsConn
    Private sMnu As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Private Sub fillMenu()
        Try
            ' New items are built from the main window's menu rather than moving the originals, so
            ' the main menu keeps its entries.
            sMnu = fMain.mnuSPSError
            insMenu(sMnu, mnuEdit)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub
    Private Sub frmEditPlcError_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Each helper is released in its own Try, so cGridRes being Nothing (no table ever shown)
        ' or failing to close still lets cFormRes be closed.
        Try
            cGridRes.close()
            cGridRes = Nothing
        Catch ex As Exception
        End Try
        Try
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmEditPlcError_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Escape only hides the form, so FormClosing does not run and the bound grid and both
            ' helpers remain for the next time it is shown.
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Hide()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub frmEditPlcError_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The menu is filled before cFormRes exists; a failure in either step does not stop
            ' the other.
            fillMenu()
        Catch ex As Exception

        End Try
        Try
            cFormRes = New clsFormRes(Me, "EditPLCError", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Recursively copies one submenu level into dMnu. Unlike insMenu, it copies no Image or
    ''' BackColor, only Text, Tag and the click handler.
    ''' </summary>
    Private Sub insSubMenu(ByVal sMnu As System.Windows.Forms.ToolStripItemCollection, ByVal dMnu As System.Windows.Forms.ToolStripMenuItem)
        Dim dsmmi As System.Windows.Forms.ToolStripMenuItem
        Dim mi As System.Windows.Forms.ToolStripDropDownItem
        Try
            ' An item that is not a drop-down item fails the loop's cast, and the Catch stops
            ' copying the rest of that level.
            For Each mi In sMnu
                dsmmi = New System.Windows.Forms.ToolStripMenuItem
                dsmmi.Text = mi.Text
                dsmmi.Tag = mi.Tag
                dsmmi.Name = mi.Text

                AddHandler dsmmi.Click, AddressOf Edit_Click
                dMnu.DropDownItems.Add(dsmmi)
                ' Items that have children also get Edit_Click. When their tag is empty, clicking
                ' them does nothing.
                If mi.DropDownItems.Count > 0 Then
                    insSubMenu(mi.DropDownItems, dsmmi)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub insMenu(ByVal sMnu As System.Windows.Forms.ToolStripMenuItem, ByVal dMnu As System.Windows.Forms.ToolStripMenuItem)
        Dim dsmmi As System.Windows.Forms.ToolStripMenuItem
        Dim mi As System.Windows.Forms.ToolStripDropDownItem

        Try
            For Each mi In sMnu.DropDownItems
                dsmmi = New System.Windows.Forms.ToolStripMenuItem
                dsmmi.Text = mi.Text
                dsmmi.Tag = mi.Tag



                dsmmi.Image = mi.Image
                dsmmi.BackColor = mi.BackColor


                dsmmi.Name = mi.Text
                AddHandler dsmmi.Click, AddressOf Edit_Click
                dMnu.DropDownItems.Add(dsmmi)
                If mi.DropDownItems.Count > 0 Then
                    insSubMenu(mi.DropDownItems, dsmmi)
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The clicked item's Tag is the key into colData. A tag of Nothing becomes an empty string, so
    ''' items without a tag are ignored. When the MenuStrip itself raises Click, the sender is not a
    ''' menu item, and the failed cast ends in the Catch.
    ''' </summary>
    Private Sub Edit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuStrip.Click
        Try
            Dim mi As System.Windows.Forms.ToolStripMenuItem
            Dim aktCtID As String
            Dim clsc As clsConn
            mi = sender
            aktCtID = ""
            aktCtID = mi.Tag
            clsc = Nothing
            If aktCtID <> "" Then
                clsc = colData.Item(aktCtID)
                If (Not (clsc Is Nothing)) Then
                    showGrid(clsc)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub
    Private Sub showGrid(ByVal clsc As clsConn)
        Dim c1d As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Try
            ' The data source and member are set before Rebind, so the grid shows the new table
            ' before its columns are styled below.
            grid.DataSource = clsc.DbDataSet
            grid.DataMember = clsc.DBtable
            grid.Rebind(False)

            aktEditClsConn = clsc
            ' The helper for the previous table is closed before a new one is built, so only one
            ' grid helper is live at a time.
            If (Not (cGridRes Is Nothing)) Then
                cGridRes.close()
                cGridRes = Nothing
            End If

            cGridRes = New clsGridRes(cFormRes, Me, grid, "EditPLCError", "System", True, True)
            res.resName = "PLCMsg"
            grid.Caption = cGridRes.GetCaptionText("PLC Error")
            grid.MultiLineExtendColumns()
            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            grid.BackColor = System.Drawing.Color.FloralWhite
            grid.BorderStyle = BorderStyle.None

            ' This overrides the FloralWhite set just above, so MainBackColor is the grid's final
            ' background.
            grid.BackColor = MainBackColor

            With grid
                .CaptionStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
                .CaptionStyle.BackColor = Color.DarkRed
                .CaptionStyle.BackColor2 = System.Drawing.Color.Tomato
                .CaptionStyle.ForeColor = Color.White
                .CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
                .Splits(0).CaptionStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
                .Splits(0).CaptionStyle.BackColor = System.Drawing.Color.Red
                .Splits(0).CaptionStyle.BackColor2 = System.Drawing.Color.WhiteSmoke
                .Splits(0).CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
                .Splits(0).CaptionStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

                .Splits(0).HeadingStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
                .Splits(0).HeadingStyle.BackColor = System.Drawing.Color.OrangeRed
                .Splits(0).HeadingStyle.BackColor2 = System.Drawing.Color.Indigo
                .Splits(0).HeadingStyle.ForeColor = Color.White
                .Splits(0).HeadingStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
                .Splits(0).HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

                .Style.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
                .Style.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
                .Style.BackColor = System.Drawing.Color.WhiteSmoke
                .Style.BackColor2 = System.Drawing.Color.White


            End With
            ' Each column is sized to its contents and left unlocked and focusable, so every cell
            ' can be edited, and each edit reaches grid_AfterColEdit.
            For Each c1d In grid.Splits(0).DisplayColumns
                With c1d

                    .Locked = False
                    .AutoSize()
                    .Locked = False
                    .AllowFocus = True
                End With
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Sub New()
        Me.InitializeComponent()
    End Sub
    Private Sub grid_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        ' The static flag lasts across calls. It stops the handler from re-entering while the grid
        ' update and the database write below are still running.
        Static pg As Boolean = False
        Try
            If pg Then Exit Sub
        Catch ex As Exception
        End Try

        pg = True
        Try
            grid.Update()
            grid.UpdateData()
            ' Writes the changed rows of the bound table back to the database, so each finished
            ' cell edit is stored at once. A list read from XML has no adapter and keeps the edit
            ' in the loaded table.
            If Not (aktEditClsConn.DbAdap Is Nothing) Then aktEditClsConn.DbAdap.Update(aktEditClsConn.DbDataSet, aktEditClsConn.DBtable)
        Catch ex As Exception
            ' Errors from the commit or the database write are shown to the user. The flag is
            ' still reset after the Catch, so the next edit is saved again.
            cLog.msgBoxComm(ex, True)
        End Try
        pg = False
    End Sub
    Private Sub frmEditPlcError_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' A modal dialog cannot stay minimized, so it is restored to Normal; a modeless form
            ' may stay minimized.
            If Me.WindowState = Windows.Forms.FormWindowState.Minimized Then
                If Me.Modal = True Then
                    Me.WindowState = Windows.Forms.FormWindowState.Normal
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
