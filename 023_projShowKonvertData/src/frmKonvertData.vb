' Maintains the Konvert table of an Access database through two linked grids: gridL lists each
' distinct ProfilName/Farbe pair, and grid shows the full rows of the pair selected there.
' showKonvertData runs initFrm, which sets up the connection and calls refreshFrm to load both
' data sets, create the grid resources and set the menus, and then applies filters through
' showActive. Row changes and filter-bar edits in either grid lead into setFilter, which first
' filters gridL through setListFilter and then rebuilds grid's RowFilter from its filter bar, the
' Aktiv toggle and the selected pair. Insert, copy and delete commands and cell edits go to the
' database through OleDb commands or updateAccess. Afterwards refreshDSListe and
' refreshDSDataListe refill the cached data sets with the adapters that the first load created.
Option Strict Off
Option Explicit On

''' <summary>
''' A user close only hides the form, so one instance keeps its connection, grids and child forms
''' across repeated showKonvertData calls until flagEnde is set.
''' </summary>
Friend Class frmKonvertData

    ''' <summary>
    ''' Resource key passed to clsFormRes and clsGridRes, and the function name that resF_evUserFkt
    ''' compares against for its function-key buttons.
    ''' </summary>
    Const RESName = "KonvertProdData"
    ''' <summary>
    ''' Sort for the detail view; refreshData, grid_AfterColEdit and refreshDSDataListe reapply it
    ''' after each rebind.
    ''' </summary>
    Const konvertsort As String = "ID ASC"
    ''' <summary>
    ''' Two-key sort for the pair list; setListFilter depends on it, because DataView.Find matches
    ''' its key array against these sort columns in this order, ProfilName first and Farbe second.
    ''' </summary>
    Const konvertsortListe As String = "ProfilName, Farbe ASC"
    ''' <summary>
    ''' Table name used by the ALTER statement, updateAccess and copyZeile; the other SQL strings
    ''' spell Konvert directly, so both must change together.
    ''' </summary>
    Const sTabelle As String = "Konvert"


    ''' <summary>
    ''' Name of the DataTable inside dsProdListe; Fill and every Tables() lookup must use the same
    ''' name or the view lookup fails.
    ''' </summary>
    Dim qProdListe As String = "Konvertdaten"
    ''' <summary>
    ''' Name of the DataTable inside dsListe, used the same way by refreshDataListe and
    ''' refreshDSListe.
    ''' </summary>
    Dim qListe As String = "KonvertdataListe"
    ''' <summary>
    ''' Database path; when empty it is set in initFrm to konvert.mdb under appPath's system folder
    ''' and then kept on later calls.
    ''' </summary>
    Dim prodFile As String = ""

    ''' <summary>
    ''' Declared WithEvents so errLine and evUserFkt reach this form; refreshFrm recreates it, and
    ''' both grid resources are built on it as their parent.
    ''' </summary>
    Dim WithEvents resF As ProjNetMain.clsFormRes
    Dim resG As ProjNetMain.clsGridRes
    Dim resGL As ProjNetMain.clsGridRes

    Dim conn As System.Data.OleDb.OleDbConnection

    Dim dsListe As DataSet
    Dim dsListView As DataView
    Dim adapListe As System.Data.OleDb.OleDbDataAdapter

    Dim dsProdListe As DataSet
    Dim dsProdListView As DataView
    Dim adapProd As System.Data.OleDb.OleDbDataAdapter
    Dim cmdbuildProd As System.Data.OleDb.OleDbCommandBuilder
    ''' <summary>
    ''' Watermark shown in every empty filter-bar cell of both grids.
    ''' </summary>
    Dim sFilterMark As String = " - "

    Private fKonvertMacros As frmKonvertMacros
    Private fKonvertFormeln As frmKonvertFormeln


    ''' <summary>
    ''' True when the loaded Konvert table has an Aktiv column; it decides whether setFilter adds
    ''' Aktiv=1 and whether inserts write Aktiv=1.
    ''' </summary>
    Dim flagActive As Boolean = False
    ''' <summary>
    ''' Set while a grid is being rebound, so gridL_RowColChange does not take the transient rows
    ''' for the user's choice of pair.
    ''' </summary>
    Dim flagInitDatasource As Boolean = False
    ''' <summary>
    ''' Pair marked by mnuPopUpSelectExportLineGridL as the target of mnuPopUpExportLineGridL; selIt
    ''' records that a mark exists and is cleared when the export starts.
    ''' </summary>
    Dim selProf As String = ""
    Dim selFarbe As String = ""
    Dim selIt As Boolean = False

    ''' <summary>
    ''' Creates the two child forms up front; a failure is swallowed and leaves the field Nothing,
    ''' and the menu handlers that use them catch the resulting error.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        ' Entfernen Sie diese Zeile niemals.
        InitializeComponent()

        Try
            fKonvertFormeln = New frmKonvertFormeln()
        Catch ex As Exception

        End Try
        Try
            fKonvertMacros = New frmKonvertMacros()
        Catch ex As Exception

        End Try

    End Sub

#Region "System Form Events"
    ''' <summary>
    ''' A user close while flagEnde is false is cancelled and turned into Hide, so the form can be
    ''' shown again with its state intact. Any other close falls through and releases the
    ''' connection, both grid resources, the form resource and the child forms, each in its own Try
    ''' so one failure does not skip the rest.
    ''' </summary>
    Private Sub frmData_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not flagEnde Then
                If e.CloseReason = CloseReason.UserClosing Then
                    ' Cancel the Closure '
                    e.Cancel = True

                    ' Hide the form '
                    Me.Hide()
                    Exit Sub
                End If
            End If
        Catch

        End Try
        Try
            conn.Close()
        Catch
        End Try

        Try
            resG.close()
        Catch
        End Try
        Try
            resGL.close()
        Catch
        End Try
        Try
            resF.close()
        Catch
        End Try
        Try
            If fKonvertMacros IsNot Nothing Then
                fKonvertMacros.Close()
                fKonvertMacros = Nothing
            End If
        Catch

        End Try
        Try
            If fKonvertFormeln IsNot Nothing Then
                fKonvertFormeln.Close()
                fKonvertFormeln = Nothing
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Exit from the menu only hides the form, the same as a user close.
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            Me.Hide()
        Catch
        End Try
    End Sub
#End Region

