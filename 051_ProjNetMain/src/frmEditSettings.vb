' Lets the user edit a table of settings in a grid, with dialogs for values whose setting name
' ends in FILE/DATEI, PATH/PFAD, COLOR/COLOR2 or CONNECTIONSTRING. Edit receives the settings
' object, binds a sorted view of its table to the grid, builds the form and grid resource helpers
' and shows the form. A mouse click on a cell selects it and runs doEdit, which picks a dialog
' from the name in column 0 and writes the result back into the cell. Save pushes grid edits into
' the data, then calls saveToDisk and Reorganize before closing. A close counted as user closing
' only hides the form, so Edit can show the same instance again; other close reasons release the
' helpers.
Option Strict Off
Option Explicit On
Friend Class frmEditSettings
	''' <summary>
	''' Both helpers are created in Edit, which first closes any earlier instance, and are closed
	''' and set to Nothing in FormClosing when the close is not a user close.
	''' </summary>
	Private cFormRes As clsFormRes
	Private cGridRes As clsGridRes
	Private c As clsMySettings
    ''' <summary>
    ''' Sorted on the "index" column, so rows appear in that column's order whatever the order of
    ''' rows in the table.
    ''' </summary>
    Private dView As DataView
	''' <summary>
	''' Goes through FormClosing, so when the close counts as user closing the form is only hidden,
	''' not disposed.
	''' </summary>
	Public Sub ende()
		
		Try 
			
			
			Me.Close()
		Catch ex As Exception
			
		End Try
	End Sub
    ''' <summary>
    ''' Update and then UpdateData push the cell being edited and pending grid changes into the
    ''' bound data before saving, so the last typed value is not lost. If any step throws, Close is
    ''' skipped and the error is shown, leaving the form open with the edits.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Try
            grid.Update()
            grid.UpdateData()
            c.saveToDisk()
            c.Reorganize()
            Me.Close()

        Catch ex As Exception
            Try
                cBuild.msgBoxComm(ex, "Error save MySettings!")
            Catch ex2 As Exception

            End Try
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A user close is cancelled and turned into Hide, keeping the helpers alive for the next Edit
    ''' call; only other close reasons fall through to release them.
    ''' </summary>
    Private Sub frmEditSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Hide()
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ' Separate Try blocks, so a failure closing the grid helper still lets the form helper be
        ' closed.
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

    ''' <summary>
    ''' Escape goes through Close and therefore through the hide logic in FormClosing.
    ''' </summary>
    Private Sub frmEditSettings_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If e.KeyCode = System.Windows.Forms.Keys.Escape Then
                e.Handled = True
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Calls write on the settings object given to Edit; unlike Save, pending grid edits are not
    ''' committed first.
    ''' </summary>
    Private Sub WriteToPLCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WriteToPLCToolStripMenuItem.Click
        Try
            c.write()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        setFixProperties()
    End Sub

    ''' <summary>
    ''' Both delete menu entries get the same arguments, so the context menu entry matches the main
    ''' menu entry.
    ''' </summary>
    Public Sub setFixProperties()
        Try
            Dim cData As New clsAppData
            cData.WriteStyleIconInfoToCtrlTag(mnuDelete, 26, -1)
            cData.WriteStyleIconInfoToCtrlTag(mnuSave, 98, -1)
            cData.WriteStyleIconInfoToCtrlTag(WriteToPLCToolStripMenuItem, 12, -1)
            cData.WriteStyleIconInfoToCtrlTag(mnuExit, 48, -1)
            cData.WriteStyleIconInfoToCtrlTag(mnuPopUpDelete, 26, -1)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Order matters: the form helper must exist before the grid helper, which receives it, and the
    ''' grid must be bound before column styling and autosizing. The table must contain "index" and
    ''' "Setting" columns; if one is missing the rest of the styling is skipped and the load error
    ''' is shown, but the form is still shown.
    ''' </summary>
    Public Sub Edit(ByVal cs As clsMySettings)
        Dim dCol As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Try

            c = cs
        Catch ex As Exception

        End Try

        Try
            If Not cFormRes Is Nothing Then
                cFormRes.close()
                cFormRes = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            cFormRes = New clsFormRes(Me, "EditUserSettings", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try

        Try

            ' Throws if Edit was given Nothing, which ends in the "Error load" message.
            dView = New DataView(c.DataSource.Tables(c.DataMember))
            dView.Sort = "index"
            grid.DataSource = dView
            grid.DataMember = ""
            grid.Rebind(False)

            If Not cGridRes Is Nothing Then
                cGridRes.close()
                cGridRes = Nothing
            End If

            cGridRes = New clsGridRes(cFormRes, Me, grid, "EditSettings", "SystemRes", True, True)

            grid.Caption = c.DataMember
            grid.CaptionStyle.BackColor = Color.Cyan
            grid.CaptionStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

            grid.BorderStyle = BorderStyle.None
            grid.HeadingStyle.BackColor = MainBackColor
            grid.HeadingStyle.ForeColor = Color.Black
            grid.HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
            grid.ExtendRightColumn = True

            ' The name column is locked so names stay fixed; doEdit chooses its dialog from the
            ' text in column 0.
            grid.Splits(0).DisplayColumns("Setting").Locked = True
            grid.Splits(0).DisplayColumns("index").Visible = False

            grid.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.None
            grid.Style.Trimming = StringTrimming.EllipsisCharacter

            For Each dCol In grid.Splits(0).DisplayColumns
                dCol.AutoSize()
            Next
            ' Own Try because the table may lack this column, and its absence must not abort the
            ' load.
            Try
                grid.Splits(0).DisplayColumns("dataentry_id").Visible = False

            Catch ex As Exception

            End Try


        Catch ex As Exception

            Try
                cBuild.msgBoxComm(ex, "Error load MySettings!")
            Catch ex2 As Exception

            End Try
        End Try

        Try
            ' Anchored cell tips make the grid raise FetchCellTips, which builds the tip text.
            grid.CellTips = C1.Win.C1TrueDBGrid.CellTipEnum.Anchored
        Catch ex As Exception

        End Try

        Try
            ' Shows the form modelessly; a form hidden by an earlier user close becomes visible
            ' again.
            MyBase.Show()
            Me.BringToFront()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Acts only when the current column is 1. The setting name is read from column 0 of the
    ''' current row and matched by suffix, ignoring case.
    ''' </summary>
    Public Sub doEdit(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Try
            If grid.Col <> 1 Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try

            Dim colName As String = CStr(grid.Item(grid.Row, 0).ToString)
            If colName.ToUpper.EndsWith("FILE") Or colName.ToUpper.EndsWith("DATEI") Then
                Dim strFileName As String
                Dim strRelFilename As String
                Dim openFileDialog1 As New OpenFileDialog
                strFileName = CStr(grid.Item(grid.Row, grid.Col).ToString)
                ' A value without ":" counts as relative to appPath. Example: "cfg\a.xml" with
                ' appPath "C:\App" becomes "C:\App\cfg\a.xml", and "C:\App\cfg" is the initial
                ' directory.
                If strFileName <> "" Then
                    If Not strFileName.Contains(":") Then
                        strFileName = appPath & "\" & strFileName
                    End If
                    strFileName = System.IO.Path.GetDirectoryName(strFileName)
                Else
                    strFileName = appPath
                End If
                openFileDialog1.InitialDirectory = strFileName
                openFileDialog1.ShowDialog(Me)
                If openFileDialog1.FileName <> "" Then
                    strRelFilename = openFileDialog1.FileName

                    ' Files under appPath are stored relative. Example: "C:\App\data\x.csv" with
                    ' appPath "C:\App" (length 6) is longer than 7, starts with "C:\APP\", and 7
                    ' characters are removed to leave "data\x.csv". Files elsewhere stay absolute;
                    ' a cancelled dialog leaves FileName empty and the cell unchanged.
                    If strRelFilename.Contains(":") Then
                        'auf laufwerk c, d, e etc.
                        'schauen ob pfad der app drin enthalten ist
                        If strRelFilename.Length > appPath.Length + 1 Then
                            If strRelFilename.ToUpper.StartsWith(appPath.ToUpper & "\") Then

                                strRelFilename = strRelFilename.Remove(0, appPath.Length + 1)
                            End If
                        End If
                    End If

                    grid.Item(grid.Row, grid.Col) = strRelFilename
                End If
            End If


            If colName.ToUpper.EndsWith("PATH") Or colName.ToUpper.EndsWith("PFAD") Then
                Dim strPath As String
                Dim strRelPath As String
                Dim fbd As New FolderBrowserDialog

                strPath = CStr(grid.Item(grid.Row, grid.Col).ToString)
                If strPath <> "" Then
                    ' The "#AppPath#" placeholder is expanded for the dialog; UNC paths starting
                    ' with "\\" are kept as they are rather than joined to appPath.
                    If strPath.Contains("#AppPath#") Then
                        strPath = strPath.Replace("#AppPath#", appPath)
                    End If
                    If Not strPath.Contains(":") And Not strPath.StartsWith("\\") Then
                        strPath = appPath & "\" & strPath
                    End If
                Else
                    strPath = appPath
                End If


                fbd.Reset()
                fbd.RootFolder = Environment.SpecialFolder.Desktop
                fbd.SelectedPath = strPath
                fbd.ShowNewFolderButton = True
                fbd.Description = "Please select Path:"
                If fbd.ShowDialog(Me) = DialogResult.OK Then
                    strRelPath = fbd.SelectedPath
                    If strRelPath.Contains(":") Then
                        'auf Laufwerk C,D,E etc. 
                        'schauen ob pfad der app dort enthalten ist
                        If strRelPath.ToUpper = appPath.ToUpper Then
                            strRelPath = "#AppPath#"
                        End If
                        If strRelPath.Length > appPath.Length + 1 Then
                            If strRelPath.ToUpper.StartsWith(appPath.ToUpper & "\") Then
                                strRelPath = strRelPath.Remove(0, appPath.Length + 1)
                            End If
                        End If
                    End If

                    grid.Item(grid.Row, grid.Col) = strRelPath

                End If
            End If

            ' The cell holds a colour optionally followed by "#" and a connect variable; it is
            ' only rewritten when getFarbe returns 1, meaning the dialog was confirmed.
            If colName.ToUpper.EndsWith("COLOR") Or colName.ToUpper.EndsWith("COLOR2") Then
                Dim farbe As String = ""
                Dim connectVar As String = ""
                farbe = CStr(grid.Item(grid.Row, grid.Col).ToString)
                If getFarbe(farbe, connectVar) = 1 Then
                    If connectVar <> "" Then
                        farbe = farbe & "#" & connectVar
                    End If
                    grid.Item(grid.Row, grid.Col) = farbe
                End If
            End If

            ' The result of getDBConnString is always written back, even if it equals the old
            ' value.
            If colName.ToUpper.EndsWith("CONNECTIONSTRING") Then
                Dim conn As String = ""
                conn = CStr(grid.Item(grid.Row, grid.Col).ToString)
                conn = getDBConnString(conn)
                grid.Item(grid.Row, grid.Col) = conn
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Splits the stored text on "#": the first part is the colour and the second the connect
    ''' variable, and parts after a second "#" are dropped. Example: "Red#Var1" opens the dialog
    ''' with "Red" and "Var1". Without "#", the caller's connectVar is used, which doEdit passes as
    ''' empty. Returns 1 only when the dialog reports OK; otherwise 0, including on any exception.
    ''' </summary>
    Private Function getFarbe(ByRef farbe As String, ByRef connectVar As String) As Long
        Dim dlg As frmEditColor

        Dim strColor As String = ""
        Dim strConnectVar As String = ""
        getFarbe = 0
        Try

            Try
                If farbe <> "" Then
                    Dim str() As String = farbe.Split("#")
                    farbe = str(0)
                    strColor = farbe
                    If str.GetUpperBound(0) > 0 Then
                        strConnectVar = str(1)
                    Else
                        strConnectVar = connectVar
                    End If
                Else
                    strConnectVar = connectVar
                End If
            Catch ex As Exception

            End Try


            dlg = New frmEditColor(strColor, strConnectVar)
            dlg.ShowDialog(Me)

            If dlg.OK Then
                farbe = dlg.setColor

                connectVar = dlg.setConnectVar

                getFarbe = 1

            End If
            dlg.Dispose()
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' A modal instance cannot stay minimized and is restored to Normal; a modeless one may be
    ''' minimized.
    ''' </summary>
    Private Sub frmEditSettings_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try

            If Me.WindowState = FormWindowState.Minimized Then
                If Me.Modal Then

                    Me.WindowState = FormWindowState.Normal
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears whichever cell is current, not only column 1; the change reaches disk only through
    ''' Save.
    ''' </summary>
    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        Try
            Dim str As String = CStr(grid.Item(grid.Row, grid.Col).ToString)
            grid.Item(grid.Row, grid.Col) = ""

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' No tip is built over the Value column. For data rows the display row is turned into a
    ''' bookmark with RowBookmark, because CellText works on underlying rows. The tip reads
    ''' "Setting=Value" followed by the Help text on a new line. If a column lookup throws, the text
    ''' built so far is still assigned.
    ''' </summary>
    Private Sub grid_FetchCellTips(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellTipsEventArgs) Handles grid.FetchCellTips
        Dim str As String = ""
        Dim rNO As Integer
        Try
            If e.Column.DataColumn.DataField = "Value" Then
                Exit Sub
            End If

            rNO = e.Row
            With grid.FocusedSplit.Rows(e.Row)
                If .RowType = C1.Win.C1TrueDBGrid.RowTypeEnum.DataRow Then
                    rNO = grid.RowBookmark(e.Row)
                End If
            End With

            str = grid.Columns("Setting").CellText(rNO).ToString
            str = str & "="
            str = str & grid.Columns("Value").CellText(rNO).ToString
            str = str & vbCrLf & grid.Columns("Help").CellText(rNO).ToString
        Catch ex As Exception

        End Try

        Try
            e.CellTip = str
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' A single click selects the cell under the mouse and immediately runs doEdit, so clicking
    ''' column 1 of a matching setting opens its dialog. A negative row or column result, meaning
    ''' the mouse is outside a cell, leaves that part of the selection and skips doEdit.
    ''' </summary>
    Private Sub grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseDown
        Dim rNO As Integer = -1
        Dim cNO As Integer = -1
        Try
            rNO = grid.RowContaining(e.Y)
            If rNO >= 0 Then
                grid.Row = rNO
            End If
        Catch ex As Exception

        End Try

        Try
            cNO = grid.ColContaining(e.X)
            If cNO >= 0 Then
                grid.Col = cNO
            End If
        Catch ex As Exception

        End Try

        Try
            If rNO >= 0 And cNO >= 0 Then
                doEdit(grid)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reuses the main delete handler, so both entries clear the current cell in the same way.
    ''' </summary>
    Private Sub mnuPopUpDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpDelete.Click
        Try
            mnuDelete.PerformClick()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grid_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.TextChanged
        Try
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grid_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles grid.BeforeColUpdate
        Dim n As Integer
        Try
            n = n + 1

        Catch ex As Exception

        End Try
    End Sub
End Class
