' Connects the editor form's main menu, the context menus of its grids and the Alt+arrow keys to
' the form's editing routines, and opens and closes the form. ShowMenue is the entry point when
' the form is shown: it reconnects if needed, shows one of four table views chosen by menu
' checkmarks, can filter the profiles, and reapplies menu, edit and resize settings. Menus read
' shared state: mnuEditOnOff.Checked for edit mode, the checkmarks of the service, formula and
' macro-name tables, and aktEditGrid for the focused grid. Each time a context menu opens, it
' works out again which items to show from that state and from the grids' row counts. When the
' user closes the form, it is only hidden; CloseForm must hide it first so that the real close can
' go through.
Imports System.Data.OleDb
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain
Imports valroLix

Partial Friend Class frmEditConvertData
    Inherits System.Windows.Forms.Form

    '#######################################################
    '#                                                     #
    '#     Festlegung Userfunktionen                       #
    '#                                                     #
    '#######################################################

#Region "Konstruktor"
    ''' <summary>
    ''' cBase is created before initForm runs, because initForm takes its path from cBase.appPath();
    ''' swapping the two lines would make that call on Nothing.
    ''' </summary>
    Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        cBase = New clsAppData() ' wird aus der .xx.exe aufgerufen
        Call initForm(cBase.appPath())

    End Sub
#End Region