#Region "Init Datas "

    ''' <summary>
    ''' Public entry point: rebuilds everything through initFrm before Show, then runs showActive so
    ''' the Aktiv toggle, filters and column locks apply to the freshly bound grids, and finally
    ''' lets cBuild size the form.
    ''' </summary>
    Public Sub showKonvertData()
        Try
            initFrm()
        Catch
        End Try
        Try
            Me.Show()
        Catch
        End Try

        Try
            showActive()
        Catch

        End Try
        Try
            cBuild.resizeFrm(Me)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Reconnects and reloads on every call: an existing connection is closed and replaced, and
    ''' refreshFrm rebuilds data and resources on the new one. The connection is not opened here;
    ''' refreshData and refreshDataListe open it when its state is not Open.
    ''' </summary>
    Public Sub initFrm()
        Try
            writeEditKonvert()
        Catch
        End Try

        Try
            If prodFile = "" Then
                prodFile = appPath + "\system\konvert.mdb"
            End If
            ' Closing before replacing keeps the old connection from staying open once the field
            ' no longer refers to it.
            If Not conn Is Nothing Then
                conn.Close()
            End If
            conn = New System.Data.OleDb.OleDbConnection()
            conn.ConnectionString = getConString(prodFile)

        Catch ex As Exception
            Call cBuild.msgBoxComm(ex)
        End Try

        Try
            refreshFrm()
        Catch ex As Exception
            Call cBuild.msgBoxComm(ex)
        End Try
        Try

        Catch ex As Exception
            Call cBuild.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: resF must exist before refreshData and refreshDataListe, because their grid
    ''' resources take it as parent, and the table scan runs after them, once those loads have
    ''' opened conn.
    ''' </summary>
    Private Sub refreshFrm()

        Try
            If Not resF Is Nothing Then
                resF.close()
                resF = Nothing
            End If

            ' Builds the form resource over Panel1 and registers F12 as the Ende button that
            ' resF_evUserFkt handles.
            resF = New ProjNetMain.clsFormRes(Me, RESName, "KonvertData", Panel1, Nothing, False, Nothing, "", True, 0)
            Call resF.setFktButtonText(System.Windows.Forms.Keys.F12, 0, "Ende", ImageList3.Images("Exit"), RESName, "Ende", False)

        Catch ex As Exception
            Call cBuild.msgBoxComm(ex)
        End Try

        Try
            Call refreshData()
        Catch ex As Exception
            Call cBuild.msgBoxComm(ex)
        End Try
        Try
            Call refreshDataListe()
        Catch ex As Exception
            Call cBuild.msgBoxComm(ex)
        End Try
        Try
            ' Both menu entries start hidden and appear only if the database has a table named
            ' MACROKONVERTER or FORMELN, compared in upper case, so a database without them offers
            ' neither child form.
            mnuMacroliste.Visible = False
            mnuFormeln.Visible = False
            Dim tbl As DataTable = GetTables(conn)
            If Not tbl Is Nothing Then
                If tbl.Rows.Count > 0 Then
                    Dim sTableName As String
                    For Each rw In tbl.Rows
                        sTableName = rw.Item("TABLE_NAME").ToString.ToUpper()
                        If sTableName = "MACROKONVERTER" Then
                            mnuMacroliste.Visible = True
                        End If
                        If sTableName = "FORMELN" Then
                            mnuFormeln.Visible = True
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' Reapplies the Aktiv toggle, filters and locks to the newly bound grids.
            Call showActive()
        Catch ex As Exception

        End Try


    End Sub



    ''' <summary>
    ''' Loads all Konvert rows into dsProdListe, binds grid to its default view sorted by ID, then
    ''' sets up the filter bar and column visibility. The Do loop normally runs once and leaves
    ''' through Exit Do; it repeats only after an ID column has been added to a table that lacked
    ''' one, so the reload sees the new key.
    ''' </summary>
    Private Sub refreshData()
        Dim qProdKey As String

        Do
            ' Reset on each pass; it is set again only if the freshly loaded columns include
            ' Aktiv.
            flagActive = False
            Try
                ' Verbindung mit der DB aufbauen:
                If Not resG Is Nothing Then
                    resG.close()
                    resG = Nothing
                End If
                ' The grid is detached and disabled during the reload, and flagInitDatasource
                ' stays True until the new view is bound.
                flagInitDatasource = True
                grid.Enabled = False
                grid.DataSource = Nothing
                dsProdListView = Nothing

                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If
                If Not dsProdListe Is Nothing Then
                    dsProdListe.Clear()
                End If
                ' A new DataSet on each pass, so columns added to the table since the last load,
                ' such as ID below, appear in the schema.
                dsProdListe = New DataSet()
                qProdKey = "Select * from Konvert"
                adapProd = New System.Data.OleDb.OleDbDataAdapter(qProdKey, conn)
                Try
                    ' FillSchema first gives the DataTable its key and column types before Fill
                    ' adds the rows; each step reports its own error and the method continues.
                    adapProd.FillSchema(dsProdListe, SchemaType.Mapped, qProdListe)
                Catch ex As Exception
                    Call cBuild.msgBoxComm(ex, "Error Schema mapping !")
                End Try
                Try
                    adapProd.Fill(dsProdListe, qProdListe)
                Catch ex2 As Exception
                    Call cBuild.msgBoxComm(ex2, "Error fill dataset!")
                End Try

                dsProdListView = dsProdListe.Tables(qProdListe).DefaultView
                Try
                    dsProdListView.Sort = konvertsort
                Catch ex3 As Exception
                    Call cBuild.msgBoxComm(ex3, "Error set sort order!")
                End Try

                grid.DataSource = dsProdListView
                grid.DataMember = ""
                grid.Refresh()
                flagInitDatasource = False
                Try
                    ' The grid resource is created after binding, so it sees the final columns; a
                    ' failure here is ignored.
                    resG = New ProjNetMain.clsGridRes(resF, Me, grid, RESName, "KonvertData", True, True)
                Catch ex1 As Exception
                End Try

                ' The filter bar is on but AllowFilter is off, so the grid does not filter by
                ' itself; FilterChange events pass the texts to setFilter, which builds the
                ' RowFilter.
                grid.Splits(0).FilterBar = True
                grid.AllowFilter = False
                grid.Splits(0).FilterBarStyle.BackColor = Color.Yellow
                grid.Splits(0).FilterWatermarkStyle.BackColor = Color.Yellow
                Try
                    Dim col As C1.Win.C1TrueDBGrid.C1DataColumn
                    For Each col In grid.Columns
                        col.FilterWatermark = sFilterMark
                    Next
                Catch ex As Exception

                End Try

                Try
                    ' If the table lacks ID, ID is added as an AutoIncrement primary key and the
                    ' load restarts with Continue Do; the message only reports that the column was
                    ' missing. If the ALTER throws, the catch reports it and this pass continues
                    ' without ID.
                    If grid.Columns.IndexOf("ID") = -1 Then
                        Dim strDBUpd As String = "ALTER TABLE [" + sTabelle + "] ADD [ID] AUTOINCREMENT PRIMARY KEY"
                        Dim cmd As New System.Data.OleDb.OleDbCommand(strDBUpd, conn)
                        cmd.ExecuteNonQuery()
                        Call cApp.msgBoxComm("Column ID is missing!")
                        Continue Do
                    End If

                Catch ex2 As Exception
                    Call cBuild.msgBoxComm(ex2, "Error add ID !")
                End Try
                Try
                    ' Aktiv is optional; flagActive records whether it exists for setFilter and
                    ' the insert statements.
                    If grid.Columns.IndexOf("Aktiv") <> -1 Then
                        flagActive = True
                    End If

                Catch ex2 As Exception
                    Call cBuild.msgBoxComm(ex2, "Error add ID !")
                End Try
                ' Cells of existing rows stay editable, but adding and deleting inside the grid
                ' are off; rows are created and removed only through the context menu commands.
                grid.Enabled = False
                grid.Visible = True
                grid.AllowFilter = False
                grid.AllowAddNew = False
                grid.AllowDelete = False
                grid.Enabled = True
                Try
                    ' Moves ID to the first column of the table; if ID is absent the error is
                    ' ignored.
                    dsProdListView.Table.Columns("ID").SetOrdinal(0)
                Catch ex2 As Exception
                End Try
                Try
                    ' ProfilName and Farbe are hidden because gridL already shows the selected
                    ' pair; ID is hidden but still read for edits, copies and deletes.
                    grid.Splits(0).DisplayColumns("ProfilName").Visible = False
                    grid.Splits(0).DisplayColumns("Farbe").Visible = False
                    grid.Splits(0).DisplayColumns("ID").Visible = False

                Catch ex2 As Exception
                End Try
            Catch ex As Exception
                Call cBuild.msgBoxComm(ex, "Error Refresh DB-Data!")
            End Try
            Exit Do
        Loop
        ' Cleared after the loop as well, for a pass whose exception skipped the reset inside it.
        flagInitDatasource = False

    End Sub

    ''' <summary>
    ''' Builds the pair list: the GROUP BY query returns each distinct ProfilName/Farbe combination
    ''' once, sorted by both, and gridL is bound read-only with row highlighting so it acts as the
    ''' selector for grid.
    ''' </summary>
    Private Sub refreshDataListe()
        ' Static, so the Null-to-empty cleanup below runs only on the first call on this form
        ' instance; later reloads skip it.
        Static flagResetNeeded As Boolean = True
        Dim qKey As String
        Try
            If Not resGL Is Nothing Then
                resGL.close()
                resGL = Nothing
            End If
            flagInitDatasource = True
            gridL.Enabled = False
            gridL.DataSource = Nothing
            dsListView = Nothing

            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If

            If flagResetNeeded Then
                Try
                    ' Null ProfilName and Farbe become empty strings in the table, so a pair with
                    ' a missing value groups and compares as an empty string, including in the
                    ' Find in setListFilter and the ToString values read from gridL. Failures are
                    ' ignored.
                    Dim strDBUpd As String = "UPDATE [Konvert] SET ProfilName='' where ProfilName is Null"
                    Dim cmd As New System.Data.OleDb.OleDbCommand(strDBUpd, conn)
                    cmd.ExecuteNonQuery()
                Catch
                End Try
                Try
                    Dim strDBUpd As String = "UPDATE [Konvert] SET Farbe='' where Farbe is Null"
                    Dim cmd As New System.Data.OleDb.OleDbCommand(strDBUpd, conn)
                    cmd.ExecuteNonQuery()
                Catch
                End Try

                flagResetNeeded = False
            End If

            If Not dsListe Is Nothing Then
                dsListe.Clear()
            End If
            dsListe = New DataSet()

            ' Example: rows (P1, Red), (P1, Red) and (P1, Blue) give two list entries, shown as
            ' (P1, Blue) then (P1, Red) after sorting.
            qKey = "Select ProfilName, Farbe  from Konvert Group By ProfilName, Farbe"
            adapListe = New System.Data.OleDb.OleDbDataAdapter(qKey, conn)
            Try
                adapListe.FillSchema(dsListe, SchemaType.Mapped, qListe)
            Catch ex As Exception
                Call cBuild.msgBoxComm(ex, "Error Schema mapping !")
            End Try
            Try
                adapListe.Fill(dsListe, qListe)
            Catch ex2 As Exception
                Call cBuild.msgBoxComm(ex2, "Error fill dataset!")
            End Try

            dsListView = dsListe.Tables(qListe).DefaultView
            Try
                dsListView.Sort = konvertsortListe
            Catch ex3 As Exception
                Call cBuild.msgBoxComm(ex3, "Error set sort order!")
            End Try
            gridL.DataSource = dsListView
            gridL.DataMember = ""
            gridL.Refresh()
            flagInitDatasource = False
            Try
                ' Created after binding, like resG in refreshData; a failure is ignored.
                resGL = New ProjNetMain.clsGridRes(resF, Me, gridL, RESName, "KonvertDataListe", True, True)
            Catch ex1 As Exception
            End Try

            gridL.Splits(0).FilterBar = True
            gridL.AllowFilter = False
            gridL.Splits(0).FilterBarStyle.BackColor = Color.Yellow
            gridL.Splits(0).FilterWatermarkStyle.BackColor = Color.Yellow
            Try
                Dim col As C1.Win.C1TrueDBGrid.C1DataColumn
                For Each col In gridL.Columns
                    col.FilterWatermark = sFilterMark
                Next
            Catch ex As Exception

            End Try

            gridL.Enabled = False
            gridL.Visible = True
            gridL.AllowFilter = False
            gridL.AllowAddNew = False
            gridL.AllowDelete = False
            ' With AllowUpdate off the list is read-only; pairs change only through the insert and
            ' delete commands.
            gridL.AllowUpdate = False
            gridL.Enabled = True

            ' The same highlight style serves the selected, editor and inactive states, so the
            ' chosen pair stays visibly marked while focus is in grid.
            gridL.HighLightRowStyle.ForeColor = Color.Black
            gridL.HighLightRowStyle.BackColor = Color.LightCyan
            gridL.HighLightRowStyle.BackColor2 = Color.WhiteSmoke
            gridL.SelectedStyle = gridL.HighLightRowStyle
            gridL.EditorStyle = gridL.HighLightRowStyle
            gridL.InactiveStyle = gridL.HighLightRowStyle
            gridL.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow

        Catch ex As Exception
            Call cBuild.msgBoxComm(ex, "Error Refresh DB-Data!")
        End Try
        flagInitDatasource = False
    End Sub

