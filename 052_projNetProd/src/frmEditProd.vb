' Lets a user collect production rows by hand and write them to the database under one new "ReCut"
' LosName, as StabDaten and TeileDaten rows. initFrm must run first: it creates the form resource
' and its function keys, loads the read-only production list into gridList through refreshData,
' and then builds the in-memory entry table from gridList's columns and binds it to gridEdit.
' Function-key presses arrive in resF_evUserFkt, which adds rows through small dialogs, lets
' TestRow fill defaults and passes the collected rows to insertEdit for saving. A user close only
' hides the window, so its data and static locals persist between uses.
Option Strict Off
Option Explicit On

Imports projStyleIcons.StyleIcons

Imports projNetMain
Imports C1.Win.C1TrueDBGrid
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb

Friend Class frmEditProd


    ''' <summary>
    ''' clsGridRes object for gridList; it is rebuilt only on the first refreshData call and closed
    ''' when the form really closes.
    ''' </summary>
    Private resGList As ProjNetMain.clsGridRes
    ''' <summary>
    ''' clsGridRes object for gridEdit; it is recreated on each initFrm call.
    ''' </summary>
    Private resGEdit As ProjNetMain.clsGridRes

    ''' <summary>
    ''' A user close is turned into a hide and cancelled, so only other close reasons, such as
    ''' application shutdown, reach the resource cleanup below.
    ''' </summary>
    Private Sub frmEditProd_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles _
            Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                closeMe()
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ' Each resource is closed in its own Try, so a failure or a Nothing object does not stop
        ' the others from closing.
        Try
            Try
                resGList.close()
            Catch ex As Exception
            End Try
            Try
                resGEdit.close()
            Catch ex As Exception

            End Try
            Try
                resF.close()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Escape hides the form the same way a user close does.
    ''' </summary>
    Private Sub frmEditProd_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                closeMe()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Hides instead of closing, so the form, its grids and the collected entry rows stay available
    ''' for the next editProd call.
    ''' </summary>
    Public Sub closeMe()
        Try
            Me.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reloads the production list while the form is hidden and then shows it; a failed reload is
    ''' reported, but the form is still shown.
    ''' </summary>
    Public Sub editProd()
        Try
            Try
                Me.Visible = False
            Catch ex As Exception

            End Try
            Try
                refreshData()
            Catch ex As Exception
                app.msgBoxComm(ex)
            End Try
            Try
                Me.Visible = True
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Registers the "EditProduktion"/"Show" user function with the application, using the edit
    ''' icon.
    ''' </summary>
    Public Sub setFixProperties()
        Try
            app.resAddUserFkt("EditProduktion", "Show", projStyleIcons.StyleIcons.DefIconNames.Edit)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Must run before editProd and before any function key is used, because it creates resF, fills
    ''' gridList and creates dsEditProd, which the other methods use without checks.
    ''' </summary>
    Public Sub initFrm()



        Try
            Try
                setQuery(prodFile, "EditProdDaten", EditProdDaten, "", False)
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        '* form - resource  constructor
        '*  - resource - data are stored with name of form
        '*  - language resource data are stored/loaded in "projname"Language  path


        Try
            ' The form resource is created only once; later calls keep the existing one and its
            ' function-key setup.
            If resF Is Nothing Then
                resF = New ProjNetMain.clsFormRes(Me, "EditProd", _
                                             "Proddaten", _
                                             Panel1, _
                                             Nothing, False, Nothing, "", True, 0)
                ' Each key is tied to the function name "EditProduktion" and a sub-name (Insert,
                ' Delete, NewBar, NewPiece, Ende) that resF_evUserFkt dispatches on. Changing a
                ' sub-name here needs the matching Case there.
                Try

                    '* F1-F12 function buttons  - add special buttons
                    '   defaults    F1     = Help,
                    '               F12    = Ende ( Close Form )
                    resF.setFktButtonText(System.Windows.Forms.Keys.F1, 0, _
                              "Insert", _
                             DefIconNames.Add, "EditProduktion", _
                              "Insert", False)
                    resF.setFktButtonText(System.Windows.Forms.Keys.F2, 0, _
                         "Delete Selection", _
                        DefIconNames.Delete, "EditProduktion", _
                         "Delete", False)
                    resF.setFktButtonText(System.Windows.Forms.Keys.F3, 0, _
                           "Neues Rohteil", _
                           DefIconNames.Laser, "EditProduktion", _
                           "NewBar", False)
                    resF.setFktButtonText(System.Windows.Forms.Keys.F4, 0, _
                         "Neues Teil", _
                         DefIconNames.Printer, "EditProduktion", _
                         "NewPiece", False)

                    resF.setFktButtonText(System.Windows.Forms.Keys.F12, 0, _
                     "Ende", _
                    DefIconNames.Stop1, "EditProduktion", _
                     "Ende", False)

                Catch ex As Exception
                    app.msgBoxComm(ex)
                End Try


            End If
        Catch ex As Exception

        End Try

        Try

            ' The first refresh also fixes gridList's column layout and creates resGList.
            ' createDataset below reads gridList.Columns, so this call has to come first.
            refreshData(True)

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Try
            ' The entry table gets one column per gridList column, so gridEdit shows the same
            ' fields as the production list.
            dsEditProd = createDataset()
        Catch ex As Exception
            app.msgBoxComm(ex)

        End Try

        Try
            ' gridEdit edits the "EditProd" table of dsEditProd, which is the table that the
            ' function-key handlers and insertEdit read and write.
            gridEdit.DataSource = dsEditProd
            gridEdit.DataMember = "EditProd"
            gridEdit.Rebind(False)
            gridEdit.Refresh()
        Catch ex As Exception
        End Try

        ' grid - resource constructor
        '*   - resource text defined by "Form" & "Database" & ComboBex.Name (database) or column(dataview)name
        '*   - overwrite texts of given controls 
        '       - SetControlResTexts( resF, combo, fieldname)
        '       - combo     - text will be defined from table of combo name in combo.tag 
        '       - column    - text will be inserted from stringtable of column name
        '   - language resource data are stored/loaded in "projname"Language  path
        '*   - resource - data are stored with name of form
        '   - Grid can be edit
        Try
            ' Any earlier object is closed before a new one is made, so repeated initFrm calls do
            ' not leave two objects attached to gridEdit.
            If resGEdit IsNot Nothing Then
                resGEdit.close()

                resGEdit = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            resGEdit = New ProjNetMain.clsGridRes(resF, Me, gridEdit, "EditProd", _
                                                  "Proddaten", _
                                                  True, True)
        Catch ex As Exception

        End Try
        Try
            gridEdit.Caption = resGEdit.GetCaptionText("EditProd")
        Catch ex As Exception

        End Try
        ' These columns get their values from the insert dialogs, from the previous row or from
        ' TestRow, so they are locked against typing. Each lock has its own Try, so a missing
        ' column does not skip the rest.
        Try
            Try
                gridEdit.Splits(0).DisplayColumns("TeileLaenge").Locked = True
            Catch ex As Exception
            End Try

            Try
                gridEdit.Splits(0).DisplayColumns("Farbe").Locked = True
            Catch ex As Exception
            End Try

            Try
                gridEdit.Splits(0).DisplayColumns("AnGehrung").Locked = True
            Catch ex As Exception
            End Try

            Try
                gridEdit.Splits(0).DisplayColumns("AbGehrung").Locked = True
            Catch ex As Exception
            End Try
            Try
                gridEdit.Splits(0).DisplayColumns("Profilname").Locked = True
            Catch ex As Exception
            End Try

            Try
                gridEdit.Splits(0).DisplayColumns("Rohlaenge").Locked = True
            Catch ex As Exception
            End Try
            Try
                gridEdit.Splits(0).DisplayColumns("LosName").Locked = True
            Catch ex As Exception
            End Try
            Try
                gridEdit.Splits(0).DisplayColumns("StabNr").Locked = True
            Catch ex As Exception
            End Try
            Try
                gridEdit.Splits(0).DisplayColumns("TeileNr").Locked = True
            Catch ex As Exception
            End Try
            Try

            Catch ex As Exception
                app.msgBoxComm(ex)

            End Try
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reloads gridList from EditProdDaten into a fresh DataSet each time and closes the connection
    ''' afterwards. With first = True it also fixes the column layout and rebuilds resGList. If the
    ''' query fails, the grid is unbound and its caption reports that the table was not found.
    ''' </summary>
    Private Sub refreshData(Optional ByVal first As Boolean = False)

        Const table As String = "EditProdDaten"
        Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn

        Try
            dsEditListe = New DataSet

            If conn.State <> ConnectionState.Open Then conn.Open()
            adapEditListe = New OleDb.OleDbDataAdapter("Select * from " & table, conn)
            adapEditListe.AcceptChangesDuringUpdate = True
            adapEditListe.AcceptChangesDuringFill = True
            ' FillSchema runs before Fill so the table gets its columns, types and key from the
            ' database before any rows are loaded.
            adapEditListe.FillSchema(dsEditListe, SchemaType.Mapped)
            adapEditListe.Fill(dsEditListe, table)
            dsEditView = dsEditListe.Tables(table).DefaultView


            gridList.DataSource = dsEditView
            gridList.DataMember = ""

            If first Then

                ' HoldFields keeps the column layout built on the first call, so later refreshes
                ' rebind the data without resetting the columns.
                gridList.HoldFields()
            End If
            gridList.Refresh()
            ' The grid stays disabled while its columns are locked. It is re-enabled at the end
            ' only when no exception occurred; after a failure it stays disabled.
            gridList.Enabled = False
            Try
                For Each col In gridList.Splits(0).DisplayColumns
                    col.Locked = True
                Next
            Catch ex As Exception
                app.msgBoxComm(ex)
            End Try
            ' Makes the grid raise its per-row style event.
            gridList.FetchRowStyles = True
            If first Then


                Try
                    If resGList IsNot Nothing Then
                        resGList.close()
                        resGList = Nothing
                    End If
                Catch ex As Exception

                End Try
                resGList = New ProjNetMain.clsGridRes(resF, Me, gridList, table, _
                                                     "Proddaten", _
                                                     True, True)

                gridList.Caption = resGList.GetCaptionText("Aktuelle Produktion")
            End If
            gridList.Enabled = True
        Catch ex As Exception
            gridList.Caption = app.resStr("Table EditProddaten not found!", "~grid.cap~Table EditProddaten not found!")
            gridList.DataSource = Nothing
            gridList.DataMember = ""
        End Try
        Try
            ' The connection is closed even after a failure. The other methods reopen it when they
            ' need it.
            conn.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Replaces dsEditProd with a new DataSet holding an empty "dataentry" table and an "EditProd"
    ''' table whose columns copy gridList's DataField names. Every column is a nullable String, so
    ''' numbers such as 6000 or a StabNr are stored as text and converted with CInt or CLng when
    ''' saved. Rows collected earlier are lost, because the whole DataSet is replaced.
    ''' </summary>
    Private Function createDataset() As DataSet
        dsEditProd = New DataSet
        Dim ds As DataSet = dsEditProd
        Dim tb As DataTable
        Dim col As DataColumn
        Dim ecol As C1.Win.C1TrueDBGrid.C1DataColumn

        If ds Is Nothing Then
            ds = New DataSet
            ds.DataSetName = "dataentry"
        End If

        Try
            If Not ds.Tables.Contains("dataentry") Then
                tb = New DataTable("dataentry")
                ds.Tables.Add(tb)
            Else
                tb = ds.Tables("dataentry")
            End If
            If Not ds.Tables.Contains("EditProd") Then
                tb = New DataTable("EditProd")
                ds.Tables.Add(tb)
            Else
                tb = ds.Tables("EditProd")
            End If

            ' This only warns. With no columns the loop below adds nothing, so the entry table has
            ' no fields.
            If gridList.DataSource IsNot Nothing Then
                If gridList.Columns.Count = 0 Then
                    app.msgBoxComm("Error EditGrid no source columns found!")
                End If
            End If
            For Each ecol In gridList.Columns
                Try
                    ' A name that is already present is skipped, so duplicate DataField names
                    ' produce a single column.
                    If Not tb.Columns.Contains(ecol.DataField.ToString) Then
                        col = New DataColumn(ecol.DataField.ToString)
                        col.AllowDBNull = True
                        col.DataType = GetType(System.String)
                        tb.Columns.Add(col)
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Return ds

    End Function
    ''' <summary>
    ''' Shows the form resource's status message in lblSPS, always taking the event's colors. A
    ''' non-empty bereich is shown as "bereich =&gt; text". Otherwise an empty text hides the label
    ''' and any other text is shown on its own.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As ProjNetMain.clsFormRes.evErrLineArgs) Handles resF.errLine
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
        Catch ex As Exception

        End Try
        Try
            If e.bereich <> "" Then
                lblSPS.Text = e.bereich & " => " & e.meldetext
                lblSPS.Visible = True
                Exit Sub

            End If
            If e.meldetext = "" Then

                lblSPS.Visible = False
                Exit Sub
            End If
            lblSPS.Text = e.meldetext
            lblSPS.Visible = True
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Source of the errLine, evUserFkt and refreshFormAfterEdit events handled here; it is created
    ''' once in initFrm.
    ''' </summary>
    Private WithEvents resF As ProjNetMain.clsFormRes

    ''' <summary>
    ''' Handles function-key actions on button release only. neuerLosName keeps its value between
    ''' calls, so all rows collected for one entry share a LosName until the table is emptied.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static neueCollection As New Collection
        Static neuerLosName As String
        Dim table As DataTable

        Try
            If Not e.buttonUp Then Exit Sub
        Catch ex As Exception

        End Try


        Try


            'Button up
            Select Case "EditProduktion"
                Case e.fktName
                    Select Case e.subFktName
                        Case "Insert"
                            insertEdit()
                        Case "Delete"
                            Try
                                ' Deletes gridEdit's current row from the bound entry table.
                                gridEdit.Delete()
                                table = dsEditProd.Tables("EditProd")
                            Catch ex As Exception
                                app.msgBoxComm(ex)
                            End Try
                        Case "NewBar"