#Region "Form Settings"

    ''' <summary>
    ''' Keep the order of this list: entry n is the text of LOCAL_TEXTID member n (zero-based, entry
    ''' 29 is HINT_INTERNALERR, the internal-error text), so inserting or removing an entry shifts
    ''' every later position. %s marks where a value goes into the text.
    ''' </summary>
    Private Local_Text() As String = {"Profilliste", "AV-Bearbeitungen", _
                        "Bearbeitungskonvertierungstabelle", "Formeltabelle", "Makronamentabelle", _
                        "Neues Profil einfügen", "Neue AV-Bearbeitung einfügen", "Neue Maschinenbearbeitung einfügen", _
                        "Profil mit Konvertierungsdaten kopieren nach:", "AV-Bearbeitungen mit Maschinenbearbeitungen kopieren nach:", _
                        "Maschinenbearbeitung %s kopieren nach:", "%s Maschinenbearbeitung(en) duplizieren", _
                        "Profil %s umbenennen in:", "AV-Bearbeitung(e)n) %s umbenennen in:", _
                        "Umbenennen %s", "Neuen Makronamen vergeben:", "Neue Formel anlegen:", " %s wirklich löschen ?", "Profil(e)", _
                        "AV-Bearbeitung(en)", "Maschinenbearbeitung(en)", "Makro(s)", "Formel(n)", "eingefügt", "umbenannt", "gelöscht", _
                         " %s existiert schon!!", "Änderungen übernehmen?", "Tabelle/Daten nicht gefunden! <%s>", "Interner Fehler / Funktion nicht möglich! (siehe Details)", _
                     "Verbindung zu <%s> erstellt", "Keine Konvertierungsdatenbank vorhanden", "Fehlende Parameterübergabe: %s", _
                      "Bitte Restart Applikation zur Reorganisation der Datenbank ausführen. (empfohlen)"}

    Private WithEvents FormSettings As clsMySettings
    Private WithEvents ProjSettings As clsMySettings
    ''' <summary>
    ''' CloseForm closes ResF only if it was set, so it may still be Nothing when the form closes.
    ''' </summary>
    Private WithEvents ResF As ProjNetMain.clsFormRes

#End Region


#Region "Programm Haupt-Steuerung"
    '#############################################
    '#  Initalisierung / Ende                    #
    '#############################################

    Public Sub ShowMenue(Optional ByVal applPath As String = Nothing, Optional ByVal selProfile As String = "", Optional ByVal selColor As String = "", Optional ByVal showMaximized As Boolean = False)
        ' The wait cursor is set before the Try block, so the Finally block puts the default
        ' cursor back even when an exception is caught.
        Me.Cursor = Cursors.WaitCursor
        Try
            'befund Dateiname für ini-Initialisation, wichtig: applPath ansonsten wird es vom cBaseoApplPath genommen
            If applPath IsNot Nothing Then
                ' Reconnects only when the passed path differs from aktAppPath or no connection
                ' exists yet. With the same path and an open connection, the existing connection
                ' is kept. If applPath is Nothing, this whole check is skipped and the current
                ' connection stays.
                If aktAppPath <> applPath Or aktConn Is Nothing Then
                    Call initDBConnection(applPath)
                End If
            End If

            ' The views are tried in a fixed order: service tables, then formulas, then macro
            ' names, then the default AV view for the current profile row. If more than one
            ' checkmark were set, the first one in this order wins.
            If mnuServiceTab.Checked Then
                'Serice-Tables für Profile, AV-Bearbeitungen etc...
                Call toggleServiceTable()
            ElseIf mnuFormelTab.Checked Then
                'AddtionalTable für Formel
                Call toggleFormelTable()
            ElseIf mnuMacroNameTab.Checked Then
                'AddtionalTable für Makroname
                Call toggleMacroNameTable()
            Else
                'show default
                Call showAVBearb(gridProfile.Row)
            End If

            ' A profile filter is set only when a profile or a colour is given. With both defaults
            ' ("" and ""), the filters the grids already have are left as they are.
            If selProfile.Length > 0 Or selColor.Length > 0 Then
                'callBy ModifikationsVDateien
                Call delTabfilter("")
                ' Existing filters are cleared first, so the new profile/colour filter is not
                ' combined with filters left from an earlier call.
                Call setTabProfilFilter(Me.gridProfile, selProfile, selColor)
            End If

            ' These three settings run after the view is chosen and no matter which view it is, so
            ' a different view never leaves stale menu, edit or resize states. Resizing is locked
            ' whenever cBase.LockResize is non-zero.
            Call setMnuVisible(showMaximized)
            Call setEditEnable(mnuEditOnOff.Checked)
            Call setFieldSizingLocked(cBase.LockResize <> 0)


        Catch ex As Exception
            ' The tag " <CONV:10>" is appended to the internal-error text so that this report can
            ' be told apart from other internal errors.
            Call cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:10>")

        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Errors while closing ResF or the connection are swallowed, so the form is hidden and closed
    ''' even if releasing them fails.
    ''' </summary>
    Public Sub CloseForm()
        Try
            If ResF IsNot Nothing Then ResF.close()
            If aktConn IsNot Nothing Then
                aktConn.Close()
                aktConn.Dispose()
            End If
        Catch ex As Exception
        End Try

        ' Visible is set to False before Close, because frm_FormClosing cancels a user close only
        ' while the form is visible. A close from code also reports UserClosing, so without this
        ' line the form would just hide again.
        Me.Visible = False
        Me.Close()
    End Sub

    Private Sub mnuDelFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelFilter.Click
        ' alle Filter löschen
        Call delTabfilter("")
    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        ' aktuelle Tabelle aktualisieren; hier wird die Konsistenzprüfung aktiviert
        Call refreshForm(0)
    End Sub


    ''' <summary>
    ''' Passes the opposite of the current checkmark, so each click switches edit mode. ShowMenue
    ''' passes the checkmark unchanged, which applies the current mode again.
    ''' </summary>
    Private Sub mnuEditOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditOnOff.Click
        Call setEditEnable(Not mnuEditOnOff.Checked)
    End Sub


    Private Sub mnuServiceTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServiceTab.Click
        Call toggleServiceTable()
    End Sub

    Private Sub mnuMacroNameTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMacroNameTab.Click
        Call toggleMacroNameTable()
    End Sub

    Private Sub mnuFormelTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormelTab.Click
        Call toggleFormelTable()
    End Sub

    ''' <summary>
    ''' Any exception from closeInternal is swallowed, so the Exit item never shows an error.
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            Call closeInternal()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' A user close while the form is visible is cancelled and turned into Hide, so the instance
    ''' stays alive for the next ShowMenue call. Other close reasons, such as Windows shutting down,
    ''' are not cancelled.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing AndAlso Me.Visible Then
                e.Cancel = True
                Me.Hide()
            End If
        Catch ex As Exception

        End Try
    End Sub


#End Region


#Region "ContexMenue Steurung"
    '#######################################################
    '#       Context Menue                                 #
    '#######################################################
    Private Sub cMnuDelFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuProfilDelFilter.Click, cMnuAVBearbDelFilter.Click, cMnuConvDataDelFilter.Click, cMnuAdditionalTabDelFilter.Click

        ' One handler serves four filter items and picks its grid by the item's Name string. If an
        ' item is renamed in the designer, it matches no case and its click does nothing.
        Try
            Dim mnuTmp As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

            Select Case mnuTmp.Name
                Case "cMnuProfilDelFilter"
                    Call delTabFilterAt(gridProfile)
                Case "cMnuAVBearbDelFilter"
                    Call delTabFilterAt(gridAVBearb)
                Case "cMnuConvDataDelFilter"
                    Call delTabFilterAt(gridConvertData)
                ' The shared filter item of the extra table clears the formula grid or the
                ' macro-name grid, depending on which view is checked. If neither is checked,
                ' nothing is cleared.
                Case "cMnuAdditionalTabDelFilter"
                    If mnuFormelTab.Checked Then
                        Call delTabFilterAt(gridFormeln)
                    ElseIf mnuMacroNameTab.Checked Then
                        Call delTabFilterAt(gridMacroName)
                    End If
            End Select

        Catch ex As Exception
        End Try

    End Sub


    Private Sub cMnuProfilDelLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuProfilDelLine.Click
        ' löschen ausgewählte Profil
        Call deleteSelectProfil()
    End Sub

    ''' <summary>
    ''' Two menu items, "delete all" in the convert-data menu and in the extra-table menu, both go
    ''' to the same profile-list deletion.
    ''' </summary>
    Private Sub cMnuProfilDelList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuConvDataDelAll.Click, cMnuAdditionalTabDelKonvert.Click
        ' alle Profile aus Service-Tabelle löschen
        Call deleteProfilList()
    End Sub

    Private Sub cMnuProfilAddNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuProfilAddNew.Click
        ' neue Profile in Service-Tabelle anlegen
        Call addNewProfil()
    End Sub
    Private Sub cMnuProfilRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuProfilRename.Click
        ' ausgewähltes Profil umbenennen
        Call renameSelectProfil()
    End Sub
    Private Sub cMnuProfileCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuProfileCopy.Click
        Call copySelectProfil()
    End Sub

    Private Sub cMnuAVBearbDelLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAVBearbDelLine.Click
        Call deleteSelectAVBearb()
    End Sub
    Private Sub cMnuAVBearbRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAVBearbRename.Click
        ' ausgewählte AV-Bearbeitung umbenennen
        Call renameSelectAVBearb()
    End Sub
    Private Sub cMnuAVBearbCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAVBearbCopy.Click
        ' ausgewählte AV-Bearbeitung kopieren
        Call copySelectAVBearb()
    End Sub

    Private Sub cMnuAVBearbCopyToSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAVBearbCopyToSelect.Click
        Call copyAVBearbToSelectedProfil()
    End Sub

    Private Sub cMnuAVBearbAddNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAVBearbAddNew.Click
        ' neue AV-Bearbeitung anlegen
        Call addNewAVBearb()
    End Sub

    Private Sub cMnuAVBearbCopyToProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAVBearbCopyToProfile.Click
        ' kopiert AV-Bearbeitung
        Call copyAVBearbToProfil()
    End Sub

    Private Sub cMnuConvDataDelLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuConvDataDelLine.Click
        Call deleteSelectMaschBearb()
    End Sub

    Private Sub cMnuConvDataAddNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuConvDataAddNew.Click
        ' neue Maschinenbearbeitung anlegen
        Call addNewMaschBearb()
    End Sub
    Private Sub cMnuConvDataCopyToBearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuConvDataCopyToBearb.Click
        ' ausgewählte Maschinenbearbeitungn kopieren
        Call copySelectMaschBearb()
    End Sub
    Private Sub cMnuConvDataCopyToAVBearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuConvDataCopyToAVBearb.Click
        ' selectierte Maschinen-Bearbeitung (n) kopieren
        Call copyMaschBearbToAVBearb()
    End Sub

    Private Sub cMnuFormlnDelelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAdditionalTabDelFormel.Click
        Call deleteSelectFormel()
    End Sub
    Private Sub cMnuMakroNameDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAdditionalTabDelMacroName.Click
        Call deleteSelectMacroName()
    End Sub

    ''' <summary>
    ''' Visibility is worked out again on every open. Adding or copying into an AV operation needs
    ''' at least one AV row; copying to an operation needs a convert-data row. For example, with
    ''' edit mode on, the service table off, 3 AV rows and 0 data rows, AddNew and CopyToAVBearb are
    ''' shown and CopyToBearb is hidden.
    ''' </summary>
    Private Sub cMnuConvData_Opened(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuConvData.Opened
        Try
            cMnuConvDataAddNew.Visible = mnuEditOnOff.Checked And Not mnuServiceTab.Checked And gridAVBearb.RowCount > 0
            cMnuConvDataCopyToAVBearb.Visible = mnuEditOnOff.Checked And Not mnuServiceTab.Checked And gridAVBearb.RowCount > 0
            cMnuConvDataCopyToBearb.Visible = mnuEditOnOff.Checked And Not mnuServiceTab.Checked And gridConvertData.RowCount > 0

            cMnuConvDataDelLine.Visible = mnuEditOnOff.Checked
            ' "Delete all" appears only in the service-table view and only in edit mode. Deleting
            ' a single line needs edit mode alone.
            cMnuConvDataDelAll.Visible = mnuEditOnOff.Checked And mnuServiceTab.Checked

        Catch : End Try
    End Sub

    ''' <summary>
    ''' A new AV operation needs at least one profile row to belong to. Copy, rename and the copy-to
    ''' items need an existing AV row. Deleting a line needs edit mode alone.
    ''' </summary>
    Private Sub cMnuAVBearb_Opened(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAVBearb.Opened
        Try
            cMnuAVBearbAddNew.Visible = mnuEditOnOff.Checked And gridProfile.RowCount > 0
            cMnuAVBearbCopy.Visible = mnuEditOnOff.Checked And gridAVBearb.RowCount > 0
            cMnuAVBearbDelLine.Visible = mnuEditOnOff.Checked
            cMnuAVBearbCopyToProfile.Visible = mnuEditOnOff.Checked And gridAVBearb.RowCount > 0
            cMnuAVBearbRename.Visible = mnuEditOnOff.Checked And gridAVBearb.RowCount > 0
            cMnuAVBearbCopyToSelect.Visible = mnuEditOnOff.Checked And gridAVBearb.RowCount > 0

        Catch : End Try
    End Sub

    ''' <summary>
    ''' Adding and deleting profiles need only edit mode. Copying and renaming need at least one
    ''' profile row.
    ''' </summary>
    Private Sub cMnuProfile_Opened(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuProfile.Opened
        Try
            cMnuProfilAddNew.Visible = mnuEditOnOff.Checked
            cMnuProfilDelLine.Visible = mnuEditOnOff.Checked

            cMnuProfileCopy.Visible = mnuEditOnOff.Checked And gridProfile.RowCount > 0
            cMnuProfilRename.Visible = mnuEditOnOff.Checked And gridProfile.RowCount > 0

        Catch : End Try
    End Sub

    ''' <summary>
    ''' The same routine handles new and copy: False creates a new macro name, and True, used by the
    ''' copy item, copies the selected one.
    ''' </summary>
    Private Sub cMnuAdditionalAddMacro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAdditionalAddMacro.Click
        Call addNewMacroName(False)
    End Sub
    Private Sub cMnuAdditionalRenMacro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAdditionalRenMacro.Click
        Call renameMacroName()
    End Sub
    Private Sub cMnuAdditionalCopyMacro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAdditionalCopyMacro.Click
        Call addNewMacroName(True)
    End Sub
    Private Sub cMnuAdditionalNewFormel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAdditionalNewFormel.Click
        ' As with macro names, False creates a new formula and True, used by the copy item, copies
        ' the selected one.
        Call addNewFormel(False)
    End Sub
    Private Sub cMnuAdditionalRenFormel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAdditionalRenFormel.Click
        Call renameFormel()
    End Sub
    Private Sub cMnuAdditionalCopyFormel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAdditionalCopyFormel.Click
        Call addNewFormel(True)
    End Sub

    ''' <summary>
    ''' The formula branch and the macro-name branch mirror each other. The new, rename and copy
    ''' items follow the visibility of the delete item, so all four appear only in edit mode with
    ''' the grid visible. The filter item needs only the visible grid, so it also shows in read-only
    ''' mode. If neither view is checked, every item keeps the visibility it had before.
    ''' </summary>
    Private Sub cMnuAdditionalTab_Opened(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAdditionalTab.Opened
        Try
            If mnuFormelTab.Checked Then
                cMnuAdditionalTabDelFormel.Visible = mnuEditOnOff.Checked And gridFormeln.Visible

                cMnuAdditionalNewFormel.Visible = cMnuAdditionalTabDelFormel.Visible
                cMnuAdditionalRenFormel.Visible = cMnuAdditionalTabDelFormel.Visible
                cMnuAdditionalCopyFormel.Visible = cMnuAdditionalTabDelFormel.Visible

                cMnuAdditionalTabDelMacroName.Visible = False
                cMnuAdditionalAddMacro.Visible = False
                cMnuAdditionalRenMacro.Visible = False
                cMnuAdditionalCopyMacro.Visible = False

                cMnuAdditionalTabDelFilter.Visible = gridFormeln.Visible

                cMnuAdditionalTabDelKonvert.Visible = False
            ElseIf mnuMacroNameTab.Checked Then
                cMnuAdditionalTabDelFormel.Visible = False
                cMnuAdditionalNewFormel.Visible = False
                cMnuAdditionalRenFormel.Visible = False
                cMnuAdditionalCopyFormel.Visible = False

                cMnuAdditionalTabDelMacroName.Visible = mnuEditOnOff.Checked And gridMacroName.Visible
                cMnuAdditionalTabDelFilter.Visible = gridMacroName.Visible

                cMnuAdditionalAddMacro.Visible = cMnuAdditionalTabDelMacroName.Visible
                cMnuAdditionalRenMacro.Visible = cMnuAdditionalTabDelMacroName.Visible
                cMnuAdditionalCopyMacro.Visible = cMnuAdditionalTabDelMacroName.Visible
                cMnuAdditionalTabDelKonvert.Visible = False
            End If


        Catch : End Try

    End Sub

#End Region

    ''' <summary>
    ''' Alt+Right moves through the grids Profile → AV → ConvertData → Profile, and Alt+Left goes
    ''' the other way. In the service-table view, both keys always go to the convert-data grid.
    ''' </summary>
    Private Sub frmEditConvertData_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.Alt Then
                ' alt + cursor
                If e.KeyCode = Keys.Right OrElse e.KeyCode = Keys.Left Then
                    If mnuServiceTab.Checked Then
                        Call gridShowSelect(gridConvertData, True)
                    Else
                        ' In the formula and macro-name views, the keys move nothing, but they are
                        ' still marked as handled below.
                        If mnuFormelTab.Checked Or mnuMacroNameTab.Checked Then
                        ElseIf e.KeyCode = Keys.Right Then
                            ' aktEditGrid is compared with the table-name constants. If its value
                            ' matches none of them, the selection stays where it is.
                            Select Case aktEditGrid
                                Case dsConvertProfilTabName
                                    Call gridShowSelect(gridAVBearb, True)
                                Case dsConvertAVBearbTabName
                                    Call gridShowSelect(gridConvertData, True)
                                Case dsConvertDataTabName
                                    Call gridShowSelect(gridProfile, True)
                            End Select

                        Else
                            Select Case aktEditGrid
                                Case dsConvertProfilTabName
                                    Call gridShowSelect(gridConvertData, True)
                                Case dsConvertAVBearbTabName
                                    Call gridShowSelect(gridProfile, True)
                                Case dsConvertDataTabName
                                    Call gridShowSelect(gridAVBearb, True)
                            End Select

                        End If

                        ' Handled is set only outside the service-table view, so in that view the
                        ' key event goes on to further processing after the grid changes.
                        e.Handled = True
                    End If

                End If

            End If

        Catch : End Try
    End Sub

End Class
