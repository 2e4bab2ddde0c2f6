' Builds and rebuilds the form's three grids and routes keyboard commands between them. The grid
' of processing rows comes from dsProfBearb, the profile-header grid gridKopf comes from
' dsProfilListe and is shown inverted, and the parameter grid gridPara comes from dsProfPara. Each
' refresh routine binds a table's DefaultView, applies the same visual style, closes the grid's
' previous clsGridRes before creating a new one, then locks columns and sets which ones are
' visible. refreshGridKopf and refreshGridPara pass in resF, which only refreshGrid creates, so
' refreshGrid has to run first or those grids receive Nothing or an older form resource. Tab,
' Escape and Return are handled at form level in KeyUp.
Imports ProjNetMain
Imports projStyleIcons
Partial Friend Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses can receive events from this clsGridRes.
    ''' refreshGridKopf closes it and replaces it on every run.
    ''' </summary>
    Private WithEvents resGKopf As clsGridRes

    ''' <summary>
    ''' Almost all setup is inside one Try with an empty Catch, so an exception skips the rest of
    ''' the setup without any message. The three blocks after it (getFilter, caption, editOnOff)
    ''' still run either way.
    ''' </summary>
    Private Sub refreshGrid()
        Dim c As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Dim cc As C1.Win.C1TrueDBGrid.C1DataColumn

        Try
            grid.AllowFilter = True

            ' DefaultView returns the same DataView on every call, so this Sort also applies to
            ' anything else bound to this table's default view.
            gridViewTab = dsProfBearb.Tables(qProfBearb).DefaultView
            gridViewTab.Sort = sortBearb
            grid.DataSource = gridViewTab
            grid.DataMember = ""

            ' Rebind(False) rebuilds the columns from the new source, so every column setting
            ' below has to come after this call.
            grid.Rebind(False)
            grid.MultiLineExtendColumns()

            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            grid.BackColor = Color.FloralWhite
            grid.Caption = ""
            grid.Splits(0).Caption = ""

            grid.Style.BackColor = Color.WhiteSmoke
            grid.Style.BackColor2 = Color.White
            grid.Style.Trimming = StringTrimming.EllipsisCharacter
            grid.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.NoWrap

            ' A positive flagBearbFilter shows the filter bar and the menu item that clears the
            ' filter. Zero or a negative value hides both.
            If flagBearbFilter > 0 Then
                grid.Splits(0).FilterBar = True
                Try
                    ' Loops over the data columns. An exception on one column silently skips the
                    ' watermarks of the columns after it.
                    For Each cc In grid.Columns
                        cc.FilterWatermark = " _ "
                    Next
                Catch ex As Exception

                End Try
                mnuPopUpBearbDelFilter.Visible = True

            Else
                grid.Splits(0).FilterBar = False
                mnuPopUpBearbDelFilter.Visible = False
            End If

            ' Both old resource objects are closed and set to Nothing before being rebuilt. resF
            ' is created first below because the clsGridRes constructor takes it.
            If resG IsNot Nothing Then
                resG.close()
                resG = Nothing
            End If
            If resF IsNot Nothing Then
                resF.close()
                resF = Nothing
            End If
            grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Normal
            grid.ContextMenuStrip = mnuGridBearbContext
            gridKopf.ContextMenuStrip = mnuGridKopfContext
            gridPara.ContextMenuStrip = mnuGridParaContext

            Try
                ' If this constructor throws, resF stays Nothing. The With resF block then fails
                ' in its own Try, so no function keys are registered, and resG is built with
                ' Nothing.
                resF = New clsFormRes(Me, "ProfilBearb", "Profildaten", Panel1, Nothing, False, Nothing, "", False, 0)
            Catch ex As Exception

            End Try

            Try
                resG = New clsGridRes(resF, Me, grid, "ProfilBearb", "Profildaten", True, True)
            Catch ex As Exception

            End Try

            Try
                ' Every refresh starts with the edit toggle unchecked. editOnOff is called at the
                ' end of this routine.
                mnuEditOnOff.CheckState = CheckState.Unchecked
                mnuEditOnOff.Image = getImageDef("unchecked")
            Catch ex As Exception

            End Try

            With resF

                Try
                    ' Each call binds a function key to a caption, an image and an action name
                    ' under "ProfilBearb". All registrations share one Try, so a failure here also
                    ' skips every addUserFkt below.
                    .setFktButtonText(Keys.F1, 0, "Profil Liste", getImageDef("ProfilListe"), "ProfilBearb", "ProfilListe", False)
                    .setFktButtonText(Keys.F2, 0, "Editiere Kopfdaten", getImageDef("ProfildatenEditKopf"), "ProfilBearb", "EditKopfdaten", False)
                    .setFktButtonText(Keys.F3, 0, "Editiere Farbkorr.", getImageDef("ProfildatenEditFarbe"), "ProfilBearb", "EditFarbKorrektur", False)
                    .setFktButtonText(Keys.F11, 0, "Save", getImageDef("Save"), "ProfilBearb", "Save", False)
                    .setFktButtonText(Keys.F12, 0, "Exit", getImageDef("Exit"), "ProfilBearb", "Exit", False)
                    ' User functions are registered by name under "ProfilBearb". The third
                    ' argument is True for the Werkzeug, Profil, Greifer, Station, Drucker,
                    ' Uebernahme and Spannerkontrollfahrt entries and False for the rest.
                    .addUserFkt("ProfilBearb", "EditStahldaten", False, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "WerkzeugEinrichtenJocker", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "WerkzeugVerstellen", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "WerkzeugVor", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "Werkzeug-NC-Bearbeitung", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "Werkzeug-NC-Bearb-NCIStatus", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "WerkzeugZurück", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "WerkzeugHand", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "WerkzeugHandY+", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "WerkzeugHandY-", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "WerkzeugHandZ+", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "WerkzeugHandZ-", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "WerkzeugHandEbene+", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "WerkzeugHandEbene-", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "WerkzeugHandEbene90+", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "WerkzeugHandEbene90-", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "ProfilSpannen", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "ProfilEntspannen", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "GreiferSpannen", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "GreiferEntspannen", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "ProfilVoreinstellungStatX", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "Station1GreiferVerstellen", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "Station2GreiferVerstellen", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "Station3GreiferVerstellen", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "Station4GreiferVerstellen", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "DruckerVerstellen", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "UebernahmeWkzYBezug", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "UebernahmeWkzZBezug", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "UebernahmeWkzY/ZBezug", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "Spannerkontrollfahrt", True, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "EditUPR", False, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "EditProfilBild", False, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "AenderKontur", False, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "EditOnOff", False, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "LoescheBearbeitung", False, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "NeueBearbeitung", False, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "NeueEinzelBearbeitung", False, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "DupliziereKontur", False, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "CalcBearbeitungsFormel", False, StyleIcons.DefIconNames.NULL)
                    .addUserFkt("ProfilBearb", "EditBearbeitungsFormel", False, StyleIcons.DefIconNames.NULL)
                Catch ex As Exception

                End Try
            End With

            Try
                ' Every display column is locked. Only when cFormel is set do visible columns get
                ' FetchStyle, which makes the grid ask for a per-cell style. WKZ, BEZEICHNUNG and
                ' BNR are excluded, and the comparison ignores case because DataField is
                ' upper-cased.
                For Each c In grid.Splits(0).DisplayColumns
                    c.Locked = True
                    If cFormel IsNot Nothing Then
                        If c.Visible Then
                            Select Case c.DataColumn.DataField.ToUpper
                                Case "WKZ", "BEZEICHNUNG", "BNR"
                                Case Else
                                    c.FetchStyle = True
                            End Select
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try

            Try
                ' The three ID columns share one Try. If the first lookup fails, the others stay
                ' visible.
                grid.Splits(0).DisplayColumns("IDParameter").Visible = False
                grid.Splits(0).DisplayColumns("IDProfilName").Visible = False
                grid.Splits(0).DisplayColumns("IDBearbeitung").Visible = False
            Catch ex As Exception
            End Try


            Try
                ' The default of True is passed to getVisibleUserRights. If resG is Nothing, the
                ' exception leaves the column's visibility unchanged.
                grid.Splits(0).DisplayColumns("Bezeichnung").Visible = resG.getVisibleUserRights("Bezeichnung", True)
            Catch ex As Exception
            End Try

            Try
                ' Beschreibung may not be in the source table. The IndexOf check skips it instead
                ' of throwing.
                Dim iCol = grid.Columns.IndexOf("Beschreibung")
                If iCol >= 0 Then
                    grid.Splits(0).DisplayColumns("Beschreibung").Visible = resG.getVisibleUserRights("Beschreibung", True)
                End If
            Catch ex As Exception
            End Try

            Try
            Catch ex As Exception
            End Try

            Try
            Catch ex As Exception
            End Try

            ' Updates are allowed at grid level, but every display column was locked above, so
            ' Locked decides which cells can be edited. FetchRowStyles turns on row-level style
            ' requests.
            grid.AllowUpdate = True
            grid.AllowUpdateOnBlur = True
            grid.AllowAddNew = False
            grid.AllowColMove = False
            grid.AllowDelete = False
            grid.FetchRowStyles = True
        Catch ex As Exception
        End Try
        ' Runs even when the setup above failed partway.
        Try
            getFilter()

        Catch ex As Exception

        End Try
        Try
            ' DataView.Count counts the rows left after any RowFilter. For example, 12 filtered
            ' rows give "12 " followed by the caption text from resG.
            grid.Caption = CStr(gridViewTab.Count) & " " & resG.GetCaptionText("Bearbeitungen")
        Catch ex As Exception
        End Try
        Try
            editOnOff()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the profile-header table inverted, so fields appear as rows. Only a fixed set of
    ''' fields is shown, and every cell is locked and cannot take focus.
    ''' </summary>
    Private Sub refreshGridKopf()

        Dim c As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Try
            gridViewKopf = dsProfilListe.Tables(sProfilListe).DefaultView
            gridViewKopf.Sort = "Profilname"
            gridKopf.DataSource = gridViewKopf
            gridKopf.DataMember = ""

            gridKopf.Rebind(False)
            gridKopf.MultiLineExtendColumns()

            gridKopf.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            gridKopf.BackColor = Color.FloralWhite
            gridKopf.Caption = ""
            gridKopf.Splits(0).Caption = ""

            gridKopf.Style.BackColor = Color.WhiteSmoke
            gridKopf.Style.BackColor2 = Color.White
            gridKopf.Style.Trimming = StringTrimming.EllipsisCharacter
            gridKopf.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.NoWrap

            If resGKopf IsNot Nothing Then
                resGKopf.close()
                resGKopf = Nothing
            End If
            ' Inverted view lists each field on its own row, which suits a header where only one
            ' profile is filtered in below.
            gridKopf.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Inverted

            ' This call has no inner Try. If the constructor throws, the outer Catch skips all
            ' column setup and resGKopf stays Nothing.
            resGKopf = New clsGridRes(resF, Me, gridKopf, "ProfilBearbKopf", "Profildaten", True, True)

            ' All columns are hidden first so that only the named ones below are shown. If one
            ' named column is missing, the remaining lines of that block are skipped.
            For Each c In gridKopf.Splits(0).DisplayColumns
                c.Visible = False
            Next

            Try
                gridKopf.Splits(0).DisplayColumns("Profilhersteller").Visible = True
                gridKopf.Splits(0).DisplayColumns("Profilhersteller").Locked = True
                gridKopf.Splits(0).DisplayColumns("ProfilHersteller").AllowFocus = False
                gridKopf.Splits(0).DisplayColumns("Profilname").Visible = True
                gridKopf.Splits(0).DisplayColumns("Profilname").Locked = True
                gridKopf.Splits(0).DisplayColumns("ProfilName").AllowFocus = False
                gridKopf.Splits(0).DisplayColumns("Bezeichnung").Visible = True
                gridKopf.Splits(0).DisplayColumns("Rohlaenge").Visible = True
                gridKopf.Splits(0).DisplayColumns("Rohlaenge").AllowFocus = False
                gridKopf.Splits(0).DisplayColumns("ProfilBreite").Visible = True
                gridKopf.Splits(0).DisplayColumns("ProfilHoehe").Visible = True
            Catch ex As Exception
            End Try

            Try
                ' With the visible set chosen above, Rohlaenge is the only visible field outside
                ' the exclusion list. So when cFormel is set, only Rohlaenge gets FetchStyle.
                For Each c In gridKopf.Splits(0).DisplayColumns
                    c.Locked = True
                    c.AllowFocus = False
                    If cFormel IsNot Nothing Then
                        If c.Visible Then
                            Select Case c.DataColumn.DataField.ToUpper
                                Case "PROFILBREITE", "PROFILHOEHE", "UEBERSCHLAG", "PROFILNAME", "PROFILHERSTELLER", "BEZEICHNUNG"
                                Case Else
                                    c.FetchStyle = True
                            End Select
                        End If
                    End If
                    Try
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try

            gridKopf.AllowUpdate = True
            gridKopf.AllowUpdateOnBlur = True
            gridKopf.AllowAddNew = False
            gridKopf.AllowColMove = False
            gridKopf.AllowDelete = False
            gridKopf.FetchRowStyles = True
        Catch ex As Exception

        End Try

        Try
            ' Filters the shared default view down to one profile. For example, idProfil "42"
            ' gives "IDProfilName=42", and an empty idProfil shows every row. This runs even if
            ' the setup failed.
            If idProfil <> "" Then
                gridViewKopf.RowFilter = "IDProfilName=" & idProfil
            Else
                gridViewKopf.RowFilter = ""
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Binds the parameter table sorted by IDParameterName, rebuilds resGPara and shows Wert plus
    ''' the columns the user's rights allow. It then calls refreshPara(-1) whether or not the setup
    ''' succeeded.
    ''' </summary>
    Private Sub refreshGridPara()

        Dim cC As C1.Win.C1TrueDBGrid.C1DisplayColumn

        Try
        Catch ex As Exception
        End Try
        Try
            gridViewPara = dsProfPara.Tables(qProfPara).DefaultView
            gridViewPara.Sort = "IDParameterName"
            gridPara.DataSource = gridViewPara
            gridPara.DataMember = ""

            gridPara.Rebind(False)
            gridPara.MultiLineExtendColumns()

            gridPara.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            gridPara.BackColor = Color.FloralWhite
            gridPara.Caption = ""
            gridPara.Splits(0).Caption = ""

            gridPara.Style.BackColor = Color.WhiteSmoke
            gridPara.Style.BackColor2 = Color.White
            gridPara.Style.Trimming = StringTrimming.EllipsisCharacter
            gridPara.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.NoWrap

            ' The old resource object is closed before the new one is made, the same way as in the
            ' other two grids.
            If resGPara IsNot Nothing Then
                resGPara.close()
                resGPara = Nothing
            End If

            For Each cC In gridPara.Splits(0).DisplayColumns
                cC.Style.Trimming = StringTrimming.EllipsisCharacter
                cC.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.NoWrap
            Next

            resGPara = New clsGridRes(resF, Me, gridPara, "ProfilBearbPara", "Profildaten", True, True)
            ' calcValue is set to None for this grid only. The other two grids keep whatever the
            ' constructor set.
            resGPara.calcValue = clsGridRes.calcValueType.None

            gridPara.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Normal

            ' Hides, locks and unfocuses every column. Wert is the only column that is always
            ' shown again; the others depend on getVisibleUserRights with a default of True.
            For Each cC In gridPara.Splits(0).DisplayColumns
                cC.Visible = False
                cC.AllowFocus = False
                cC.Locked = True
            Next

            Try
                gridPara.Splits(0).DisplayColumns("Parametername").Locked = True
                gridPara.Splits(0).DisplayColumns("Parametername").Visible = resGPara.getVisibleUserRights("Parametername", True)
            Catch ex As Exception

            End Try

            Try
                gridPara.Splits(0).DisplayColumns("Wert").Visible = True
                ' FetchStyle on Wert still applies per cell, even though row styles are turned off
                ' for this grid further below.
                gridPara.Splits(0).DisplayColumns("Wert").FetchStyle = True
                gridPara.Splits(0).DisplayColumns("Zusatzbemerkung").Visible = resGPara.getVisibleUserRights("Zusatzbemerkung", True)
            Catch ex As Exception

            End Try

            Try
                gridPara.Splits(0).DisplayColumns("Bezeichnung").Visible = resGPara.getVisibleUserRights("Bezeichnung", True)
                gridPara.Splits(0).DisplayColumns("Bezeichnung").Locked = True
            Catch ex As Exception

            End Try

            Try
                gridPara.Splits(0).DisplayColumns("Dim").Visible = resGPara.getVisibleUserRights("Dim", True)
                gridPara.Splits(0).DisplayColumns("Dim").Locked = True
            Catch ex As Exception

            End Try

            gridPara.AllowUpdate = True
            gridPara.AllowUpdateOnBlur = True
            gridPara.AllowAddNew = False
            gridPara.AllowColMove = False
            gridPara.AllowDelete = False
            ' Unlike the other two grids, row-level style requests are off here.
            gridPara.FetchRowStyles = False
        Catch ex As Exception
        End Try
        Try
            ' Called with -1 after the setup, in its own Try.
            refreshPara(-1)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmBearbeitungen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub

    ''' <summary>
    ''' Key handling is done on KeyUp, which runs after the grids have processed the key.
    ''' </summary>
    Private Sub frmBearbeitungen_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp


        Try
            ' Tab moves focus only when no grid is editing. From grid it goes to gridPara, and
            ' from anywhere else it goes to grid, so Tab never moves focus to gridKopf.
            If e.KeyCode = Keys.Tab Then
                If Not grid.EditActive And
                   Not gridKopf.EditActive And
                   Not gridPara.EditActive Then
                    If grid.Focused Then
                        gridPara.Focus()
                    Else
                        grid.Focus()
                    End If
                End If
            End If

            ' Escape leaves the form only if flagLeaveMenuEsc is positive and no grid is editing.
            ' It calls doEinricht and editDone, shows the profile list, and then hides this form.
            If e.KeyCode = Keys.Escape Then
                If flagLeaveMenuEsc > 0 Then
                    If Not grid.EditActive And
                       Not gridKopf.EditActive And
                       Not gridPara.EditActive Then
                        e.Handled = True
                        doEinricht(0, 0, "")
                        editDone()
                        fProfListe.showListe()
                        Me.Hide()
                        e.Handled = True
                    End If
                End If
            End If
            ' If a cell is being edited, a Right arrow key is queued. SendKeys.Send does not wait,
            ' so the Update and UpdateData calls below run before that key is processed.
            If e.KeyCode = Keys.Return Then
                e.Handled = True
                If grid.EditActive Or gridKopf.EditActive Or gridPara.EditActive Then
                    SendKeys.Send("{RIGHT}")
                End If
                ' All three grids are repainted and their pending edits written back to the
                ' source, no matter which grid had focus.
                grid.Update()
                grid.UpdateData()
                gridKopf.Update()
                gridKopf.UpdateData()
                gridPara.Update()
                gridPara.UpdateData()
            End If
        Catch ex As Exception
        End Try


    End Sub


    Private Sub frmBearbeitungen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Public entry point that delegates to refreshFrm. Any exception is swallowed.
    ''' </summary>
    Public Sub rebind()
        Try
            refreshFrm()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub frmBearbeitungen_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' There is no Try here, so an exception from updateBearb reaches the menu's click dispatch.
    ''' </summary>
    Private Sub mnuRefresh_Click(sender As Object, e As EventArgs) Handles mnuRefresh.Click
        updateBearb(0, 0, False)
    End Sub

    ''' <summary>
    ''' A formula overrun while a cell was styled asks for the header or parameter grid to be
    ''' rebuilt; this is done here, outside the grid's paint.
    ''' </summary>
    Private Sub tmrRefresh_Tick(sender As Object, e As EventArgs) Handles tmrRefresh.Tick
        Try
            ' Each flag is cleared before its rebuild. If the rebuild sets the flag again, a later
            ' tick handles it instead of losing it.
            If bRefreshGridKopf Then
                bRefreshGridKopf = False
                refreshGridKopf()
            End If
            If bRefreshGridPara Then
                bRefreshGridPara = False
                refreshGridPara()
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
