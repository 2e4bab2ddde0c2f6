''' <summary>
''' A manual data-entry form whose grid columns come from the lines of a definition file and whose
''' rows are loaded from and saved to semicolon-separated text files. showHandEingabe drives setup:
''' it closes any earlier fRes and resG, rebuilds or keeps the dataset through createDataset, binds
''' the grid, and then creates fRes with its function keys and resG on top of it. Function-key
''' presses come back through fRes.evUserFkt and are dispatched to load, save, show or hide. Saving
''' always writes lastSaved.dat first and then copies it to the chosen file, and createDataset
''' reloads that same file. The row menu handlers edit the one "dataentry" table at grid.Row, using
''' rInsert as a copied row.
''' </summary>
Friend Class frmHandEingabe
    ''' <summary>
    ''' Serves both as the resource name given to fRes and resG and as the fktName that
    ''' fRes_evUserFkt matches, so changing it changes both.
    ''' </summary>
    Const RESName As String = "ManInputProdData"
    ''' <summary>
    ''' Relative to appPath: writeLastSaved writes this file, createDataset reloads it, and
    ''' saveHandEingabe copies it to the chosen target.
    ''' </summary>
    Const FileLastSaved As String = "\prod\HandEingabe\lastSaved.dat"
    Dim WithEvents fRes As ProjNetMain.clsFormRes
    Dim resG As ProjNetMain.clsGridRes
    Dim ds As DataSet = Nothing
    ''' <summary>
    ''' Always ds's single table "dataentry"; loadFile and writeLastSaved use this field, while the
    ''' menu handlers look the same table up by name in ds.
    ''' </summary>
    Dim tbl As DataTable = Nothing

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        cBuild.addUserFkt(RESName, "showHandEingabe")

    End Sub


    Private Sub frmHandEingabe_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Return commits pending grid edits into the bound table, and any exception from the
            ' grid is swallowed.
            If e.KeyCode = Keys.Return Then
                Me.grid.UpdateData()
                Me.grid.UpdateData()
            End If
        Catch ex As Exception

        End Try
    End Sub



    Private Sub frmHandEingabe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub frmHandEingabe_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' A user close only hides the form and cancels the close, so the instance and its rows
            ' survive for the next showHandEingabe; only other close reasons reach the release of
            ' fRes and resG below.
            If e.CloseReason = CloseReason.UserClosing Then
                closeMe()
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try

            Try
                ' Each close has its own Try so that a failure in fRes.close still lets resG.close
                ' run.
                fRes.close()
            Catch ex As Exception

            End Try

            Try
                resG.close()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub


    Sub closeMe()
        Try

            Me.Visible = False
        Catch ex As Exception

        End Try
    End Sub


    Private Sub fRes_errLine(e As ProjNetMain.clsFormRes.evErrLineArgs) Handles fRes.errLine

    End Sub

    Private Sub fRes_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles fRes.evUserFkt
        ' The subFktName values must match the last argument of the setFktButtonText calls in
        ' showHandEingabe, because the buttons report those strings.
        Select Case e.fktName
            Case RESName
                Select Case e.subFktName
                    Case "Ende"
                        closeMe()
                    Case "Load"
                        loadHandEingabe(e.parameter, e.path)
                    Case "Save"
                        saveHandEingabe(e.parameter, e.path)
                    Case "Show"
                        ' Only a ".txt" ending is stripped, so caption "run1.txt" passes "run1",
                        ' while "run1.csv" is passed unchanged.
                        If Me.grid.Caption.ToLower.EndsWith(".txt") Then
                            fProdData.showProdData(System.IO.Path.GetFileNameWithoutExtension(Me.grid.Caption))
                        Else
                            fProdData.showProdData(Me.grid.Caption)
                        End If
                End Select
        End Select
    End Sub
    Public Sub showHandEingabe()
        Try
            ' Old helpers are closed and cleared before new ones are created, so repeated calls
            ' don't leave two fRes instances raising evUserFkt into this form.
            If Me.fRes IsNot Nothing Then
                Me.fRes.close()
                Me.fRes = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            If Me.resG IsNot Nothing Then
                Me.resG.close()
                Me.resG = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            ' createDataset may keep the existing dataset when the definition file still has the
            ' same number of lines, in which case the rows typed earlier stay.
            createDataset()
        Catch ex As Exception

        End Try
        Try
            Me.grid.DataSource = Me.ds
            ' If ds is still Nothing here, the exception is swallowed and the grid stays unbound.
            Me.grid.DataMember = Me.ds.Tables(0).TableName
            Me.grid.Rebind()
            Me.grid.Refresh()
            Me.grid.Visible = True
        Catch ex As Exception

        End Try

        Try
            Me.fRes = New ProjNetMain.clsFormRes(Me, RESName, "DRE", Me.Panel1, Nothing, False, Nothing, "", True, 0)
            Me.fRes.setFktButtonText(Keys.F1, 0, "Save", Me.ImageList3.Images("Save"), RESName, "Save", False)
            Me.fRes.setFktButtonText(Keys.F3, 0, "Load", Me.ImageList3.Images("Load"), RESName, "Load", False)
            Me.fRes.setFktButtonText(Keys.F2, 0, "Show", Me.ImageList3.Images("Show"), RESName, "Show", False)
            Me.fRes.setFktButtonText(Keys.F12, 0, "Ende", Me.ImageList3.Images("Ende"), RESName, "Ende", False)
        Catch ex As Exception

        End Try

        Try
            ' resG is built from fRes, so it must come after fRes; if fRes failed to construct,
            ' resG receives Nothing.
            Me.resG = New ProjNetMain.clsGridRes(Me.fRes, Me, Me.grid, RESName, "DRE", True, True)
        Catch ex As Exception

        End Try
        Try
            Me.grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Hierarchical
        Catch ex As Exception

        End Try

        Try
            Me.Show()
        Catch ex As Exception

        End Try

        Try
            cBuild.showFrm(Me, "")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub createDataset()
        ' Static, so it keeps across calls the upper bound of the definition file's line array
        ' from the last build; for the default file holding two lines, it is 1.
        Static k As Short = 0
        Try
            Dim def As Short = 1
            Dim wrk As String = ""
            Dim defFile As String = ""
            Try

                defFile = appPath & "\prod\HandEingabe\HandEingabe.def"
                If Not System.IO.Directory.Exists(appPath & "\prod") Then System.IO.Directory.CreateDirectory(appPath & "\prod")
                If Not System.IO.Directory.Exists(appPath & "\prod\HandEingabe") Then System.IO.Directory.CreateDirectory(appPath & "\prod\HandEingabe")

                If Not System.IO.File.Exists(defFile) Then
                    ' A missing definition file is created with two default column names, one per
                    ' line.
                    System.IO.File.AppendAllText(defFile, "Zarge" & vbCrLf & "Farbe" & vbCrLf)
                End If
                If ds IsNot Nothing AndAlso tbl IsNot Nothing Then
                    If System.IO.File.Exists(defFile) Then
                        Dim sp = System.IO.File.ReadAllLines(defFile)
                        ' A rebuild is skipped only when ds and tbl already exist and the file's
                        ' line count is unchanged; only the count is compared, not the names.
                        If k = sp.GetUpperBound(0) Then
                            Exit Sub

                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
            Try

                ' A rebuild replaces ds and tbl with a new empty table, so any unsaved rows are
                ' lost and the reload below refills it from lastSaved.dat.
                ds = New DataSet
                ds.DataSetName = "dataentry"
                Dim tblD As New DataTable("dataentry")
                tbl = tblD
                ds.Tables.Add(tblD)
                Dim dC As DataColumn
                Try

                    If System.IO.File.Exists(defFile) Then
                        Dim sp = System.IO.File.ReadAllLines(defFile)
                        ' Set before the columns are built, so the next call compares against this
                        ' line count even if adding columns fails part way.
                        k = sp.GetUpperBound(0)
                        For Each v In sp
                            If Not v = "" Then
                                ' Each nonblank line becomes a column named by its position, e.g.
                                ' "Zarge" then "Farbe" give " 01 Zarge" and " 02 Farbe"; blank
                                ' lines don't use a number, and because def rises with every added
                                ' column, a repeated name still gets its own column.
                                v = " " & Format(def, "00") & " " & v

                                If Not tblD.Columns.Contains(v) Then
                                    dC = New DataColumn(v)
                                    tblD.Columns.Add(dC)
                                    def += 1

                                End If
                            End If
                        Next
                    End If

                Catch ex As Exception
                    ' If reading the definition file fails, two columns are used without the
                    ' number prefix and k is reset to 0.
                    Try

                        dC = New DataColumn("Zarge")
                        tblD.Columns.Add(dC)
                        dC = New DataColumn("Farbe")
                        tblD.Columns.Add(dC)
                        k = 0
                    Catch exD As Exception
                    End Try

                End Try


                Try
                    ' Fills the new table from the last saved data; loadFile also sets the grid
                    ' caption and leaves at least one row.
                    loadFile(appPath & FileLastSaved)
                Catch ex As Exception

                End Try
            Catch ex As Exception
                cBuild.msgBoxComm(ex)
            End Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Try
            closeMe()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub loadHandEingabe(Optional ByVal [extension] As String = "", Optional path As String = "")

        Try

            Dim fD As FileDialog = New OpenFileDialog
            ' An empty extension means text files; otherwise the filter is built from it, e.g.
            ' "csv" gives "csv|*.csv".
            If [extension] = "" Then
                fD.DefaultExt = "txt"
                fD.Filter = "txt|*.txt"
            Else
                fD.DefaultExt = [extension]
                fD.Filter = [extension] & "|*." & [extension]
            End If
            ' An empty result from cApp.SetPath falls back to the HandEingabe folder.
            path = cApp.SetPath(path)
            If Not path = "" Then
                fD.InitialDirectory = path
            Else
                fD.InitialDirectory = appPath & "\prod\HandEingabe"
            End If
            fD.AutoUpgradeEnabled = True
            fD.CheckFileExists = True
            fD.CheckPathExists = True

            Dim dlgResult As DialogResult = fD.ShowDialog()
            If dlgResult = DialogResult.OK Then
                loadFile(fD.FileName)

            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub loadFile(f As String)
        Try
            ' The file name is shown first and may be replaced by a "<name>" header line in the
            ' file.
            Me.grid.Caption = System.IO.Path.GetFileName(f)
        Catch ex As Exception

        End Try
        Try
            If System.IO.File.Exists(f) Then
                tbl.Rows.Clear()
                Dim dr As DataRow
                Try
                    Dim sp = System.IO.File.ReadAllLines(f)
                    Dim spS As String()
                    Dim col As Short
                    For Each l In sp
                        Try

                            If Not l = "" Then
                                spS = l.Split(";"c)
                                col = 0
                                ' A line with fewer than 11 fields whose first field begins with
                                ' "<" sets the caption; the "<run1.txt>" header written by
                                ' writeLastSaved gives "run1.txt" and, having only field 0, is not
                                ' taken as a row.
                                If spS.GetUpperBound(0) < 10 Then
                                    If Not spS(0).Trim = "" Then
                                        If spS(0).Substring(0, 1) = "<" Then
                                            Me.grid.Caption = spS(0).Replace("<", "").Replace(">", "")
                                        End If
                                    End If
                                End If
                                ' A line becomes a row when it holds the running number and a
                                ' field for each column, as writeLastSaved writes it.
                                If spS.GetUpperBound(0) >= tbl.Columns.Count Then
                                    dr = tbl.NewRow
                                    For Each s In spS.Skip(1)
                                        Try
                                            ' Quotes and slashes are removed from every field.
                                            ' Fields map to columns by position starting with
                                            ' field 1 (field 0 is the running number), and fields
                                            ' beyond the column count are dropped.
                                            s = s.Trim.Replace("""", "").Replace("/", "")
                                            If col < tbl.Columns.Count Then
                                                dr(col) = s
                                                col += 1
                                            Else
                                            End If

                                        Catch ex As Exception
                                            ' A failing field is reported and skipped, but the row
                                            ' is still added with the fields that did succeed.
                                            cBuild.msgBoxComm(ex, "Error load " & f)
                                        End Try
                                    Next
                                    tbl.Rows.Add(dr)
                                End If
                            End If
                        Catch ex As Exception
                            cBuild.msgBoxComm(ex, "Error load " & f)
                        End Try

                    Next
                    grid.Refresh()

                Catch ex As Exception
                    cBuild.msgBoxComm(ex, "Error load " & f)
                End Try
                Try
                    ' At least one row is always left, so the grid has a current row for editing
                    ' and for the row menu handlers.
                    If tbl.Rows.Count = 0 Then
                        dr = tbl.NewRow
                        tbl.Rows.Add(dr)
                    End If
                Catch ex As Exception
                End Try
            Else
                ' A missing file empties the table and leaves one blank row.
                tbl.Rows.Clear()
                Dim dr As DataRow = tbl.NewRow
                tbl.Rows.Add(dr)
            End If


        Catch ex As Exception
            cBuild.msgBoxComm(ex, "Error load " & f)
        End Try
    End Sub


    Private Sub saveHandEingabe(Optional ByVal [extension] As String = "", Optional path As String = "")
        Try
            Dim fD As FileDialog = New SaveFileDialog
            If [extension] = "" Then
                fD.DefaultExt = "txt"
                fD.Filter = "txt|*.txt"
            Else
                fD.DefaultExt = [extension]
                fD.Filter = [extension] & "|*." & [extension]
            End If
            path = cApp.SetPath(path)
            If Not path = "" Then
                fD.InitialDirectory = path
            Else
                ' Unlike loading, which starts in the HandEingabe folder, saving falls back to the
                ' prod folder.
                fD.InitialDirectory = appPath & "\prod"
            End If
            fD.AutoUpgradeEnabled = True
            fD.CheckFileExists = False
            fD.CheckPathExists = True
            ' The suggested name is a timestamp under the prod folder.
            fD.FileName = appPath & "\prod\" & Format(Now, "yyyyMMdd-HHmmss")
            Dim dlgResult As DialogResult = fD.ShowDialog
            If dlgResult = DialogResult.OK Then
                If Not fD.FileName = "" Then
                    ' Rewrites lastSaved.dat with a "<name>" header for the chosen file; if the
                    ' table has no rows it returns without writing, and the copy below then takes
                    ' whatever lastSaved.dat already holds.
                    writeLastSaved(fD.FileName)
                    If System.IO.File.Exists(fD.FileName) Then

                        dlgResult = DialogResult.OK
                        If dlgResult = Windows.Forms.DialogResult.OK Then
                            ' File.Copy without overwrite throws when the target exists, so an
                            ' existing target is deleted first.
                            System.IO.File.Delete(fD.FileName)
                            System.IO.File.Copy(appPath & FileLastSaved, fD.FileName)
                        End If
                    Else
                        System.IO.File.Copy(appPath & FileLastSaved, fD.FileName)
                    End If
                End If
            End If

        Catch ex As Exception
            cBuild.msgBoxComm(ex, "Error save data!")
        End Try
    End Sub

    Private Sub writeLastSaved(Optional file As String = "")
        Dim strB As New System.Text.StringBuilder
        Try
            If Not file = "" Then
                Me.grid.Caption = System.IO.Path.GetFileName(file)
                strB.AppendLine("<" & Me.grid.Caption & ">")
            End If
        Catch ex As Exception

        End Try
        Try
            Dim col As Int16
            Dim row As Short = 1
            ' With no rows, a message is shown and nothing is written.
            If tbl.Rows.Count = 0 Then
                cBuild.msgBoxComm("No data found!")
                Exit Sub
            End If
            For Each r As DataRow In tbl.Rows
                Try

                    ' The loop runs one more time than there are columns, so two columns holding a
                    ' and b in the first row give 1;"a";"b".
                    For col = 0 To tbl.Columns.Count
                        Try
                            If col = 0 Then
                                ' Field 0 is a 1-based running row number. Field n is the quoted
                                ' value of column n - 1, whose name is numbered n (" 01 Zarge").
                                strB.Append(CStr(row))
                            Else
                                strB.Append(";" & """" & r(col - 1) & """")
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    row += 1
                    strB.AppendLine()
                Catch ex As Exception

                End Try
            Next
            If System.IO.File.Exists(appPath & FileLastSaved) Then
                System.IO.File.Delete(appPath & FileLastSaved)
            End If
            System.IO.File.WriteAllText(appPath & FileLastSaved, strB.ToString)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub grid_MouseDown(sender As Object, e As MouseEventArgs) Handles grid.MouseDown

        Try
            Dim row As Integer
            Dim col As Integer
            ' Moves the current cell to the cell under the pointer, so the row menu handlers
            ' below, which all use grid.Row, act on the clicked row.
            If Me.grid.CellContaining(e.X, e.Y, row, col) Then
                If row >= 0 And col >= 0 Then
                    If Not grid.Row = row Then
                        grid.Row = row
                    End If
                    If Not grid.Col = col Then
                        grid.Col = col
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuInsertNewLine_Click(sender As Object, e As EventArgs) Handles mnuInsertNewLine.Click
        Try
            ' Inserts the blank row before the current row; the append handler below inserts it
            ' after.
            Dim r As DataRow = ds.Tables("dataentry").NewRow
            ds.Tables("dataentry").Rows.InsertAt(r, Me.grid.Row)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuAppendNewLine_Click(sender As Object, e As EventArgs) Handles mnuAppendNewLine.Click
        Try
            Dim r As DataRow = ds.Tables("dataentry").NewRow
            ds.Tables("dataentry").Rows.InsertAt(r, Me.grid.Row + 1)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Holds the copied row as a detached row from NewRow; pastes insert new rows carrying its
    ''' values, so one copy can be pasted many times.
    ''' </summary>
    Dim rInsert As DataRow
    Private Sub mnuCopySel_Click(sender As Object, e As EventArgs) Handles mnuCopySel.Click
        Try
            rInsert = ds.Tables("dataentry").NewRow
            ' The values are taken at copy time, so later edits to the source row don't change
            ' what is pasted.
            rInsert.ItemArray = ds.Tables("dataentry").Rows(Me.grid.Row).ItemArray
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuDeleteSel_Click(sender As Object, e As EventArgs) Handles mnuDeleteSel.Click
        Try
            Dim r As DataRow = ds.Tables("dataentry").Rows(Me.grid.Row)
            ds.Tables("dataentry").Rows.Remove(r)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuInsertSel_Click(sender As Object, e As EventArgs) Handles mnuInsertSel.Click
        Try
            ' Without an earlier copy, the current row is duplicated and rInsert itself is
            ' inserted, so it becomes a table row and later pastes take values from that row.
            If rInsert Is Nothing Then
                Try
                    rInsert = ds.Tables("dataentry").NewRow
                    rInsert.ItemArray = ds.Tables("dataentry").Rows(Me.grid.Row).ItemArray
                    ds.Tables("dataentry").Rows.InsertAt(rInsert, Me.grid.Row)
                Catch ex As Exception

                End Try

            Else
                Try
                    Dim r As DataRow = ds.Tables("dataentry").NewRow
                    r.ItemArray = rInsert.ItemArray
                    ds.Tables("dataentry").Rows.InsertAt(r, Me.grid.Row)
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuAppendSel_Click(sender As Object, e As EventArgs) Handles mnuAppendSel.Click
        Try
            If rInsert Is Nothing Then
                Try
                    rInsert = ds.Tables("dataentry").NewRow
                    rInsert.ItemArray = ds.Tables("dataentry").Rows(Me.grid.Row).ItemArray
                    ds.Tables("dataentry").Rows.InsertAt(rInsert, Me.grid.Row + 1)
                Catch ex As Exception

                End Try

            Else
                Try
                    Dim r As DataRow = ds.Tables("dataentry").NewRow
                    r.ItemArray = rInsert.ItemArray
                    ds.Tables("dataentry").Rows.InsertAt(r, Me.grid.Row + 1)
                Catch ex As Exception

                End Try

            End If
            ' Moves the current row onto the row just appended.
            Me.grid.Row += 1
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuSelection_DropDownOpening(sender As Object, e As EventArgs) Handles mnuSelection.DropDownOpening
        Try
            ' The paste items are enabled only once a row has been copied into rInsert.
            Me.mnuAppendSel.Enabled = Not rInsert Is Nothing
            Me.mnuInsertSel.Enabled = Not rInsert Is Nothing
        Catch ex As Exception

        End Try
    End Sub
End Class