#End Region

#Region "Resource Form"
    ''' <summary>
    ''' Shows status from the form resource in lblSPS with the colours it supplies: with a bereich
    ''' the text is bereich =&gt; meldetext, with only a message just the message, and with neither
    ''' the label is hidden.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As ProjNetMain.clsFormRes.evErrLineArgs) Handles resF.errLine

        Try
            Me.lblSPS.BackColor = e.backColor
            Me.lblSPS.ForeColor = e.foreColor
        Catch
        End Try
        Try
            If e.bereich <> "" Then
                Me.lblSPS.Text = e.bereich + " => " + e.meldetext
                Me.lblSPS.Visible = True
            Else
                If e.meldetext = "" Then
                    Me.lblSPS.Visible = False
                Else
                    Me.lblSPS.Text = e.meldetext
                    Me.lblSPS.Visible = True
                End If
            End If

        Catch
        End Try


    End Sub
    ''' <summary>
    ''' Acts only on button release and only on this form's RESName functions; the F12 button
    ''' registered in refreshFrm as Ende closes the form, and FormClosing then handles it.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static Col As New Collection

        Try
            If e.buttonUp = False Then Exit Sub
        Catch ex3 As Exception
            Call cBuild.msgBoxComm(ex3)
        End Try

        Try
            If e.fktName = RESName Then
                Select Case e.subFktName
                    Case "Ende"
                        Me.Close()

                    Case Else
                End Select
            End If

        Catch ex3 As Exception
        End Try
    End Sub
#End Region

#Region "Data Events"

    ''' <summary>
    ''' Rebuilds grid's RowFilter from three parts joined with and: a Like term for each non-empty
    ''' filter-bar cell except AKTIV, Aktiv=1 when the table has Aktiv and the toggle is off, and
    ''' the pair selected in gridL. It calls setListFilter first, so gridL is already filtered and
    ''' positioned when its current pair is read. If the expression is rejected, the catch clears
    ''' the filter and shows the expression.
    ''' </summary>
    Private Sub setFilter()
        Dim qKey As String = ""
        Try
            Call setListFilter()
        Catch

        End Try
        Try
            qKey = ""
            Dim col As C1.Win.C1TrueDBGrid.C1DataColumn
            Dim filterText As String
            For Each col In grid.Columns
                ' AKTIV is left out of the text filter; it is controlled only through the toggle.
                If col.DataField.ToUpper <> "AKTIV" Then
                    filterText = ""
                    filterText = escapeLikeValue(col.FilterText)
                    If filterText <> "" Then
                        If qKey <> "" Then
                            qKey = qKey + " and "
                        End If
                        ' String columns are compared directly, with the name in brackets when the
                        ' text is numeric; other types are converted to string first. Example: 12
                        ' on Bezeichnung gives [Bezeichnung] Like '%12%', and 5 on ID gives
                        ' Convert(ID, 'System.String') Like '%5%'.
                        If col.DataType.Name = "String" Then
                            If IsNumeric(filterText) Then
                                qKey = qKey + "[" + col.DataField + "] Like '%" + filterText + "%'"
                            Else
                                qKey = qKey + col.DataField + " Like '%" + filterText + "%'"
                            End If
                        Else
                            qKey = qKey + "Convert(" + col.DataField + ", 'System.String') Like '%" + filterText + "%'"
                        End If
                    End If
                End If
            Next

            Try
                If flagActive Then
                    ' Reading the column name throws when Aktiv is missing, which skips this term
                    ' through the catch.
                    Dim sAktivColName As String = dsProdListView.Table.Columns("Aktiv").ColumnName
                    ' An unchecked toggle means active rows only; checked shows all rows.
                    If Not mnuAktivOnOff.Checked Then

                        If qKey = "" Then
                            qKey = "Aktiv=1"
                        Else
                            qKey = qKey + " and Aktiv=1"
                        End If
                    End If
                End If
            Catch ex1 As Exception
            End Try

            Try
                ' An empty pair list replaces the whole expression, dropping the column and Aktiv
                ' terms, with a test for the literal text Null in ProfilName.
                If dsListView.Count = 0 Then
                    qKey = "ProfilName='Null'"
                Else
                    Dim profilName As String = gridL.Columns("ProfilName").Value.ToString()
                    Dim farbe As String = gridL.Columns("Farbe").Value.ToString()
                    Dim qZ As String = ""
                    ' Apostrophes are doubled inside the literal, and an empty value also matches
                    ' Null. Example: ProfilName O'K with an empty Farbe gives ProfilName='O''K'
                    ' And (Farbe is Null or Farbe='').
                    If profilName <> "" Then
                        qZ = "ProfilName='" + profilName.Replace("'", "''") + "'"
                    Else
                        qZ = "(ProfilName is Null or ProfilName='')"
                    End If
                    If farbe <> "" Then
                        qZ = qZ + " And Farbe='" + farbe.Replace("'", "''") + "'"
                    Else
                        qZ = qZ + " And (Farbe is Null or Farbe='')"
                    End If
                    If qKey <> "" Then
                        qKey = qKey + " and (" + qZ + ")"
                    Else
                        qKey = qZ
                    End If

                End If

            Catch
            End Try

            ' Setting RowFilter throws on a malformed expression, which ends in the outer catch.
            dsProdListView.RowFilter = qKey
        Catch ex As Exception
            Try
                If Not dsProdListView Is Nothing Then
                    dsProdListView.RowFilter = ""
                    Call cApp.msgBoxComm(ex, "Filter Error! =>" + qKey)
                End If
            Catch ex2 As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Filters gridL by its own filter bar with the same Like rules as setFilter, then tries to
    ''' keep the cursor on the pair stored in aktProf and aktFarbe. If the current row shows another
    ''' pair, Find locates the stored pair in the sorted view and moves there. If that pair is
    ''' filtered out, the current row's pair becomes the stored one.
    ''' </summary>
    Private Sub setListFilter()
        Dim col As C1.Win.C1TrueDBGrid.C1DataColumn

        Dim qKey As String = ""
        Try
            qKey = ""
            For Each col In gridL.Columns
                Dim filterText As String = ""
                filterText = escapeLikeValue(col.FilterText)
                If filterText <> "" Then
                    If qKey <> "" Then
                        qKey = qKey + " and "
                    End If
                    If col.DataType.Name = "String" Then
                        If IsNumeric(filterText) Then
                            qKey = qKey + "[" + col.DataField + "] Like '%" + filterText + "%'"
                        Else
                            qKey = qKey + col.DataField + " Like '%" + filterText + "%'"
                        End If
                    Else
                        qKey = qKey + "Convert(" + col.DataField + ", 'System.String') Like '%" + filterText + "%'"
                    End If
                End If
            Next
            dsListView.RowFilter = qKey
            Try
                If Not dsListView Is Nothing Then
                    If Not gridL.DataSource Is Nothing Then
                        Dim profilName As String = gridL.Columns("ProfilName").Value.ToString()
                        Dim farbe As String = gridL.Columns("Farbe").Value.ToString()

                        Dim cols(1) As Object
                        Dim rowIdx As Integer = 0
                        If profilName <> aktProf Or farbe <> aktFarbe Then
                            cols(0) = aktProf
                            cols(1) = aktFarbe
                            ' Find returns the row index in the sorted, filtered view, or -1 when
                            ' absent; the key order matches konvertsortListe.
                            rowIdx = dsListView.Find(cols)
                            If rowIdx >= 0 Then
                                gridL.Row = rowIdx
                            Else
                                aktProf = gridL.Columns("ProfilName").Value.ToString()
                                aktFarbe = gridL.Columns("Farbe").Value.ToString()
                            End If


                        End If
                    End If
                End If
            Catch ex01 As Exception
                ' If reading or finding fails, the current row's pair is stored, so the detail
                ' filter still follows a consistent selection.
                Try
                    aktProf = gridL.Columns("ProfilName").Value.ToString()
                    aktFarbe = gridL.Columns("Farbe").Value.ToString()
                Catch
                End Try
            End Try
        Catch ex As Exception
            Try
                If Not dsListView Is Nothing Then
                    dsListView.RowFilter = ""
                    Call cApp.msgBoxComm(ex, "Filter Error! =>" + qKey)
                End If
            Catch
            End Try

        End Try

    End Sub


