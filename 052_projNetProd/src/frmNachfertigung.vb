''' <summary>
''' Lets the operator pick parts from the NachfertigungsListe table and collect copies of them in an
''' in-memory ProdNachf list, then writes those parts as a new "ReCut&lt;n&gt;" XML job file into
''' prodDir. initFrm must run first: it builds the ResF function keys and calls refreshData, which
''' binds gridWahl (with child grids for part, tool and print data) and rebuilds an empty ProdNachf
''' for gridNachf. genNachf takes the ProdNachf rows, finds the next free ReCut number and calls
''' addTeil for each row. addTeil reads TeileDaten, StabDaten, Werkzeugdaten and Druckdaten, copies
''' NC and cut-image files, and adds steel entries to a shared collection that addStahlTeil turns
''' into a steel section. Keys, menus and ResF user functions all reach the same handlers. Closing
''' only hides the form, and the .ReCutActive value is set while it is shown and cleared when it is
''' hidden.
''' </summary>
Friend Class frmNachfertigung

#Region "class level definitions"

    ''' <summary>
    ''' Resource key used three ways: as the form key for ResF, as the group of every function
    ''' button, and as the fktName that resF_evUserFkt requires before it dispatches on the
    ''' sub-function name.
    ''' </summary>
    Private Const FRMRESFKEYS_MAIN As String = "Nachfertigung"
    ''' <summary>
    ''' Sub-function name bound to F6. resF_evUserFkt matches it to call genNachf with its defaults:
    ''' no extra name and Release="1".
    ''' </summary>
    Private Const LOCFRMRESFKEY_GENRECUT As String = "genNachf"

    ''' <summary>
    ''' Declared WithEvents because errLine, evUserFkt and refreshFormAfterEdit are handled below.
    ''' initFrm closes and recreates it, and every clsGridRes takes it as its first argument, so it
    ''' must exist before refreshData runs.
    ''' </summary>
    Private WithEvents ResF As ProjNetMain.clsFormRes

    ''' <summary>
    ''' Declared WithEvents so refreshGridAfterEdit can lock the columns again. refreshData closes
    ''' and rebuilds it each time gridWahl is rebound.
    ''' </summary>
    Private WithEvents resGWahl As ProjNetMain.clsGridRes
    ''' <summary>
    ''' Resource object for gridNachf, closed and rebuilt by refreshData together with the ProdNachf
    ''' table.
    ''' </summary>
    Private resGNachf As ProjNetMain.clsGridRes

    Dim anzProdInput As Integer

    Dim flagSelect As Boolean
    ''' <summary>
    ''' Set by delFilter while it clears each column's FilterText, so gridWahl_FilterChange returns
    ''' at once and does not rebuild a row filter from half-cleared columns.
    ''' </summary>
    Dim flagDelFilter As Boolean
    ''' <summary>
    ''' Job XML text built by genNachf. It is reset to empty at the start of each run, so nothing
    ''' carries over between jobs.
    ''' </summary>
    Dim sXml As String
    '
    Private resGChild1 As ProjNetMain.clsGridRes
    ''' <summary>
    ''' Resource objects for the three drill-down grids. Each is created only when its level is
    ''' expanded, closed before the next expansion, and closed again in FormClosing.
    ''' </summary>
    Private resGChild2 As ProjNetMain.clsGridRes
    Private resGChild3 As ProjNetMain.clsGridRes

    ''' <summary>
    ''' Dataset and adapter pairs for child1 to child3. They are replaced on every expansion, so
    ''' they only ever hold the rows of the last expanded record.
    ''' </summary>
    Dim dsChild1 As DataSet
    Dim adapChild1 As System.Data.OleDb.OleDbDataAdapter
    Dim dsChild2 As DataSet
    Dim adapChild2 As System.Data.OleDb.OleDbDataAdapter
    Dim dsChild3 As DataSet
    Dim adapChild3 As System.Data.OleDb.OleDbDataAdapter

    ''' <summary>
    ''' Default prompt for the extra job name. initFrm replaces it with the text from app.resStr,
    ''' and genNachf passes it to app.inputBoxModal.
    ''' </summary>
    Dim inputMsgAddName As String = "Jobname:"

#End Region

