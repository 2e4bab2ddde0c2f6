' Edits the table of PLC connections that cConnData holds. edit binds the grid to that table,
' locks every column, and shows the form maximized. Clicking a PLCVar cell or pressing Enter on
' one opens frmGetPLCConn for that row, writes the returned text back and saves that one row. The
' owner-draw handler shows the stored `<PLCVar Name="…" Field="…" XMLFile="…"/>` text as readable
' PLC/Field lines. Import reads older Access databases from the application's System folder and
' builds PLCVar values in that same tag format. Closing by the user only hides the form, so the
' instance and its resource objects survive until another close reason occurs.
Imports C1.Win.C1TrueDBGrid
Imports System.Data
Imports System.Data.OleDb
Imports projStyleIcons
Friend Class frmEditPLCComm

    'declaration of the form resources
    Public cFormRes As clsFormRes
    ''' <summary>
    ''' Rebuilt on every call to edit; the previous instance is closed first so repeated calls never
    ''' keep two grid resource objects alive.
    ''' </summary>
    Private cGridRes As clsGridRes

    Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
    ''' <summary>
    ''' Prepares and shows the form. It can be called again on the hidden instance, because user
    ''' closing only hides it. cConnData.dataSet must already be filled, since the grid binds
    ''' straight to it.
    ''' </summary>
    Public Sub edit()
        Try
            mnuGeneratePrimaryKey.Image = cBuild.getImageDef(StyleIcons.DefIconNames.iSymbNew, -1)
            mnuImportAndConvert.Image = cBuild.getImageDef(StyleIcons.DefIconNames.iSymbList, -1)
            mnuSave.Image = cBuild.getImageDef(StyleIcons.DefIconNames.iSymbSave, -1)
            mnuExit.Image = cBuild.getImageDef(StyleIcons.DefIconNames.iSymbExit, -1)
            ' Lets frmPLCComm_KeyDown receive Escape and Enter before the grid consumes them.
            Me.KeyPreview = True
            ProgressBar1.Visible = False
            ConnGrid.DataSource = cConnData.dataSet
            ConnGrid.DataMember = "ConnTable"

            ConnGrid.Rebind(False)

            If Not (cGridRes Is Nothing) Then
                cGridRes.close()
                cGridRes = Nothing
            End If

            cGridRes = New clsGridRes(cFormRes, Me, Me.ConnGrid, "EditPLCComm", "SystemRes", True, True)

            ConnGrid.Caption = "Connections"
            ' Every column becomes read-only and unfocusable. PLCVar gets focus back below but
            ' stays locked, so its text changes only through frmGetPLCConn, never by typing in the
            ' grid.
            For Each column As C1.Win.C1TrueDBGrid.C1DisplayColumn In ConnGrid.Splits(0).DisplayColumns
                If column.DataColumn.DataField = "PLCVar" Then
                    column.Width = 400
                Else
                    column.AutoSize()
                End If
                column.Style.Wrap = False
                column.Style.Trimming = StringTrimming.EllipsisCharacter
                column.Locked = True
                column.AllowFocus = False
            Next

            ' Double height leaves room for the two-line text that getPLCConnString produces when
            ' an entry holds several variables.
            ConnGrid.RowHeight = ConnGrid.Font.Height * 2

            ' FetchStyle and OwnerDraw route this column's painting through ConnGrid_OwnerDrawCell
            ' instead of the plain cell text.
            ConnGrid.Splits(0).DisplayColumns("PLCVar").AllowFocus = True
            ConnGrid.Splits(0).DisplayColumns("PLCVar").FetchStyle = True
            ConnGrid.Splits(0).DisplayColumns("PLCVar").OwnerDraw = True

            ConnGrid.Splits(0).DisplayColumns("PrimaryKey").AllowFocus = False
            ' These columns stay in the bound data and are still read by code (Path is used by
            ' import and primary key generation); they are only hidden from view.
            ConnGrid.Splits(0).DisplayColumns("Path").Visible = False
            ConnGrid.Splits(0).DisplayColumns("PLCXML").Visible = False
            ConnGrid.Splits(0).DisplayColumns("XMLDocument").Visible = False
            ConnGrid.Splits(0).DisplayColumns("TableDescription").Visible = False


            ' Free merge joins adjacent cells with equal Region or File values, so repeated groups
            ' show as one block.
            ConnGrid.Splits(0).DisplayColumns("Region").Merge = ColumnMergeEnum.Free
            ConnGrid.Splits(0).DisplayColumns("File").Merge = ColumnMergeEnum.Free

            ConnGrid.Visible = True

            Me.Show()
            ' Failures while resizing or maximizing are ignored, so the form is still shown and
            ' focused.
            Try
                cBuild.resizeFrm(Me)
                Me.WindowState = FormWindowState.Maximized
            Catch ex As Exception

            End Try
            Me.Focus()
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub



    Private Sub frmPlcComm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A user close is turned into a hide, keeping the bound grid and resources for the
            ' next edit call; the release code below runs only for other close reasons.
            If (e.CloseReason = CloseReason.UserClosing) Then
                e.Cancel = True
                Me.Hide()
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try

        Catch ex As Exception

        End Try
        ' Grid resources are released before form resources because clsGridRes was built from
        ' cFormRes.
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
    ''' Writes all connection rows through cConnData, with the progress bar visible during the save,
    ''' and then closes the form.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Try
            ProgressBar1.Visible = True
            ' If saving throws, Close is not reached and the form stays open.
            cConnData.saveConnData(ProgressBar1)
            ProgressBar1.Visible = False
            Me.Close()
        Catch ex As Exception
            ProgressBar1.Visible = False
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Regenerates primary keys only for rows whose PrimaryKey text starts with "Error:", passing
    ''' that row's table and Path. Any exception silently ends the loop, and the progress bar is
    ''' hidden in every case.
    ''' </summary>
    Private Sub GeneratePrimaryKeyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGeneratePrimaryKey.Click
        Try
            Dim path As String
            Dim tab As String
            Dim primary As String
            ProgressBar1.Visible = True
            For Each row As DataRow In cConnData.dataSet.Rows
                ' The bar counts up to Maximum and then restarts at 1, so it shows activity rather
                ' than a true share of rows done.
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value += 1
                Else
                    ProgressBar1.Value = 1
                End If
                primary = row("PrimaryKey").ToString
                If primary.StartsWith("Error:") Then
                    tab = row("table").ToString()
                    path = row("Path").ToString()
                    createPrimaryKey(path, tab)
                End If
            Next
        Catch ex As Exception

        End Try
        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Turns a stored PLCVar tag into display text. For `&lt;PLCVar Name="A" Field="x"
    ''' XMLFile=""/&gt;` it returns "PLC=A   Field=x   XMLFile=". Any exception returns an empty
    ''' string.
    ''' </summary>
    Private Function getPLCConnString(ByVal plcVar As String) As String
        Dim ret As String = ""
        Try
            Dim varName As String = ""
            Dim plcXML As String = ""
            Dim field As String = ""
            Dim docXML As String = ""
            Dim p As Integer
            Dim sep() As String
            Dim sepp() As String
            Dim conn As String = ""
            Dim v As String
            Dim f As String
            Dim pos As Integer

            ' The offsets 6, 7 and 9 are the lengths of `Name="`, `Field="` and `XMLFile="`. The
            ' value runs up to the next double quote. A missing attribute, or one at position 0,
            ' leaves the value empty.
            p = plcVar.LastIndexOf("Name=""")
            If (p > 0) Then
                varName = plcVar.Substring(p + 6)
                sep = varName.Split(Chr(34))
                varName = sep(0)
            End If
            p = plcVar.LastIndexOf("Field=""")
            If (p > 0) Then
                field = plcVar.Substring(p + 7)
                sepp = field.Split(Chr(34))
                field = sepp(0)
            End If
            p = plcVar.LastIndexOf("XMLFile=""")
            If (p > 0) Then
                docXML = plcVar.Substring(p + 9)
                sepp = docXML.Split(Chr(34))
                docXML = sepp(0)
            End If
            ' Several variables are stored as "~"-separated lists in Name and Field, with the same
            ' index pairing them.
            sep = Split(varName, "~")
            sepp = Split(field, "~")
            conn = "PLC=" & varName & "   Field=" & field & "   XMLFile=" & docXML
            ' With more than one part in either list, the result is one line per name. `Name="A~B"
            ' Field="x"` gives "PLC=A    Field=x", then "PLC=B    Field=". XMLFile is left out,
            ' and fields beyond the name count are dropped.
            If sep.GetUpperBound(0) > 0 Or sepp.GetUpperBound(0) > 0 Then
                conn = ""
                pos = 0
                For Each v In sep
                    f = ""
                    ' A name without a matching field gets an empty field instead of an index
                    ' error.
                    If Not (sepp.GetUpperBound(0) < pos) Then
                        f = sepp(pos)
                    End If
                    If conn = "" Then
                        conn = "PLC=" & v & "    Field=" & f
                    Else
                        conn = conn & vbCrLf & "PLC=" & v & "    Field=" & f
                    End If
                    pos += 1
                Next
            End If
            ret = conn

        Catch ex As Exception

        End Try
        Return ret
    End Function
    ''' <summary>
    ''' A click inside a PLCVar cell edits that row's connection; clicks on other columns do
    ''' nothing.
    ''' </summary>
    Private Sub ConnGrid_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ConnGrid.MouseClick
        Dim c As Integer
        Dim r As Integer
        c = ConnGrid.ColContaining(e.X)
        r = ConnGrid.RowContaining(e.Y)
        ' ColContaining and RowContaining return negative values when the point is outside any
        ' cell, and such clicks are ignored.
        If c >= 0 And r >= 0 Then
            Try
                Dim plcVar As String = ConnGrid.Item(r, c).ToString()
                Select Case ConnGrid.Splits(0).DisplayColumns(c).DataColumn.DataField
                    Case "PLCVar"
                        Dim frmGPLCC As New frmGetPLCConn
                        ' The editor's result replaces the cell text, and saveConnData(r) stores
                        ' that single row at once, without using the Save menu.
                        plcVar = frmGPLCC.edit(plcVar, cConnData.getConnDataRow(r))
                        ConnGrid.Item(r, c) = plcVar
                        cConnData.saveConnData(r)
                    Case "PrimaryKey"
                    Case Else

                End Select
            Catch ex As Exception
                cLog.msgBoxComm(ex, True)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Paints PLCVar cells: a vertical gradient background, an optional drop-down image, and the
    ''' text from getPLCConnString instead of the raw tag.
    ''' </summary>
    Private Sub ConnGrid_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles ConnGrid.OwnerDrawCell
        Try

            Dim r As RectangleF
            Dim b As Brush
            Dim aFormat As New StringFormat()
            If e.Column.DataColumn.DataField = "PLCVar" Then
                r = New RectangleF(e.CellRect.X, e.CellRect.Y, e.CellRect.Width, e.CellRect.Height)

                ' The gradient runs from Style.BackColor at the top to Style.BackColor2 at the
                ' bottom.
                b = New System.Drawing.Drawing2D.LinearGradientBrush(e.CellRect, e.Style.BackColor, e.Style.BackColor2, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(b, r)
                b.Dispose()
                Try
                    Dim g As C1TrueDBGrid
                    g = CType(sender, C1TrueDBGrid)

                    ' The drop-down image is drawn only in the grid's current row and only for an
                    ' unlocked column. It narrows the text rectangle by the image width.
                    If g.Row = e.Row Then
                        Try
                            If Not e.Column.Locked Then


                                Dim i As Image = fRefresh.imgMaschdat20.Images("ButtonDown")
                                'Shrink the bounds of the rectangle before drawing the text so that 
                                'the text appears to the left of the drop down button
                                r.Width = r.Width - i.Width
                                'Draw the default appearance of the dropbutton
                                e.Graphics.DrawImage(i, r.X + r.Width, r.Y)

                            End If
                        Catch ex As Exception

                        End Try
                    End If
                Catch ex As Exception

                End Try

                ' The raw tag is read from the data column by e.Row, so the drawn text is always
                ' freshly derived from the stored value.
                Dim c As C1DisplayColumn = ConnGrid.Splits(0).DisplayColumns(e.Col)
                Dim val As String = c.DataColumn.CellText(e.Row)
                ' Empty cells skip parsing and draw nothing over the background.
                If Not (val = "") Then
                    val = getPLCConnString(val)
                End If

                b = New SolidBrush(e.Style.ForeColor)
                e.Graphics.DrawString(val, c.Style.Font, b, r, aFormat)
                b.Dispose()


                ' Marks the cell as drawn, so the grid does not paint the raw tag over the custom
                ' drawing.
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Imports each of four fixed Access files in appPath\System that exists, each into its own
    ''' region. The again flag records whether any was found, and the message appears only when none
    ''' was.
    ''' </summary>
    Private Sub ImportAndConvertToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportAndConvert.Click
        Try
            Dim file As String
            Dim again As Boolean
            ProgressBar1.Visible = True
            file = appPath & "\System\SPS-Maschdat.mdb"
            If System.IO.File.Exists(file) Then
                import(file, clsConnBuilder.enumRegion.Maschdat)
                again = True
            End If
            file = appPath & "\System\SPS-MaschKonfig.mdb"
            If System.IO.File.Exists(file) Then
                import(file, clsConnBuilder.enumRegion.Maschkonst)
                again = True
            End If

            file = appPath & "\System\SPS-Handfunktionen.mdb"
            If System.IO.File.Exists(file) Then
                import(file, clsConnBuilder.enumRegion.SPSHand)
                again = True
            End If

            file = appPath & "\System\SPS-Meldungen.mdb"
            If System.IO.File.Exists(file) Then
                import(file, clsConnBuilder.enumRegion.SPSFehler)
                again = True
            End If
            ProgressBar1.Visible = False
            If Not again Then
                cLog.msgBoxComm("Nothing found to convert at Applikation-Path: " & appPath)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Fills PLCVar for rows of cConnData's table in region reg from the "SPS-Datenaustausch" table
    ''' of an old Access file. It groups the old entries per Path and table, then writes one tag per
    ''' group.
    ''' </summary>
    Public Sub import(ByVal file As String, ByVal reg As clsConnBuilder.enumRegion)
        Dim conn As OleDbConnection = Nothing
        Try

            Dim p As Integer
            Dim ds As DataSet
            Dim da As OleDbDataAdapter
            Dim table As String
            Dim selfile As String
            Dim seltable As String
            Dim seltabdb As String
            Dim sql As String
            Dim sts As Boolean
            Dim sentier() As String
            Dim selectionColor As Integer

            Dim dt As DataTable
            Dim dr As DataRow
            Dim drp As DataRow

            Dim dbconnection As String
            Dim varName As String
            Dim fixedField As String
            Dim typ As String
            Dim cmp As String

            Dim p1 As String
            Dim p2 As String
            Dim collSel1 As Collection
            Dim collSel2 As Collection
            Dim collColor As Collection
            Dim collSelTable As Collection
            Dim collSelDB As Collection


            ' Two-element key used later with Rows.Find, holding Path and table name in that
            ' order.
            sentier = New String(1) {}
            If Not (System.IO.File.Exists(file)) Then Exit Sub
            dt = cConnData.dataSet
            If dt Is Nothing Then Exit Sub

            collSel1 = New Collection
            collSel2 = New Collection
            collColor = New Collection
            collSelTable = New Collection
            collSelDB = New Collection

            dbconnection = "SPS-Datenaustausch"

            conn = New OleDbConnection

            conn.ConnectionString = getConnString(file)

            ds = New DataSet("dataentry")

            conn.Open()


            ' The whole old exchange table is loaded once and scanned again for every matching
            ' connection row.
            da = New OleDbDataAdapter("Select * from [" & dbconnection & "]", conn)


            da.Fill(ds, dbconnection)
            For Each dr In dt.Rows
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value += 1
                Else
                    ProgressBar1.Value = 1
                End If
                ' Region texts "SPS-Hand" and "SPS-Fehler" are mapped to the enum names so they
                ' compare equal to reg.ToString().
                table = dr("Region").ToString
                If table = "SPS-Hand" Then
                    table = clsConnBuilder.enumRegion.SPSHand.ToString
                End If
                If table = "SPS-Fehler" Then
                    table = clsConnBuilder.enumRegion.SPSFehler.ToString
                End If
                If table = reg.ToString() Then


                    ' An old entry belongs to this row when DBName equals the row's File and
                    ' DBTabelle, with spaces removed, equals the row's Table, both compared
                    ' case-insensitively.
                    For Each drp In ds.Tables(dbconnection).Rows
                        Try
                            selfile = dr("File").ToString()
                            seltabdb = drp("DBName").ToString()
                            If seltabdb.ToUpper = selfile.ToUpper Then
                                selfile = dr("Table").ToString()
                                seltable = drp("DBTabelle").ToString()
                                seltable = seltable.Replace(" ", "")
                                If seltable.ToUpper = selfile.ToUpper Then
                                    sql = ""
                                    sql = drp("SPSVarName").ToString()
                                    fixedField = ""
                                    If Not (sql = "") Then

                                        ' For machine data and configuration, the field comes from
                                        ' DBFeldname. Struktur becomes p, a structure flag, and
                                        ' Language becomes selectionColor. Non-numeric or missing
                                        ' values give 0.
                                        If reg = clsConnBuilder.enumRegion.Maschdat Or reg = clsConnBuilder.enumRegion.Maschkonst Then
                                            fixedField = drp("DBFeldname").ToString()
                                            Try
                                                typ = drp("Struktur").ToString()
                                                p = 0
                                                p = CInt(typ)
                                            Catch exp As Exception
                                                p = 0
                                            End Try
                                            Try
                                                typ = drp("Language").ToString()
                                                selectionColor = 0
                                                selectionColor = CInt(typ)
                                            Catch exp As Exception
                                                selectionColor = 0
                                            End Try
                                        End If
                                        ' Manual functions carry no field. The name grows to
                                        ' SPSVarName~SpsVarNameStatus~SpsVarTabAnwahl~SpsVarLineNr;
                                        ' a missing optional column throws, is caught, and that
                                        ' part is simply left out.
                                        If reg = clsConnBuilder.enumRegion.SPSHand Then
                                            selectionColor = 0
                                            p = 0
                                            fixedField = ""
                                            typ = ""
                                            typ = drp("SpsVarNameStatus").ToString()
                                            sql = sql & "~" & typ
                                            Try
                                                typ = ""
                                                typ = drp("SpsVarTabAnwahl").ToString()
                                                sql = sql & "~" & typ
                                            Catch ex As Exception

                                            End Try
                                            Try
                                                typ = ""
                                                typ = drp("SpsVarLineNr").ToString()
                                                sql = sql & "~" & typ
                                            Catch ex As Exception

                                            End Try


                                        End If
                                        ' Messages use StringArgument as the field when that
                                        ' column exists and is not empty.
                                        If reg = clsConnBuilder.enumRegion.SPSFehler Then
                                            selectionColor = 0
                                            p = 0
                                            fixedField = ""
                                            Try
                                                typ = drp("StringArgument").ToString
                                            Catch exp As Exception
                                                typ = ""
                                            End Try
                                            If typ <> "" Then
                                                fixedField = typ
                                            End If
                                        End If
                                        ' Entries are grouped by Path~table. Each group keeps its
                                        ' name list in collSel1 and its field list in collSel2.
                                        p1 = dr("Path").ToString
                                        p2 = p1 & "~" & seltable
                                        sts = collSel2.Contains(p2)
                                        ' Collection items cannot be changed in place, so the
                                        ' stored list is removed and re-added with the new part
                                        ' appended.
                                        If sts Then
                                            typ = collSel2(p2).ToString
                                            collSel2.Remove(p2)
                                            ' Field rules: p > 0 gives an empty field;
                                            ' selectionColor > 0 prefixes a non-empty field with
                                            ' "@"; otherwise the field is kept. Example: A (F1,
                                            ' Language 1) followed by B (F2, Struktur 3) gives
                                            ' names "A~B" and fields "@F1~".
                                            If p > 0 Then
                                                typ = typ & "~"
                                            Else
                                                If selectionColor > 0 Then
                                                    If fixedField <> "" Then
                                                        typ = typ & "~@" & fixedField
                                                    Else
                                                        typ = typ & "~"
                                                    End If
                                                Else
                                                    typ = typ & "~" & fixedField
                                                End If
                                            End If
                                            collSel2.Add(typ, p2)
                                            typ = collSel1(p2).ToString
                                            collSel1.Remove(p2)
                                            typ = typ & "~" & sql
                                            collSel1.Add(typ, p2)

                                        Else
                                            ' The first entry of a group uses the same field rules
                                            ' and creates one item in each of the five collections
                                            ' under the same key.
                                            If sql <> "" Then
                                                If selectionColor > 0 Then
                                                    If fixedField <> "" Then
                                                        fixedField = "@" & fixedField
                                                    End If
                                                End If
                                                If p > 0 Then
                                                    fixedField = ""
                                                End If
                                                collSel2.Add(fixedField, p2)
                                                collSel1.Add(sql, p2)
                                                ' The key is stored as its own value, because For
                                                ' Each over a Collection yields values; the
                                                ' write-back loop then gets the keys in first-seen
                                                ' order.
                                                collColor.Add(p2, p2)
                                                collSelTable.Add(p1, p2)
                                                collSelDB.Add(seltable, p2)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Catch exp As Exception
                            cLog.msgBoxComm(exp, "Error Import from old Project (Selection)!", True)
                        End Try
                    Next
                End If
            Next

            ' Writes one tag per group into the matching connection row. Fields become the tag's
            ' Field list, names become its Name list, and XMLFile stays empty.
            For Each selKey As String In collColor

                fixedField = collSel2(selKey).ToString
                sql = collSel1(selKey).ToString
                seltabdb = collSelTable(selKey).ToString
                seltable = collSelDB(selKey).ToString

                sentier(0) = seltabdb
                sentier(1) = seltable

                ' Find needs the table's primary key to be Path and table, in that order. Groups
                ' with no matching row are skipped.
                drp = dt.Rows.Find(sentier)
                If Not (drp Is Nothing) Then
                    typ = "<PLCVar Name=""" + sql + """ Field=""" + fixedField + """ XMLFile=""" + "" + """/>"

                    drp("PLCVar") = typ
                End If
            Next
            collColor.Clear()
            collSel2.Clear()
            collColor.Clear()
            collSelTable.Clear()
            collSelDB.Clear()
            ds.Clear()
            conn.Close()
        Catch ex As Exception
            ' On failure the connection is closed before the error is shown. Tags already written
            ' stay in the table.
            If Not (conn Is Nothing) Then conn.Close()
            cLog.msgBoxComm(ex, "Error Import from old Project!", True)
        End Try

    End Sub
    ''' <summary>
    ''' Escape closes the form, which hides it for a user close. Enter opens the PLCVar editor for
    ''' the current cell, just as a mouse click does, but errors here are swallowed instead of
    ''' shown.
    ''' </summary>
    Private Sub frmPLCComm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Dim c As Integer
            Dim r As Integer
            If e.KeyCode = Windows.Forms.Keys.Escape Then
                e.Handled = True
                Me.Close()
            ElseIf e.KeyCode = Windows.Forms.Keys.Enter Then
                e.Handled = True
                c = ConnGrid.Col
                r = ConnGrid.Row
                If c >= 0 And r >= 0 Then
                    Try
                        Dim plcVar As String = ConnGrid.Item(r, c).ToString()
                        Select Case ConnGrid.Splits(0).DisplayColumns(c).DataColumn.DataField
                            Case "PLCVar"
                                Dim frmGPLCC As New frmGetPLCConn
                                ' The current row and column from ConnGrid.Row and Col take the
                                ' place of the hit-tested cell used by the mouse handler.
                                plcVar = frmGPLCC.edit(plcVar, cConnData.getConnDataRow(r))
                                ConnGrid.Item(r, c) = plcVar
                                cConnData.saveConnData(r)
                            Case "PrimaryKey"
                            Case Else

                        End Select
                    Catch ex As Exception

                    End Try
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Creates the form resource object under the same "EditPLCComm" and "SystemRes" names that
    ''' edit gives clsGridRes.
    ''' </summary>
    Private Sub frmEditPLCComm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cFormRes = New clsFormRes(Me, "EditPLCComm", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try
    End Sub
End Class
