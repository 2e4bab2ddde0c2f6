' Lists the recipe XML files in rezPath in a grid and runs edit, download, load-production, copy,
' new, generate-master and refresh-from-master actions on them. initFrm builds the clsFormRes
' function-key bar and then calls loadRezepte, which rebuilds the DataSet through createDb, adds
' one row per file and wraps the grid in a new clsGridRes. Both helper objects are released and
' rebuilt on each reload, and released again on close. Most actions first hide fRezept, then pass
' cRezept a full path built as rezPath\<Rezept cell>.xml from the current row. The master recipe
' under Ref\ is regenerated by GenerateRezept and serves as the template that refreshAllRezepte
' imposes on every listed recipe.
Imports System.IO
Imports System.Xml
Imports ProjNetMain
Imports C1.Win.C1TrueDBGrid
Class frmRezeptList
    ''' <summary>
    ''' WithEvents lets fRes_evUserFkt and fRes_refreshFormAfterEdit receive this object's events.
    ''' It is created in initFrm and handed to clsGridRes, so it must exist before loadRezepte
    ''' builds gRes.
    ''' </summary>
    Private WithEvents fRes As clsFormRes
    Private gRes As clsGridRes
    ''' <summary>
    ''' Holds the one table "Table" bound to grid1. createDb replaces the whole set on every
    ''' loadRezepte, so a DataRow taken before a reload belongs to the discarded set.
    ''' </summary>
    Private ds As DataSet

    ''' <summary>
    ''' Clears the shared fRezeptList reference and closes both helpers. Each is tested for Nothing
    ''' because FormClosing may already have released them.
    ''' </summary>
    Private Sub frmRezeptList_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        'fClosed
        Try
            fRezeptList = Nothing

            If Not gRes Is Nothing Then
                gRes.close()
                gRes = Nothing
            End If

            If Not fRes Is Nothing Then
                fRes.close()
                fRes = Nothing
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmRezeptList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'fClosing
        Try
            ' A close started by the user is cancelled and turned into a hide, so grid, data and
            ' helpers stay alive and the form can be shown again without initFrm. Only other close
            ' reasons reach the cleanup below.
            If (e.CloseReason = CloseReason.UserClosing) Then
                Me.Visible = False
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        'set global vars to nothing
        Try
            fRezeptList = Nothing

            If Not gRes Is Nothing Then
                gRes.close()
                gRes = Nothing
            End If

            If Not fRes Is Nothing Then
                fRes.close()
                fRes = Nothing
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Any existing fRes is closed before a new one is built. F1, F2, F11 and F12 are registered
    ''' under function name "Rezept", and their sub-names are the strings fRes_evUserFkt matches in
    ''' its Select Case.
    ''' </summary>
    Sub initFrm()
        Try
            If Not fRes Is Nothing Then
                fRes.close()
                fRes = Nothing
            End If

            fRes = New clsFormRes(Me, Me.Name, "Rezept", Panel1)
            fRes.setFktButtonText(Keys.F1, btnTyp.enabled, "Edit Rezept", ImageList1.Images("edit"), "Rezept", "EditRezept")
            fRes.setFktButtonText(Keys.F2, btnTyp.enabled, "Load Produktion", ImageList1.Images("LoadProd"), "Rezept", "RezeptListeLoadProduction")
            fRes.setFktButtonText(Keys.F11, btnTyp.enabled, "Download", ImageList1.Images("Download"), "Rezept", "RezeptListeDownload")
            fRes.setFktButtonText(Keys.F12, btnTyp.enabled, "Ende", ImageList1.Images("Ende"), "Rezept", "EndeRezeptListe")

            ' These four sub-names must stay identical to those in setFktButtonText above and in
            ' fRes_evUserFkt. Otherwise a key press arrives but matches no Case.
            fRes.addUserFkt("Rezept", "RezeptListeLoadProduction")
            fRes.addUserFkt("Rezept", "EditRezept")
            fRes.addUserFkt("Rezept", "RezeptListeDownload")
            fRes.addUserFkt("Rezept", "EndeRezeptListe")
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        ' Kept in a separate Try so that a failure while loading the list is swallowed and does
        ' not undo the button setup above.
        Try
            loadRezepte()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the list from disk. The old gRes is closed, the grid is disabled, ds is recreated
    ''' and filled, the grid is rebound, and a fresh gRes is built. LfdNr counts from 1 in the order
    ''' Directory.GetFiles returns, so three files get 1, 2, 3. Right after a reload, LfdNr is
    ''' therefore the zero-based row index plus one, which the copy handler relies on.
    ''' </summary>
    Sub loadRezepte()
        Dim cRez As String, row As DataRow, dt As DataTable, lNr As Long

        'release grid resources
        Try
            If Not gRes Is Nothing Then
                gRes.close()
                gRes = Nothing
            End If
        Catch e As Exception
        End Try

        grid1.Enabled = False

        Try
            createDb()
        Catch ex As Exception
        End Try

        Try

            lNr = 1
            dt = ds.Tables("Table")
            ' GetFiles with a pattern searches only the top folder, so Ref\MasterRezept.xml never
            ' appears in the list. Beschreibung is left empty here; its shown text comes from
            ' resources in grid1_OwnerDrawCell.
            For Each cRez In Directory.GetFiles(rezPath, "*.xml")
                row = dt.NewRow
                row("LfdNr") = lNr.ToString
                row("Rezept") = Path.GetFileNameWithoutExtension(cRez)
                ' Rezept is the table's primary key, so each file name becomes one unique row.
                dt.Rows.Add(row)
                lNr = lNr + 1
            Next

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Try
            ' Binding to DefaultView makes the grid columns follow the three DataTable columns,
            ' and the display-column lookups below depend on those names.
            grid1.DataSource = ds.Tables("Table").DefaultView
        Catch ex As Exception
        End Try


        Try
            ' gRes is built after the binding so the grid already has its columns. Beschreibung is
            ' owner-drawn so its translated text can be painted. Both Beschreibung and Rezept
            ' start locked, which matches mnuEditOnOff being unchecked.
            gRes = New clsGridRes(fRes, Me, grid1, "RezeptList", "Rezept")
            gRes.setCaption("Rezepte")
            grid1.Splits(0).DisplayColumns("Beschreibung").OwnerDraw = True
            grid1.Splits(0).DisplayColumns("Beschreibung").Locked = True
            grid1.Splits(0).DisplayColumns("Rezept").Locked = True
            Me.mnuEditOnOff.Checked = False
            ' Several rows can be selected, but every action still reads only the current row
            ' through grid1.Columns("Rezept").Value.
            grid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
            grid1.Splits(0).AllowRowSelect = True
        Catch ex As Exception
        End Try

        grid1.Enabled = True
    End Sub

    ''' <summary>
    ''' Builds a new DataSet with a single table "Table" holding three columns of the default String
    ''' type. Rezept is made the primary key so Rows.Find(name) in the copy and new handlers can
    ''' locate a file's row by name.
    ''' </summary>
    Private Sub createDb()
        Dim tab As DataTable, col As DataColumn, pk(0) As DataColumn

        ds = New DataSet("DataSet")

        tab = New DataTable("Table")
        col = New DataColumn("LfdNr")
        tab.Columns.Add(col)
        col = New DataColumn("Rezept")
        tab.Columns.Add(col)
        ' Set right after Rezept is added, while col still refers to that column and before it is
        ' reused for Beschreibung.
        pk(0) = col
        col = New DataColumn("Beschreibung")
        tab.Columns.Add(col)

        tab.PrimaryKey = pk

        ds.Tables.Add(tab)
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            Call ende()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hides fRezept and this form without disposing either. Separate Trys let this form hide even
    ''' if touching fRezept throws.
    ''' </summary>
    Private Sub ende()
        Try
            fRezept.Visible = False
        Catch eX As Exception
        End Try

        Try
            Me.Visible = False
        Catch eX As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An empty Rezept cell shows a message and leaves through Exit Try. Otherwise the name is
    ''' turned into rezPath\&lt;name&gt;.xml, so "A" becomes rezPath\A.xml, and passed to
    ''' cRezept.editRezept.
    ''' </summary>
    Sub edit()
        Try
            fRezept.Visible = False
        Catch ex As Exception
        End Try

        Try
            Dim rezName As String = grid1.Columns("Rezept").Value
            If rezName = "" Then
                app.msgBoxComm(app.resStr("Kein gültige Anwahl!"))
                Exit Try
            End If
            rezName = rezPath & "\" & rezName & ".xml"
            cRezept.editRezept(rezName)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the path like edit and passes it to cRezept.Download. If that throws, the error is
    ''' shown and Exit Sub keeps the list visible. The list is hidden through the fRezeptList
    ''' reference only after a successful call.
    ''' </summary>
    Sub download()
        Try
            fRezept.Visible = False
        Catch ex As Exception
        End Try

        Try
            Dim rezName As String = grid1.Columns("Rezept").Value
            rezName = rezPath & "\" & rezName & ".xml"
            cRezept.Download(rezName)
        Catch ex As Exception
            app.msgBoxComm(ex)
            Exit Sub
        End Try

        Try
            fRezeptList.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same path building as download, but errors from cRezept.loadProd are swallowed, so the list
    ''' is hidden whether or not the load succeeded.
    ''' </summary>
    Sub loadProd()
        Try
            fRezept.Visible = False
        Catch ex As Exception
        End Try

        Try
            Dim rezName As String = grid1.Columns("Rezept").Value
            rezName = rezPath & "\" & rezName & ".xml"
            cRezept.loadProd(rezName)
        Catch ex As Exception
        End Try

        Try
            fRezeptList.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Click
        Try
            Call edit()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the selected recipe file under a name asked by InputBox. An empty answer, which is
    ''' also what Cancel returns, does nothing. With no selected name, Ref\MasterRezept is the
    ''' source. Example: with "A" selected and "B" entered, rezPath\A.xml is copied to
    ''' rezPath\B.xml, the list is reloaded and the grid moves to B's row.
    ''' </summary>
    Private Sub mnuCopyRezept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyRezept.Click
        Try
            fRezept.Visible = False
        Catch ex As Exception
        End Try

        Try
            Dim newR As String, rez As String, newR1 As String

            newR = InputBox(app.resStr("Name"), app.resStr("New Name"))
            If newR <> "" Then
                rez = grid1.Columns("Rezept").Value

                If rez = "" Then
                    rez = "Ref\MasterRezept"
                    rez = rezPath & "\" & rez & ".xml"
                    ' The master's existence is checked before falling back to it. If it is
                    ' missing, Exit Try skips the copy.
                    If Not File.Exists(rez) Then
                        app.msgBoxComm(app.resStr("Masterrezept not found!"))
                        Exit Try
                    End If
                    rez = "Ref\MasterRezept"
                End If

                rez = rezPath & "\" & rez & ".xml"
                If Not File.Exists(rez) Then
                    app.msgBoxComm(app.resStr("Rezept not found! " & rez))
                End If

                newR1 = rezPath & "\" & newR & ".xml"
                Try
                    ' File.Copy without overwrite throws if the target file already exists. The
                    ' inner Catch shows that message, and the list is then not reloaded.
                    File.Copy(rez, newR1)
                    loadRezepte()
                    ' Rows.Find looks the new name up by primary key. Subtracting one from LfdNr
                    ' gives the zero-based bookmark, so LfdNr "4" selects grid row 3.
                    Dim newRow As DataRow = ds.Tables("Table").Rows.Find(newR)
                    grid1.Bookmark = CInt(newRow("LfdNr")) - 1
                Catch ex As Exception
                    app.msgBoxComm(ex)
                End Try
            End If

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a recipe by copying Ref\MasterRezept.xml to rezPath\&lt;entered name&gt;.xml,
    ''' whatever row is selected, then reloads the list and positions the grid on the new row.
    ''' </summary>
    Private Sub mnuNewRezept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewRezept.Click
        Try
            fRezept.Visible = False
        Catch ex As Exception
        End Try

        Try
            Dim newR As String, rez As String, newR1 As String

            newR = InputBox(app.resStr("Name"), app.resStr("New Name"))
            If newR <> "" Then
                rez = "Ref\MasterRezept"
                rez = rezPath & "\" & rez & ".xml"
                If Not File.Exists(rez) Then
                    app.msgBoxComm(app.resStr("Masterrezept not found!"))
                    Exit Try
                End If
                rez = "Ref\MasterRezept"

                rez = rezPath & "\" & rez & ".xml"
                If Not File.Exists(rez) Then
                    app.msgBoxComm(app.resStr("Rezept not found! " & rez))
                End If

                newR1 = rezPath & "\" & newR & ".xml"
                Try
                    File.Copy(rez, newR1)
                    loadRezepte()
                    Dim newRow As DataRow = ds.Tables("Table").Rows.Find(newR)
                    grid1.Bookmark = newRow("LfdNr")
                Catch ex As Exception
                    app.msgBoxComm(ex)
                End Try
            End If

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' On Error Resume Next makes every failing statement be skipped and execution continue with
    ''' the next one, so any of the steps below can fail silently. A name matching MASTERREZEPT in
    ''' any case targets rezPath\Ref\. The old file is deleted before the symbol is validated or
    ''' written.
    ''' </summary>
    Private Sub GenerateRezept(ByVal sym As String, ByVal name As String)
        Dim cF1 As String, opd As New OpenFileDialog, sym1 As String

        'Continue On error
        On Error Resume Next
        cF1 = rezPath & name & ".xml"
        If name = "" Then Exit Sub

        If name.ToUpper = "MASTERREZEPT" Then
            cF1 = rezPath & "\Ref\" & name & ".xml"
        End If
        File.Delete(cF1)
        sym1 = sym
        ' A symbol not starting with "." must contain a dot, otherwise the message appears and the
        ' routine exits, with the old file already deleted. For example, "MAIN.stRez" becomes
        ' ".dataentry.MAIN.stRez" and then "/dataentry/MAIN/stRez".
        If sym1.First <> "." Then
            If Not sym1.Contains(".") Then
                MsgBox("Please give a korrect Symbol Name!" & vbCrLf & sym & " ins not a correct Symbol Name", MsgBoxStyle.SystemModal)
                Exit Sub
            End If
        Else
            sym1 = sym1.Insert(0, "Global#")
        End If
        sym1 = sym1.Insert(0, ".dataentry.")
        sym1 = sym1.Replace(".", "/")
        sym1 = sym1.Replace("#", ".")
        ' writeSymbolToFile writes the symbol's data to cF1. Only a return of 0 for the master
        ' leads to deleteMasterRezepte blanking the new master's values.
        If cRezept.cAds.writeSymbolToFile(plc:=sym, file:=cF1) = 0 Then
            If name.ToUpper = "MASTERREZEPT" Then
                deleteMasterRezepte()
            End If
        End If

        ' The master lives in Ref and is not listed, so the list is reloaded only for other names.
        If name.ToUpper <> "MASTERREZEPT" Then
            loadRezepte()
        End If

    End Sub

    ''' <summary>
    ''' Turns the master into a template. In every element or simple-content column, numeric values
    ''' become "0" and everything else becomes "", so "12.5" becomes "0" and "abc" becomes "".
    ''' refreshAllRezepte later reads "0" as the mark of a numeric field. Cells whose read or write
    ''' throws keep their value. The local ds hides the form's field.
    ''' </summary>
    Sub deleteMasterRezepte()
        Dim ds As DataSet, dt As DataTable, col As DataColumn, colName As String
        Dim rMax As Integer, row As Integer, err As Boolean, s As String
        Try
            ds = New DataSet("ds")
            ds.Clear()
            ds.ReadXml(rezPath & "\Ref\MasterRezept.xml")

            For Each dt In ds.Tables
                For Each col In dt.Columns
                    If col.ColumnMapping = MappingType.Element Or col.ColumnMapping = MappingType.SimpleContent Then
                        colName = col.ColumnName
                        rMax = dt.Rows.Count - 1
                        For row = 0 To rMax
                            Try
                                s = dt.Rows(row).Item(colName)
                                If IsNumeric(s) Then
                                    dt.Rows(row).Item(colName) = "0"
                                Else
                                    dt.Rows(row).Item(colName) = ""
                                End If
                            Catch ex As Exception
                                Try
                                Catch ex1 As Exception
                                End Try
                            End Try
                        Next
                    Else
                        colName = col.ColumnName
                        ' Attribute columns are left unchanged. Only one named "index" is checked
                        ' for commas, and the err flag limits the warning to a single message.
                        If colName = "index" Then
                            rMax = dt.Rows.Count - 1
                            For row = 0 To rMax
                                Try
                                    s = dt.Rows(row).Item(colName)
                                    If s.Contains(",") Then
                                        If Not err Then app.msgBoxComm(app.resStr("Multidimention Arrays are not allowed !"))
                                        err = True
                                    End If
                                Catch ex As Exception
                                End Try
                            Next
                        End If

                    End If
                Next

            Next

            ' The master is overwritten in place with its blanked values.
            ds.WriteXml(rezPath & "\Ref\MasterRezept.xml")
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' For each listed recipe, a fresh copy of the master is the template. Values from the recipe
    ''' at the same table, column and row index are copied into it, and the result overwrites the
    ''' recipe file. Recipes thus gain the master's new fields and drop fields the master lacks.
    ''' Rows missing from the recipe throw inside the Try and keep the master's values.
    ''' </summary>
    Sub refreshAllRezepte()
        Dim rez As String, ds As DataSet, dt As DataTable, ds1 As DataSet, col As DataColumn, dt1 As DataTable
        Dim rMax As Integer, row As Integer, colName As String, sMaster As String, s As String
        Dim RezeptFiles() As String

        Try
            RezeptFiles = Directory.GetFiles(rezPath, "*.xml")
            For Each rez In RezeptFiles
                ds = New DataSet("ds")
                ds1 = New DataSet("ds")
                ds1.ReadXml(rez)
                ' The master is re-read for every file, because the previous pass wrote one
                ' recipe's values into ds.
                ds.ReadXml(rezPath & "\Ref\MasterRezept.xml")

                For Each dt In ds.Tables
                    If ds1.Tables.Contains(dt.TableName) Then
                        For Each col In dt.Columns
                            If col.ColumnMapping = MappingType.Element Or col.ColumnMapping = MappingType.SimpleContent Then
                                colName = col.ColumnName
                                dt1 = ds1.Tables(dt.TableName)
                                If dt1.Columns.Contains(colName) Then
                                    rMax = dt.Rows.Count - 1
                                    For row = 0 To rMax
                                        Try
                                            sMaster = dt.Rows(row).Item(colName)
                                            s = dt1.Rows(row).Item(colName)
                                            ' A master "0" marks a numeric field, so the recipe
                                            ' value is taken only if it is numeric. Recipe "7"
                                            ' gives "7", while recipe "x" keeps "0". Text fields
                                            ' take the recipe value unconditionally.
                                            If sMaster = "0" Then
                                                If IsNumeric(s) Then dt.Rows(row).Item(colName) = dt1.Rows(row).Item(colName)
                                            Else
                                                dt.Rows(row).Item(colName) = dt1.Rows(row).Item(colName)
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    Next
                                Else
                                    ' A column the recipe lacks keeps "0" in numeric fields and is
                                    ' emptied in text fields.
                                    rMax = dt.Rows.Count - 1
                                    For row = 0 To rMax
                                        Try
                                            sMaster = dt.Rows(row).Item(colName)
                                            If (sMaster <> "0") Then dt.Rows(row).Item(colName) = ""
                                        Catch ex As Exception
                                        End Try
                                    Next
                                End If

                            End If
                        Next
                    Else
                        For Each col In dt.Columns
                            If col.ColumnMapping = MappingType.Element Or col.ColumnMapping = MappingType.SimpleContent Then
                                colName = col.ColumnName
                                rMax = dt.Rows.Count - 1
                                For row = 0 To rMax
                                    Try
                                    Catch ex As Exception
                                    End Try
                                Next
                            End If
                        Next
                    End If
                Next
                ' Tables the recipe lacks are written with the master's values. WriteXml with a
                ' path writes data only, without a schema.
                ds.WriteXml(rez)
            Next

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub mnuGenerateMaster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateMaster.Click
        Try
            fRezept.Visible = False
            ' Generates the master from the symbol held in cRezept.plcRezept. Its errors are shown
            ' here, though On Error Resume Next inside GenerateRezept absorbs most of them.
            GenerateRezept(cRezept.plcRezept, "MasterRezept")
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub mnuRefreshAllFromMaster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefreshAllFromMaster.Click
        Try
            fRezept.Visible = False
            Call refreshAllRezepte()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            Call loadRezepte()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Descriptions are not kept in the recipe XML. On edit, the key clsResourceKeys.cellText.Key +
    ''' "rezeptliste.Beschreibung." + the recipe name is built and passed to app.resStr with old and
    ''' new text. grid1_OwnerDrawCell builds the same key, so text stored here is what is drawn
    ''' there, and it survives reloads that recreate the empty column.
    ''' </summary>
    Private Sub grid1_BeforeColUpdate(ByVal sender As Object, ByVal e As BeforeColUpdateEventArgs) Handles grid1.BeforeColUpdate
        Try
            If e.Column.DataColumn.DataField = "Beschreibung" Then
                Try
                    Dim dcID As String, oldV As String

                    'Translate value to all languages
                    Dim newV As String = grid1(grid1.Row, "Rezept").ToString
                    Dim txt As String = e.Column.DataColumn.Value.ToString
                    oldV = e.OldValue.ToString
                    dcID = clsResourceKeys.cellText.Key + "rezeptliste." + e.Column.DataColumn.DataField + "." + newV
                    app.resStr(oldV, dcID, txt, dcID)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub grid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid1.DoubleClick
        Try
            edit()
        Catch ex As Exception
            'ignor
        End Try
    End Sub

    Private Sub grid1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid1.MouseDown
        Try
            ' Moves the current row to the clicked row, so double-click, Enter and the function
            ' keys act on the row under the mouse.
            Dim row As Integer = grid1.RowContaining(e.Y)
            grid1.Row = row
        Catch ex As Exception
        End Try
    End Sub

    Private Sub grid1_OwnerDrawCell(ByVal sender As Object, ByVal e As OwnerDrawCellEventArgs) Handles grid1.OwnerDrawCell
        'translate eom descriptions
        Try
            ' Only Beschreibung cells are drawn here; gRes.OwnerDrawCell paints the text found for
            ' the recipe's resource key, with the cell's own text passed as well.
            If e.Column.DataColumn.DataField = "Beschreibung" Then
                Try
                    Dim cID As String, txt1 As String, newV As String
                    'Translate value to all languages
                    newV = grid1(e.Row, "Rezept").ToString
                    txt1 = grid1(e.Row, e.Col).ToString
                    cID = clsResourceKeys.cellText.Key + "rezeptliste." + e.Column.DataColumn.DataField + "." + newV
                    gRes.OwnerDrawCell(sender, e, cID, txt1)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checked means editing is on. Locked takes the old Checked value before it flips: from the
    ''' initial unchecked state a click sets Locked to False and Checked to True, and the next click
    ''' reverses both.
    ''' </summary>
    Private Sub mnuEditOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditOnOff.Click
        Try
            Dim utype As Boolean = mnuEditOnOff.Checked

            grid1.Splits(0).DisplayColumns("Beschreibung").Locked = utype
            mnuEditOnOff.Checked = Not utype
        Catch ex As Exception
        End Try
    End Sub

    Private Sub fRes_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles fRes.evUserFkt
        Try
            ' Only button-up events are acted on. Exit Sub inside the Try leaves the whole
            ' handler.
            If Not e.buttonUp Then Exit Sub
        Catch ex As Exception
        End Try

        Try
            If e.fktName <> "Rezept" Then Exit Try

            Select Case e.subFktName
                Case "EditRezept"
                    Call edit()
                ' Hides only this form, whereas mnuExit's ende also hides fRezept.
                Case "EndeRezeptListe"
                    Me.Visible = False
                Case "RezeptListeDownload"
                    Call download()
                Case "RezeptListeLoadProduction"
                    Call loadProd()
            End Select

        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmRezeptList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            ' Enter opens the current recipe like a double-click, and Escape hides the list like
            ' the Ende key.
            If e.KeyCode = Keys.Enter Then Call edit() : e.Handled = True
            If e.KeyCode = Keys.Escape Then Me.Visible = False : e.Handled = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When fRes raises its after-edit event, both fRezept and this list are hidden through ende.
    ''' </summary>
    Private Sub fRes_refreshFormAfterEdit() Handles fRes.refreshFormAfterEdit
        Try
            ende()
        Catch ex As Exception
        End Try
    End Sub
End Class