#Region "Form events"

    ''' <summary>
    ''' Writes True to ".ReCutActive" through cAds each time the form is activated. Errors are
    ''' swallowed, so the form still works when that write fails.
    ''' </summary>
    Private Sub frmNachfertigung_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Static keeps the flag between calls: while a write is in progress, a second Activated
        ' event returns at once instead of writing again.
        Static v As Boolean
        If v Then
            Return
        End If
        v = True
        Try
            cAds.WriteToPLC(".ReCutActive", True, False)
        Catch ex As Exception
        End Try
        v = False
    End Sub

    ''' <summary>
    ''' Clears ".ReCutActive" only when the form is no longer visible. Losing focus to another
    ''' window while the form is still shown leaves the value set.
    ''' </summary>
    Private Sub frmNachfertigung_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        Try
            If Me.Visible Then
                Return
            End If
            ' Beim Start wird ein FormChange ausgelöst
            cAds.WriteToPLC(".ReCutActive", False, False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When the user closes the window, it is turned into a hide through closeMe and the close is
    ''' cancelled, so the instance, its datasets and its grids stay alive for showNachf. Only other
    ''' close reasons go on to clear the PLC value and release the resource objects.
    ''' </summary>
    Private Sub frmNachfertigung_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                closeMe()
                e.Cancel = True
                Return
            End If
        Catch ex As Exception
        End Try
        ' Reached only on a non-user close. Deactivate does not clear the value in that case,
        ' because the form may still be visible while it is closing.
        Try
            cAds.WriteToPLC(".ReCutActive", False, False)
        Catch ex As Exception
        End Try
        Try
        Catch ex As Exception
        End Try
        ' The child resource objects are null until the matching level has been expanded once, so
        ' each one is checked before closing.
        Try
            If resGChild1 IsNot Nothing Then
                resGChild1.close()
            End If
            If resGChild2 IsNot Nothing Then
                resGChild2.close()
            End If
            If resGChild3 IsNot Nothing Then
                resGChild3.close()
            End If
        Catch ex As Exception
        End Try
        ' Each close has its own Try so that a failure in one (for example ResF never created)
        ' does not skip the others.
        Try
            ' Resourcen freigeben
            Try
                resGWahl.close()
            Catch ex As Exception
            End Try
            Try
                resGNachf.close()
            Catch ex As Exception
            End Try
            Try
                ResF.close()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Escape hides the form the same way as the Exit key, and marking the key handled stops it
    ''' from going on to the focused control.
    ''' </summary>
    Private Sub frmNachfertigung_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                closeMe()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "public functions"

    ''' <summary>
    ''' Order matters here: the list dataset is created, the query is registered, ResF and its
    ''' function buttons are built, and only then is refreshData(True) called, because the grid
    ''' resources created there need ResF.
    ''' </summary>
    Public Sub initFrm()
        Try
            dsNachfListe = New DataSet
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            ' A failure of setQuery is ignored. If the table is then still missing, refreshData
            ' shows a "not found" caption instead of data.
            setQuery(prodFile, "NachfertigungsListe", nachfertigungsliste, "", False)
        Catch ex As Exception
        End Try
        '
        Try
            ' call to initialize PFunktionsleiste object
            If ResF IsNot Nothing Then
                ' ResF is closed before it is replaced, so calling initFrm again does not leave a
                ' second resource object bound to Panel1.
                ResF.close()
                ResF = Nothing
            End If
            ResF = New ProjNetMain.clsFormRes(Me, FRMRESFKEYS_MAIN, FRMRESFKEYS_MAIN, Panel1, Nothing, False, Nothing, "", True, 0)
            ' Funktionstasten/Buttons initialisieren
            ResF.setFktButtonText(Keys.F1, 0, "Delete Filter", projStyleIcons.StyleIcons.DefIconNames.Filter, FRMRESFKEYS_MAIN, "delFilter", False)
            ' In every call the second-to-last string is the sub-function name that resF_evUserFkt
            ' dispatches on, so a new button needs a matching Case there.
            ResF.setFktButtonText(Keys.F2, 0, "Delete Zeile", projStyleIcons.StyleIcons.DefIconNames.LoeschenZeile, FRMRESFKEYS_MAIN, "delZeile", False)
            ResF.setFktButtonText(Keys.F3, 0, "Delete Anwahl", projStyleIcons.StyleIcons.DefIconNames.Loeschen, FRMRESFKEYS_MAIN, "delWahl", False)
            ResF.setFktButtonText(Keys.F5, 0, "add Selection", projStyleIcons.StyleIcons.DefIconNames.Add, FRMRESFKEYS_MAIN, "addNachfSelRow", False)
            ' F6 generates a released job with no extra name. The named and unreleased variants
            ' exist only as user functions registered in SetFixProperties.
            ResF.setFktButtonText(Keys.F6, 0, "Generate Nachfertigung", projStyleIcons.StyleIcons.DefIconNames.Job_Job, FRMRESFKEYS_MAIN, LOCFRMRESFKEY_GENRECUT, False)
            ResF.setFktButtonText(Keys.F12, 0, "Exit", projStyleIcons.StyleIcons.DefIconNames.Exit_S, FRMRESFKEYS_MAIN, "Exit", False)
            ' Localized prompt text, shown later by genNachf when a job name is asked for.
            inputMsgAddName = app.resStr("Losname (Max. 20 Zeichen):")
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        '
        ' grid Wahl
        Try
            ' True makes refreshData call HoldFields on this first bind only.
            refreshData(True)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the lists and brings the form forward. It hides the form first so the grids are
    ''' rebound while it is invisible, then shows it and sizes it through app.resizeFrm.
    ''' </summary>
    Public Sub showNachf()
        Try
            ' Collapses Panel1 of SplitContainer2 each time the form is shown, so only the second
            ' panel stays visible.
            SplitContainer2.Panel1Collapsed = True
            Try
                Me.Visible = False
            Catch ex As Exception
            End Try
            Try
                ' refreshData rebuilds ProdNachf, so any parts collected before this call are
                ' discarded.
                refreshData(False)
            Catch ex As Exception
                app.msgBoxComm(ex)
            End Try
            Try
                Me.Visible = True
                ' Setting TopMost to True and back to False raises the window above the others
                ' without leaving it pinned on top.
                Me.TopMost = True
                Me.TopMost = False
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        Try
            app.resizeFrm(Me)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Nachfertigung"

    ''' <summary>
    ''' Reloads the whole NachfertigungsListe into a new dataset and binds its DefaultView to
    ''' gridWahl with a filter bar. It then rebuilds an empty ProdNachf table shaped after
    ''' gridWahl's columns and binds it to gridNachf. If the select fails, gridWahl is left unbound
    ''' with an error caption, while ProdNachf is still rebuilt. The connection is opened on demand
    ''' and closed at the end.
    ''' </summary>
    Private Sub refreshData(Optional first As Boolean = False)

        Dim sFile As String
        sFile = "NachfertigungsListe"

        Try

            ' gridWahl_FilterChange switches AllowFilter off and applies its own RowFilter, so it
            ' is switched back on for each new binding.
            gridWahl.AllowFilter = True
            dsNachfListe = New DataSet
            If Not conn.State = ConnectionState.Open Then
                conn.Open()
            End If
            ' The table name comes from sFile, and "Select *" fills every column, so the grid
            ' columns follow whatever the table holds.
            adapNachf = New System.Data.OleDb.OleDbDataAdapter("Select * from " & sFile, conn)
            adapNachf.AcceptChangesDuringUpdate = True
            adapNachf.AcceptChangesDuringFill = True
            ' FillSchema runs before Fill so the columns carry their database types.
            ' gridWahl_FilterChange relies on those types to choose between a string Like and a
            ' Convert expression.
            adapNachf.FillSchema(dsNachfListe, SchemaType.Mapped)
            adapNachf.Fill(dsNachfListe, sFile)
            ' dsNachfView is the target of the RowFilter set by gridWahl_FilterChange and cleared
            ' by delFilter.
            dsNachfView = dsNachfListe.Tables(sFile).DefaultView
            gridWahl.DataSource = dsNachfView
            gridWahl.DataMember = ""
            If first Then
                ' HoldFields keeps the grid's column layout across later rebinds, so it is called
                ' only on the first load from initFrm.
                gridWahl.HoldFields()
            End If
            gridWahl.Refresh()
            ' wait until grid is refreshed
            gridWahl.Enabled = False
            gridWahl.FetchRowStyles = False
            Try
                If resGWahl IsNot Nothing Then
                    resGWahl.close()
                    resGWahl = Nothing
                End If
            Catch ex As Exception
            End Try
            ' The old resource object is closed first, so only one clsGridRes is attached to
            ' gridWahl at a time.
            resGWahl = New ProjNetMain.clsGridRes(ResF, Me, gridWahl, sFile, FRMRESFKEYS_MAIN, False, True)
            ' Irgendwo kommen Spaltenname und Datenbankspaltenname nicht berein,
            Try
                ' Columns are locked after the resource object is attached.
                ' resGWahl_refreshGridAfterEdit locks them again whenever that object changes the
                ' grid.
                gridLockColumns(gridWahl)
            Catch ex As Exception
                app.msgBoxComm(ex)
            End Try
            gridWahl.Caption = resGWahl.GetCaptionText("Anwahl")

            gridWahl.Enabled = True

            ' Turns on the filter bar and gives every column the nachfFilterMark watermark. Text
            ' typed there raises FilterChange.
            gridWahl.Splits(0).FilterBar = True
            Try
                For Each cl As C1.Win.C1TrueDBGrid.C1DataColumn In gridWahl.Columns
                    cl.FilterWatermark = nachfFilterMark
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Reached when any step above fails, for example when the NachfertigungsListe table is
            ' missing. The grid is unbound so it shows no stale rows.
            gridWahl.Caption = app.resStr("Table NachfertigungsListe not found!", "~grid.cap~Table NachfertigungsListe not found!")
            gridWahl.DataSource = Nothing
            gridWahl.DataMember = ""
        End Try
        '
        Try
            ' createDataset copies the current gridWahl columns into ProdNachf, so it must run
            ' after gridWahl has been bound.
            dsProdNachf = createDataset()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        '
        Try
            ' gridNachf shows the ProdNachf table. Rows added by addNachfSelRow or addNachfRow
            ' appear there through this binding.
            gridNachf.DataSource = dsProdNachf
            gridNachf.DataMember = "ProdNachf"
            gridNachf.Rebind(False)
            gridNachf.Refresh()
        Catch ex As Exception
        End Try
        Try
            If resGNachf IsNot Nothing Then
                resGNachf.close()
                resGNachf = Nothing
            End If
        Catch ex As Exception
        End Try
        Try
            ' The caption is looked up with the form key, while the grid resource itself is keyed
            ' by "ProdNachf".
            resGNachf = New ProjNetMain.clsGridRes(ResF, Me, gridNachf, "ProdNachf", FRMRESFKEYS_MAIN, False, True)
            gridNachf.Caption = resGNachf.GetCaptionText(FRMRESFKEYS_MAIN)
        Catch ex As Exception
        End Try
        ' Irgendwo kommen Spaltenname und Datenbankspaltenname nicht berein,
        Try
            gridLockColumns(gridNachf)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            ' The connection is closed after loading. Every later database method opens it again
            ' if it is not open.
            conn.Close()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Numbers the "index" column of the ProdInput rows from 1 upward (three rows get 1, 2, 3),
    ''' then writes the whole dsNachfListe dataset as XML to appPath\System\&lt;name&gt;.xml. The
    ''' return value is 1 on every path, and exceptions are passed to app.msgBoxComm with the name.
    ''' </summary>
    Private Function saveSettings(ByVal name As String) As Long
        saveSettings = 1
        Dim ds As DataSet
        Dim row As DataRow
        Try
            ds = dsNachfListe
            Dim li As Integer = 1
            For Each row In ds.Tables("ProdInput").Rows
                row("index") = li
                li += 1
            Next

            ' For name "Set1" the file is appPath & "\System\Set1.xml". WriteXml overwrites an
            ' existing file.
            Dim fname As String = appPath & "\System\" & name & ".xml"
            ds.WriteXml(fname)
        Catch ex As Exception
            app.msgBoxComm(ex, "SaveSettings:" & name)
        End Try
    End Function

    ''' <summary>
    ''' Copies this form's size and position onto frm, so another form opens exactly over this one.
    ''' </summary>
    Public Sub resizeFrm(ByVal frm As Form)
        Try
            frm.Width = Me.Width
            frm.Left = Me.Left
            frm.Top = Me.Top
            frm.Height = Me.Height
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Exit from the menu only hides the form, the same as Escape and the close box.
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            closeMe()
        Catch ex As Exception
        End Try
    End Sub

#Region "grid functions"

    ''' <summary>
    ''' The four restrictions follow the OLE DB Tables schema order: catalog, schema, table name and
    ''' table type. Only the type is set, to "TABLE", so only user tables are returned.
    ''' </summary>
    Public Function GetTables(conn As System.Data.OleDb.OleDbConnection) As System.Data.DataTable
        ' Retrieve the schema information
        Return (conn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"}))
    End Function

    ''' <summary>
    ''' Asks for the Views schema with three empty restrictions, so every view the provider reports
    ''' is returned.
    ''' </summary>
    Public Function GetQuerys(conn As System.Data.OleDb.OleDbConnection) As System.Data.DataTable
        ' Retrieve the schema information
        Return (conn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Views, New Object(2) {}))
    End Function

    ''' <summary>
    ''' Same Tables schema as GetTables but with no type restriction, so system tables, views and
    ''' user tables all appear.
    ''' </summary>
    Public Function GetDBObjects(conn As System.Data.OleDb.OleDbConnection) As System.Data.DataTable
        ' Retrieve the schema information
        Return (conn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, New Object(2) {}))
    End Function

    ''' <summary>
    ''' Registers the user functions under FRMRESFKEYS_MAIN. Each sub-name is a Case in
    ''' resF_evUserFkt, so registering a function without a matching Case leaves it without effect.
    ''' It then stores style-icon info in the Tag of the main and popup menu items.
    ''' </summary>
    Public Sub SetFixProperties()
        Try
            ' setzen der uerSprache-fest benötigten features of resourcefile
            ' benutzerfkts.
            app.resAddUserFkt(FRMRESFKEYS_MAIN, "Show", projStyleIcons.StyleIcons.DefIconNames.Liste)
            ' "genNachfAddName" asks for an extra job name. The two "OhneFreigabe" entries below
            ' write Release="0".
            app.resAddUserFkt(FRMRESFKEYS_MAIN, "genNachfAddName", projStyleIcons.StyleIcons.DefIconNames.Pfeil_Rechts)
            app.resAddUserFkt(FRMRESFKEYS_MAIN, "genNachfOhneFreigabe", projStyleIcons.StyleIcons.DefIconNames.Abmelden)
            app.resAddUserFkt(FRMRESFKEYS_MAIN, "genNachfAddNameOhneFreigabe", projStyleIcons.StyleIcons.DefIconNames.Abmelden)
            ' Opens the reload file list through XMLDateiNachladen.
            app.resAddUserFkt(FRMRESFKEYS_MAIN, "XML-DateiNachladen", projStyleIcons.StyleIcons.DefIconNames.Lieferpapiere)

            '
            ' Icon - setzen
            app.WriteStyleIconInfoToCtrlTag(mnuAddSelect, projStyleIcons.StyleIcons.DefIconNames.Add, -1)
            ' Each menu item gets the same icon as its matching function button; -1 is passed
            ' unchanged for every item.
            app.WriteStyleIconInfoToCtrlTag(mnuNachf, projStyleIcons.StyleIcons.DefIconNames.Job_Job, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuDateiNeuLaden, projStyleIcons.StyleIcons.DefIconNames.DateiNeuLaden, -1)

            app.WriteStyleIconInfoToCtrlTag(mnuDeleteFilter, projStyleIcons.StyleIcons.DefIconNames.Filter, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuDeleteNachfZeile, projStyleIcons.StyleIcons.DefIconNames.LoeschenZeile, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuDelWahl, projStyleIcons.StyleIcons.DefIconNames.NachfertigungEntfernen, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuExit, projStyleIcons.StyleIcons.DefIconNames.Exit_S, -1)
            ' Popup-menu
            app.WriteStyleIconInfoToCtrlTag(mnuPopUpAddSelectedRow, projStyleIcons.StyleIcons.DefIconNames.Add, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuPopUpDelFilter, projStyleIcons.StyleIcons.DefIconNames.Filter, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuPopUpGenNachf, projStyleIcons.StyleIcons.DefIconNames.Job_Job, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuPopUpDelNachfZeile, projStyleIcons.StyleIcons.DefIconNames.LoeschenZeile, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuPopUpXMLDateiNachladen, projStyleIcons.StyleIcons.DefIconNames.DateiNeuLaden, -1)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Makes a grid read-only for display: clears all cell styles, locks every display column of
    ''' split 0, and highlights the whole current row.
    ''' </summary>
    Private Sub gridLockColumns(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Try
            With grid
                .ClearCellStyle(C1.Win.C1TrueDBGrid.CellStyleFlag.AllCells)
                For Each col As C1.Win.C1TrueDBGrid.C1DisplayColumn In .Splits(0).DisplayColumns
                    col.Locked = True
                Next
                .MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the DataView RowFilter from every column's filter text and joins the parts with " and
    ''' ". In a string column, numeric text matches anywhere in the value and other text matches the
    ''' start. Other column types are converted to string and matched at the start. Example: LosName
    ''' "A4" and TeileNr 12 give "LosName Like 'A4%' and Convert(TeileNr, 'System.String') Like
    ''' '12%'".
    ''' </summary>
    Private Sub gridWahl_FilterChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridWahl.FilterChange
        Dim col As C1.Win.C1TrueDBGrid.C1DataColumn
        Dim sf, s As String

        Try
            sf = ""
            ' Set while delFilter clears the filter cells. Without this return, each cleared cell
            ' would rebuild the filter from the cells not yet cleared.
            If flagDelFilter Then
                Exit Sub
            End If
            ' Turns off the grid's built-in filtering so only the RowFilter built here applies.
            gridWahl.AllowFilter = False

            For Each col In gridWahl.Columns
                s = ""
                s = col.FilterText
                ' Single quotes are doubled so the text stays inside the quoted pattern; a'b
                ' becomes a''b.
                s = s.Replace("'", "''")
                If s <> "" Then
                    If sf <> "" Then
                        sf = sf & " and "
                    End If
                    If col.DataType.Name = "String" Then
                        ' Numeric text in a string column, such as "12", becomes "[Field] Like
                        ' '%12%'" and also matches "A12B". The brackets allow field names with
                        ' spaces.
                        If IsNumeric(s) Then
                            sf = sf & "[" & col.DataField & "] Like '%" & s & "%'"
                        Else
                            sf = sf & col.DataField & " Like '" & s & "%'"
                        End If
                    Else
                        ' Convert makes Like usable on numbers and dates. A filter of "3" on an
                        ' integer column matches 3, 30 and 312.
                        sf = sf & "Convert(" & col.DataField & ", 'System.String') Like '" & s & "%'"
                    End If
                End If
            Next
            ' An empty string removes the filter and shows all rows.
            dsNachfView.RowFilter = sf
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

    End Sub

#End Region

#Region "nachfertigung"

    ''' <summary>
    ''' Builds the dataset behind gridNachf: an empty "dataentry" table and a "ProdNachf" table with
    ''' one nullable string column for each gridWahl DataField. dsProdNachf is set to the new
    ''' dataset first, and the same object is returned. refreshData assigns it back, so ProdNachf
    ''' always starts empty.
    ''' </summary>
    Private Function createDataset() As DataSet
        dsProdNachf = New DataSet()
        Dim dbtable As DataTable
        Dim dbcolumn As DataColumn

        Dim ds As DataSet = dsProdNachf

        If ds Is Nothing Then
            ds = New DataSet
            ds.DataSetName = "dataentry"
        End If

        Try
            ' Each table is added only when missing, so dbtable ends up pointing at ProdNachf for
            ' the column loop.
            If Not ds.Tables.Contains("dataentry") Then
                dbtable = New DataTable("dataentry")
                ds.Tables.Add(dbtable)
            Else
                dbtable = ds.Tables("dataentry")
            End If
            If Not ds.Tables.Contains("ProdNachf") Then
                dbtable = New DataTable("ProdNachf")
                ds.Tables.Add(dbtable)
            Else
                dbtable = ds.Tables("ProdNachf")
            End If
            '
            If gridWahl.DataSource IsNot Nothing Then
                If gridWahl.Columns.Count = 0 Then
                    app.msgBoxComm("Error ReCut no source columns found!")
                End If
            End If
            For Each sCol As C1.Win.C1TrueDBGrid.C1DataColumn In gridWahl.Columns
                Try
                    ' Skipping existing names avoids a duplicate-column exception when two grid
                    ' columns share a DataField.
                    If Not dbtable.Columns.Contains(sCol.DataField.ToString) Then
                        dbcolumn = New DataColumn(sCol.DataField.ToString)
                        dbcolumn.AllowDBNull = True
                        ' All columns are strings because addNachfSelRow copies the displayed cell
                        ' text, not the typed value.
                        dbcolumn.DataType = GetType(System.String)
                        dbtable.Columns.Add(dbcolumn)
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
    ''' Copies the selected gridWahl rows into ProdNachf as displayed text. If nothing is selected,
    ''' the current row is selected first. The loop always takes the first selected index and
    ''' removes it, so the selection is empty afterwards. Example: selected rows 4 and 7 give two
    ''' new ProdNachf rows in that order. Adding the same row twice gives two copies. The result is
    ''' always 0, and errors are swallowed.
    ''' </summary>
    Private Function addNachfSelRow() As Long
        addNachfSelRow = 0
        Dim dbRow As DataRow
        Dim sCol As C1.Win.C1TrueDBGrid.C1DataColumn
        Dim alSelection As C1.Win.C1TrueDBGrid.SelectedRowCollection
        Dim i As Integer
        Try
            alSelection = gridWahl.SelectedRows
            If alSelection.Count = 0 Then
                ' alSelection is the grid's own SelectedRows collection, so the row added here is
                ' seen by the loop below.
                gridWahl.SelectedRows.Add(gridWahl.Row)
            End If
            Do While alSelection.Count > 0
                dbRow = dsProdNachf.Tables("ProdNachf").NewRow()
                i = alSelection(0)
                For Each sCol In gridWahl.Columns
                    ' CellText gives the formatted text of row i, so a number is stored as it is
                    ' shown in the grid.
                    dbRow(sCol.DataField.ToString) = sCol.CellText(i)
                Next
                dsProdNachf.Tables("ProdNachf").Rows.Add(dbRow)
                ' Removing the index also clears that row's selection, which ends the loop once
                ' every selected row is copied.
                alSelection.RemoveAt(0)
            Loop
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Fills a new ProdNachf row from the reader by column name and adds it, even when some columns
    ''' failed. A failing column is reported through app.msgBoxComm, and its number and text are
    ''' left in errI and errText for the caller. The result is always 0.
    ''' </summary>
    Public Function addNachfRow(ByVal rd As OleDb.OleDbDataReader, ByRef errI As Integer, ByRef errText As String) As Long
        addNachfRow = 0
        Dim col As DataColumn
        Dim dbRow As DataRow
        Dim sL As String = ""
        Try
            dbRow = dsProdNachf.Tables("ProdNachf").NewRow()
            For Each col In dsProdNachf.Tables("ProdNachf").Columns
                Try
                    ' An errI of 1 found before a column is cleared together with errText, so a
                    ' failure with number 1 is not kept once a later column is read.
                    If errI = 1 Then
                        ' wegen Umlaute, aber zu untersuchen
                        errI = 0
                        errText = ""
                    End If
                    sL = col.ColumnName.ToString
                    ' The reader must expose a field for every ProdNachf column name. A missing
                    ' field throws and is reported as a column error.
                    dbRow(col.ColumnName.ToString) = rd(col.ColumnName.ToString)
                Catch ex As Exception
                    ' Err.Number can be 0 for a .NET exception, so -1 is used to make sure a
                    ' failure never looks like success.
                    errI = Err.Number
                    If errI = 0 Then
                        errI = -1
                    End If
                    errText = ex.ToString
                    app.msgBoxComm(ex, "Error Add ReCut Column:" & sL & " to Table:ProdNachf ")
                End Try
            Next
            ' The row is added even when a column failed, with that column left null.
            dsProdNachf.Tables("ProdNachf").Rows.Add(dbRow)
        Catch ex As Exception
            errI = Err.Number
            If errI = 0 Then
                errI = -1
            End If
            errText = ex.ToString
            app.msgBoxComm(ex, "Error Add ReCutRow:")
        End Try
    End Function

#End Region

#Region "Nachfertigung für Schnittdaten generieren"

    ''' <summary>
    ''' Writes the collected ProdNachf parts as a new job file. It stops when the list is empty or
    ''' the name prompt is cancelled. It takes the next free ReCut number from both the LosNamen
    ''' rows and the files in prodDir, builds the Optidaten header from the flags, and consumes
    ''' every ProdNachf row through addTeil. The StahlOptidaten section is added only when
    ''' flagGenStahl &gt; 0 and steel was collected. The text is then saved through XmlDocument.
    ''' </summary>
    Private Sub genNachf(Optional getName As Boolean = False, Optional freigabe As Boolean = True)
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim reader As System.Data.OleDb.OleDbDataReader
        Dim s As String
        Dim dbRow As DataRow
        Dim loDaten, sNachfName, sNachfPath, sAddName As String
        Dim iTeileNr, i1 As Integer
        Dim files() As String
        Dim sNo As Integer
        Dim nrStahlDaten As Integer
        Dim colStahl As Microsoft.VisualBasic.Collection
        Dim clStahl As clsStahldaten
        Dim errName As MsgBoxResult
        Try
            ' colStahl is shared with every addTeil call in this run. Its order sets the steel
            ' numbers written into the parts and the order of the steel section.
            sAddName = ""
            colStahl = New Microsoft.VisualBasic.Collection
            Try
                ' An empty list ends the run before any database work or file write.
                If dsProdNachf.Tables("ProdNachf").Rows.Count <= 0 Then
                    app.msgBoxComm(app.resStr("No data found!"), True)
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
            Try
                If getName Then
                    errName = MsgBoxResult.Cancel
                    sAddName = ""
                    ' Cancel ends the run without any change. Any other result uses the entered
                    ' text as the extra name.
                    errName = app.inputBoxModal(Me, inputMsgAddName, sAddName, "ReCut")
                    If errName = MsgBoxResult.Cancel Then
                        Exit Sub
                    End If
                    ' Strips punctuation, spaces and line breaks, so "Los 4/B" becomes "Los4B"
                    ' before it is used in the file name and the Name attribute.
                    removeWildcards(sAddName)
                End If
            Catch ex As Exception
            End Try

            If Not conn.State = ConnectionState.Open Then
                conn.Open()
            End If
            ' Reads every existing recut lot name, so the new number is above all of them.
            s = "Select * from LosNamen where LosName Like 'ReCut%'"
            cmd = New System.Data.OleDb.OleDbCommand(s, conn)
            reader = cmd.ExecuteReader()
            ' The first job gets number 1 when no recut lot or file exists yet.
            sNo = 1
            While reader.Read
                sNachfName = reader("LosName").ToString
                If sNachfName <> "" Then
                    ' Names are upper-cased before "RECUT" is removed, so "ReCut", "RECUT" and
                    ' "recut" are all counted.
                    sNachfName = sNachfName.ToUpper
                    If sNachfName.Contains("RECUT") Then
                        sNachfName = sNachfName.Replace("RECUT", "")
                        Try
                            ' Val reads only the leading digits: "ReCut12-JOB" becomes "12-JOB"
                            ' and gives 12, which raises sNo to 13. A name without digits gives 0
                            ' and is ignored.
                            nrStahlDaten = CInt(Val(sNachfName))
                        Catch ex As Exception
                            nrStahlDaten = 0
                        End Try

                        If nrStahlDaten > 0 Then
                            If sNo <= nrStahlDaten Then
                                sNo = nrStahlDaten + 1
                            End If
                        End If
                    End If
                End If
            End While
            ' bei Stornierung nachsehen ob ReCut-Datei vorhanden obwohl atuell kein Los mehr vorhanden ist
            files = IO.Directory.GetFiles(prodDir)
            ' Files are checked as well, so a number whose lot row is gone but whose file is still
            ' in prodDir is not used again. For example, ReCut7.xml in prodDir makes the new job
            ' at least ReCut8.
            For Each sX As String In files
                sNachfName = IO.Path.GetFileNameWithoutExtension(sX)
                sNachfName = sNachfName.ToUpper

                If sNachfName.Contains("RECUT") Then
                    sNachfName = sNachfName.Replace("RECUT", "")
                    Try
                        nrStahlDaten = CInt(Val(sNachfName))
                    Catch ex As Exception
                        nrStahlDaten = 0
                    End Try

                    If nrStahlDaten > 0 Then
                        If sNo <= nrStahlDaten Then
                            sNo = nrStahlDaten + 1
                        End If
                    End If
                End If
            Next

            ' With sNo 13 and extra name "Los4B" the job is "ReCut13-Los4B", saved as
            ' prodDir\ReCut13-Los4B.xml.
            sNachfName = "ReCut" & sNo

            If sAddName <> "" Then
                sNachfName = sNachfName & "-" & sAddName
            End If
            sNachfPath = prodDir & "\" & sNachfName & ".xml"
            sXml = ""
            sXml = "<Datei Name=" & Chr(34) & sNachfName & Chr(34) & ">" & vbNewLine
            sXml = sXml & "<Optidaten "
            ' Optimize is "0" when flagOptiRecut is 0, "2" when flagOptiRecut is non-zero and
            ' flagGenStahl > 0, and "1" otherwise.
            If flagOptiRecut <> 0 Then
                If flagGenStahl > 0 Then
                    sXml = sXml & "Optimize=" & Chr(34) & "2" & Chr(34) & " "
                Else
                    sXml = sXml & "Optimize=" & Chr(34) & "1" & Chr(34) & " "
                End If
            Else
                sXml = sXml & "Optimize=" & Chr(34) & "0" & Chr(34) & " "
            End If
            If flagConvertRecut = 0 Then
                sXml = sXml & "ConverterOnOff=" & Chr(34) & "0" & Chr(34) & " "
            Else
                sXml = sXml & "ConverterOnOff=" & Chr(34) & "1" & Chr(34) & " "
            End If
            ' Release comes from freigabe. The "OhneFreigabe" user functions pass False and get
            ' Release="0".
            If Not freigabe Then
                sXml = sXml & "Release=" & Chr(34) & "0" & Chr(34) & " "
            Else
                sXml = sXml & "Release=" & Chr(34) & "1" & Chr(34) & " "
            End If
            sXml = sXml & "Name=" & Chr(34) & sNachfName & Chr(34) & ">" & vbNewLine
            ' Part numbers in the new job start at 1, whatever the numbers were in the source
            ' lots.
            iTeileNr = 1

            ' Rows are always taken from the front and removed, whether they were written, skipped
            ' or failed. After the run ProdNachf is empty and the parts must be collected again
            ' for another job.
            Do While dsProdNachf.Tables("ProdNachf").Rows.Count > 0
                loDaten = ""
                i1 = 0
                dbRow = dsProdNachf.Tables("ProdNachf").Rows(0)
                Try
                    ' Los
                    loDaten = dbRow.Item("LosName").ToString
                    ' Teilenummer
                    i1 = CInt(dbRow.Item("TeileNr"))
                    ' Rows without a LosName or with a TeileNr of 0 or less are skipped. A TeileNr
                    ' that is not numeric makes CInt throw, and that row is skipped as well.
                    If loDaten <> "" And i1 > 0 Then
                        s = ""

                        ' iTeileNr rises only when a part was written, so recut numbers run 1, 2,
                        ' 3 over the parts written. addTeil uses the same number for both StabNr
                        ' and TeileNr.
                        If addTeil(loDaten, i1, sNachfName, iTeileNr, s, colStahl) = 0 AndAlso s <> "" Then
                            sXml = sXml & s & vbNewLine
                            iTeileNr += 1
                        End If
                    End If
                Catch ex As Exception
                End Try
                ' Removing row 0 moves the next row to the front for the following pass.
                dsProdNachf.Tables("ProdNachf").Rows.RemoveAt(0)
            Loop
            sXml = sXml & "</Optidaten>"
            ' Steel parts are written only when flagGenStahl > 0 and at least one part added an
            ' entry to colStahl.
            If flagGenStahl > 0 Then
                ' Steel numbering restarts at 1 and follows the order of colStahl, going up only
                ' after a successful addStahlTeil.
                iTeileNr = 1
                If colStahl.Count > 0 Then
                    sXml = sXml & "<StahlOptidaten" & " Name=" & Chr(34) & sNachfName & Chr(34) & ">" & vbNewLine
                    For Each clStahl In colStahl
                        Try
                            If clStahl.orgLos <> "" And clStahl.orgStahlTeil > 0 Then
                                s = ""
                                ' The recut lot and recut part number are passed through, so each
                                ' steel part points back to the profile part that uses it in the
                                ' new job.
                                If addStahlTeil(clStahl.orgLos, clStahl.orgStahlTeil, clStahl.los, clStahl.teil, iTeileNr, s) = 0 Then
                                    sXml = sXml & s & vbNewLine
                                    iTeileNr += 1
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    sXml = sXml & "</StahlOptidaten>"
                End If
            End If
            sXml = sXml & "</Datei>"
            Try

                ' LoadXml parses the text first, so a badly formed string fails here. On success,
                ' Save writes the parsed document to sNachfPath.
                Dim xmlDoc As New System.Xml.XmlDocument
                xmlDoc.LoadXml(sXml)
                xmlDoc.Save(sNachfPath)

            Catch ex As Exception
                app.msgBoxComm(ex)
                Try
                    If Microsoft.VisualBasic.FileIO.FileSystem.FileExists(sNachfPath) Then
                        Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(sNachfPath)
                    End If
                    ' When parsing or saving failed, the raw text is written instead. The file is
                    ' deleted first, so appending leaves only this run's text.
                    Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(sNachfPath, sXml, True)
                Catch ex1 As Exception
                End Try
            End Try

        Catch ex As Exception
            ' Any other failure ends the run. ProdNachf may already be partly consumed at that
            ' point.
            app.msgBoxComm(ex, "Error genNachf: ")
        End Try

    End Sub

    ' Generate a dataset just for choosing the profiles (not production)
    Private Function addTeil(ByVal los As String, ByVal teil As Integer,
                             ByVal losReCut As String,
                             ByVal stabRecut As Integer, ByRef s As String,
                             ByRef colS As Microsoft.VisualBasic.Collection) As Long
        ' Returns 0 and, in s, the Stabdaten block for one source part, with its Teiledaten,
        ' Werkzeugdaten and Etikettendaten, renumbered to stabRecut in the recut lot. It also
        ' copies the part's NC programs and cut image and adds steel entries to colS. If the part
        ' or its bar is not found, s keeps the caller's empty value and genNachf skips it. The
        ' result is 1 only when an exception escapes.
        addTeil = 0
        Try
            Dim cmd, cmdStab, cmdW, cmdD As System.Data.OleDb.OleDbCommand
            Dim reader, rD, rW, rDr As System.Data.OleDb.OleDbDataReader
            Dim sql As String
            Dim iStabNr As Integer
            Dim fieldName, sWert As String
            Dim i As Integer
            Dim sUpr, sNeu As String
            ' Suffix counter for renamed NC programs. It starts at 1 on each call and is shared by
            ' every tool row of this part.
            Dim loCopy As Integer = 1
            ' Steel selection values and steel part numbers read from TeileDaten. They are held
            ' back until all columns are read, because the steel attributes depend on their
            ' combination.
            Dim anStahl, anStahl1, anStahl2, stahlTeile, stahlTeilenr1, stahlTeilenr2 As Integer
            Dim clStahl As clsStahldaten

            iStabNr = 0
            If Not conn.State = ConnectionState.Open Then
                conn.Open()
            End If
            ' The lot name is passed as a parameter, while the part number is an Integer and is
            ' appended directly.
            sql = "Select * from TeileDaten where LosName=? and TeileNr=" & teil
            cmdStab = New System.Data.OleDb.OleDbCommand(sql, conn)
            cmdStab.Parameters.AddWithValue("@LosName", los)
            rD = cmdStab.ExecuteReader()
            ' Only the first matching TeileDaten row is used.
            If rD.HasRows Then
                rD.Read()
                ' The part's StabNr links it to its bar. If no row was found it stays 0 and
                ' nothing is written.
                iStabNr = Convert.ToInt32(rD("StabNr").ToString)
            End If
            If iStabNr <> 0 Then

                sql = "Select * from StabDaten where LosName=? and StabNr=" & iStabNr
                cmd = New System.Data.OleDb.OleDbCommand(sql, conn)
                cmd.Parameters.AddWithValue("@LosName", los)
                reader = cmd.ExecuteReader()
                If reader.HasRows Then
                    reader.Read()
                    ' Stabdaten
                    sql = "Select * from Werkzeugdaten where LosName=? and TeileNr=" & teil
                    cmdW = New System.Data.OleDb.OleDbCommand(sql, conn)
                    cmdW.Parameters.AddWithValue("@LosName", los)
                    rW = cmdW.ExecuteReader()
                    sql = "Select * from Druckdaten where LosName=? and TeileNr=" & teil
                    cmdD = New System.Data.OleDb.OleDbCommand(sql, conn)
                    cmdD.Parameters.AddWithValue("@LosName", los)
                    rDr = cmdD.ExecuteReader()
                    ' The bar gets the recut number in place of its original StabNr.
                    s = "<Stabdaten StabNr=" & Chr(34) & stabRecut & Chr(34) & " "
                    For i = 0 To reader.FieldCount - 1
                        fieldName = ""
                        fieldName = reader.GetName(i)
                        ' Column names are compared in lower case here and in the part block. Values
                        ' are XML-escaped, as a description or profile name may hold free text.
                        Select Case fieldName.ToLower
                            ' Empty Case branches drop these columns: ids, state and date fields,
                            ' remnant data and the old lot and numbering. The new job sets its own
                            ' numbering.
                            Case ""
                            Case "id"
                            Case "barinput"
                            Case "loadid"
                            Case "fertig"
                            Case "freigabe"
                            Case "stornierung"
                            Case "ladedatum"
                            Case "restelaenge"
                            Case "restekennung"
                            Case "restteilenr"
                            Case "teilenr"
                            Case "stabnr"
                            Case "losname"
                            Case "verschnerg"
                            Case "macroerror"
                            Case "flagopti"
                            ' Free text is escaped so quotes, ampersands and angle brackets keep
                            ' the attribute well formed.
                            Case "bezeichnung"
                                sWert = ""
                                Try
                                    sWert = reader.Item(i).ToString
                                    sWert = Security.SecurityElement.Escape(sWert)
                                Catch ex As Exception
                                    sWert = ""
                                End Try
                                If sWert <> "" Then
                                    s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                End If
                            Case Else
                                sWert = ""
                                Try
                                    sWert = reader.Item(i).ToString
                                    sWert = Security.SecurityElement.Escape(sWert)
                                Catch ex As Exception
                                    sWert = ""
                                End Try
                                If sWert <> "" Then
                                    s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                End If
                        End Select
                    Next
                    ' Closes the Stabdaten start tag. The part element follows inside it.
                    s = s & ">" & vbNewLine

                    ' Teiledaten(neue Daten)
                    s = s & "<Teiledaten TeileNr=" & Chr(34) & stabRecut & Chr(34) & " "
                    ' Reset for this part, so a missing column reads as "not set".
                    anStahl = 0
                    anStahl1 = 0
                    anStahl2 = 0
                    stahlTeile = 0
                    stahlTeilenr1 = 0
                    stahlTeilenr2 = 0
                    For i = 0 To rD.FieldCount - 1
                        fieldName = ""
                        fieldName = rD.GetName(i)
                        Select Case fieldName.ToLower
                            Case ""
                            Case "id"
                            Case "fertig"
                            Case "freigabe"
                            Case "stornierung"
                            Case "ladedatum"
                            ' WagenTyp is always written as "0", whatever value the source part
                            ' had.
                            Case "wagentyp"
                                sWert = "0"
                                s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                            Case "wagennr"
                                ' WagenNr and FachNr are copied only when flagFachNr is 1.
                                ' Otherwise the recut part has no cart or slot.
                                If flagFachNr = 1 Then
                                    sWert = ""
                                    sWert = rD.Item(i).ToString
                                    If sWert <> "" Then
                                        s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                    End If
                                End If
                            Case "fachnr"
                                If flagFachNr = 1 Then
                                    sWert = ""
                                    Try
                                        sWert = rD.Item(i).ToString
                                    Catch ex As Exception
                                        sWert = ""
                                    End Try
                                    If sWert <> "" Then
                                        s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                    End If
                                End If
                            ' The original part number, bar number and lot are not copied, because
                            ' TeileNr was already written as stabRecut.
                            Case "teilenr"
                            Case "stabnr"
                            Case "losname"
                            Case "verschnkorr"
                            Case "bezeichnung"
                                sWert = ""
                                Try
                                    sWert = rD.Item(i).ToString
                                    sWert = Security.SecurityElement.Escape(sWert)
                                Catch ex As Exception
                                    sWert = ""
                                End Try
                                If sWert <> "" Then
                                    s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                End If
                            Case "kommission"
                                sWert = ""
                                Try
                                    sWert = rD.Item(i).ToString
                                    sWert = Security.SecurityElement.Escape(sWert)
                                Catch ex As Exception
                                    sWert = ""
                                End Try
                                If sWert <> "" Then
                                    s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                End If
                            ' The steel values are only stored here. They are written after the
                            ' loop, together with new StahlTeileNr values.
                            Case "stahlanwahl"
                                Try
                                    ' Assigning the field to an Integer throws for DBNull or text
                                    ' that does not convert, so such a value becomes 0.
                                    anStahl = rD.Item(i)
                                Catch ex As Exception
                                    anStahl = 0
                                End Try
                            Case "stahlanwahl1"
                                Try
                                    anStahl1 = rD.Item(i)
                                Catch ex As Exception
                                    anStahl1 = 0
                                End Try
                            Case "stahlanwahl2"
                                Try
                                    anStahl2 = rD.Item(i)
                                Catch ex As Exception
                                    anStahl2 = 0
                                End Try
                            Case "stahlteilenr"
                                ' Bereits durch ID von original-teil definiert
                                ' StahlDaten kommen von diesem Teil
                                Try
                                    stahlTeile = rD.Item(i)
                                Catch ex As Exception
                                    stahlTeile = 0
                                End Try
                            Case "stahlteilenr1"
                                Try
                                    stahlTeilenr1 = rD.Item(i)
                                Catch ex As Exception
                                    stahlTeilenr1 = 0
                                End Try
                            Case "stahlteilenr2"
                                Try
                                    stahlTeilenr2 = rD.Item(i)
                                Catch ex As Exception
                                    stahlTeilenr2 = 0
                                End Try
                            ' TeileLaenge is written as "Laenge" through the general branch below.
                            Case "teilelaenge"
                                fieldName = "Laenge"
                                GoTo clLength
                            Case Else
' Every column not named above is copied under its own name when its text is not empty.
clLength:
                                sWert = ""
                                Try
                                    sWert = rD.Item(i).ToString
                                Catch ex As Exception
                                    sWert = ""
                                End Try
                                If sWert <> "" Then
                                    s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                End If
                        End Select
                    Next
                    ' beide stahlanwahlen gesetzt und stahlteile gesetzt dann
                    ' neuer nächster Stahl für Nachfertigung aufnehmen
                    If anStahl1 <> 0 And stahlTeilenr1 <> 0 Then
                        ' zusätzlichen Stahl aufnehmen
                        clStahl = New clsStahldaten
                        ' Case with a first steel selection and a first steel part: entry from
                        ' stahlTeilenr1, linked to the recut lot and part. Example: with 2 entries
                        ' already in colS and stahlTeilenr1 = 5, the new entry is number 3 and
                        ' StahlTeileNr1 becomes "3".
                        clStahl.los = losReCut
                        clStahl.teil = stabRecut
                        clStahl.orgStahlTeil = stahlTeilenr1
                        clStahl.orgLos = los
                        colS.Add(clStahl)
                        ' With a second selection and part as well, a second entry is added. In
                        ' the example above, stahlTeilenr2 = 6 becomes entry 4, written as
                        ' StahlTeileNr2="4", while StahlTeileNr1 stays "3".
                        If anStahl2 <> 0 And stahlTeilenr2 <> 0 Then
                            If anStahl <> 0 Then
                                s = s & "Stahlanwahl=" & Chr(34) & anStahl.ToString & Chr(34) & " "
                            End If
                            s = s & "Stahlanwahl1=" & Chr(34) & anStahl1.ToString & Chr(34) & " "
                            s = s & "StahlTeileNr1=" & Chr(34) & colS.Count.ToString & Chr(34) & " "
                            ' zusätzlichen Stahl aufnehmen
                            clStahl = New clsStahldaten
                            clStahl.los = losReCut
                            clStahl.teil = stabRecut
                            clStahl.orgStahlTeil = stahlTeilenr2
                            clStahl.orgLos = los
                            colS.Add(clStahl)
                            s = s & "Stahlanwahl2=" & Chr(34) & anStahl2.ToString & Chr(34) & " "
                            s = s & "StahlTeileNr2=" & Chr(34) & colS.Count.ToString & Chr(34) & " "
                        Else
                            ' With only the first steel pair, Stahlanwahl and Stahlanwahl1 both
                            ' refer to the single entry just added, so StahlTeileNr and
                            ' StahlTeileNr1 carry the same number.
                            If anStahl <> 0 Then
                                s = s & "Stahlanwahl=" & Chr(34) & anStahl.ToString & Chr(34) & " "
                                s = s & "StahlTeileNr=" & Chr(34) & colS.Count.ToString & Chr(34) & " "
                            End If
                            s = s & "Stahlanwahl1=" & Chr(34) & anStahl1.ToString & Chr(34) & " "
                            s = s & "StahlTeileNr1=" & Chr(34) & colS.Count.ToString & Chr(34) & " "
                        End If
                    Else
                        ' Case with no first steel pair but a main selection and a steel part
                        ' number. One entry is added from StahlTeileNr, or from StahlTeileNr1 when
                        ' StahlTeileNr is 0, and written as StahlTeileNr.
                        If anStahl <> 0 And (stahlTeile <> 0 Or stahlTeilenr1 <> 0) Then
                            ' zusätzlichen Stahl aufnehmen
                            clStahl = New clsStahldaten
                            clStahl.los = losReCut
                            clStahl.teil = stabRecut
                            clStahl.orgStahlTeil = stahlTeile
                            If clStahl.orgStahlTeil = 0 Then
                                clStahl.orgStahlTeil = stahlTeilenr1
                            End If
                            clStahl.orgLos = los
                            colS.Add(clStahl)
                            s = s & "Stahlanwahl=" & Chr(34) & anStahl.ToString & Chr(34) & " "
                            s = s & "StahlTeileNr=" & Chr(34) & colS.Count.ToString & Chr(34) & " "
                        Else
                            ' Remaining case. A main selection other than 3, with no first
                            ' selection, adds an entry whose steel part number is the source part
                            ' number itself, so addStahlTeil looks up StahlTeileDaten with that
                            ' same number.
                            If anStahl <> 0 Then
                                If anStahl <> 3 Then
                                    If anStahl1 = 0 Then
                                        ' zusätzlichen Stahl aufnehmen
                                        clStahl = New clsStahldaten
                                        clStahl.los = losReCut
                                        clStahl.teil = stabRecut
                                        clStahl.orgStahlTeil = teil
                                        clStahl.orgLos = los
                                        colS.Add(clStahl)
                                    End If
                                End If
                                s = s & "Stahlanwahl=" & Chr(34) & anStahl.ToString & Chr(34) & " "
                                If stahlTeile <> 0 Then
                                    s = s & "StahlTeileNr=" & Chr(34) & colS.Count.ToString & Chr(34) & " "
                                End If
                            End If
                            ' Selections without a steel part are written unchanged, with no
                            ' StahlTeileNr.
                            If anStahl1 <> 0 Then
                                s = s & "Stahlanwahl1=" & Chr(34) & anStahl1.ToString & Chr(34) & " "
                            End If
                            If anStahl2 <> 0 Then
                                s = s & "Stahlanwahl2=" & Chr(34) & anStahl2.ToString & Chr(34) & " "
                            End If
                        End If
                    End If
                    ' Closes the Teiledaten start tag. Tools and label data follow as child
                    ' elements.
                    s = s & ">" & vbNewLine

                    ' Werkzeugdaten
                    If rW.HasRows Then
                        ' Every tool row becomes one child element, named after its UPR.
                        s = s & "<Werkzeugdaten TeileNr=" & Chr(34) & stabRecut & Chr(34) & ">" & vbNewLine
                        ' An UPR whose NC file exists in the source lot's backup folder gets a new
                        ' name with a running suffix. For example, "L100" becomes "L1001" and the
                        ' next copied program "K5" becomes "K52". The counter starts at 1 on every
                        ' addTeil call; a name already in the recut job's folder is skipped.
                        Do While rW.Read
                            ' sUpr holds the original program name only when a copy is made. An
                            ' empty sUpr means the UPR is written unchanged.
                            sUpr = ""
                            sNeu = ""
                            Try
                                sNeu = rW.Item("UPR").ToString
                                If sNeu <> "" Then
                                    ' Renaming happens only when the source lot's backup folder
                                    ' has sNeu.nc. Otherwise sNeu stays the original UPR.
                                    If IO.File.Exists(prodBakNCDir & "\" & los & "\" & sNeu & ".nc") Then
                                        sUpr = sNeu
                                        sNeu = sNeu & loCopy
                                        loCopy += 1
                                        Do While IO.File.Exists(prodBakNCDir & "\" & losReCut & "\" & sNeu & ".nc")
                                            sNeu = sUpr & loCopy
                                            loCopy += 1
                                        Loop
                                    End If
                                End If
                            Catch ex As Exception
                            End Try

                            ' Element choice: an empty UPR gives <ProfilBearb>, a UPR starting
                            ' with a digit or a renamed one gives <Kontur Name="...">, and any
                            ' other UPR is used as the element name. For example, "123" gives
                            ' <Kontur Name="123"> and an unrenamed "K5" gives <K5 .../>.
                            If sNeu = "" Then
                                sNeu = "ProfilBearb"
                                s = s & "<" & sNeu & " "
                            Else
                                If IsNumeric(sNeu.Substring(0, 1)) Then
                                    s = s & "<Kontur Name=" & Chr(34) & sNeu & Chr(34) & " "
                                Else
                                    If sUpr <> "" Then
                                        s = s & "<Kontur Name=" & Chr(34) & sNeu & Chr(34) & " "
                                    Else
                                        s = s & "<" & sNeu & " "
                                    End If
                                End If
                            End If
                            For i = 0 To rW.FieldCount - 1
                                fieldName = ""
                                fieldName = rW.GetName(i)
                                ' Names here are matched exactly as written, unlike the lower-case
                                ' matching in the bar and part blocks.
                                Select Case fieldName
                                    Case ""
                                    Case "ID"
                                    Case "Fertig"
                                    Case "Freigabe"
                                    Case "Stornierung"
                                    Case "LadeDatum"
                                    Case "Upr"
                                    Case "TeileNr"
                                    Case "StabNr"
                                    Case "LosName"
                                    Case "Bezeichnung"
                                        sWert = ""
                                        Try
                                            sWert = rW.Item(i).ToString
                                            sWert = Security.SecurityElement.Escape(sWert)
                                        Catch ex As Exception
                                            sWert = ""
                                        End Try
                                        If sWert <> "" Then
                                            s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                        End If
                                    Case Else
                                        sWert = ""
                                        Try
                                            sWert = rW.Item(i).ToString
                                        Catch ex As Exception
                                            sWert = ""
                                        End Try
                                        If sWert <> "" Then
                                            s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                        End If
                                End Select
                            Next
                            ' Each tool element is self-closing and carries its columns as
                            ' attributes.
                            s = s & "/>" & vbNewLine
                            Try
                                ' Only renamed programs are copied: from the source lot folder to
                                ' the recut lot folder under the new name, replacing any file
                                ' already there. The folder is created when missing.
                                If sUpr <> "" Then
                                    If sUpr.ToUpper <> "PROFILBEARB" Then
                                        If prodBakNCDir <> "" Then
                                            Dim sS As String = prodBakNCDir & "\" & los & "\" & sUpr & ".nc"
                                            Dim sT As String = prodBakNCDir & "\" & losReCut & "\" & sNeu & ".nc"
                                            If IO.File.Exists(sS) Then
                                                Try
                                                    If Not IO.Directory.Exists(prodBakNCDir & "\" & losReCut) Then
                                                        IO.Directory.CreateDirectory(prodBakNCDir & "\" & losReCut)
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    If IO.File.Exists(sT) Then
                                                        IO.File.Delete(sT)
                                                    End If
                                                    IO.File.Copy(sS, sT)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    ' For programs starting with "L", the old name
                                                    ' inside the copied file is replaced with the new
                                                    ' one, so "L100" in the text becomes "L1001".
                                                    If sUpr.Substring(0, 1) = "L" Then
                                                        replaceNCCall(sT, sUpr, sNeu)
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            End If
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        Loop
                        s = s & "</Werkzeugdaten>" & vbNewLine
                    End If
                    ' Druckdaten
                    If rDr.HasRows Then
                        ' Only the first print-data row of the part is used.
                        rDr.Read()

                        ' Label data is written under the recut lot and part number, not the
                        ' source ones.
                        s = s & "<Etikettendaten LosName=" & Chr(34) & losReCut & Chr(34) & " TeileNr=" & Chr(34) & stabRecut & Chr(34) & ">" & vbNewLine
                        For i = 0 To rDr.FieldCount - 1
                            fieldName = ""
                            fieldName = rDr.GetName(i)
                            Select Case fieldName
                                Case ""
                                Case "ID"
                                Case "Fertig"
                                Case "Freigabe"
                                Case "Stornierung"
                                Case "LadeDatum"
                                Case "TeileNr"
                                Case "StabNr"
                                Case "LosName"
                                ' The Etikettendaten column is always written as a <Druckdaten>
                                ' child, even when empty. Other columns become escaped child
                                ' elements only when they have text.
                                Case "Etikettendaten"
                                    sWert = ""
                                    Try
                                        sWert = rDr.Item(i).ToString
                                    Catch ex As Exception
                                        sWert = ""
                                    End Try
                                    fieldName = "Druckdaten"
                                    s = s & "<" & fieldName & ">" & vbNewLine
                                    sWert = Security.SecurityElement.Escape(sWert)
                                    s = s & sWert
                                    s = s & "</" & fieldName & ">" & vbNewLine
                                Case Else
                                    sWert = ""
                                    Try
                                        sWert = rDr.Item(i).ToString
                                    Catch ex As Exception
                                        sWert = ""
                                    End Try
                                    If sWert <> "" Then
                                        s = s & "<" & fieldName & ">" & vbNewLine
                                        sWert = Security.SecurityElement.Escape(sWert)
                                        s = s & sWert
                                        s = s & "</" & fieldName & ">" & vbNewLine
                                    End If
                            End Select
                        Next
                        s = s & "</Etikettendaten>" & vbNewLine
                    End If
                    ' Closing the part and bar elements here keeps s a complete fragment for
                    ' genNachf to append.
                    s = s & "</Teiledaten>" & vbNewLine
                    s = s & "</Stabdaten>" & vbNewLine
                    ' Both readers are closed before the file copies, so the next addTeil call can
                    ' open readers on the same connection again.
                    rW.Close()
                    rDr.Close()
                    ' Schnittbild
                    Try
                        ' The cut image is looked up in two layouts: a folder per lot (cadPath\A\7
                        ' plus cadExtension) or a flat file (cadPath\A#7 plus cadExtension). It is
                        ' copied into the same layout under the recut name, for example to
                        ' cadPath\ReCut13\2 or cadPath\ReCut13#2.
                        Dim sS As String = cadPath & "\" & los & "\" & teil & cadExtension
                        Dim sT As String = cadPath & "\" & losReCut & "\" & stabRecut & cadExtension
                        If IO.File.Exists(sS) Then
                            Try
                                If Not IO.Directory.Exists(cadPath & "\" & losReCut) Then
                                    IO.Directory.CreateDirectory(cadPath & "\" & losReCut)
                                End If
                            Catch ex As Exception
                            End Try
                            Try
                                If IO.File.Exists(sT) Then
                                    IO.File.Delete(sT)
                                End If
                                IO.File.Copy(sS, sT)
                            Catch ex As Exception
                            End Try
                        Else
                            sS = cadPath & "\" & los & "#" & teil & cadExtension
                            If IO.File.Exists(sS) Then
                                Try
                                    sT = cadPath & "\" & losReCut & "#" & stabRecut & cadExtension
                                    If IO.File.Exists(sT) Then
                                        IO.File.Delete(sT)
                                    End If
                                    IO.File.Copy(sS, sT)
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
                ' Closed in this order so the part reader rD is still open while its fields are
                ' read above.
                reader.Close()
            End If
            rD.Close()


        Catch ex As Exception
            ' Only an escaped exception sets 1. genNachf then does not append s and does not
            ' advance the part number.
            addTeil = 1
            app.msgBoxComm(ex, "Error generate ReCut (addTeil) !")
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole file, replaces every occurrence of sOld with sNew using VB Replace
    ''' (case-sensitive by default) and writes the text back. On Error Resume Next ignores any read
    ''' or write failure.
    ''' </summary>
    Private Sub replaceNCCall(ByVal f As String, ByVal sOld As String, ByVal sNew As String)
        On Error Resume Next
        Dim strFile As String = System.IO.File.ReadAllText(f)
        Dim str As String = Replace(strFile, sOld, sNew)
        System.IO.File.WriteAllText(f, str)
    End Sub

    ''' <summary>
    ''' Builds the StahlStabdaten block for one steel part, in the same way as addTeil but from
    ''' StahlTeileDaten, StahlStabDaten and StahlWerkzeugdaten, without file copies or label data.
    ''' PVCTeileNr and PVCLosName are set to the recut part and lot, so the steel part points at the
    ''' new profile part. It returns 0, or 1 on an escaped exception, and s stays unchanged when
    ''' nothing is found.
    ''' </summary>
    Public Function addStahlTeil(ByVal los As String, ByVal teil As Integer,
                                 ByVal losRecut As String, ByVal teilRecut As Integer,
                                 ByVal stabRecut As Integer,
                                 ByRef s As String) As Long
        addStahlTeil = 0
        Try
            Dim cmd, cmdStab, cmdW As System.Data.OleDb.OleDbCommand
            Dim reader, rD, rW As System.Data.OleDb.OleDbDataReader
            Dim sql, fieldName, sWert As String
            Dim i, iStabNr As Integer
            iStabNr = 0
            If Not conn.State = ConnectionState.Open Then
                conn.Open()
            End If
            ' The lookup uses the steel part number stored in the collected entry, not the recut
            ' number.
            sql = "Select * from StahlTeileDaten where LosName=? and TeileNr=" & teil
            cmdStab = New System.Data.OleDb.OleDbCommand(sql, conn)
            cmdStab.Parameters.AddWithValue("@LosName", los)
            rD = cmdStab.ExecuteReader()
            If rD.HasRows Then
                rD.Read()
                iStabNr = Convert.ToInt32(rD("StabNr").ToString)
            End If
            If iStabNr <> 0 Then
                sql = "Select * from StahlStabDaten where LosName=? and StabNr=" & iStabNr
                cmd = New System.Data.OleDb.OleDbCommand(sql, conn)
                cmd.Parameters.AddWithValue("@LosName", los)
                reader = cmd.ExecuteReader()
                If reader.HasRows Then
                    reader.Read()
                    ' Stabdaten
                    sql = "Select * from StahlWerkzeugdaten where LosName=? and TeileNr=" & teil
                    '
                    cmdW = New System.Data.OleDb.OleDbCommand(sql, conn)
                    cmdW.Parameters.AddWithValue("@LosName", los)
                    rW = cmdW.ExecuteReader()
                    ' The steel bar gets the running number from genNachf's steel section.
                    s = "<StahlStabdaten StabNr=" & Chr(34) & stabRecut & Chr(34) & " "
                    For i = 0 To reader.FieldCount - 1
                        fieldName = ""
                        fieldName = reader.GetName(i)
                        ' Column names are matched exactly as written in this method.
                        Select Case fieldName
                            Case ""
                            Case "ID"
                            Case "Fertig"
                            Case "Freigabe"
                            Case "Stornierung"
                            Case "LadeDatum"
                            Case "ResteLaenge"
                            Case "ResteKennung"
                            Case "RestTeileNr"
                            Case "LosName"
                            Case "TeileNr"
                            Case "StabNr"
                            Case "Bezeichnung"
                                sWert = ""
                                Try
                                    sWert = reader.Item(i).ToString
                                    sWert = Security.SecurityElement.Escape(sWert)
                                Catch ex As Exception
                                    sWert = ""
                                End Try
                                If sWert <> "" Then
                                    s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                End If
                            Case Else
                                sWert = ""
                                Try
                                    sWert = reader.Item(i).ToString
                                    sWert = Security.SecurityElement.Escape(sWert)
                                Catch ex As Exception
                                    sWert = ""
                                End Try
                                If sWert <> "" Then
                                    s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                End If
                        End Select
                    Next
                    s = s & ">" & vbNewLine
                    ' Teiledaten
                    s = s & "<StahlTeiledaten TeileNr=" & Chr(34) & stabRecut & Chr(34) & " "
                    For i = 0 To rD.FieldCount - 1
                        fieldName = ""
                        fieldName = rD.GetName(i)
                        Select Case fieldName
                            Case ""
                            Case "ID"
                            Case "Fertig"
                            Case "Freigabe"
                            Case "Stornierung"
                            Case "LadeDatum"
                            Case "LosName"
                            Case "TeileNr"
                            Case "StabNr"
                            ' The links to the profile part are replaced with the recut values;
                            ' the original ones are never copied.
                            Case "PVCTeileNr"
                                s = s & fieldName & "=" & Chr(34) & teilRecut & Chr(34) & " "
                            Case "PVCLosName"
                                s = s & fieldName & "=" & Chr(34) & losRecut & Chr(34) & " "
                            Case "Bezeichnung"
                                sWert = ""
                                Try
                                    sWert = rD.Item(i).ToString
                                    sWert = Security.SecurityElement.Escape(sWert)
                                Catch ex As Exception
                                    sWert = ""
                                End Try
                                If sWert <> "" Then
                                    s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                End If
                            Case "Kommission"
                                sWert = ""
                                Try
                                    sWert = rD.Item(i).ToString
                                    sWert = Security.SecurityElement.Escape(sWert)
                                Catch ex As Exception
                                    sWert = ""
                                End Try
                                If sWert <> "" Then
                                    s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                End If
                            ' TeileLaenge is written as "Laenge", as in addTeil.
                            Case "TeileLaenge"
                                fieldName = "Laenge"
                                GoTo stLength
                            Case Else
stLength:
                                sWert = ""
                                Try
                                    sWert = rD.Item(i).ToString
                                Catch ex As Exception
                                    sWert = ""
                                End Try
                                If sWert <> "" Then
                                    s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                End If
                        End Select
                    Next
                    s = s & ">" & vbNewLine
                    If rW.HasRows Then
                        s = s & "<StahlWerkzeugdaten TeileNr=" & Chr(34) & stabRecut & Chr(34) & ">" & vbNewLine
                        ' The element name is the UPR, "Kontur" when the UPR starts with a digit,
                        ' or "ProfilBearb" when it is empty. Steel programs are not renamed or
                        ' copied.
                        Do While rW.Read
                            sWert = ""
                            Try
                                Try
                                    sWert = rW.Item("UPR").ToString
                                Catch ex As Exception
                                    sWert = ""
                                End Try
                                If sWert <> "" Then
                                    If IsNumeric(sWert.Substring(0, 1)) Then
                                        sWert = "Kontur"
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            If sWert = "" Then
                                sWert = "ProfilBearb"
                            End If
                            s = s & "<" & sWert & " "
                            For i = 0 To rW.FieldCount - 1
                                fieldName = ""
                                fieldName = rW.GetName(i)
                                Select Case fieldName
                                    Case ""
                                    Case "ID"
                                    Case "Fertig"
                                    Case "Freigabe"
                                    Case "Stornierung"
                                    Case "LadeDatum"
                                    Case "TeileNr"
                                    Case "StabNr"
                                    Case "LosName"
                                    Case "Bezeichnung"
                                        sWert = ""
                                        Try
                                            sWert = rW.Item(i).ToString
                                            sWert = Security.SecurityElement.Escape(sWert)
                                        Catch ex As Exception
                                            sWert = ""
                                        End Try
                                        If sWert <> "" Then
                                            s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                        End If
                                    Case Else
                                        sWert = ""
                                        Try
                                            sWert = rW.Item(i).ToString
                                        Catch ex As Exception
                                            sWert = ""
                                        End Try
                                        If sWert <> "" Then
                                            s = s & fieldName & "=" & Chr(34) & sWert & Chr(34) & " "
                                        End If
                                End Select
                            Next
                            s = s & "/>" & vbNewLine
                        Loop
                        s = s & "</StahlWerkzeugdaten>" & vbNewLine
                    End If
                    ' Closed before the closing tags so this reader is never left open when the
                    ' method returns normally.
                    rW.Close()
                    s = s & "</StahlTeiledaten>" & vbNewLine
                    s = s & "</StahlStabdaten>" & vbNewLine
                End If
                reader.Close()
            End If
            rD.Close()
        Catch ex As Exception
            app.msgBoxComm(ex, "Error generate ReCut (addStahlTeil) !")
            addStahlTeil = 1
        End Try
    End Function

    ''' <summary>
    ''' Same action as the F1 key and the popup entry.
    ''' </summary>
    Private Sub mnuDeleteFilter_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeleteFilter.Click
        Try
            delFilter()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same action as F5 and the popup "add" entry.
    ''' </summary>
    Private Sub mnuAddSelect_Click(sender As System.Object, e As System.EventArgs) Handles mnuAddSelect.Click
        Try
            addNachfSelRow()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When ResF.getUserFkt returns a non-empty value for this menu item, the click ends here
    ''' without generating a job.
    ''' </summary>
    Private Sub mnuNachf_Click(sender As System.Object, e As System.EventArgs) Handles mnuNachf.Click
        Try
            If ResF.getUserFkt(sender) <> "" Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            genNachf()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes every column filter. flagDelFilter stays set while the cells are cleared, so
    ''' FilterChange does not rebuild a partial filter. The view filter is then removed and the grid
    ''' moves to the first row.
    ''' </summary>
    Public Sub delFilter()
        Dim cl As C1.Win.C1TrueDBGrid.C1DataColumn

        Try
            flagDelFilter = True
            ' Clears any text still in the grid's cell editor, so a filter cell being edited does
            ' not keep its old text.
            gridWahl.Editor.ResetText()
            For Each cl In gridWahl.Columns
                cl.FilterText = ""
            Next
            dsNachfView.RowFilter = ""
            gridWahl.Row = 0
            ' Reset before Refresh, so filter edits made after this call are handled again.
            flagDelFilter = False
            gridWahl.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' True deletes the current gridNachf row through the grid, which removes it from the bound
    ''' ProdNachf table. False empties ProdNachf completely.
    ''' </summary>
    Public Sub delWahl(Optional ByVal aktzeile As Boolean = False)
        Try
            If aktzeile Then
                gridNachf.Delete()
            Else
                Do While dsProdNachf.Tables("ProdNachf").Rows.Count > 0
                    dsProdNachf.Tables("ProdNachf").Rows.RemoveAt(0)
                Loop
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Function keys"

    ''' <summary>
    ''' Shows ResF status messages in lblSPS with the colors given. Area "A" with text "B" shows "A
    ''' =&gt; B". With no area, an empty text hides the label.
    ''' </summary>
    Private Sub resF_errLine(e As ProjNetMain.clsFormRes.evErrLineArgs) Handles ResF.errLine
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
        Catch ex As Exception
        End Try
        Try
            If e.bereich <> "" Then
                lblSPS.Text = e.bereich & " => " & e.meldetext
                lblSPS.Visible = True
            Else
                If e.meldetext = "" Then
                    lblSPS.Visible = False
                Else
                    lblSPS.Text = e.meldetext
                    lblSPS.Visible = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs the form actions only when the button is released, so a single press does not start
    ''' them twice. The sub-function name picks the action, and handled is set to True for each name
    ''' listed. Any other name, or another fktName, leaves the event unhandled.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles ResF.evUserFkt
        Try
            If Not e.buttonUp Then
                Return
            End If
        Catch ex As Exception
        End Try
        Try
            If e.fktName = FRMRESFKEYS_MAIN Then
                Select Case e.subFktName
                    Case "XML-DateiNachladen"
                        XMLDateiNachladen()
                        e.handled = True
                    Case LOCFRMRESFKEY_GENRECUT
                        genNachf()
                        e.handled = True
                    Case "genNachfAddName"
                        genNachf(True)
                        e.handled = True
                    Case "genNachfOhneFreigabe"
                        genNachf(, False)
                        e.handled = True
                    Case "genNachfAddNameOhneFreigabe"
                        genNachf(True, False)
                        e.handled = True
                    Case "delFilter"
                        delFilter()
                        e.handled = True
                    Case "addNachfSelRow"
                        addNachfSelRow()
                        e.handled = True
                    Case "delWahl"
                        delWahl()
                        e.handled = True
                    Case "delZeile"
                        delWahl(True)
                        e.handled = True
                    Case "Exit"
                        closeMe()
                        e.handled = True
                    Case "Show"
                        showNachf()
                        e.handled = True
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuDelWahl_Click(sender As System.Object, e As System.EventArgs) Handles mnuDelWahl.Click
        Try
            delWahl()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuDeleteNachfZeile_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeleteNachfZeile.Click
        Try
            delWahl(True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPopUpAddSelectedRow_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpAddSelectedRow.Click
        Try
            addNachfSelRow()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPopUpDelFilter_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpDelFilter.Click
        Try
            delFilter()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPopUpGenNachf_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpGenNachf.Click
        Try
            genNachf()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPopUpDelNachfZeile_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpDelNachfZeile.Click
        Try
            delWahl(True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Any mouse button makes the row under the cursor current, so popup actions act on the clicked
    ''' row. addNachfSelRow uses that row when nothing is selected.
    ''' </summary>
    Private Sub gridWahl_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles gridWahl.MouseDown
        Try
            Dim col As Integer = gridWahl.ColContaining(e.X)
            Dim row As Integer = gridWahl.RowContaining(e.Y)
            ' A click outside the data cells gives a negative row or column, and the current row
            ' is then left unchanged.
            If col >= 0 And row >= 0 Then
                gridWahl.Row = row
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same behavior for gridNachf, so the delete-row actions remove the clicked row.
    ''' </summary>
    Private Sub gridNachf_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles gridNachf.MouseDown
        Try
            Dim col As Integer = gridNachf.ColContaining(e.X)
            Dim row As Integer = gridNachf.RowContaining(e.Y)
            If col >= 0 And row >= 0 Then
                gridNachf.Row = row
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hiding keeps the instance, its datasets and its collected parts. Deactivate then sees
    ''' Visible False and clears ".ReCutActive".
    ''' </summary>
    Public Sub closeMe()
        Try
            Me.Visible = False
        Catch ex As Exception
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' When a gridWahl row is expanded, loads its TeileDaten rows into child1 and attaches child1
    ''' as the child grid. The rows come from the same LosName and StabNr, limited to the row's
    ''' TeileNr when that is above 0.
    ''' </summary>
    Private Sub gridWahl_BeforeOpen(sender As Object, e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles gridWahl.BeforeOpen
        Try
            Dim sSql As String
            Dim nrTeil As Integer = 0

            If resGChild1 IsNot Nothing Then
                resGChild1.close()  ' auch disposed auf 14:47 am 25.11.2013
                resGChild1 = Nothing
            End If
            dsChild1 = New DataSet("Teiledaten")
            ' A TeileNr of 0 or less shows every part of the bar; a positive one shows only that
            ' part.
            nrTeil = gridWahl(gridWahl.Row, "TeileNr")
            If nrTeil > 0 Then
                sSql = "SELECT * from Teiledaten where LosName=? and StabNr=? and TeileNr=" & nrTeil
            Else
                sSql = "SELECT * from Teiledaten where LosName=? and StabNr=?"
            End If
            If Not conn.State = ConnectionState.Open Then
                conn.Open()
            End If
            adapChild1 = New OleDb.OleDbDataAdapter(sSql, conn)
            ' OLE DB parameters are positional, so they must be added in the order of the "?"
            ' marks: LosName first, then StabNr.
            adapChild1.SelectCommand.Parameters.AddWithValue("@LosName", gridWahl(gridWahl.Row, "LosName").ToString)
            adapChild1.SelectCommand.Parameters.AddWithValue("@StabNr", gridWahl(gridWahl.Row, "StabNr"))
            adapChild1.AcceptChangesDuringUpdate = True
            adapChild1.AcceptChangesDuringFill = True
            adapChild1.Fill(dsChild1, "Teiledaten")

            child1.DataSource = dsChild1.Tables(0).DefaultView
            child1.DataMember = ""
            gridWahl.ChildGrid = child1
            child1.Rebind(False)
            ' The resource object is created after the rebind, so it works on child1's final
            ' columns.
            resGChild1 = New ProjNetMain.clsGridRes(ResF, Me, child1, "Teiledaten", "MS", False, True)
            ' Die verborgenen Spalten lassen sich wieder anzeigen, wenn man den Filterkopf aufmacht
            ' Das kann nicht verhindert werden, also müssen auch die Spalten stillgelegt werden
            ' Lassen sich schwer sichern
            child1.Splits(0).DisplayColumns("LosName").Visible = False
            child1.Splits(0).DisplayColumns("StabNr").Visible = False

            ' Größe setzen, geht nicht ohne resize
            child1.Width = gridWahl.Width - child1.Left
            child1.BringToFront()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When a child1 row is expanded, loads the tool rows that match its LosName, StabNr and
    ''' TeileNr into child2, with those three key columns hidden.
    ''' </summary>
    Private Sub child1_BeforeOpen1(sender As Object, e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles child1.BeforeOpen
        Try
            Dim sSql As String
            If resGChild2 IsNot Nothing Then
                resGChild2.close()  ' auch disposed auf 14:47 am 25.11.2013
                resGChild2 = Nothing
            End If
            dsChild2 = New DataSet("Werkzeugdaten")
            sSql = "SELECT * from Werkzeugdaten where LosName=? and StabNr=? and TeileNr=?"


            If Not conn.State = ConnectionState.Open Then
                conn.Open()
            End If
            adapChild2 = New OleDb.OleDbDataAdapter(sSql, conn)
            adapChild2.SelectCommand.Parameters.AddWithValue("@LosName", child1(child1.Row, "LosName").ToString)
            adapChild2.SelectCommand.Parameters.AddWithValue("@StabNr", child1(child1.Row, "StabNr"))
            adapChild2.SelectCommand.Parameters.AddWithValue("@TeileNr", child1(child1.Row, "TeileNr"))
            adapChild2.AcceptChangesDuringUpdate = True
            adapChild2.AcceptChangesDuringFill = True
            adapChild2.Fill(dsChild2, "Werkzeugdaten")

            child2.DataSource = dsChild2.Tables(0).DefaultView
            child2.DataMember = ""

            child2.Rebind(False)
            resGChild2 = New ProjNetMain.clsGridRes(ResF, Me, child2, "Werkzeugdaten", "MS", False, True)
            child2.Splits(0).DisplayColumns("LosName").Visible = False
            child2.Splits(0).DisplayColumns("StabNr").Visible = False
            child2.Splits(0).DisplayColumns("TeileNr").Visible = False
            child2.Width = gridWahl.Width - child2.Left
            child2.BringToFront()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' When a child2 row is expanded, loads the print data for the lot and part of child1's current
    ''' row into child3.
    ''' </summary>
    Private Sub child2_BeforeOpen1(sender As Object, e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles child2.BeforeOpen
        Try
            Dim sSql As String
            If resGChild3 IsNot Nothing Then
                resGChild3.close()  ' solange dbug kein dispose
                resGChild3 = Nothing
            End If
            dsChild3 = New DataSet("Druckdaten")
            ' Two "?" marks, filled in order with LosName and then TeileNr.
            sSql = "SELECT * from Druckdaten where LosName=? " & " and TeileNr=?"

            If Not conn.State = ConnectionState.Open Then
                conn.Open()
            End If
            adapChild3 = New OleDb.OleDbDataAdapter(sSql, conn)
            adapChild3.SelectCommand.Parameters.AddWithValue("@LosName", child1(child1.Row, "LosName").ToString)
            adapChild3.SelectCommand.Parameters.AddWithValue("@TeileNr", child1(child1.Row, "TeileNr"))
            adapChild3.AcceptChangesDuringUpdate = True
            adapChild3.AcceptChangesDuringFill = True
            adapChild3.Fill(dsChild3, "Druckdaten")

            child3.DataSource = dsChild3.Tables(0).DefaultView
            child3.DataMember = ""
            child3.Rebind(False)
            resGChild3 = New ProjNetMain.clsGridRes(ResF, Me, child3, "Druckdaten", "MS", False, True)
            child3.Splits(0).DisplayColumns("LosName").Visible = False
            child3.Splits(0).DisplayColumns("TeileNr").Visible = False

            child3.Width = gridWahl.Width - child3.Left
            child3.BringToFront()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' After ResF reports an edit, the form is hidden. The next showNachf reloads everything.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles ResF.refreshFormAfterEdit
        Try
            closeMe()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes every character of the class from str, which is passed ByRef, including spaces, CR
    ''' and LF. Each match removes all copies of that character. Example: "Job 1/A_x" becomes
    ''' "Job1Ax".
    ''' </summary>
    Private Sub removeWildcards(ByRef str As String)
        Try
            Dim m As System.Text.RegularExpressions.Match
            '' $and . ! ? + % * ^ $ - _ : , ; ~  @ # ' \ ` / { }
            ''  \n,   { [ ( ) ] }, "$&*+-./:;?@\^`|~!%`'"     
            For Each m In System.Text.RegularExpressions.Regex.Matches(str, "[\.\?\+\*\^\$\-_:,;~\#'\\\(\)\{\}/%&" & Chr(34) & "\]\[\r\n ]")
                str = str.Replace(m.Value, "")
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same action as the popup entry and the "XML-DateiNachladen" user function.
    ''' </summary>
    Private Sub mnuDateiNeuLaden_Click(sender As System.Object, e As System.EventArgs) Handles mnuDateiNeuLaden.Click
        Try
            XMLDateiNachladen()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens fListDir on prodBakDirReload and then sets its flagLoadOnly.
    ''' </summary>
    Private Sub XMLDateiNachladen()

        Try
            fListDir.showIt(prodBakDirReload, "", "")
            fListDir.flagLoadOnly = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds job to the "#"-separated ReloadJob list under XML-Server\Optionen in app's registry.
    ''' Entries are trimmed and duplicates are removed without regard to case, keeping the first
    ''' spelling and the order. Example: a stored "A#b" plus job "B" writes back "A#b". An empty job
    ''' changes nothing.
    ''' </summary>
    Private Sub addReloadJob(ByVal job As String)
        Dim s As String
        Dim da() As String
        Dim coll As Microsoft.VisualBasic.Collection
        Dim sN As String

        On Error Resume Next

        If job = "" Then
            Exit Sub
        End If
        s = ""
        s = app.readAppRegistry("XML-Server\Optionen", "ReloadJob")
        If s = "" Then
            s = job
        Else
            s = s & "#" & job
        End If

        If s <> "" Then
            ' The combined string is split again so the old entries are checked for duplicates as
            ' well.
            da = s.Split("#")
            coll = New Microsoft.VisualBasic.Collection
            s = ""
            For Each d As String In da
                sN = d
                sN = sN.Trim
                ' The upper-cased name is the collection key, so "job1" and "JOB1" count as the
                ' same entry.
                If Not coll.Contains(sN.ToUpper) Then
                    coll.Add(sN, sN.ToUpper)
                    If s = "" Then
                        s = sN
                    Else
                        s = s & "#" & sN
                    End If
                End If
            Next
            coll.Clear()
            If s <> "" Then
                app.writeAppRegistry("XML-Server\Optionen", "ReloadJob", s)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cycles the shared connection closed and open again. Then, only while the form is visible, it
    ''' reloads the lists and moves back to the previous row index. refreshData closes the
    ''' connection at its end, so it stays open only when the form is hidden.
    ''' </summary>
    Friend Sub refreshSceen()
        Try
            If conn.State = ConnectionState.Open Then
                conn.Close()
            Else
                conn.Open()
                conn.Close()
            End If
            conn.Open()
        Catch ex As Exception
        End Try
        Try
            If Not Me.Visible Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        ' und aktuelle Zeile nach dem refesh noch beibehalten, kann Dinge vereinfachen
        Try
            ' The row is kept by position, not by key. If rows were added or removed, the same
            ' index can point at a different record.
            Dim gridPos As Integer = gridWahl.Row
            refreshData()
            Try
                If gridPos >= 0 Then
                    gridWahl.Row = gridPos
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPopUpXMLDateiNachladen_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpXMLDateiNachladen.Click
        Try
            XMLDateiNachladen()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Locks the gridWahl columns again after the resource object has changed the grid, so the list
    ''' stays read-only.
    ''' </summary>
    Private Sub resGWahl_refreshGridAfterEdit() Handles resGWahl.refreshGridAfterEdit
        Try
            gridLockColumns(gridWahl)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' One collected steel part: los and teil hold the recut lot and recut part number, and orgLos
    ''' and orgStahlTeil hold the source lot and steel part number that addStahlTeil looks up.
    ''' </summary>
    Private Class clsStahldaten
        Public los As String
        Public teil, orgStahlTeil As Integer
        Public orgLos As String
    End Class

#End Region

End Class