#End Region

#Region "Menu"
    ''' <summary>
    ''' Adds a detail row to the pair selected in gridL and asks only for Bezeichnung; it does
    ''' nothing unless grid has a Bezeichnung column.
    ''' </summary>
    Private Sub mnuPopUpInsertLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpInsertLine.Click
        Try

            ' An empty pair list leaves no pair to attach the row to.
            If dsListView.Count = 0 Then
                Call cBuild.msgBoxComm("Wrong selection!")
                Exit Sub
            End If

            If Not (grid.Columns.IndexOf("Bezeichnung") = -1) Then
                Dim rez As String = ""
                Dim Ret As MsgBoxResult = MsgBoxResult.Cancel

                Ret = inputBoxModal(Me, cApp.resStr("New Description:"), rez, "Insert Line")
                If Ret <> MsgBoxResult.Ok Then Exit Sub
                Dim flCrea As Boolean = True
                Dim sqlCmd As System.Data.OleDb.OleDbCommand
                Dim dataReader As System.Data.OleDb.OleDbDataReader
                Dim sSql As String = ""
                Dim id As Integer = 1
                Dim sprofilName As String = gridL.Columns("ProfilName").Value.ToString()
                Dim sFarbe As String = gridL.Columns("Farbe").Value.ToString()

                ' Ermittlen MAX :
                sSql = "Select MAX(ID) as MID from [Konvert] "
                sqlCmd = New System.Data.OleDb.OleDbCommand(sSql, conn)
                ' The new ID is MAX(ID)+1: an empty table yields DBNull, CInt throws, and the
                ' catch sets 0 so the first ID is 1. Example: a maximum of 41 gives 42.
                dataReader = sqlCmd.ExecuteReader

                ' Felder über die Sätze lesen:
                If dataReader.HasRows Then
                    If dataReader.Read Then
                        Try
                            id = CInt(dataReader("MID"))
                        Catch
                            id = 0
                        End Try
                        id = id + 1
                    End If
                End If
                dataReader.Close()


                ' ID is written explicitly, and Aktiv is set to 1 when the column exists, so a new
                ' row is visible even with the toggle off.
                If flagActive Then
                    sSql = "Insert into [Konvert] (ID,ProfilName,Farbe,Bezeichnung,Aktiv) VALUES (" + CType(id, String) + ",?,?,?,1)"
                Else
                    sSql = "Insert into [Konvert] (ID,ProfilName,Farbe,Bezeichnung) VALUES (" + CType(id, String) + ",?,?,?)"
                End If
                Try
                    sqlCmd = New System.Data.OleDb.OleDbCommand(sSql, conn)
                    Call addTextParams(sqlCmd, sprofilName, sFarbe, rez)
                    sqlCmd.ExecuteNonQuery()
                Catch ex2 As Exception
                    Try
                        If flagActive Then
                            sSql = "Insert into [Konvert] (ProfilName,Farbe,Bezeichnung,Aktiv) VALUES (?,?,?,1)"
                        Else
                            sSql = "Insert into [Konvert] (ProfilName,Farbe,Bezeichnung) VALUES (?,?,?)"
                        End If
                        sqlCmd = New System.Data.OleDb.OleDbCommand(sSql, conn)
                        Call addTextParams(sqlCmd, sprofilName, sFarbe, rez)
                        sqlCmd.ExecuteNonQuery()
                    Catch ex As Exception
                        Call cApp.msgBoxComm(ex, "Error create !")
                    End Try

                End Try
            End If

        Catch ex As Exception
            Call cApp.msgBoxComm(ex, "Error create !")
        End Try
        Try
            ' Reloads dsProdListe so grid shows the new row; the pair list is unchanged because
            ' the pair already existed.
            refreshDSDataListe()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Deletes detail rows by ID: the selected rows if there are any, otherwise the current row.
    ''' One confirmation covers the whole batch, and cancelling it deletes nothing.
    ''' </summary>
    Private Sub mnuPopUpDeleteLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpDeleteLine.Click
        Dim mCol As New Collection
        Dim i As Integer = 0
        Dim flDel As Boolean = True
        'delete row in ds

        Try
            If grid.SelectedRows.Count = 0 Then
                i = grid.Columns("ID").Value
                mCol.Add(i)
            Else
                For Each i In grid.SelectedRows
                    mCol.Add(grid(i, "ID").ToString)
                Next
            End If
        Catch

        End Try

        Try
            For Each i In mCol
                Try
                    Dim Referenz As MsgBoxResult = MsgBoxResult.Ok
                    ' Only IDs above zero are deleted.
                    If i > 0 Then
                        ' flDel makes the prompt appear once, on the first ID; later IDs keep
                        ' Referenz at Ok.
                        If flDel Then
                            If mCol.Count = 1 Then
                                Referenz = MsgBox("Delete ID=" + CType(i, String) + " ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                            Else
                                Referenz = MsgBox("Delete all selected lines ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                            End If
                            flDel = False

                            If Not Referenz = MsgBoxResult.Ok Then
                                Exit Sub
                            End If
                        End If

                        If Referenz = MsgBoxResult.Ok Then
                            Try
                                Dim query As String = "Delete * from [Konvert] where [ID]=" + CType(i, String)
                                Dim cmd As New System.Data.OleDb.OleDbCommand(query, conn)
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                Call cBuild.msgBoxComm(ex, "Error delete ID ! " + CType(i, String))
                            End Try
                        End If

                    End If
                Catch
                End Try
            Next
        Catch
        End Try

        Try
            ' Reloads the detail set so deleted rows leave grid.
            refreshDSDataListe()
        Catch
        End Try

    End Sub

    Private Sub mnuFormeln_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormeln.Click
        Try
            ' The menu entry is visible only when the FORMELN table exists, see refreshFrm.
            fKonvertFormeln.showKonvertData()
        Catch
        End Try

    End Sub

    Private Sub mnuMacroliste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMacroliste.Click
        Try
            ' The menu entry is visible only when the MACROKONVERTER table exists, see refreshFrm.
            fKonvertMacros.showKonvertData()
        Catch
        End Try
    End Sub
    Private Sub mnuAktivOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAktivOnOff.Click
        Try
            Call showActive(True)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Applies the Aktiv toggle: with change True it first flips the menu check, then sets its icon
    ''' and refilters grid. It shows the Aktiv column only when checked, and locks every display
    ''' column when unchecked, so cells can be edited only while all rows are shown.
    ''' </summary>
    Public Sub showActive(Optional ByVal change As Boolean = False)
        Try
            Try
                If change Then
                    mnuAktivOnOff.Checked = Not mnuAktivOnOff.Checked
                End If
            Catch

            End Try

            Try
                If mnuAktivOnOff.Checked Then
                    mnuAktivOnOff.Image = ImageList3.Images("OK")
                Else
                    mnuAktivOnOff.Image = ImageList3.Images("NOK")
                End If
            Catch

            End Try

            Try
                setFilter()
            Catch
            End Try

            Try
                ' Throws when the table has no Aktiv column, which skips the visibility change.
                Dim sAktivColName As String = dsProdListView.Table.Columns("Aktiv").ColumnName
                If mnuAktivOnOff.Checked Then
                    grid.Splits(0).DisplayColumns("Aktiv").Visible = True
                Else
                    grid.Splits(0).DisplayColumns("Aktiv").Visible = False
                End If

            Catch
            End Try
            Try

                Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn

                For Each col In grid.Splits(0).DisplayColumns
                    col.Locked = Not mnuAktivOnOff.Checked
                Next

            Catch
            End Try
        Catch
        End Try

    End Sub
#End Region

#Region "grid control"


    ''' <summary>
    ''' Enter commits the grid edit, sending a right arrow first when a cell editor is open; Tab
    ''' switches focus between the two grids and Escape hides the form, both only when neither grid
    ''' is editing.
    ''' </summary>
    Private Sub frmKonvertData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                e.Handled = True
                If grid.EditActive Or gridL.EditActive Then
                    Call SendKeys.Send("{RIGHT}")
                End If
                grid.UpdateData()
                grid.UpdateData()
            End If

            If e.KeyCode = Keys.Tab Then
                If Not grid.EditActive And Not gridL.EditActive Then
                    If grid.Focused Then
                        gridL.Focus()
                    Else
                        grid.Focus()
                    End If
                End If
            End If
            If e.KeyCode = Keys.Escape Then
                If Not grid.EditActive And Not gridL.EditActive Then
                    e.Handled = True
                    Me.Hide()
                    e.Handled = True
                End If
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Any filter-bar change in grid rebuilds both filters through setFilter.
    ''' </summary>
    Private Sub grid_FilterChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.FilterChange
        Try
            Call setFilter()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes an edited cell straight to Konvert through updateAccess, selected by the row's ID. If
    ''' updateAccess returns False, the data set is refilled from the adapter so grid drops the
    ''' unsaved value. Editing Aktiv also reruns setFilter, so a row set inactive disappears while
    ''' the toggle is off.
    ''' </summary>
    Private Sub grid_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        ' Static guard so the reload or refilter done here cannot re-enter the handler.
        Static Dim flagChanged As Boolean = False

        Try
            If flagChanged Then Exit Sub
        Catch
        End Try

        flagChanged = True
        Try
            Dim id As Integer = 0
            Dim rowPos As Integer = grid.Row
            Dim Bedingung As String = ""

            ' ID is read from the current row first; an edit of ID itself is not written.
            id = grid.Columns("ID").CellText(rowPos)

            If e.Column.DataColumn.DataField.ToUpper = "ID" Then
                Exit Sub
            End If
            Bedingung = "ID=" + CType(id, String)
            ' Rows without a positive ID are not written.
            If id > 0 Then
                If Not updateAccess(conn, sTabelle, Bedingung, e.Column.DataColumn.DataField, e.Column.DataColumn.Value.ToString()) Then
                    Try
                        Try
                            dsProdListe.Clear()
                            adapProd.Fill(dsProdListe, qProdListe)
                        Catch ex2 As Exception
                            Call cBuild.msgBoxComm(ex2, "Error fill dataset!")
                        End Try

                        ' The view is taken again from the refilled table and rebound, and the
                        ' sort is reapplied as in refreshData.
                        dsProdListView = dsProdListe.Tables(qProdListe).DefaultView
                        grid.DataSource = dsProdListView

                        Try
                            dsProdListView.Sort = konvertsort
                        Catch ex3 As Exception
                            Call cBuild.msgBoxComm(ex3, "Error set sort order!")
                        End Try

                        grid.DataMember = ""
                        grid.Refresh()
                    Catch

                    End Try

                Else

                End If

            End If

            Try
                If e.Column.DataColumn.DataField.ToUpper = "AKTIV" Then
                    setFilter()
                End If
            Catch
            End Try
        Catch ex As Exception
            Call cApp.msgBoxComm(ex, "Error update !")
        End Try
        flagChanged = False

    End Sub


    ''' <summary>
    ''' Any filter-bar change in gridL reruns setFilter, which filters gridL and then grid.
    ''' </summary>
    Private Sub gridL_FilterChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridL.FilterChange
        Try
            Call setFilter()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Stores the pair under the cursor in aktProf and aktFarbe, except during a rebind or when the
    ''' list is empty, then refilters grid to that pair. If reading fails, both are reset to empty.
    ''' </summary>
    Private Sub gridL_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles gridL.RowColChange
        Try
            If dsListView Is Nothing Then Exit Sub
            If gridL.DataSource Is Nothing Then Exit Sub
            If Not flagInitDatasource Then
                If dsListView.Count > 0 Then
                    aktProf = gridL.Columns("ProfilName").Value.ToString()
                    aktFarbe = gridL.Columns("Farbe").Value.ToString()
                End If
            End If
        Catch
            aktProf = ""
            aktFarbe = ""
        End Try

        Try
            Call setFilter()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Clears only the bar texts of grid; the RowFilter follows when setFilter next runs.
    ''' </summary>
    Private Sub mnuPopUpDeleteFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpDeleteFilter.Click
        Dim col As C1.Win.C1TrueDBGrid.C1DataColumn
        Try

            For Each col In grid.Columns
                col.FilterText = ""
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Clears only the bar texts of gridL; its RowFilter follows when setFilter next runs.
    ''' </summary>
    Private Sub mnuPopUpDeleteFilterGridL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpDeleteFilterGridL.Click
        Dim col As C1.Win.C1TrueDBGrid.C1DataColumn
        Try

            For Each col In gridL.Columns
                col.FilterText = ""
            Next
        Catch
        End Try
    End Sub

#End Region


#Region "gridL control"
    ''' <summary>
    ''' Deletes every Konvert row of each selected pair, or of the current pair when nothing is
    ''' selected, after one confirmation for the batch, then reloads both data sets.
    ''' </summary>
    Private Sub mnuPopUpDeleteLineGridL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpDeleteLineGridL.Click
        Dim mColProf As New Collection
        Dim mColColor As New Collection
        Dim sProf As String
        Dim sColor As String
        Dim flDel As Boolean = True

        Try
            If dsListView.Count = 0 Then
                Call cBuild.msgBoxComm("Wrong selection!")
                Exit Sub
            End If

        Catch
        End Try
        Try
            If gridL.SelectedRows.Count = 0 Then
                sProf = gridL.Columns("ProfilName").Value.ToString()
                sColor = gridL.Columns("Farbe").Value.ToString()
                mColProf.Add(sProf)
                mColColor.Add(sColor)
            Else
                Dim i As Integer
                ' Pairs are collected into two parallel collections, so the delete loop reads
                ' entry i from both.
                For Each i In gridL.SelectedRows
                    Try
                        sProf = gridL(i, "ProfilName").ToString()
                        sColor = gridL(i, "Farbe").ToString()
                        mColProf.Add(sProf)
                        mColColor.Add(sColor)
                    Catch
                    End Try
                Next
            End If
        Catch

        End Try

        'delete 
        Try
            Dim count As Integer = mColProf.Count
            Dim i As Integer
            For i = 1 To count
                Try
                    sProf = CType(mColProf(i), String)
                    sColor = CType(mColColor(i), String)

                    Dim Referenz As MsgBoxResult = MsgBoxResult.Ok
                    If flDel Then
                        If mColProf.Count = 1 Then
                            Referenz = MsgBox("Delete ProfilName= " + sProf + " and Color= " + sColor + " ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                        Else
                            Referenz = MsgBox("Delete all selected lines ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                        End If
                        flDel = False

                        If Not Referenz = MsgBoxResult.Ok Then
                            Exit Sub
                        End If
                    End If
                    If Referenz = MsgBoxResult.Ok Then
                        ' An empty value matches both Null and an empty string, and only non-empty
                        ' values get a parameter, so the ? placeholders and the added parameters
                        ' stay in the same order. Example: (P1, empty) gives ProfilName=? And
                        ' (Farbe is Null or Farbe='') with one parameter.
                        Dim query As String = "Delete * from [Konvert] where "
                        If sProf <> "" Then
                            query = query + "ProfilName=? "
                        Else
                            query = query + "(ProfilName is Null or ProfilName='') "
                        End If
                        If sColor <> "" Then
                            query = query + " And Farbe=?"
                        Else
                            query = query + " And (Farbe is Null or Farbe='')"
                        End If

                        Try
                            Dim cmd As New System.Data.OleDb.OleDbCommand(query, conn)
                            If sProf <> "" Then cmd.Parameters.AddWithValue("?", sProf)
                            If sColor <> "" Then cmd.Parameters.AddWithValue("?", sColor)
                            cmd.ExecuteNonQuery()
                        Catch ex As Exception
                            Call cBuild.msgBoxComm(ex, "Error delete line ! " + query)
                        End Try
                    End If
                Catch
                End Try
            Next
        Catch ex As Exception
            Call cBuild.msgBoxComm(ex, "Error delete line ! ")
        End Try

        'refresh
        Try
            refreshDSListe()
        Catch
        End Try

        Try
            refreshDSDataListe()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Creates a new pair by asking for ProfilName, Farbe and Bezeichnung in turn, where any Cancel
    ''' stops. It refuses a pair that already has rows, then inserts one row for it with the same ID
    ''' rule and fallback as mnuPopUpInsertLine_Click.
    ''' </summary>
    Private Sub mnuPopUpInsertLineGridL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpInsertLineGridL.Click
        Try

            Dim rezProf As String = ""
            Dim rezFarbe As String = ""
            Dim rezBez As String = ""
            Dim Ret As MsgBoxResult = MsgBoxResult.Cancel

            Ret = inputBoxModal(Me, cApp.resStr("New ProfilName:"), rezProf, "Insert Line")
            If Ret <> MsgBoxResult.Ok Then Exit Sub
            Ret = inputBoxModal(Me, cApp.resStr("New Color:"), rezFarbe, "Insert Line")
            If Ret <> MsgBoxResult.Ok Then Exit Sub
            Ret = inputBoxModal(Me, cApp.resStr("New Description:"), rezBez, "Insert Line")
            If Ret <> MsgBoxResult.Ok Then Exit Sub

            Dim flCrea As Boolean = True
            Dim sqlCmd As System.Data.OleDb.OleDbCommand
            Dim dataReader As System.Data.OleDb.OleDbDataReader
            Dim sSql As String = ""
            Dim id As Integer = 1

            sSql = "Select * from [Konvert] where "
            If rezProf <> "" Then
                sSql = sSql + "ProfilName=? "
            Else
                sSql = sSql + "(ProfilName is Null or ProfilName='') "
            End If
            If rezFarbe <> "" Then
                sSql = sSql + " And Farbe=?"
            Else
                sSql = sSql + " And (Farbe is Null or Farbe='')"
            End If
            sqlCmd = New System.Data.OleDb.OleDbCommand(sSql, conn)
            If rezProf <> "" Then sqlCmd.Parameters.AddWithValue("?", rezProf)
            If rezFarbe <> "" Then sqlCmd.Parameters.AddWithValue("?", rezFarbe)
            dataReader = sqlCmd.ExecuteReader

            ' Any existing row for the pair aborts the insert; the reader is closed before leaving
            ' so the connection is free for later commands.
            If dataReader.HasRows Then
                dataReader.Close()
                Call cBuild.msgBoxComm("ProfileName " + rezProf + " and Color " + rezFarbe + " are already declared!")
                Exit Sub
            End If
            dataReader.Close()

            ' Ermittlen MAX :
            sSql = "Select MAX(ID) as MID from [Konvert] "
            sqlCmd = New System.Data.OleDb.OleDbCommand(sSql, conn)
            dataReader = sqlCmd.ExecuteReader

            ' Felder über die Sätze lesen:
            If dataReader.HasRows Then
                If dataReader.Read Then
                    Try
                        id = CInt(dataReader("MID"))
                    Catch
                        id = 0
                    End Try
                    id = id + 1
                End If
            End If
            dataReader.Close()


            If flagActive Then
                sSql = "Insert into [Konvert] (ID,ProfilName,Farbe,Bezeichnung,Aktiv) VALUES (" + CType(id, String) + ",?,?,?,1)"
            Else
                sSql = "Insert into [Konvert] (ID,ProfilName,Farbe,Bezeichnung) VALUES (" + CType(id, String) + ",?,?,?)"
            End If
            Try
                sqlCmd = New System.Data.OleDb.OleDbCommand(sSql, conn)
                Call addTextParams(sqlCmd, rezProf, rezFarbe, rezBez)
                sqlCmd.ExecuteNonQuery()
            Catch ex2 As Exception
                Try
                    If flagActive Then
                        sSql = "Insert into [Konvert] (ProfilName,Farbe,Bezeichnung,Aktiv) VALUES (?,?,?,1)"
                    Else
                        sSql = "Insert into [Konvert] (ProfilName,Farbe,Bezeichnung) VALUES (?,?,?)"
                    End If
                    sqlCmd = New System.Data.OleDb.OleDbCommand(sSql, conn)
                    Call addTextParams(sqlCmd, rezProf, rezFarbe, rezBez)
                    sqlCmd.ExecuteNonQuery()
                Catch ex As Exception
                    Call cApp.msgBoxComm(ex, "Error create !")
                End Try

            End Try


        Catch ex As Exception
            Call cApp.msgBoxComm(ex, "Error create !")
        End Try

        ' Both data sets are reloaded, because the pair list gains an entry and the detail set a
        ' row.
        Try
            refreshDSListe()
        Catch

        End Try
        Try
            refreshDSDataListe()
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Refills dsListe through the existing adapter and rebinds gridL without rebuilding its
    ''' resource or styles; refreshDataListe must have run once to create adapListe and dsListe.
    ''' </summary>
    Private Sub refreshDSListe()
        flagInitDatasource = True
        Try
            Try
                dsListe.Clear()
                adapListe.Fill(dsListe, qListe)
            Catch ex2 As Exception
                Call cBuild.msgBoxComm(ex2, "Error fill dataset!")
            End Try

            ' After Fill the view is taken again and rebound, and the sort is reapplied.
            dsListView = dsListe.Tables(qListe).DefaultView
            gridL.DataSource = dsListView

            Try
                dsListView.Sort = konvertsortListe
            Catch ex3 As Exception
                Call cBuild.msgBoxComm(ex3, "Error set sort order!")
            End Try

            gridL.DataMember = ""
            gridL.Refresh()

        Catch

        End Try
        flagInitDatasource = False
    End Sub

    ''' <summary>
    ''' Refills dsProdListe through the adapter created in refreshData and rebinds grid; the filter
    ''' bar, column setup and grid resource are kept.
    ''' </summary>
    Private Sub refreshDSDataListe()
        flagInitDatasource = True
        Try
            Try
                dsProdListe.Clear()
                adapProd.Fill(dsProdListe, qProdListe)

            Catch ex2 As Exception
                Call cBuild.msgBoxComm(ex2, "Error fill dataset!")
            End Try

            dsProdListView = dsProdListe.Tables(qProdListe).DefaultView
            grid.DataSource = dsProdListView
            Try
                dsProdListView.Sort = konvertsort
            Catch ex3 As Exception
                Call cBuild.msgBoxComm(ex3, "Error set sort order!")
            End Try

            grid.DataMember = ""
            grid.Refresh()

        Catch

        End Try
        flagInitDatasource = False
    End Sub

    ''' <summary>
    ''' Duplicates the current detail row within the selected pair by passing grid.Row and the pair
    ''' to InsertLine.
    ''' </summary>
    Private Sub mnuPopUpCopyLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpCopyLine.Click
        Try

            ' With an empty pair list there is no pair to copy into.
            If dsListView.Count = 0 Then
                Call cBuild.msgBoxComm("Wrong selection!")
                Exit Sub
            End If
            Dim sprofilName As String = gridL.Columns("ProfilName").Value.ToString()
            Dim sFarbe As String = gridL.Columns("Farbe").Value.ToString()

            InsertLine(grid.Row, sprofilName, sFarbe)

        Catch ex As Exception
            Call cApp.msgBoxComm(ex, "Error create !")
        End Try
        Try
            refreshDSDataListe()
        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Inserts a new row for pair p/f with an empty Bezeichnung and ID MAX(ID)+1, then has
    ''' copyZeile fill its other columns from grid row row. Used both for a single copy and, row by
    ''' row, for the pair export.
    ''' </summary>
    Private Sub InsertLine(ByVal row As Integer, ByVal p As String, ByVal f As String)
        Try
            ' Positions grid on the source row before copyZeile reads its cell values.
            grid.Row = row

            Dim sqlCmd As System.Data.OleDb.OleDbCommand
            Dim dataReader As System.Data.OleDb.OleDbDataReader
            Dim sSql As String = ""
            Dim id As Integer = 1
            Dim sBez As String = ""
            sSql = "Select MAX(ID) as MID from [Konvert] "
            sqlCmd = New System.Data.OleDb.OleDbCommand(sSql, conn)
            dataReader = sqlCmd.ExecuteReader

            ' Felder über die Sätze lesen:
            If dataReader.HasRows Then
                If dataReader.Read Then
                    Try
                        id = CInt(dataReader("MID"))
                    Catch
                        id = 0
                    End Try
                    id = id + 1
                End If
            End If
            dataReader.Close()


            If flagActive Then
                sSql = "Insert into [Konvert] (ID,ProfilName,Farbe,Bezeichnung,Aktiv) VALUES (" + CType(id, String) + ",?,?,?,1)"
            Else
                sSql = "Insert into [Konvert] (ID,ProfilName,Farbe,Bezeichnung) VALUES (" + CType(id, String) + ",?,?,?)"
            End If
            Try
                sqlCmd = New System.Data.OleDb.OleDbCommand(sSql, conn)
                Call addTextParams(sqlCmd, p, f, sBez)
                sqlCmd.ExecuteNonQuery()
                Call copyZeile(row, id)
            Catch ex2 As Exception
                Try
                    If flagActive Then
                        sSql = "Insert into [Konvert] (ProfilName,Farbe,Bezeichnung,Aktiv) VALUES (?,?,?,1)"
                    Else
                        sSql = "Insert into [Konvert] (ProfilName,Farbe,Bezeichnung) VALUES (?,?,?)"
                    End If
                    sqlCmd = New System.Data.OleDb.OleDbCommand(sSql, conn)
                    Call addTextParams(sqlCmd, p, f, sBez)
                    sqlCmd.ExecuteNonQuery()
                    Call copyZeile(row, id)

                Catch ex As Exception
                    Call cApp.msgBoxComm(ex, "Error create !")
                End Try

            End Try


        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Copies grid row row into the row with the given ID, one column at a time. ID, ProfilName,
    ''' Farbe and AKTIV are skipped so the new row keeps its own key, pair and active state. Empty
    ''' values are skipped, so Bezeichnung stays empty unless the source had one. Each column is a
    ''' separate UPDATE with the value as a text parameter, and a failing column is skipped.
    ''' </summary>
    Private Sub copyZeile(ByVal row As Integer, ByVal id As Integer)
        Try
            grid.Row = row
            Dim col As C1.Win.C1TrueDBGrid.C1DataColumn
            Dim sql As String = ""
            For Each col In grid.Columns
                Try
                    Select Case col.DataField.ToUpper
                        Case "ID"
                        Case "PROFILNAME"
                        Case "FARBE"
                        Case "AKTIV"
                        Case Else
                            Dim Text As String = ""
                            Try
                                Text = col.Value.ToString()
                            Catch exw As Exception
                                Text = ""
                            End Try
                            If Text.Length > 0 Then
                                sql = "Update [" + sTabelle + "] Set [" + col.DataField + "]=? Where ID=" + CType(id, String)
                                Dim cmd As New System.Data.OleDb.OleDbCommand(sql, conn)
                                Call addTextParams(cmd, Text)
                                cmd.ExecuteNonQuery()
                            End If
                    End Select
                Catch
                End Try
            Next
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Adds one positional OleDb parameter per value in argument order, which must match the order
    ''' of the ? placeholders; Nothing becomes an empty string.
    ''' </summary>
    Private Sub addTextParams(ByVal cmd As System.Data.OleDb.OleDbCommand, ByVal ParamArray values() As String)
        For Each value As String In values
            cmd.Parameters.AddWithValue("?", If(value, ""))
        Next
    End Sub


    ''' <summary>
    ''' Copies every row now visible in grid into the pair marked earlier with
    ''' mnuPopUpSelectExportLineGridL. Without a mark it stops, and the mark is used up, so each
    ''' export needs a new selection.
    ''' </summary>
    Private Sub mnuPopUpExportLineGridL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpExportLineGridL.Click
        Try

            If Not selIt Then
                Call cBuild.msgBoxComm("Wrong selection!")
                Exit Sub
            End If

        Catch
        End Try

        Try
            If dsProdListView.Count = 0 Then Exit Sub
            selIt = False
            Dim i As Integer
            ' The data set is refreshed only after the loop, so the view's count and row positions
            ' stay those of the source rows while InsertLine copies row i.
            For i = 0 To dsProdListView.Count - 1

                InsertLine(i, selProf, selFarbe)
            Next

        Catch

        End Try


        Try
            refreshDSDataListe()
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Marks the pair under gridL's cursor as the export target; the export then copies from
    ''' whatever pair is selected when it runs.
    ''' </summary>
    Private Sub mnuPopUpSelectExportLineGridL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpSelectExportLineGridL.Click
        Try
            selProf = gridL.Columns("ProfilName").Value.ToString()
            selFarbe = gridL.Columns("Farbe").Value.ToString()
            selIt = True
        Catch

        End Try

    End Sub


#End Region

End Class