' NewPiece jumps here when the table is empty, so a piece can only be added once a row from the
' NewBar dialog exists.
nurGehrung:
                            Try
                                ' Static local: the dialog is created once and reused, so its
                                ' fields keep the last values entered.
                                Static frmInsertBar As New projNetProd.frmInsertBar
                                table = dsEditProd.Tables("EditProd")

                                ' A new LosName is fetched only for the first row; later rows
                                ' reuse the stored value.
                                If table.Rows.Count = 0 Then neuerLosName = getRecutName()
                                frmInsertBar.ShowDialog()
                                If frmInsertBar.ok Then
                                    Dim row As DataRow = table.NewRow
                                    row.Item("LosName") = neuerLosName
                                    row.Item("Bezeichnung") = frmInsertBar.txtBez.Text
                                    row.Item("ProfilName") = frmInsertBar.cboProf.Text
                                    row.Item("Farbe") = frmInsertBar.cboFarbe.Text
                                    row.Item("RohLaenge") = frmInsertBar.txtRohl.Text
                                    row.Item("Teilelaenge") = frmInsertBar.txtTeil.Text
                                    row.Item("AnGehrung") = frmInsertBar.txtAn.Text
                                    row.Item("AbGehrung") = frmInsertBar.txtAb.Text
                                    ' StabNr numbering: the first bar gets 1, and each later bar
                                    ' gets the last row's StabNr plus one. For example, a last row
                                    ' in bar 2 makes the new bar 3.
                                    If table.Rows.Count = 0 Then
                                        row.Item("StabNr") = 1
                                    Else
                                        row.Item("StabNr") = CInt(table.Rows(table.Rows.Count - 1).Item("StabNr")) + 1
                                    End If
                                    table.Rows.Add(row)
                                    ' TestRow fills empty fields of the new last row with defaults
                                    ' and sets its TeileNr from its position.
                                    TestRow(table.Rows.Count - 1)
                                End If
                            Catch ex As Exception
                                app.msgBoxComm(ex)
                            End Try
                        ' A piece joins the bar of the last row. It copies LosName, ProfilName,
                        ' RohLaenge, Farbe and StabNr from that row and takes only Bezeichnung,
                        ' Teilelaenge, AnGehrung and AbGehrung from the dialog.
                        Case "NewPiece"
                            Try
                                Static frmInsertTeil As New projNetProd.frmInsertTeil
                                table = dsEditProd.Tables("EditProd")
                                If table.Rows.Count = 0 Then
                                    GoTo nurGehrung
                                End If
                                frmInsertTeil.ShowDialog()
                                If frmInsertTeil.ok Then
                                    If table.Rows.Count > 0 Then
                                        Dim LastRow As Integer
                                        LastRow = table.Rows.Count - 1
                                        Dim row As DataRow = table.NewRow
                                        row.Item("LosName") = neuerLosName
                                        row.Item("ProfilName") = table.Rows(LastRow).Item("ProfilName")
                                        row.Item("RohLaenge") = table.Rows(LastRow).Item("Rohlaenge")
                                        ' Farbe is read in its own Try, so if the value cannot be
                                        ' read the piece gets an empty string instead of being
                                        ' dropped.
                                        Try
                                            row.Item("Farbe") = table.Rows(LastRow).Item("Farbe")
                                        Catch ex As Exception
                                            row.Item("Farbe") = ""
                                        End Try
                                        row.Item("Bezeichnung") = frmInsertTeil.txtBez.Text
                                        row.Item("Teilelaenge") = frmInsertTeil.txtTeil.Text
                                        row.Item("AnGehrung") = frmInsertTeil.txtAn.Text
                                        row.Item("AbGehrung") = frmInsertTeil.txtAb.Text
                                        row.Item("StabNr") = CInt(table.Rows(LastRow).Item("StabNr"))
                                        table.Rows.Add(row)
                                    End If
                                    TestRow(table.Rows.Count - 1)
                                End If
                            Catch ex As Exception
                                app.msgBoxComm(ex)
                            End Try


                        Case "Ende"

                            Me.Hide()
                    End Select
            End Select



        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            ende()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ende()
        Try
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills the grid dropdown with the distinct values of the current gridEdit column: Farbe and
    ''' ProfilName from Stabdaten, AnGehrung and AbGehrung from Teiledaten. GROUP BY on the single
    ''' selected field returns one row per value. Other columns leave the dropdown as it was, and
    ''' errors are ignored.
    ''' </summary>
    Private Sub gridDropDown_DropDownOpen(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridDropDown.DropDownOpen
        Dim param As String
        Dim adap As OleDb.OleDbDataAdapter
        Dim ds As DataSet

        Try
            Select Case gridEdit.Columns(gridEdit.Col).DataField.ToUpper
                Case "FARBE"

                    ' The column's DataField is used both as the selected field and as the name of
                    ' the filled table, which then serves as DataMember.
                    param = gridEdit.Columns(gridEdit.Col).DataField

                    If conn.State <> ConnectionState.Open Then conn.Open()
                    ds = New DataSet
                    adap = New OleDbDataAdapter("Select " & param & " from Stabdaten " & _
                                                "GROUP BY " & param, conn)
                    adap.Fill(ds, param)
                    gridDropDown.DataSource = ds
                    gridDropDown.DataMember = param


                Case "PROFILNAME"

                    param = gridEdit.Columns(gridEdit.Col).DataField

                    If conn.State <> ConnectionState.Open Then conn.Open()
                    ds = New DataSet
                    adap = New OleDbDataAdapter("Select " & param & " from Stabdaten " & _
                                                "GROUP BY " & param, conn)
                    adap.Fill(ds, param)
                    gridDropDown.DataSource = ds
                    gridDropDown.DataMember = param


                Case "ANGEHRUNG"

                    param = gridEdit.Columns(gridEdit.Col).DataField

                    If conn.State <> ConnectionState.Open Then conn.Open()
                    ds = New DataSet

                    adap = New OleDbDataAdapter("Select " & param & " from Teiledaten " & _
                                                "GROUP BY " & param, conn)
                    adap.Fill(ds, param)
                    gridDropDown.DataSource = ds
                    gridDropDown.DataMember = param

                Case "ABGEHRUNG"

                    param = gridEdit.Columns(gridEdit.Col).DataField

                    If conn.State <> ConnectionState.Open Then conn.Open()
                    ds = New DataSet

                    adap = New OleDbDataAdapter("Select " & param & " from Teiledaten " & _
                                                "GROUP BY " & param, conn)
                    adap.Fill(ds, param)
                    gridDropDown.DataSource = ds
                    gridDropDown.DataMember = param

            End Select
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Fills defaults into the entry row at index row: a LosName, RohLaenge 6000, AnGehrung and
    ''' AbGehrung 90, and StabNr -1 when empty; it then sets TeileNr to index plus one. Its
    ''' neuerLosName is a separate static from the one in resF_evUserFkt. The checks compare
    ''' ToString with "", which matches both DBNull and empty text.
    ''' </summary>
    Private Sub TestRow(ByVal row As Integer)
        Static neuerLosName As String
        Dim table As DataTable
        Try
            table = dsEditProd.Tables("EditProd")
            ' An empty table gets a blank row here so that the index below has a row to address,
            ' and a fresh LosName is fetched for it.
            If table.Rows.Count = 0 Then
                Dim r As DataRow = table.NewRow
                table.Rows.Add(r)
                neuerLosName = getRecutName()
            End If
            If table.Rows(row).Item("LosName").ToString = "" Then
                If neuerLosName = "" Then neuerLosName = getRecutName()
                table.Rows(row).Item("LosName") = neuerLosName
            End If
            If table.Rows(row).Item("RohLaenge").ToString = "" Then
                table.Rows(row).Item("RohLaenge") = 6000
            End If
            If table.Rows(row).Item("AnGehrung").ToString = "" Then
                table.Rows(row).Item("AnGehrung") = 90
            End If
            If table.Rows(row).Item("AbGehrung").ToString = "" Then
                table.Rows(row).Item("AbGehrung") = 90
            End If
            ' For example, the third row (index 2) gets TeileNr 3, so numbers follow row order
            ' across all bars.
            table.Rows(row).Item("TeileNr") = row + 1
            If table.Rows(row).Item("StabNr").ToString = "" Then
                table.Rows(row).Item("StabNr") = -1
            End If
        Catch ex As Exception

        End Try
        Try


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns "ReCut" plus the next free number, checking both LosNamen entries that start with
    ''' ReCut and the file names in prodDir. For each name "RECUT" is removed after ToUpper, and Val
    ''' reads the leading number; a number n at or above the running value raises it to n + 1.
    ''' Example: ReCut3 and ReCut7 give 4 and then 8, so the result is "ReCut8", and a file ReCut9
    ''' would make it "ReCut10". With nothing found the result is "ReCut1"; after an error it stays
    ''' "ReCut".
    ''' </summary>
    Private Function getRecutName() As String
        Dim name As String = ""
        Dim zahl As Integer
        getRecutName = "ReCut"
        Try
            If conn.State <> ConnectionState.Open Then conn.Open()

            Dim sql As String = "Select * from LosNamen where LosName Like 'ReCut%'"
            Dim cmd As New OleDb.OleDbCommand(sql, conn)
            Dim rd As OleDb.OleDbDataReader = cmd.ExecuteReader()
            Dim numMax As Integer = 1

            While rd.Read()
                name = rd.Item("LosName").ToString
                If name <> "" Then
                    name = name.ToUpper
                    name = name.Replace("RECUT", "")
                    ' Val returns 0 for text without a leading number, and such names do not
                    ' change the result.
                    zahl = Val(name)
                    If zahl > 0 Then
                        If Not numMax > zahl Then numMax = zahl + 1
                    End If
                End If
            End While
            rd.Close()
            Dim files() As String
            files = System.IO.Directory.GetFiles(prodDir)
            For Each name In files
                name = System.IO.Path.GetFileNameWithoutExtension(name)
                name = name.ToUpper
                name = name.Replace("RECUT", "")
                zahl = Val(name)
                If zahl > 0 Then
                    If Not numMax > zahl Then numMax = zahl + 1
                End If
            Next
            getRecutName = "ReCut" & numMax

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function
    ''' <summary>
    ''' Saves the entry rows: one new LosNamen row, one StabDaten row each time StabNr differs from
    ''' the previous row, and one TeileDaten row per entry row. Each new ID is MAX(ID) + 1. The
    ''' LosName written is fetched fresh here and is not read from the rows. There is no
    ''' transaction, so a failure part-way leaves the rows already inserted in the database while
    ''' the entry rows remain.
    ''' </summary>
    Private Sub insertEdit()
        Dim saved As Boolean = False
        Try
            Dim i As Integer
            Dim table As DataTable

            table = dsEditProd.Tables("EditProd")
            If table.Rows.Count = 0 Then Exit Sub
            Dim lastID, maxID As Integer
            Dim losName, bez, prof, farbe, sql As String
            Dim teileNr As Integer
            Dim rohLaenge, resteLaenge As Int64
            Dim resteKennung, TeileLaenge, anG, abG As Integer
            Dim StabIDold As Integer
            maxID = 0
            If conn.State <> ConnectionState.Open Then conn.Open()


            ' Fetched before the LosNamen insert, so its number is based on the names that exist
            ' at this point.
            losName = getRecutName()
            '******************** LosName anlegen ********************
            sql = "SELECT MAX(ID) as Anzahl from LosNamen;"
            Dim cmd As New OleDb.OleDbCommand(sql, conn)
            Dim reader As OleDb.OleDbDataReader = cmd.ExecuteReader()
            reader.Read()
            ' MAX over an empty table returns NULL, which is mapped to 0 so the first ID becomes
            ' 1.
            If IsDBNull(reader("Anzahl")) Then lastID = 0 Else lastID = CInt(reader("Anzahl"))
            reader.Close()
            lastID = lastID + 1
            StabIDold = -1
            '******************** LosName anlegen ********************

            sql = "Insert into LosNamen (ID,LosName) Values (" & lastID & ",'" & losName & "')"

            cmd = New OleDb.OleDbCommand(sql, conn)
            cmd.ExecuteNonQuery()


            sql = "SELECT MAX(ID) as Anzahl from StabDaten;"
            cmd = New OleDb.OleDbCommand(sql, conn)
            reader = cmd.ExecuteReader()
            reader.Read()
            If IsDBNull(reader("Anzahl")) Then lastID = 0 Else lastID = CInt(reader("Anzahl"))
            reader.Close()
            lastID = lastID + 1
            For i = 0 To table.Rows.Count - 1
                ' Bars are detected by a change of StabNr between consecutive rows, so rows must
                ' stay ordered by bar. For example, StabNr 1, 1, 2 produces two StabDaten rows and
                ' three TeileDaten rows.
                If StabIDold <> CInt(table.Rows(i).Item("StabNr")) Then
                    '******************** Stab anlegen ********************
                    StabIDold = CInt(table.Rows(i).Item("StabNr"))
                    bez = table.Rows(i).Item("Bezeichnung").ToString
                    prof = table.Rows(i).Item("ProfilName").ToString
                    Try
                        farbe = table.Rows(i).Item("Farbe").ToString
                    Catch ex As Exception
                        farbe = ""
                    End Try
                    rohLaenge = CLng(table.Rows(i).Item("Rohlaenge"))
                    resteLaenge = 0
                    resteKennung = 2
                    ' OleDb parameters are positional: the ? placeholders are filled in the order
                    ' of the AddWithValue calls below, not by the names given.
                    sql = "Insert into StabDaten " & _
                            "(ID, LosName, StabNr, Laufbahn, Bezeichnung, ProfilName, Farbe, RohLaenge, " & _
                            "ResteLaenge, ResteKennung, Freigabe) Values (" & _
                            lastID & ",?," & _
                            StabIDold & "," & _
                            0 & ",?,?,?," & _
                            rohLaenge & "," & _
                            resteLaenge & "," & _
                            resteKennung & ",?)"
                    lastID = lastID + 1
                    cmd = New OleDb.OleDbCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@LosName", losName)
                    ' Bezeichnung is stored with a leading "#", both here and in TeileDaten.
                    cmd.Parameters.AddWithValue("@Bezeichnung", "#" & bez)
                    cmd.Parameters.AddWithValue("@ProfilName", prof)
                    cmd.Parameters.AddWithValue("@Farbe", farbe)
                    ' Freigabe receives the current date and time as text.
                    cmd.Parameters.AddWithValue("@Freigabe", CStr(Now))
                    cmd.ExecuteNonQuery()
                End If

                '******************** Teil anlegen ********************
                bez = table.Rows(i).Item("Bezeichnung").ToString
                teileNr = CInt(table.Rows(i).Item("TeileNr"))
                TeileLaenge = CInt(table.Rows(i).Item("TeileLaenge"))
                anG = CInt(table.Rows(i).Item("AnGehrung"))
                abG = CInt(table.Rows(i).Item("AbGehrung"))
                ' StabIDold ties each piece to the StabNr of the bar row written for its group.
                sql = "Insert into TeileDaten " & _
                        "(LosName, StabNr, TeileNr, Bezeichnung, TeileLaenge, AnGehrung, AbGehrung) Values (?," & _
                        StabIDold & "," & _
                        teileNr & ",?," & _
                        TeileLaenge & "," & _
                        anG & "," & _
                        abG & ")"

                cmd = New OleDb.OleDbCommand(sql, conn)
                cmd.Parameters.AddWithValue("@LosName", losName)
                cmd.Parameters.AddWithValue("@Bezeichnung", "#" & bez)
                cmd.ExecuteNonQuery()
                If table.Rows(i).Item("RohLaenge").ToString = "" Then
                    table.Rows(i).Item("RohLaenge") = 6000
                End If


            Next
            saved = True


        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        ' The entry rows are cleared only when all inserts above succeeded.
        Try
            If saved Then dsEditProd.Tables("EditProd").Rows.Clear()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            ' The list is reloaded and the production change is signalled even when saving failed.
            refreshData()
        Catch ex As Exception

        End Try
        Try


            clsP.prodChanged(1)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' After an edit through the form resource, the form is hidden.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            ende()
        Catch ex As Exception

        End Try
    End Sub

End Class
