' Lets the user pick groups of pieces that are neither released nor finished from a grid fed by a
' saved query, and moves those pieces into a new OptiCut job written as an XML file in prodDir. A
' double-click, Enter or the add function toggles one job/profile/colour group in clsSelectRow.
' Adding a group loads its pieces into the ReorderJob table of dsReorderJob, and FetchRowStyle
' draws that group orange. genJob walks that table and asks addTeil, and addStahlTeil for
' referenced steel parts, for one XML fragment per piece, then parses the whole text before saving
' it. The source pieces are deleted from TeileDaten only when no step set genErr, and in every
' case the list is reloaded and the selection emptied afterwards. A close by the user only hides
' the form, so initFrm, showReorderJob and the selection state are reused each time the form is
' shown again.
Imports System.Data.OleDb
Imports System.Text
Imports System.xml

Imports ProjNetMain
Imports ProjNetMain.clsAppData
Imports projNetProfil.profilInfo
Imports projStyleIcons
Imports projStyleIcons.StyleIcons

Imports C1.Win.C1TrueDBGrid

''' <summary>
''' Several members share module-level state: conn is opened on demand by every database method and
''' closed again at the end of refreshData; dsReorderJob holds the chosen pieces; dsReorderJobListe
''' and dsReorderJobView hold the pick list bound to gridWahl.
''' </summary>
Friend Class frmReorderJob
    ''' <summary>
    ''' Name of the saved query behind the pick list. initFrm makes sure its text filters on
    ''' Freigabe and Fertig, and refreshData selects from it by this name as if it were a table.
    ''' </summary>
    Const ReorderJobQueryName As String = "ReorderJobListe"
    ''' <summary>
    ''' Name of the table in dsReorderJob that holds the selected pieces. The same string is the
    ''' function group under which resF reports user functions, so it must match the check in
    ''' resF_evUserFkt and the registrations in setFixProperties.
    ''' </summary>
    Const ReorderJobTableName As String = "ReorderJob"
    ''' <summary>
    ''' Declared WithEvents so its errLine, evUserFkt and refreshFormAfterEdit events reach the
    ''' handlers below. initFrm closes any previous instance before it builds a new one, and
    ''' refreshData passes it to clsGridRes, so initFrm must run before the first refresh.
    ''' </summary>
    Private WithEvents resF As clsFormRes
    ''' <summary>
    ''' Grid resource helper for gridWahl, closed and rebuilt on every refreshData so that it
    ''' matches the freshly bound columns.
    ''' </summary>
    Private resGWahl As clsGridRes

    ''' <summary>
    ''' Keeps the set of selected groups, keyed as job#profile#colour, in step with the rows of the
    ''' ReorderJob table. Adding a key loads that group's pieces from the database, and removing a
    ''' key deletes them from the table. After each change the piece count is written into the title
    ''' of fReorderJob.
    ''' </summary>
    Private Class clsSelectRow
        ''' <summary>
        ''' Each key is stored as both item and key, so Contains and Remove work by key string.
        ''' </summary>
        Private colSelect As Collection
        Public Sub New()
            colSelect = New Collection
        End Sub
        ''' <summary>
        ''' Empties the key set and the piece table together, so that selection and loaded pieces
        ''' cannot drift apart. The title count falls back to 0 when dsReorderJob does not exist yet
        ''' or clearing it fails.
        ''' </summary>
        Public Sub Close()
            Try
                If colSelect IsNot Nothing Then
                    colSelect.Clear()
                End If
            Catch ex As Exception

            End Try
            Try
                If dsReorderJob IsNot Nothing Then
                    dsReorderJob.Tables(ReorderJobTableName).Rows.Clear()
                    fReorderJob.Text = inputMsgSelectReorder & dsReorderJob.Tables(ReorderJobTableName).DefaultView.Count
                Else
                    fReorderJob.Text = inputMsgSelectReorder & "0"
                End If

            Catch ex As Exception
                fReorderJob.Text = inputMsgSelectReorder & "0"
            End Try
        End Sub
        ''' <summary>
        ''' Toggles one group and returns True only when the group was newly selected. Example:
        ''' add("L1","P7","") selects the group and loads every L1/P7 piece whose colour is empty or
        ''' null; a second identical call finds the key, removes it and deletes the same rows from
        ''' the table, returning False.
        ''' </summary>
        Public Function add(Job As String, profil As String, farbe As String) As Boolean
            Dim ret As Boolean = False
            Dim key As String
            Try
                ' sel builds the same key, so the two formats must change together.
                key = Job & "#" & profil & "#" & farbe
                If colSelect.Contains(key) Then
                    colSelect.Remove(key)
                Else
                    colSelect.Add(key, key)
                    ret = True
                End If
            Catch ex As Exception

            End Try

            Try
                If ret Then
                    Dim dtAnwahl As DataTable
                    Dim drow As DataRow
                    Dim adap As OleDbDataAdapter
                    Dim ds As DataSet
                    Dim s As String
                    ' An empty colour has to match both '' and NULL in the database, which is why
                    ' there are two query texts. Single quotes in the values are doubled so they
                    ' stay inside the SQL literals. Only pieces whose bar has neither Freigabe nor
                    ' Fertig set are loaded, and the rows come ordered by job, profile, colour and
                    ' Rohlaenge.
                    If farbe = "" Then
                        s = "SELECT StabDaten.LosName, Stabdaten.StabNr, TeileDaten.TeileNr, StabDaten.ProfilName, StabDaten.Farbe," & _
                        " TeileDaten.WagenNr, TeileDaten.FachNr" & _
                        " FROM StabDaten INNER JOIN TeileDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName)" & _
                        " WHERE (StabDaten.LosName='" & Job.Replace("'", "''") & "' and StabDaten.ProfilName='" & profil.Replace("'", "''") & "' and (StabDaten.Farbe='' or (StabDaten.Farbe is Null)))" & _
                        " and (((StabDaten.Freigabe) Is Null) And ((StabDaten.Fertig) Is Null))" & _
                        " ORDER BY StabDaten.LosName, StabDaten.ProfilName, StabDaten.Farbe, StabDaten.Rohlaenge"
                    Else
                        s = "SELECT StabDaten.LosName, Stabdaten.StabNr, TeileDaten.TeileNr, StabDaten.ProfilName, StabDaten.Farbe," & _
                                            " TeileDaten.WagenNr, TeileDaten.FachNr" & _
                                            " FROM StabDaten INNER JOIN TeileDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName)" & _
                                            " WHERE (StabDaten.LosName='" & Job.Replace("'", "''") & "' and StabDaten.ProfilName='" & profil.Replace("'", "''") & "' and StabDaten.Farbe='" & farbe.Replace("'", "''") & "')" & _
                                            " and (((StabDaten.Freigabe) Is Null) And ((StabDaten.Fertig) Is Null))" & _
                                            " ORDER BY StabDaten.LosName, StabDaten.ProfilName, StabDaten.Farbe, StabDaten.Rohlaenge"
                    End If
                    ' conn is shared by the whole form; each method opens it if needed, and
                    ' refreshData closes it.
                    If conn.State <> ConnectionState.Open Then conn.Open()
                    ds = New DataSet
                    adap = New OleDbDataAdapter(s, conn)
                    adap.AcceptChangesDuringUpdate = True
                    adap.AcceptChangesDuringFill = True
                    adap.FillSchema(ds, System.Data.SchemaType.Mapped)
                    ' The ReorderJob table is created once, with the schema of this query. Later
                    ' groups are appended by ItemArray, so they rely on the same column order:
                    ' LosName, StabNr, TeileNr, ProfilName, Farbe, WagenNr, FachNr. genJob later
                    ' reads LosName, TeileNr and StabNr from these rows by name.
                    If dsReorderJob Is Nothing Then
                        dsReorderJob = New DataSet
                        If Not dsReorderJob.Tables.Contains(ReorderJobTableName) Then
                            dsReorderJob.Tables.Add(ReorderJobTableName)
                        End If
                        dtAnwahl = dsReorderJob.Tables(ReorderJobTableName)
                        adap.FillSchema(dtAnwahl, System.Data.SchemaType.Mapped)
                    End If

                    adap.Fill(ds, "DS")
                    dtAnwahl = dsReorderJob.Tables(ReorderJobTableName)
                    ' The key stays in colSelect even when no piece is found, so the group is
                    ' still drawn as selected.
                    If ds.Tables("DS").Rows.Count = 0 Then
                        app.msgBoxComm("No selected Row found!")
                    End If

                    ' Rows are copied as value arrays into the shared table. A row that cannot be
                    ' added is reported, and the remaining rows are still added.
                    For Each drow In ds.Tables("DS").Rows
                        Try
                            dtAnwahl.Rows.Add(drow.ItemArray)
                        Catch ex As Exception
                            app.msgBoxComm(ex, "Error add Selected Row: ")
                        End Try
                    Next


                Else
                    ' Removal path. Matching rows are first gathered in coll and removed
                    ' afterwards, because removing rows from dtAnwahl.Rows inside a For Each over
                    ' the same collection would invalidate the enumerator.
                    If dsReorderJob IsNot Nothing Then
                        Dim coll As New Collection
                        Dim dtAnwahl As DataTable
                        Dim drow As DataRow
                        dtAnwahl = dsReorderJob.Tables(ReorderJobTableName)
                        For Each drow In dtAnwahl.Rows
                            Try

                                ' A NULL Farbe reads as an empty string through DBNull.ToString,
                                ' so an empty-colour key removes both NULL and '' rows, the same
                                ' rows the load query matched.
                                If drow("LosName").ToString = Job And _
                                   drow("ProfilName").ToString = profil And _
                                   drow("Farbe").ToString = farbe Then
                                    coll.Add(drow)
                                End If
                            Catch ex As Exception
                                app.msgBoxComm(ex, "Error del Selected Row(1): ")
                            End Try
                        Next
                        If coll.Count > 0 Then
                            For Each drow In coll
                                Try
                                    dtAnwahl.Rows.Remove(drow)
                                Catch ex As Exception
                                    app.msgBoxComm(ex, "Error del Selected Row(2): ")
                                End Try
                            Next
                        End If
                    End If
                End If
            Catch ex As Exception
                app.msgBoxComm(ex, "Error del Selected Row(3): ")
            End Try
            Try

                ' DefaultView.Count is the number of loaded pieces; it is shown after the
                ' inputMsgSelectReorder prefix.
                fReorderJob.Text = inputMsgSelectReorder & dsReorderJob.Tables(ReorderJobTableName).DefaultView.Count

            Catch ex As Exception
            End Try
            Return ret
        End Function
        ''' <summary>
        ''' Read-only membership test using the key format of add. FetchRowStyle calls it for every
        ''' painted row, so it does no database work.
        ''' </summary>
        Public Function sel(Job As String, profil As String, farbe As String) As Boolean
            Dim ret As Boolean = False
            Dim key As String
            Try
                key = Job & "#" & profil & "#" & farbe
                If colSelect.Contains(key) Then
                    ret = True
                End If
            Catch ex As Exception
            End Try
            Return ret
        End Function
    End Class
    ''' <summary>
    ''' Describes one steel part to copy into the new job. orgLos and orgStahlTeil address it in
    ''' StahlTeileDaten of the source job. los and teil are the new job name and the new part number
    ''' of the profile piece that refers to it. addTeil creates these, and an entry's 1-based
    ''' position in colS is the steel part number it gets in the new job.
    ''' </summary>
    Private Class clsStahldaten
        Public los As String
        Public teil As Integer
        Public orgStahlTeil As Integer
        Public orgLos As String
    End Class
    Private resGChild1, resGChild2, resGChild3 As clsGridRes
    Private dsChild1 As DataSet
    Private adapChild1 As OleDbDataAdapter
    Private dsChild2 As DataSet
    Private adapChild2 As OleDbDataAdapter
    Private dsChild3 As DataSet
    Private adapChild3 As OleDbDataAdapter

    Private anzProdInput As Integer

    Private flagSelect As Boolean
    ''' <summary>
    ''' Set while delFilter clears the column filter texts, so that the FilterChange events raised
    ''' by that clearing do not rebuild RowFilter halfway through.
    ''' </summary>
    Private flagDelFilter As Boolean

    ''' <summary>
    ''' Complete XML text of the job being generated; genJob rebuilds it from scratch on every call.
    ''' </summary>
    Private sXml As String
    ''' <summary>
    ''' Prompt for the optional job name suffix; initFrm replaces it with the resource text.
    ''' </summary>
    Private inputMsgAddName As String = "Jobname:"
    ''' <summary>
    ''' The current selection. It is created on demand and emptied by initFrm, refreshData,
    ''' delAnwahl and at the end of genJob.
    ''' </summary>
    Private cSelRow As clsSelectRow

    Private Sub frmReorderJob_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        Try
        Catch ex As Exception

        End Try

    End Sub
    Private Sub frmReorderJob_Deactivate(sender As Object, e As System.EventArgs) Handles Me.Deactivate
        Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A close by the user is turned into hiding the form, and the close is cancelled so the
    ''' instance and its selection survive. Any other close reason falls through and releases the
    ''' child grid helpers, the grid helper and the form helper. Each release sits in its own Try,
    ''' so one failing close does not stop the others.
    ''' </summary>
    Private Sub frmReorderJob_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                closeMe()
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try

        Catch ex As Exception

        End Try
        Try
            If resGChild1 IsNot Nothing Then resGChild1.close()
            If resGChild2 IsNot Nothing Then resGChild2.close()
            If resGChild3 IsNot Nothing Then resGChild3.close()
        Catch ex As Exception

        End Try

        Try
            Try
                resGWahl.close()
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
    ''' Escape hides the form the same way the Exit function does.
    ''' </summary>
    Private Sub frmReorderJob_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Call closeMe()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Registers Show and the four genJob variants as user functions under the ReorderJob group.
    ''' The names must match the Case labels in resF_evUserFkt, which maps them onto genJob's
    ''' getName and freigabe arguments. The menu items receive their icons through their Tag.
    ''' </summary>
    Public Sub setFixProperties()
        Try
            app.resAddUserFkt(ReorderJobTableName, "Show", StyleIcons.DefIconNames.View)
            app.resAddUserFkt(ReorderJobTableName, "genReorderJobAddName", StyleIcons.DefIconNames.ButtonOK)
            app.resAddUserFkt(ReorderJobTableName, "genReorderJobOhneFreigabe", StyleIcons.DefIconNames.Release)
            app.resAddUserFkt(ReorderJobTableName, "genReorderJobAddNameOhneFreigabe", StyleIcons.DefIconNames.Release)

            app.WriteStyleIconInfoToCtrlTag(Me.mnuAddSelect, StyleIcons.DefIconNames.AddSelection, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuGenJob, StyleIcons.DefIconNames.GenJob, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuDeleteFilter, StyleIcons.DefIconNames.DeleteFilter, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuDelAll, StyleIcons.DefIconNames.DeleteFull, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuExit, StyleIcons.DefIconNames.Exit, -1)

            app.WriteStyleIconInfoToCtrlTag(Me.mnuPopUpAddSelectedRow, StyleIcons.DefIconNames.AddSelectionPopUp, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPopUpDelFilter, StyleIcons.DefIconNames.DeleteFilter, -1)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Prepares the form for use. It empties the selection, checks the saved pick-list query,
    ''' rebuilds resF with its function keys and loads the list once with first set to True. It must
    ''' run before showReorderJob, because resF and the query text are set up here.
    ''' </summary>
    Public Sub initFrm()
        Try
            If cSelRow Is Nothing Then
                cSelRow = New clsSelectRow
            End If
            cSelRow.Close()
        Catch ex As Exception

        End Try

        Try
            dsReorderJobListe = New DataSet
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            ' After this setQuery call, ReorderJobQuery is checked for the Freigabe and Fertig
            ' columns. If either is missing, a default query is assigned and passed to setQuery
            ' again with True, and the user is told.
            setQuery(prodFile, ReorderJobQueryName, ReorderJobQuery, "", False)
            If Not ReorderJobQuery.Contains("Freigabe") Then
                app.msgBoxComm("Error ReorderJobListe Freigabe not found!")
                ' The default query groups by every listed column plus Freigabe and Fertig, so
                ' each bar appears once however many TeileDaten rows join to it. HAVING keeps only
                ' bars where both columns are null.
                ReorderJobQuery = "SELECT StabDaten.LosName, StabDaten.StabNr, StabDaten.Bezeichnung, StabDaten.ProfilName, StabDaten.Farbe, StabDaten.Rohlaenge FROM StabDaten INNER JOIN TeileDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName) GROUP BY StabDaten.LosName, StabDaten.StabNr, StabDaten.Bezeichnung, StabDaten.ProfilName, StabDaten.Farbe, StabDaten.Rohlaenge, StabDaten.Freigabe, StabDaten.Fertig HAVING (((StabDaten.Freigabe) Is Null) AND ((StabDaten.Fertig) Is Null)) ORDER BY StabDaten.LosName, StabDaten.ProfilName, StabDaten.Farbe, StabDaten.Rohlaenge"
                setQuery(prodFile, ReorderJobQueryName, ReorderJobQuery, "", True)
            End If
            If Not ReorderJobQuery.Contains("Fertig") Then
                app.msgBoxComm("Error ReorderJobListe Freigabe not found!")
                ReorderJobQuery = "SELECT StabDaten.LosName, StabDaten.StabNr, StabDaten.Bezeichnung, StabDaten.ProfilName, StabDaten.Farbe, StabDaten.Rohlaenge FROM StabDaten INNER JOIN TeileDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName) GROUP BY StabDaten.LosName, StabDaten.StabNr, StabDaten.Bezeichnung, StabDaten.ProfilName, StabDaten.Farbe, StabDaten.Rohlaenge, StabDaten.Freigabe, StabDaten.Fertig HAVING (((StabDaten.Freigabe) Is Null) AND ((StabDaten.Fertig) Is Null)) ORDER BY StabDaten.LosName, StabDaten.ProfilName, StabDaten.Farbe, StabDaten.Rohlaenge"
                setQuery(prodFile, ReorderJobQueryName, ReorderJobQuery, "", True)
            End If
        Catch ex As Exception

        End Try
        Try
            If resF IsNot Nothing Then
                resF.close()
                resF = Nothing
            End If
            ' The old helper is closed first, so that only one helper stays attached to this form
            ' and Panel1.
            resF = New clsFormRes(Me, ReorderJobTableName, ReorderJobTableName, Panel1, Nothing, False, Nothing, "", True, 0)
            ' Each function key names a subfunction under ReorderJob that resF_evUserFkt
            ' dispatches: F1 delFilter, F3 delWahl, F5 addSelection, F6 genJob and F12 Exit.
            resF.setFktButtonText(Keys.F1, 0, "Delete Filter", StyleIcons.DefIconNames.DeleteFilter, ReorderJobTableName, "delFilter", False)
            resF.setFktButtonText(Keys.F3, 0, "Delete Anwahl", StyleIcons.DefIconNames.Remove, ReorderJobTableName, "delWahl", False)
            resF.setFktButtonText(Keys.F5, 0, "add Selection", StyleIcons.DefIconNames.AddSelection, ReorderJobTableName, "addSelection", False)
            resF.setFktButtonText(Keys.F6, 0, "Generate Job", StyleIcons.DefIconNames.GenJob, ReorderJobTableName, "genJob", False)
            resF.setFktButtonText(Keys.F12, 0, "Exit", StyleIcons.DefIconNames.Exit, ReorderJobTableName, "Exit", False)

            inputMsgAddName = app.resStr("Losname (Max. 20 Zeichen):")
            ' inputMsgSelectReorder is the prefix of the piece count that clsSelectRow writes into
            ' the fReorderJob title.
            inputMsgSelectReorder = app.resStr(" Selected Pieces: ")
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Try
            ' True makes refreshData call HoldFields, which happens only on this first load.
            refreshData(True)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Hides the form while the list is reloaded, then shows it again. Setting TopMost on and
    ''' straight off brings the form to the front without leaving it pinned above other windows.
    ''' Reloading also empties the current selection, because refreshData calls cSelRow.Close.
    ''' </summary>
    Public Sub showReorderJob()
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
    ''' <summary>
    ''' Rebinds gridWahl to a fresh fill of the ReorderJobListe query. The selection is emptied
    ''' first, because selected keys and the pieces in dsReorderJob may no longer match the new
    ''' list. The grid stays disabled while it is rebound and the grid helper rebuilt. If the main
    ''' block fails, the grid is left unbound with an error caption. conn is closed at the end in
    ''' every case.
    ''' </summary>
    Private Sub refreshData(Optional first As Boolean = False)
        Dim c As C1DisplayColumn
        Dim cc As C1DataColumn
        Dim s As String = ReorderJobQueryName
        Try
            If cSelRow Is Nothing Then
                cSelRow = New clsSelectRow
            End If
            cSelRow.Close()
        Catch ex As Exception

        End Try

        Try
            gridWahl.AllowFilter = True
            gridWahl.AllowAddNew = False
            gridWahl.AllowColSelect = False
            gridWahl.AllowRowSelect = False
            Try
                dsReorderJobListe = Nothing
            Catch ex As Exception

            End Try
            dsReorderJobListe = New DataSet
            If conn.State <> ConnectionState.Open Then conn.Open()

            ' s holds the query name, so the saved query is selected like a table. The filled
            ' DataTable is named after the query too, and that name is what dsReorderJobView
            ' reads.
            adapReorderJob = New OleDbDataAdapter("Select * from " & s, conn)
            adapReorderJob.AcceptChangesDuringUpdate = True
            adapReorderJob.AcceptChangesDuringFill = True

            adapReorderJob.FillSchema(dsReorderJobListe, System.Data.SchemaType.Mapped)
            adapReorderJob.Fill(dsReorderJobListe, s)
            ' The RowFilter set in gridWahl_FilterChange and delFilter acts on this view, not on
            ' the table.
            dsReorderJobView = dsReorderJobListe.Tables(s).DefaultView

            gridWahl.DataSource = dsReorderJobView
            gridWahl.DataMember = ""
            If first Then
                ' HoldFields is called only when first is True, which is passed by initFrm alone.
                Call gridWahl.HoldFields()
            End If
            gridWahl.Refresh()
            gridWahl.Enabled = False

            gridWahl.FetchRowStyles = True
            Try
                If resGWahl IsNot Nothing Then
                    resGWahl.close()
                    resGWahl = Nothing
                End If
            Catch ex As Exception

            End Try


            ' Built after binding so that the helper sees the current columns.
            resGWahl = New clsGridRes(resF, Me, gridWahl, "ReorderJobList", ReorderJobTableName, False, True)

            gridWahl.Caption = resGWahl.GetCaptionText("Nicht freigegebene Daten")
            gridWahl.AllowFilter = True
            gridWahl.AllowAddNew = False
            gridWahl.AllowColSelect = False
            gridWahl.AllowRowSelect = False
            gridWahl.Enabled = True
            gridWahl.Splits(0).FilterBar = True

            Try
                ' Cells are locked so the list cannot be edited. They still take focus, so the
                ' current row can move for Enter and double-click selection.
                For Each c In gridWahl.Splits(0).DisplayColumns
                    c.Locked = True
                    c.AllowFocus = True
                Next
                Try
                Catch ex As Exception
                    app.msgBoxComm(ex)
                End Try
            Catch ex As Exception
                app.msgBoxComm(ex)
            End Try
            Try

                ' nachfFilterMark appears as the watermark in every empty filter cell.
                For Each cc In gridWahl.Columns
                    cc.FilterWatermark = nachfFilterMark
                Next
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' If the query is missing or the fill fails, the grid is unbound and its caption
            ' reports the missing query instead.
            gridWahl.Caption = app.resStr("Query ReorderJobQueryName not found!", "~grid.cap~Query ReorderJobQueryName not found!")
            gridWahl.DataSource = Nothing
            gridWahl.DataMember = ""
        End Try
        Try
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            ' This balances the conn.Open above; the other methods reopen the connection whenever
            ' they need it.
            conn.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Gives frm the same position and size as this form.
    ''' </summary>
    Public Sub resizeFrm(frm As Form)
        Try
            frm.Width = Me.Width
            frm.Left = Me.Left
            frm.Top = Me.Top
            frm.Height = Me.Height
        Catch ex As Exception

        End Try

    End Sub
    Private Sub mnuExit_Click(sender As System.Object, e As System.EventArgs) Handles mnuExit.Click
        Try
            closeMe()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The restriction array is catalog, schema, table name and table type; "TABLE" limits the
    ''' result to user tables.
    ''' </summary>
    Function GetTables(ByVal conn As OleDbConnection) As DataTable
        Dim dt As DataTable = conn.GetOleDbSchemaTable( _
            OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        Return dt
    End Function
    ''' <summary>
    ''' Reads the Views schema rowset with no restriction on catalog, schema or name.
    ''' </summary>
    Function GetQuerys(ByVal conn As OleDbConnection) As DataTable
        Dim dt As DataTable = conn.GetOleDbSchemaTable( _
            OleDbSchemaGuid.Views, New Object() {Nothing, Nothing, Nothing})
        Return dt
    End Function
    ''' <summary>
    ''' Reads the same Tables rowset as GetTables but without a type restriction, so tables of every
    ''' type are listed.
    ''' </summary>
    Function GetDBObjects(ByVal conn As OleDbConnection) As DataTable

        Dim dt As DataTable = conn.GetOleDbSchemaTable( _
           OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})

        Return dt
    End Function

    ''' <summary>
    ''' Rebuilds the view's RowFilter from all column filter texts, joined with "and". Example: the
    ''' text 12 under the string column LosName and AB under ProfilName give "[LosName] Like '%12%'
    ''' and ProfilName Like 'AB%'". The numeric text matches anywhere in the value, while the other
    ''' text matches only at the start.
    ''' </summary>
    Private Sub gridWahl_FilterChange(sender As Object, e As EventArgs) Handles gridWahl.FilterChange
        Dim f As String
        Dim cc As C1DataColumn
        Dim flt As String
        Try

            flt = ""
            ' While delFilter is clearing the texts, no filter is rebuilt.
            If flagDelFilter Then Exit Sub
            gridWahl.AllowFilter = False
            For Each cc In gridWahl.Columns
                f = ""
                f = cc.FilterText
                ' Single quotes are doubled so they stay inside the RowFilter literals.
                f = f.Replace("'", "''")
                If f <> "" Then
                    If flt <> "" Then
                        flt &= " and "
                    End If
                    If cc.DataType.Name = "String" Then
                        If IsNumeric(f) Then
                            flt &= "[" & cc.DataField & "] Like '%" & f & "%'"
                        Else
                            flt &= cc.DataField & " Like '" & f & "%'"
                        End If
                    Else
                        ' Non-string columns are converted to text, so a prefix match also works
                        ' for numbers and dates, e.g. 15 matches 150 and 1500.
                        flt &= "Convert(" & cc.DataField & ", 'System.String') Like '" & f & "%'"
                    End If

                End If
            Next
            dsReorderJobView.RowFilter = flt
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces dsReorderJob with a new dataset that holds an empty dataentry table and a
    ''' ReorderJob table. The ReorderJob table gets one nullable string column per grid column, plus
    ''' TeileNr, StabNr, WagenNr, FachNr, ProfilName and Farbe when these are missing. Any pieces
    ''' loaded before are dropped along with the old dataset.
    ''' </summary>
    Private Function createDataset() As DataSet
        Dim ret As DataSet
        Dim dt As DataTable
        Dim c As C1DataColumn
        Dim col As DataColumn

        dsReorderJob = New DataSet
        ret = dsReorderJob
        If ret Is Nothing Then
            ret = New DataSet
            ret.DataSetName = "dataentry"
        End If

        Try
            If Not ret.Tables.Contains("dataentry") Then
                dt = New DataTable("dataentry")
                ret.Tables.Add(dt)
            Else
                dt = ret.Tables("dataentry")
            End If

            If Not ret.Tables.Contains(ReorderJobTableName) Then
                dt = New DataTable(ReorderJobTableName)
                ret.Tables.Add(dt)
            Else
                dt = ret.Tables(ReorderJobTableName)
            End If
            ' This only warns; the table is still built from whatever columns exist.
            If gridWahl.DataSource IsNot Nothing Then
                If gridWahl.Columns.Count = 0 Then
                    app.msgBoxComm("Error ReorderJob no source columns found!")
                End If
            End If

            For Each c In gridWahl.Columns
                Try
                    If Not dt.Columns.Contains(c.DataField.ToString) Then
                        col = New DataColumn(c.DataField.ToString())
                        col.AllowDBNull = True
                        col.DataType = GetType(System.String)
                        dt.Columns.Add(col)
                    End If

                Catch ex As Exception
                End Try
            Next
            Try
                If Not dt.Columns.Contains("TeileNr") Then
                    col = New DataColumn("TeileNr")
                    col.AllowDBNull = True
                    col.DataType = GetType(System.String)
                    dt.Columns.Add(col)
                End If
            Catch ex As Exception
            End Try
            Try
                If Not dt.Columns.Contains("StabNr") Then
                    col = New DataColumn("StabNr")
                    col.AllowDBNull = True
                    col.DataType = GetType(System.String)
                    dt.Columns.Add(col)
                End If
            Catch ex As Exception
            End Try
            Try
                If Not dt.Columns.Contains("WagenNr") Then
                    col = New DataColumn("WagenNr")
                    col.AllowDBNull = True
                    col.DataType = GetType(System.String)
                    dt.Columns.Add(col)
                End If
            Catch ex As Exception
            End Try
            Try
                If Not dt.Columns.Contains("FachNr") Then
                    col = New DataColumn("FachNr")
                    col.AllowDBNull = True
                    col.DataType = GetType(System.String)
                    dt.Columns.Add(col)
                End If
            Catch ex As Exception
            End Try
            Try
                If Not dt.Columns.Contains("ProfilName") Then
                    col = New DataColumn("ProfilName")
                    col.AllowDBNull = True
                    col.DataType = GetType(System.String)
                    dt.Columns.Add(col)
                End If
            Catch ex As Exception
            End Try
            Try
                If Not dt.Columns.Contains("Farbe") Then
                    col = New DataColumn("Farbe")
                    col.AllowDBNull = True
                    col.DataType = GetType(System.String)
                    dt.Columns.Add(col)
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Builds the new job from every row of the ReorderJob table. getName asks for a name suffix,
    ''' and freigabe sets the Release attribute. The job number is one above the highest OptiCut
    ''' number found in LosNamen and in the prodDir file names. The XML is saved only when genErr
    ''' stays False, and only then are the source pieces deleted.
    ''' </summary>
    Private Sub genJob(Optional getName As Boolean = False,
                       Optional freigabe As Boolean = True)

        Dim iStr As String
        Dim losName As String
        Dim fNr As Integer
        Dim stabNr As Integer
        Dim dr As DataRow
        Dim cmd As OleDbCommand
        Dim orgStabdaten As New clsStabdaten
        Dim tJobName As String
        Dim teilNr As Integer

        Try
            Dim lNeu As String
            Dim losNr As Integer
            Dim f() As String
            Dim ff As String
            Dim sTeil As String
            Dim sLos As Integer

            tJobName = ""
            Dim colS As New Collection
            genErr = False
            Try
                ' With no selected piece, the selection is reset and the user told. An exception
                ' here, for example when dsReorderJob was never created, is handled the same way.
                If dsReorderJob.Tables(ReorderJobTableName).Rows.Count <= 0 Then
                    cSelRow.Close()
                    gridWahl.Refresh()
                    app.msgBoxComm(app.resStr("No data found!"), True)
                    Exit Sub
                End If
            Catch ex As Exception
                Try
                    cSelRow.Close()
                    gridWahl.Refresh()
                    app.msgBoxComm(app.resStr("No data found!"), True)
                    Exit Sub
                Catch ex2 As Exception

                End Try
            End Try

            Try
                ' With getName, Cancel in the dialog ends generation before anything is read or
                ' written.
                If getName Then
                    Dim errMsg As MsgBoxResult
                    errMsg = MsgBoxResult.Cancel
                    tJobName = ""

                    errMsg = app.inputBoxModal(Me, inputMsgAddName, tJobName, "RorderJob")
                    If errMsg = MsgBoxResult.Cancel Then
                        Exit Sub
                    End If
                    ' Every character listed in removeWildcards is removed in place, e.g. "Mon
                    ' 12.3" becomes "Mon123".
                    removeWildcards(tJobName)
                End If
            Catch ex As Exception
                genErr = True
            End Try

            ' losNr starts at 1 and is raised past each OptiCut number found. Example: LosNamen
            ' holds OptiCut3 and OptiCut7-Foo, and prodDir holds OptiCut5.xml; the highest number
            ' is 7, so losNr becomes 8.
            If conn.State <> ConnectionState.Open Then conn.Open()
            iStr = "Select * from LosNamen where LosName Like 'OptiCut%'"
            cmd = New OleDbCommand(iStr, conn)
            Dim drLos As OleDbDataReader
            drLos = cmd.ExecuteReader()
            losNr = 1
            Do While drLos.Read()


                losName = drLos("LosName").ToString
                If losName <> "" Then
                    losName = losName.ToUpper
                    If losName.Contains("OPTICUT") Then
                        losName = losName.Replace("OPTICUT", "")
                        Try
                            ' Val reads the leading number and stops at the first other character,
                            ' so OPTICUT7-FOO gives 7. A remainder without leading digits gives 0
                            ' and is ignored.
                            sLos = CType(Val(losName), Integer)
                        Catch ex As Exception
                            sLos = 0
                        End Try
                        If sLos > 0 Then
                            If losNr <= sLos Then
                                losNr = sLos + 1
                            End If
                        End If
                    End If
                End If
            Loop
            drLos.Close()
            ' Files in prodDir are checked too, so a number is not reused when an XML file exists
            ' without a LosNamen row.
            f = System.IO.Directory.GetFiles(prodDir)
            For Each losName In f
                losName = System.IO.Path.GetFileNameWithoutExtension(losName)
                losName = losName.ToUpper
                If losName.Contains("OPTICUT") Then
                    losName = losName.Replace("OPTICUT", "")
                    Try
                        sLos = CType(Val(losName), Integer)
                    Catch ex As Exception
                        sLos = 0
                    End Try
                    If sLos > 0 Then
                        If losNr <= sLos Then
                            losNr = sLos + 1
                        End If
                    End If
                End If
            Next

            ' With losNr 8 and the name Foo, the job is OptiCut8-Foo and is written to
            ' prodDir\OptiCut8-Foo.xml; without a name it is OptiCut8.
            lNeu = "OptiCut" & losNr
            If tJobName <> "" Then
                lNeu &= "-" & tJobName
            End If
            ff = prodDir & "\" & lNeu & ".xml"

            ' Layout: a Datei root holds one Optidaten element, which contains one Stabdaten
            ' fragment per piece. It is followed, when steel parts are generated, by a
            ' StahlOptidaten element with one StahlStabdaten fragment per collected steel part.
            sXml = ""
            sXml = "<Datei Name=""" & lNeu & """>" & vbCrLf
            sXml &= "<Optidaten "
            sXml &= "Optimize=""1"" "

            ' ConverterOnOff follows flagConvertRecut, with 0 giving "0" and any other value "1".
            ' Release is "0" only for the variants that pass freigabe False.
            If flagConvertRecut = 0 Then
                sXml &= "ConverterOnOff=""0"" "
            Else
                sXml &= "ConverterOnOff=""1"" "
            End If
            If freigabe = False Then
                sXml &= "Release=""0"" "
            Else
                sXml &= "Release=""1"" "
            End If
            sXml &= "Name=""" & lNeu & """>" & vbCrLf
            ' Parts in the new job are numbered from 1 in the row order of the selection table.
            ' The number only advances when addTeil returns 0 with a part written.
            teilNr = 1

            ' colS gathers the steel parts referenced by the pieces, in the order addTeil meets
            ' them; addTeil's StahlTeileNr references count on that order.
            For Each dr In dsReorderJob.Tables(ReorderJobTableName).Rows
                Try
                    losName = ""
                    fNr = 0
                    losName = dr("LosName").ToString
                    ' A null TeileNr raises here and sets genErr. Rows without a job name or with
                    ' a part number of 0 or less are skipped without an error.
                    fNr = dr("TeileNr")
                    If losName <> "" And fNr > 0 Then
                        sTeil = ""
                        If addTeil(losName, fNr, lNeu, teilNr, sTeil, colS) = 0 Then
                            sXml &= sTeil & vbCrLf
                            If sTeil <> "" Then teilNr = teilNr + 1
                        Else
                            ' A failing piece marks the whole job as failed. The loop continues,
                            ' but with genErr set the file is not saved and no piece is deleted.
                            genErr = True
                        End If
                    End If
                Catch ex As Exception
                    genErr = True
                End Try
            Next

            sXml &= "</Optidaten>"

            ' Steel parts are written only when flagGenStahl is positive. teilNr restarts at 1, so
            ' each steel part is numbered by its position in colS, the value addTeil wrote into
            ' StahlTeileNr, StahlTeileNr1 or StahlTeileNr2.
            If flagGenStahl > 0 Then
                ' Stahlteile

                teilNr = 1
                If colS.Count > 0 Then
                    sXml &= "<StahlOptidaten" & " Name=""" & lNeu & """>" & vbCrLf

                    For Each clsStahlTeile As clsStahldaten In colS
                        Try
                            ' Entries without a source job or a source steel part number are
                            ' skipped.
                            If clsStahlTeile.orgLos <> "" And clsStahlTeile.orgStahlTeil > 0 Then
                                sTeil = ""
                                If addStahlTeil(clsStahlTeile.orgLos, clsStahlTeile.orgStahlTeil, clsStahlTeile.los, clsStahlTeile.teil, teilNr, sTeil) = 0 Then
                                    sXml &= sTeil & vbCrLf
                                    teilNr = teilNr + 1
                                Else
                                    genErr = True
                                End If
                            End If
                        Catch ex As Exception
                            genErr = True

                        End Try
                    Next

                    sXml &= "</StahlOptidaten>"
                End If
            End If
            sXml &= "</Datei>"

            Try

                ' The text is parsed before saving, so only well-formed XML reaches Save. With
                ' XmlResolver set to Nothing, the parser resolves no external resources.
                Dim xmlDoc As New XmlDocument()
                xmlDoc.XmlResolver = Nothing
                xmlDoc.LoadXml(sXml)
                If genErr Then
                Else
                    xmlDoc.Save(ff)
                End If
            Catch ex As Exception
                ' When parsing fails, any existing file of that name is deleted and the raw text
                ' written in its place. genErr is set, which blocks the deletion of the source
                ' pieces.
                genErr = True
                app.msgBoxComm(ex, "Error write XML:")
                Try
                    If FileIO.FileSystem.FileExists(ff) Then
                        FileIO.FileSystem.DeleteFile(ff)
                    End If
                    FileIO.FileSystem.WriteAllText(ff, sXml, True)
                Catch ex2 As Exception
                End Try

            End Try

        Catch ex As Exception
            genErr = True
            app.msgBoxComm(ex, "Error genReorderJob: ")
        End Try
        ' The selected pieces move only after a saved job: each one is deleted from TeileDaten of
        ' its source job, and its job/bar pair is recorded.
        Try
            If genErr Then
            Else

                If conn.State <> ConnectionState.Open Then conn.Open()
                iStr = ""
                For Each dr In dsReorderJob.Tables(ReorderJobTableName).Rows
                    Try

                        iStr = ""
                        losName = ""
                        fNr = 0
                        stabNr = 0
                        losName = dr("LosName").ToString
                        fNr = dr("TeileNr")
                        stabNr = dr("StabNr")
                        If losName <> "" And fNr > 0 And stabNr > 0 Then
                            ' OleDb binds "?" markers by position, so the parameters must be added
                            ' in the order LosName, TeileNr; their names are not used for
                            ' matching.
                            iStr = "Delete * from TeileDaten where LosName=? and TeileNr=?"
                            cmd = New OleDbCommand(iStr, conn)
                            cmd.Parameters.AddWithValue("@LosName", losName)
                            cmd.Parameters.AddWithValue("@TeileNr", fNr)
                            cmd.ExecuteNonQuery()

                            ' Each source job/bar pair is recorded and handed to
                            ' deleteLeereDatensaetze after the loop.
                            orgStabdaten.add(losName, stabNr)
                        End If
                    Catch ex As Exception
                        app.msgBoxComm(ex, "Error delete Piece: " & iStr)
                    End Try
                Next
            End If
        Catch ex As Exception

        End Try
        Try
            ' This also runs after an error, in which case orgStabdaten holds no pair.
            deleteLeereDatensaetze(orgStabdaten)
        Catch ex As Exception

        End Try
        Try
            orgStabdaten.Clear()
            orgStabdaten = Nothing
        Catch ex As Exception

        End Try
        Try
            ' Reloading the list and resetting the selection happen whatever the outcome.
            refreshData()
        Catch ex As Exception

        End Try
        Try
            cSelRow.Close()
            gridWahl.Refresh()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Builds the Stabdaten fragment for one source piece (los, teil) in s, renumbered as stabRecut
    ''' in the job losReCut. The fragment is read from TeileDaten, StabDaten, Werkzeugdaten and
    ''' Druckdaten. Steel parts the piece refers to are appended to colS. NC and CAD files of the
    ''' piece are copied into the new job's folders. It returns 0 on success and 1 when an exception
    ''' occurs.
    ''' </summary>
    Private Function addTeil(los As String,
                             teil As Integer,
                             losReCut As String,
                             stabRecut As Integer,
                             ByRef s As String,
                             ByRef colS As Collection) As Int64
        Dim ret As Int64 = 0

        Dim selStr As String
        Dim cmdStab, cmdWerk, cmdTeil, cmdDruckDaten As OleDbCommand
        Dim drStab, drWerk, drTeil, drDruckDaten As OleDbDataReader
        Dim stabNr As Integer
        Dim j As Integer
        Dim colName, colData As String
        Dim i As Integer = 1
        Dim fname As String
        Dim fn As String
        Dim newTeil As clsStahldaten

        Try
            stabNr = 0
            If conn.State <> ConnectionState.Open Then conn.Open()
            'Teile-Key !!
            selStr = "Select * from TeileDaten where LosName=? and TeileNr=?"
            cmdTeil = New OleDbCommand(selStr, conn)
            cmdTeil.Parameters.AddWithValue("@LosName", los)
            cmdTeil.Parameters.AddWithValue("@TeileNr", teil)
            drTeil = cmdTeil.ExecuteReader()

            ' Only the first TeileDaten row is read. Without one, stabNr stays 0 and the function
            ' returns 0 with s unchanged, which genJob treats as a piece that writes nothing.
            If drTeil.HasRows Then
                drTeil.Read()
                stabNr = Convert.ToInt32(drTeil("StabNr").ToString)
            End If
            If stabNr <> 0 Then
                selStr = "Select * from StabDaten where LosName=? and StabNr=?"
                cmdStab = New OleDbCommand(selStr, conn)
                cmdStab.Parameters.AddWithValue("@LosName", los)
                cmdStab.Parameters.AddWithValue("@StabNr", stabNr)
                drStab = cmdStab.ExecuteReader()


                If drStab.HasRows Then
                    drStab.Read()
                    'Stabdaten
                    selStr = "Select * from Werkzeugdaten where LosName=? and TeileNr=?"
                    cmdWerk = New OleDbCommand(selStr, conn)
                    cmdWerk.Parameters.AddWithValue("@LosName", los)
                    cmdWerk.Parameters.AddWithValue("@TeileNr", teil)
                    drWerk = cmdWerk.ExecuteReader()

                    selStr = "Select * from Druckdaten where LosName=? and TeileNr=?"
                    cmdDruckDaten = New OleDbCommand(selStr, conn)
                    cmdDruckDaten.Parameters.AddWithValue("@LosName", los)
                    cmdDruckDaten.Parameters.AddWithValue("@TeileNr", teil)
                    drDruckDaten = cmdDruckDaten.ExecuteReader()


                    ' The bar takes the new number stabRecut as its StabNr, so every moved piece
                    ' gets its own bar in the new job.
                    s = "<Stabdaten StabNr=""" & stabRecut & """ "
                    Dim stahlNr As Integer = 0
                    Dim stahlIndex As Integer = 0
                    Dim reaktivStart As Integer = 0
                    Dim reaktivDez As Integer = 0
                    Dim rtei As Integer = 0
                    Dim tei As Integer = 0

                    For j = 0 To drStab.FieldCount - 1
                        colName = ""
                        colName = drStab.GetName(j)
                        ' Identity, status and key columns are dropped because the new job sets
                        ' its own. Values are escaped because they may hold free text, such as a
                        ' profile name with an ampersand.
                        Select Case colName
                            Case ""
                            Case "ID"
                            Case "Fertig"
                            Case "Freigabe"
                            Case "Stornierung"
                            Case "LadeDatum"
                            Case "ResteLaenge"
                            Case "ResteKennung"
                            Case "RestTeileNr"
                            Case "TeileNr"
                            Case "StabNr"
                            Case "LosName"
                            Case "VerschnErg"
                            ' In VB a Case with no statements does nothing and does not fall
                            ' through, so of the names listed above only Farbe reaches these
                            ' statements; all the others are dropped.
                            Case "Farbe"

                                colData = ""
                                Try
                                    colData = drStab(j).ToString
                                    colData = System.Security.SecurityElement.Escape(colData)
                                Catch ex As Exception
                                    colData = ""
                                End Try
                                If colData <> "" Then
                                    s &= colName & "=""" & colData & """ "
                                End If
                            Case "ProfilFarbe"

                                colData = ""
                                Try
                                    colData = drStab(j).ToString
                                    colData = System.Security.SecurityElement.Escape(colData)
                                Catch ex As Exception
                                    colData = ""
                                End Try
                                If colData <> "" Then
                                    s &= colName & "=""" & colData & """ "
                                End If
                            Case "Bezeichnung"

                                colData = ""
                                Try
                                    colData = drStab(j).ToString
                                    colData = System.Security.SecurityElement.Escape(colData)
                                Catch ex As Exception
                                    colData = ""
                                End Try
                                If colData <> "" Then
                                    s &= colName & "=""" & colData & """ "
                                End If
                            Case Else

                                colData = ""
                                Try
                                    colData = drStab(j).ToString
                                    colData = System.Security.SecurityElement.Escape(colData)
                                Catch ex As Exception
                                    colData = ""
                                End Try
                                If colData <> "" Then
                                    s &= colName & "=""" & colData & """ "

                                End If

                        End Select
                    Next


                    s &= ">" & vbCrLf
                    ' The part takes the same new number as its bar.
                    s &= "<Teiledaten TeileNr=""" & stabRecut & """ "
                    For j = 0 To drTeil.FieldCount - 1
                        colName = ""
                        colName = drTeil.GetName(j)
                        Select Case colName
                            Case ""
                            Case "ID"
                            Case "Fertig"
                            Case "Freigabe"
                            Case "Stornierung"
                            Case "LadeDatum"
                            ' WagenNr and FachNr are copied only when flagFachNr is 1; otherwise
                            ' both are left out of the part.
                            Case "WagenNr"
                                If flagFachNr = 1 Then
                                    colData = ""
                                    colData = drTeil(j).ToString
                                    If colData <> "" Then
                                        s &= colName & "=""" & colData & """ "
                                    End If
                                End If
                            Case "FachNr"
                                If flagFachNr = 1 Then
                                    colData = ""
                                    Try
                                        colData = drTeil(j).ToString
                                    Catch ex As Exception
                                        colData = ""
                                    End Try
                                    If colData <> "" Then
                                        s &= colName & "=""" & colData & """ "
                                    End If
                                End If
                            ' The key columns are dropped because the new keys were written above;
                            ' VerschnKorr is dropped as well.
                            Case "TeileNr"

                            Case "StabNr"

                            Case "LosName"

                            Case "VerschnKorr"

                            Case "Bezeichnung"
                                colData = ""
                                Try
                                    colData = drTeil(j).ToString
                                    colData = System.Security.SecurityElement.Escape(colData)
                                Catch ex As Exception
                                    colData = ""
                                End Try
                                If colData <> "" Then
                                    s &= colName & "=""" & colData & """ "
                                End If
                            Case "Kommission"
                                colData = ""
                                Try
                                    colData = drTeil(j).ToString
                                    colData = System.Security.SecurityElement.Escape(colData)
                                Catch ex As Exception
                                    colData = ""
                                End Try
                                If colData <> "" Then
                                    s &= colName & "=""" & colData & """ "
                                End If

                            ' The Stahl columns are not copied as they stand. They are collected
                            ' here and rewritten below with references into the new job's steel
                            ' list.
                            Case "Stahlanwahl"
                                Try
                                    stahlNr = CType(drTeil(j), Integer)
                                Catch ex As Exception
                                    stahlNr = 0
                                End Try
                            Case "Stahlanwahl1"
                                Try
                                    stahlIndex = CType(drTeil(j), Integer)
                                Catch ex As Exception
                                    stahlIndex = 0
                                End Try
                            Case "Stahlanwahl2"
                                Try
                                    reaktivStart = CType(drTeil(j), Integer)
                                Catch ex As Exception
                                    reaktivStart = 0
                                End Try
                            Case "StahlTeileNr"
                                Try
                                    tei = CType(drTeil(j), Integer)
                                Catch ex As Exception
                                    tei = 0
                                End Try
                            Case "StahlTeileNr1"
                                Try
                                    reaktivDez = CType(drTeil(j), Integer)
                                Catch ex As Exception
                                    reaktivDez = 0
                                End Try
                            Case "StahlTeileNr2"
                                Try
                                    rtei = CType(drTeil(j), Integer)
                                Catch ex As Exception
                                    rtei = 0
                                End Try
                            Case Else
                                colData = ""
                                Try
                                    colData = drTeil(j).ToString
                                Catch ex As Exception
                                    colData = ""
                                End Try
                                If colData <> "" Then
                                    s &= colName & "=""" & colData & """ "

                                End If

                        End Select
                    Next

                    ' Case with Stahlanwahl1 and StahlTeileNr1 set. Example: stahlIndex 2,
                    ' reaktivDez 5, reaktivStart 1, rtei 6, stahlNr 4 and an empty colS. The entry
                    ' for steel part 5 is added, and Stahlanwahl="4", Stahlanwahl1="2",
                    ' StahlTeileNr1="1" are written. Then the entry for steel part 6 is added,
                    ' with Stahlanwahl2="1", StahlTeileNr2="2".
                    If stahlIndex <> 0 And reaktivDez <> 0 Then '3 Positionen gleichen Stahlteil abbilden

                        newTeil = New clsStahldaten
                        newTeil.los = losReCut
                        newTeil.teil = stabRecut
                        newTeil.orgStahlTeil = reaktivDez
                        newTeil.orgLos = los
                        colS.Add(newTeil)

                        If reaktivStart <> 0 And rtei <> 0 Then
                            If stahlNr <> 0 Then
                                s &= "Stahlanwahl=""" & stahlNr.ToString & """ "
                            End If
                            s &= "Stahlanwahl1=""" & stahlIndex.ToString & """ "
                            s &= "StahlTeileNr1=""" & colS.Count.ToString & """ "


                            newTeil = New clsStahldaten
                            newTeil.los = losReCut
                            newTeil.teil = stabRecut
                            newTeil.orgStahlTeil = rtei
                            newTeil.orgLos = los

                            colS.Add(newTeil)

                            s &= "Stahlanwahl2=""" & reaktivStart.ToString & """ "
                            s &= "StahlTeileNr2=""" & colS.Count.ToString & """ "
                        Else
                            If stahlNr <> 0 Then
                                s &= "Stahlanwahl=""" & stahlNr.ToString & """ "
                                s &= "StahlTeileNr=""" & colS.Count.ToString & """ "
                            End If

                            s &= "Stahlanwahl1=""" & stahlIndex.ToString & """ "
                            s &= "StahlTeileNr1=""" & colS.Count.ToString & """ "

                        End If


                    Else

                        ' Reached when Stahlanwahl is set together with StahlTeileNr or
                        ' StahlTeileNr1, but not with both Stahlanwahl1 and StahlTeileNr1. One
                        ' entry is added, for StahlTeileNr or, when that is 0, StahlTeileNr1. It
                        ' is referenced as StahlTeileNr with its position in colS.
                        If stahlNr <> 0 And (tei <> 0 Or reaktivDez <> 0) Then ' 2 -Positionen eigener Stahlsatz 1-Position Rest 


                            ' Eigener Stahlteile Satz modus 5 angewählt

                            newTeil = New clsStahldaten
                            newTeil.los = losReCut
                            newTeil.teil = stabRecut
                            newTeil.orgStahlTeil = tei
                            If newTeil.orgStahlTeil = 0 Then
                                newTeil.orgStahlTeil = reaktivDez
                            End If
                            newTeil.orgLos = los
                            colS.Add(newTeil)

                            s &= "Stahlanwahl=""" & stahlNr.ToString & """ "
                            s &= "StahlTeileNr=""" & colS.Count.ToString & """ "

                        Else ' Restteil eine Position oder 2-Positionen
                            ' In the remaining cases, a Stahlanwahl other than 3 without
                            ' Stahlanwahl1 adds an entry for steel part number teil, the source
                            ' piece's own number. Stahlanwahl 3 adds nothing. Stahlanwahl1 and
                            ' Stahlanwahl2 are written as they stand.
                            If stahlNr <> 0 Then '------ Restteile (1 oder 2 Positionen)
                                If stahlNr = 3 Then
                                    ' Eigener Stahlteile Satz modus 5 angewählt                                    
                                Else
                                    If stahlIndex = 0 Then
                                        newTeil = New clsStahldaten
                                        newTeil.los = losReCut
                                        newTeil.teil = stabRecut
                                        newTeil.orgStahlTeil = teil
                                        newTeil.orgLos = los
                                        colS.Add(newTeil)
                                    End If
                                End If
                                s &= "Stahlanwahl=""" & stahlNr.ToString & """ "
                                If tei <> 0 Then
                                    s &= "StahlTeileNr=""" & colS.Count.ToString & """ "
                                End If
                            End If
                            If stahlIndex <> 0 Then
                                s &= "Stahlanwahl1=""" & stahlIndex.ToString & """ "
                            End If
                            If reaktivStart <> 0 Then
                                s &= "Stahlanwahl2=""" & reaktivStart.ToString & """ "
                            End If
                        End If
                    End If


                    s &= ">" & vbCrLf
                    ' Each tool row becomes one empty element inside Werkzeugdaten. Its name comes
                    ' from the UPR value, and the remaining columns are written as attributes.
                    If drWerk.HasRows Then
                        s &= "<Werkzeugdaten TeileNr=""" & stabRecut & """>" & vbCrLf

                        Do While drWerk.Read()
                            fname = ""
                            fn = ""
                            Try
                                fn = drWerk("UPR").ToString
                                If fn <> "" Then
                                    ' i counts the NC files found within this call, so repeated
                                    ' UPR values get distinct names. Example: two rows with UPR
                                    ' L12 whose file exists become L121 and L122.
                                    If System.IO.File.Exists(prodBakNCDir & "\" & los & "\" & fn & ".nc") Then
                                        fname = fn
                                        fn &= i.ToString
                                        i += 1
                                    End If
                                End If
                            Catch ex As Exception

                            End Try

                            ' Element name: ProfilBearb without a UPR value. It is Kontur with
                            ' Name when the value starts with a digit or an NC file was found, and
                            ' the UPR value itself otherwise.
                            If fn = "" Then
                                fn = "ProfilBearb"
                                s &= "<" & fn & " "
                            Else
                                If IsNumeric(fn.Substring(0, 1)) Then
                                    s &= "<Kontur Name=""" & fn & """ "
                                Else
                                    If fname <> "" Then
                                        s &= "<Kontur Name=""" & fn & """ "
                                    Else
                                        s &= "<" & fn & " "
                                    End If
                                End If
                            End If
                            For j = 0 To drWerk.FieldCount - 1
                                colName = ""
                                colName = drWerk.GetName(j)
                                Select Case colName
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
                                        colData = ""
                                        Try
                                            colData = drWerk(j).ToString
                                            colData = System.Security.SecurityElement.Escape(colData)
                                        Catch ex As Exception
                                            colData = ""
                                        End Try
                                        If colData <> "" Then
                                            s &= colName & "=""" & colData & """ "
                                        End If

                                    Case Else
                                        colData = ""
                                        Try
                                            colData = drWerk(j).ToString
                                        Catch ex As Exception
                                            colData = ""
                                        End Try
                                        If colData <> "" Then
                                            s &= colName & "=""" & colData & """ "

                                        End If

                                End Select
                            Next

                            s &= "/>" & vbCrLf
                            Try

                                ' A found NC file is copied from the source job folder under
                                ' prodBakNCDir into the new job's folder under its numbered name.
                                ' The folder is created if missing, and an existing target is
                                ' replaced.
                                If fname <> "" Then
                                    If fname.ToUpper <> "PROFILBEARB" Then
                                        If prodBakNCDir <> "" Then

                                            Dim oldName, newName As String
                                            oldName = prodBakNCDir & "\" & los & "\" & fname & ".nc"
                                            newName = prodBakNCDir & "\" & losReCut & "\" & fn & ".nc"
                                            If System.IO.File.Exists(oldName) Then
                                                Try
                                                    If Not System.IO.Directory.Exists(prodBakNCDir & "\" & losReCut) Then
                                                        System.IO.Directory.CreateDirectory(prodBakNCDir & "\" & losReCut)
                                                    End If
                                                Catch ex As Exception
                                                End Try

                                                Try
                                                    If System.IO.File.Exists(newName) Then
                                                        System.IO.File.Delete(newName)
                                                    End If
                                                    System.IO.File.Copy(oldName, newName)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    ' Only for names starting with L is the old name
                                                    ' replaced by the new one inside the copied file.
                                                    If fname.Substring(0, 1) = "L" Then
                                                        replaceNCCall(newName, fname, fn)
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
                        s &= "</Werkzeugdaten>" & vbCrLf
                    End If
                    ' Only the first Druckdaten row is used. Each non-empty column becomes a child
                    ' element with escaped text. Etikettendaten is always written, renamed to
                    ' Druckdaten, even when empty.
                    If drDruckDaten.HasRows Then
                        drDruckDaten.Read()
                        s &= "<Etikettendaten LosName=""" & losReCut & """ TeileNr=""" & stabRecut & """>" & vbCrLf
                        For j = 0 To drDruckDaten.FieldCount - 1
                            colName = ""
                            colName = drDruckDaten.GetName(j)
                            Select Case colName

                                Case ""
                                Case "ID"
                                Case "Fertig"
                                Case "Freigabe"
                                Case "Stornierung"
                                Case "LadeDatum"
                                Case "TeileNr"

                                Case "StabNr"
                                Case "LosName"
                                Case "Etikettendaten"
                                    colData = ""
                                    Try
                                        colData = drDruckDaten(j).ToString

                                    Catch ex As Exception
                                        colData = ""
                                    End Try

                                    colName = "Druckdaten"
                                    s &= "<" & colName & ">" & vbCrLf
                                    colData = System.Security.SecurityElement.Escape(colData)
                                    s &= colData
                                    s &= "</" & colName & ">" & vbCrLf

                                Case Else
                                    colData = ""
                                    Try
                                        colData = drDruckDaten(j).ToString

                                    Catch ex As Exception
                                        colData = ""
                                    End Try
                                    If colData <> "" Then

                                        s &= "<" & colName & ">" & vbCrLf
                                        colData = System.Security.SecurityElement.Escape(colData)
                                        s &= colData
                                        s &= "</" & colName & ">" & vbCrLf

                                    End If

                            End Select
                        Next
                        s &= "</Etikettendaten>" & vbCrLf

                    End If
                    s &= "</Teiledaten>" & vbCrLf
                    s &= "</Stabdaten>" & vbCrLf
                    ' The CAD drawing is copied from cadPath\los\teil to
                    ' cadPath\losReCut\stabRecut, with cadExtension added. If it is not found
                    ' there, the flat form los#teil is tried and copied as losReCut#stabRecut.
                    ' Copy failures are ignored, so a missing drawing does not fail the piece.
                    Try

                        Dim newName, oldName As String
                        oldName = cadPath & "\" & los & "\" & teil & cadExtension
                        newName = cadPath & "\" & losReCut & "\" & stabRecut & cadExtension
                        If System.IO.File.Exists(oldName) Then
                            Try
                                If Not System.IO.Directory.Exists(cadPath & "\" & losReCut) Then
                                    System.IO.Directory.CreateDirectory(cadPath & "\" & losReCut)
                                End If
                            Catch ex As Exception
                            End Try
                            Try
                                If System.IO.File.Exists(newName) Then
                                    System.IO.File.Delete(newName)
                                End If
                                System.IO.File.Copy(oldName, newName)
                            Catch ex As Exception
                            End Try
                        Else
                            oldName = cadPath & "\" & los & "#" & teil & cadExtension
                            If System.IO.File.Exists(oldName) Then
                                Try
                                    newName = cadPath & "\" & losReCut & "#" & stabRecut & cadExtension
                                    If System.IO.File.Exists(newName) Then
                                        System.IO.File.Delete(newName)
                                    End If
                                    System.IO.File.Copy(oldName, newName)
                                Catch ex As Exception
                                End Try
                            End If

                        End If
                    Catch ex As Exception
                    End Try
                End If

            End If
        Catch ex As Exception
            ' A return of 1 makes genJob set genErr, which blocks both saving and deletion.
            ret = 1
            app.msgBoxComm(ex, "Error generate ReCut (addTeil) !")
        Finally
            ' All readers are closed in every case, so none stays open on the shared connection.
            If drDruckDaten IsNot Nothing Then drDruckDaten.Close()
            If drWerk IsNot Nothing Then drWerk.Close()
            If drStab IsNot Nothing Then drStab.Close()
            If drTeil IsNot Nothing Then drTeil.Close()
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Rewrites file f in place, replacing every occurrence of sOld in its whole text with sNew. On
    ''' Error Resume Next keeps any read or write error from reaching the caller.
    ''' </summary>
    Private Sub replaceNCCall(f As String, sOld As String, sNew As String)
        Dim fileContent As String
        Dim s As String
        Dim fname As String

        On Error Resume Next
        fname = f
        fileContent = System.IO.File.ReadAllText(fname)
        s = Replace(fileContent, sOld, sNew)
        System.IO.File.WriteAllText(fname, s)

    End Sub

    ''' <summary>
    ''' Builds the StahlStabdaten fragment in s for steel part teil of job los. It is numbered
    ''' stabRecut in the new job and linked to profile piece teilRecut of losRecut. The fragment is
    ''' read from StahlTeileDaten, StahlStabDaten and StahlWerkzeugdaten. The function returns 0 on
    ''' success or when nothing is found, and 1 on an exception.
    ''' </summary>
    Public Function addStahlTeil(los As String,
                               teil As Integer,
                               losRecut As String,
                               teilRecut As Integer,
                               stabRecut As Integer,
                               ByRef s As String) As Int64
        Dim ret As Int64 = 0
        Dim tString As String
        Dim cmdStab, cmdWerk, cmdTeil As OleDbCommand
        Dim drStab, drWerk, drTeil As OleDbDataReader
        Dim stabNr As Integer
        Dim j As Integer
        Dim colName, colData As String
        Dim j_str As String

        Try
            stabNr = 0
            If conn.State <> ConnectionState.Open Then conn.Open()
            'Teile-Key !!
            tString = "Select * from StahlTeileDaten where LosName=? and TeileNr=?"
            cmdTeil = New OleDbCommand(tString, conn)
            cmdTeil.Parameters.AddWithValue("@LosName", los)
            cmdTeil.Parameters.AddWithValue("@TeileNr", teil)
            drTeil = cmdTeil.ExecuteReader()


            ' Without a StahlTeileDaten row, stabNr stays 0 and s is left unchanged.
            If drTeil.HasRows Then
                drTeil.Read()
                stabNr = Convert.ToInt32(drTeil("StabNr").ToString)
            End If
            If stabNr <> 0 Then
                tString = "Select * from StahlStabDaten where LosName=? and StabNr=?"
                cmdStab = New OleDbCommand(tString, conn)
                cmdStab.Parameters.AddWithValue("@LosName", los)
                cmdStab.Parameters.AddWithValue("@StabNr", stabNr)
                drStab = cmdStab.ExecuteReader()


                If drStab.HasRows Then
                    drStab.Read()
                    'Stabdaten

                    tString = "Select * from StahlWerkzeugdaten where LosName=? and TeileNr=?"
                    cmdWerk = New OleDbCommand(tString, conn)
                    cmdWerk.Parameters.AddWithValue("@LosName", los)
                    cmdWerk.Parameters.AddWithValue("@TeileNr", teil)
                    drWerk = cmdWerk.ExecuteReader()


                    ' The steel bar takes stabRecut, which genJob passes as the steel part's
                    ' position in colS.
                    s = "<StahlStabdaten StabNr=""" & stabRecut & """ "
                    For j = 0 To drStab.FieldCount - 1
                        colName = ""
                        colName = drStab.GetName(j)
                        Select Case colName
                            Case ""
                            Case "ID"
                            Case "Fertig"
                            Case "Freigabe"
                            Case "Stornierung"
                            Case "LadeDatum"
                            Case "ResteLaenge"
                            Case "ResteKennung"
                            Case "RestTeileNr"
                            Case "TeileNr"
                            Case "StabNr"
                            Case "LosName"

                            Case "Bezeichnung"

                                colData = ""
                                Try
                                    colData = drStab(j).ToString
                                    colData = System.Security.SecurityElement.Escape(colData)
                                Catch ex As Exception
                                    colData = ""
                                End Try
                                If colData <> "" Then
                                    s &= colName & "=""" & colData & """ "

                                End If
                            Case Else

                                colData = ""
                                Try
                                    colData = drStab(j).ToString
                                    colData = System.Security.SecurityElement.Escape(colData)
                                Catch ex As Exception
                                    colData = ""
                                End Try
                                If colData <> "" Then
                                    s &= colName & "=""" & colData & """ "

                                End If

                        End Select
                    Next

                    s &= ">" & vbCrLf
                    s &= "<StahlTeiledaten TeileNr=""" & stabRecut & """ "
                    For j = 0 To drTeil.FieldCount - 1
                        colName = ""
                        colName = drTeil.GetName(j)
                        Select Case colName
                            Case ""
                            Case "ID"
                            Case "Fertig"
                            Case "Freigabe"
                            Case "Stornierung"
                            Case "LadeDatum"
                            Case "LosName"

                            Case "TeileNr"

                            Case "StabNr"

                            ' PVCTeileNr and PVCLosName are pointed at the profile piece in the
                            ' new job, so the steel part links to teilRecut in losRecut instead of
                            ' its source piece.
                            Case "PVCTeileNr"
                                s &= colName & "=""" & teilRecut & """ "
                            Case "PVCLosName"
                                s &= colName & "=""" & losRecut & """ "

                            Case "Bezeichnung"
                                colData = ""
                                Try
                                    colData = drTeil(j).ToString
                                    colData = System.Security.SecurityElement.Escape(colData)
                                Catch ex As Exception
                                    colData = ""
                                End Try
                                If colData <> "" Then
                                    s &= colName & "=""" & colData & """ "
                                End If
                            Case "Kommission"
                                colData = ""
                                Try
                                    colData = drTeil(j).ToString
                                    colData = System.Security.SecurityElement.Escape(colData)
                                Catch ex As Exception
                                    colData = ""
                                End Try
                                If colData <> "" Then
                                    s &= colName & "=""" & colData & """ "
                                End If

                            Case Else

                                colData = ""
                                Try
                                    colData = drTeil(j).ToString
                                Catch ex As Exception
                                    colData = ""
                                End Try
                                If colData <> "" Then
                                    s &= colName & "=""" & colData & """ "

                                End If

                        End Select
                    Next

                    s &= ">" & vbCrLf
                    If drWerk.HasRows Then
                        s &= "<StahlWerkzeugdaten TeileNr=""" & stabRecut & """>" & vbCrLf

                        Do While drWerk.Read()
                            j_str = ""
                            Try
                                Try
                                    j_str = drWerk("UPR").ToString
                                Catch ex As Exception
                                    j_str = ""
                                End Try
                                ' Element name: Kontur when the UPR value starts with a digit,
                                ' ProfilBearb when it is empty, and the UPR value itself
                                ' otherwise. No NC file is copied for steel tools.
                                If j_str <> "" Then
                                    If IsNumeric(j_str.Substring(0, 1)) Then
                                        j_str = "Kontur"
                                    End If
                                End If

                            Catch ex As Exception

                            End Try
                            If j_str = "" Then
                                j_str = "ProfilBearb"
                            End If
                            s &= "<" & j_str & " "

                            For j = 0 To drWerk.FieldCount - 1
                                colName = ""
                                colName = drWerk.GetName(j)
                                Select Case colName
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
                                        colData = ""
                                        Try
                                            colData = drWerk(j).ToString
                                            colData = System.Security.SecurityElement.Escape(colData)
                                        Catch ex As Exception
                                            colData = ""
                                        End Try
                                        If colData <> "" Then
                                            s &= colName & "=""" & colData & """ "
                                        End If

                                    Case Else
                                        colData = ""
                                        Try
                                            colData = drWerk(j).ToString
                                        Catch ex As Exception
                                            colData = ""
                                        End Try
                                        If colData <> "" Then
                                            s &= colName & "=""" & colData & """ "

                                        End If

                                End Select

                            Next

                            s &= "/>" & vbCrLf
                        Loop
                        s &= "</StahlWerkzeugdaten>" & vbCrLf

                    End If

                    s &= "</StahlTeiledaten>" & vbCrLf
                    s &= "</StahlStabdaten>" & vbCrLf
                End If

            End If

        Catch ex As Exception
            app.msgBoxComm(ex, "Error generate ReCut (addStahlTeil) !")
            ret = 1
        Finally
            If drWerk IsNot Nothing Then drWerk.Close()
            If drStab IsNot Nothing Then drStab.Close()
            If drTeil IsNot Nothing Then drTeil.Close()
        End Try
        Return ret
    End Function
    Private Sub mnuDeleteFilter_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeleteFilter.Click
        Try
            delFilter()
        Catch ex As Exception

        End Try

    End Sub
    Private Sub mnuAddSelect_Click(sender As System.Object, e As System.EventArgs) Handles mnuAddSelect.Click
        Try
            addAnwahl()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' A non-empty result from resF.getUserFkt ends the handler here; otherwise genJob runs with no
    ''' name prompt and Release set.
    ''' </summary>
    Private Sub mnuReorderJob_Click(sender As System.Object, e As System.EventArgs) Handles mnuGenJob.Click
        Try

            If resF.getUserFkt(sender) <> "" Then Exit Sub
        Catch ex As Exception

        End Try
        Try
            genJob(False)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clears every column filter text and the view's RowFilter. flagDelFilter is set around the
    ''' clearing so that FilterChange does not rebuild the filter from half-cleared texts.
    ''' </summary>
    Public Sub delFilter()
        Dim c As C1DataColumn
        Try
            flagDelFilter = True
            gridWahl.Editor.ResetText()
            For Each c In gridWahl.Columns
                c.FilterText = ""
            Next
            dsReorderJobView.RowFilter = ""
            ' Moves to the first row of the unfiltered view.
            gridWahl.Row = 0
            flagDelFilter = False
            gridWahl.Refresh()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Shows resF messages in lblSPS in the colours given. The area, when present, is put in front
    ''' of the text, and the label is hidden when both are empty.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles resF.errLine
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
    ''' Dispatches the user functions of the ReorderJob group. The four generation names map to
    ''' genJob(getName, freigabe) as (False, True), (True, True), (False, False) and (True, False).
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Try
            ' Events with buttonUp False are ignored, so an action runs only on the release.
            If e.buttonUp = False Then Exit Sub
        Catch ex As Exception

        End Try
        Try
            If e.fktName = ReorderJobTableName Then
                Select Case e.subFktName
                    Case "genJob"
                        genJob()
                        e.handled = True
                    Case "genReorderJobAddName"
                        genJob(True)
                        e.handled = True
                    Case "genReorderJobOhneFreigabe"
                        genJob(False, False)
                        e.handled = True
                    Case "genReorderJobAddNameOhneFreigabe"
                        genJob(True, False)
                        e.handled = True
                    Case "delFilter"
                        delFilter()
                        e.handled = True
                    Case "delWahl"
                        delAnwahl()
                        e.handled = True
                    Case "addSelection"
                        addAnwahl()
                        e.handled = True
                    Case "Exit"
                        Call closeMe()
                        e.handled = True
                    Case "Show"
                        Call showReorderJob()
                        e.handled = True
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuDelWahl_Click(sender As System.Object, e As System.EventArgs) Handles mnuDelAll.Click
        Try
            delAnwahl()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpAddSelectedRow_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpAddSelectedRow.Click
        Try
            addAnwahl()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpDelFilter_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpDelFilter.Click
        Try
            delFilter()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Only hides the form; the instance, its data and its selection stay in place for the next
    ''' showReorderJob.
    ''' </summary>
    Public Sub closeMe()
        Try
            Me.Visible = False
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' After an edit reported by resF, the form is hidden.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            closeMe()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Removes from str every character listed in the class, including space, underscore, hyphen,
    ''' dot and the line breaks. Example: "Foo_Bar-1" becomes "FooBar1".
    ''' </summary>
    Private Sub removeWildcards(ByRef str As String)
        Dim r As System.Text.RegularExpressions.Match
        Try
            For Each r In System.Text.RegularExpressions.Regex.Matches(str, "[\.\?\+\*\^\$\-_:,;~\#'\\\(\)\{\}/%&""\]\[\r\n ]")
                str = str.Replace(r.Value, "")
            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Draws rows whose job/profile/colour group is selected in orange with raised borders, and
    ''' resets the style of all other rows. A failing Farbe read falls back to an empty colour, the
    ''' same value addRow uses.
    ''' </summary>
    Private Sub gridWahl_FetchRowStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles gridWahl.FetchRowStyle
        Try
            Dim losName As String = ""
            Dim profil As String = ""
            Dim farbe As String = ""
            losName = gridWahl(e.Row, "LosName")
            profil = gridWahl(e.Row, "ProfilName")
            Try
                farbe = gridWahl(e.Row, "Farbe")
            Catch ex As Exception
                farbe = ""
            End Try

            If cSelRow IsNot Nothing Then
                If cSelRow.sel(losName, profil, farbe) Then
                    e.CellStyle.BackColor = Color.Orange
                    e.CellStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
                    e.CellStyle.Borders.Top = 2
                    e.CellStyle.Borders.Bottom = 2
                    e.CellStyle.Borders.Left = 1
                    e.CellStyle.Borders.Right = 1
                    e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
                Else
                    e.CellStyle.Reset()
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Only a double-click on a cell, where both column and row are found, toggles that row's
    ''' group.
    ''' </summary>
    Private Sub gridWahl_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles gridWahl.MouseDoubleClick
        Try
            Dim c As Integer
            Dim r As Integer

            c = gridWahl.ColContaining(e.X)
            r = gridWahl.RowContaining(e.Y)
            If c >= 0 And r >= 0 Then
                addRow(r)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Makes r the current row and toggles its group through cSelRow.add, so a second call on any
    ''' row of the same group deselects it. Cells that cannot be read stay empty strings and still
    ''' form a key.
    ''' </summary>
    Private Sub addRow(r As Integer)
        Try
            gridWahl.Row = r
            Try
                Dim losName As String = ""
                Dim profil As String = ""
                Dim farbe As String = ""

                Try
                    losName = gridWahl(r, "LosName")
                Catch ex As Exception
                End Try
                Try
                    profil = gridWahl(r, "ProfilName")
                Catch ex As Exception
                End Try
                Try
                    farbe = gridWahl(r, "Farbe")
                Catch ex As Exception
                    farbe = ""
                End Try
                If cSelRow IsNot Nothing Then
                    cSelRow.add(losName, profil, farbe)
                    gridWahl.Refresh()
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Enter toggles the group of the current row, the same as the add selection function.
    ''' </summary>
    Private Sub gridWahl_KeyDown(sender As Object, e As KeyEventArgs) Handles gridWahl.KeyDown
        Try
            If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Enter Then
                addAnwahl()
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Deselects every group and empties the piece table; the repaint removes the orange
    ''' highlighting.
    ''' </summary>
    Private Sub delAnwahl()
        Try
            If cSelRow Is Nothing Then
                cSelRow = New clsSelectRow
            End If
            cSelRow.Close()
            gridWahl.Refresh()
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Toggles the group of the current row; a negative Row means there is no current row, and
    ''' nothing happens.
    ''' </summary>
    Private Sub addAnwahl()
        Dim currentRow As Integer
        Try
            currentRow = gridWahl.Row
            If currentRow >= 0 Then
                addRow(currentRow)
            End If

        Catch ex As Exception
        End Try

    End Sub
End Class
