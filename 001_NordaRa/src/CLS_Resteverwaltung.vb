''' <summary>
''' A Windows Forms form for managing leftover pieces (Reste): it lists them in a grid filtered by
''' profile and colour, and lets the user add, edit the length of, delete and unplan them. Load
''' fills the toolbar combos, restores the last profile, colour and column widths from the registry
''' settings, builds the grid columns and then calls UpdateDGV. The shared _profil object carries
''' the current profile header and colour. UpdateDGV uses it as the query filter, and the add/edit
''' dialog receives it. Handlers that fire while Load is still running are held back by _Loaded, and
''' UpdateResteverwaltung lets other code trigger a refresh through UpdateDGV_Sub.
''' </summary>
Public Class CLS_Resteverwaltung
    ''' <summary>
    ''' Holds the header of the selected profile plus the current colour. UpdateDGV passes its Name
    ''' and Profilfarbe to CLS_Rest.GetReste, and TSB_Add_Click passes them to AddResteToDatabase.
    ''' Selecting "Alle Reste" replaces it with a fresh CLS_Profil.
    ''' </summary>
    Private _profil As New CLS_Profil
    ''' <summary>
    ''' Stays False until the end of Load, so the combo and column-width handlers raised during
    ''' setup neither reload the grid nor overwrite the stored widths.
    ''' </summary>
    Private _Loaded As Boolean

#Region "Form Ini"
    Public Sub New()
        InitializeComponent()
    End Sub
#End Region

#Region "Steuerung"
    Private Sub CLS_Resteverwaltung_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Me.ToolStrip1.Renderer = New ToolStripProfessionalRenderer(New CustomColorTable)

        Me.TSL_Profil.Text = Texte("Profil")
        Me.TSL_Farbe.Text = Texte("Farbe")
        Me.TSB_Refresh.Text = Texte("Anzeige aktualisieren")
        Me.TSB_Add.Text = Texte("Rest(e) hinzufügen")
        Me.TSB_Delete.Text = Texte("Rest(e) löschen")
        Me.TSB_Edit.Text = Texte("Rest: Länge ändern")
        Me.TSB_VerplanungAufheben.Text = Texte("Verplanung aufheben")
        Try
            ' Each key returned by GetProfilNames becomes one combo entry, and "Alle Reste" is
            ' appended last. The last profile saved by TSC_Profil_SelectedIndexChanged is restored
            ' if it is still offered; otherwise the first entry is used.
            Dim P_detailed = CLS_Profil.GetProfilNames(Settings.Path_Profil)
            Me.TSC_Profil.Items.Clear()
            For Each Member In P_detailed
                Me.TSC_Profil.Items.Add(Member.Key)
            Next Member
            Me.TSC_Profil.Items.Add(Texte("Alle Reste"))
            If Me.TSC_Profil.Items.Count > 0 Then
                Dim Last_Selected = GetSetting(Application.ProductName, "Settings", "LastAddedRestProfil")
                If Me.TSC_Profil.Items.Contains(Last_Selected) Then
                    Me.TSC_Profil.Text = Last_Selected
                Else
                    Me.TSC_Profil.Text = CStr(Me.TSC_Profil.Items(0))
                End If
            End If
            ' The colour list depends on the profile text just chosen. Any exception in this block
            ' is only printed to debug output, and Load carries on with whatever the combos hold
            ' by then.
            Me.TSC_Farbe.Items.Clear()
            For Each member In CLS_Rest.GetFarben(Me.TSC_Profil.Text)
                Me.TSC_Farbe.Items.Add(member)
            Next member
        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try
        ' The saved colour is applied even if it is not in the list. TSC_Farbe_TextChanged then
        ' copies it into _profil.
        Me.TSC_Farbe.Text = GetSetting(Application.ProductName, "Settings", "LastAddedRestFarbe")

        Me.DGV.Columns.Clear()
        Me.DGV.Columns.Add("ID", Texte("ID"))
        ' Each width comes from its own setting with "200" as the default. These keys are the ones
        ' DGV_ColumnWidthChanged writes.
        Me.DGV.Columns("ID").Width = CInt(GetSetting(Application.ProductName, "Settings", "DGV.ID.Width", "200"))
        Me.DGV.Columns.Add("ProfilName", Texte("ProfilName"))
        Me.DGV.Columns("ProfilName").Width = CInt(GetSetting(Application.ProductName, "Settings", "DGV.ProfilName.Width", "200"))
        Me.DGV.Columns.Add("ProfilFarbe", Texte("ProfilFarbe"))
        Me.DGV.Columns("ProfilFarbe").Width = CInt(GetSetting(Application.ProductName, "Settings", "DGV.ProfilFarbe.Width", "200"))
        Me.DGV.Columns.Add("Laenge", Texte("Länge"))
        Me.DGV.Columns("Laenge").Width = CInt(GetSetting(Application.ProductName, "Settings", "DGV.Laenge.Width", "200"))
        Me.DGV.Columns.Add("VerplantLos", Texte("VerplantLos"))
        Me.DGV.Columns("VerplantLos").Width = CInt(GetSetting(Application.ProductName, "Settings", "DGV.VerplantLos.Width", "200"))
        Me.DGV.Columns.Add("VerplantStabNr", Texte("VerplantStabNr"))
        Me.DGV.Columns("VerplantStabNr").Width = CInt(GetSetting(Application.ProductName, "Settings", "DGV.VerplantStabNr.Width", "200"))
        Me.DGV.Columns.Add("Benutzt", Texte("Benutzt"))
        Me.DGV.Columns("Benutzt").Width = CInt(GetSetting(Application.ProductName, "Settings", "DGV.Benutzt.Width", "200"))
        ' The planning columns are always created but are shown only under a debugger.
        ' DGV_SelectionChanged and TSB_VerplanungAufheben_Click read VerplantLos from the hidden
        ' cells.
        Me.DGV.Columns("VerplantLos").Visible = Debugger.IsAttached
        Me.DGV.Columns("VerplantStabNr").Visible = Debugger.IsAttached
        Me.DGV.Columns("Benutzt").Visible = Debugger.IsAttached
        UpdateDGV()
        ' Other code can raise UpdateResteverwaltung to refresh this grid; it is subscribed only
        ' once setup has finished.
        AddHandler UpdateResteverwaltung, AddressOf UpdateDGV_Sub
        _Loaded = True
    End Sub

    Private Sub TSC_Profil_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles TSC_Profil.SelectedIndexChanged
        Try
            SaveSetting(Application.ProductName, "Settings", "LastAddedRestProfil", Me.TSC_Profil.Text)
            ' "Alle Reste" means no profile filter, so an empty CLS_Profil is used. Any other
            ' entry has its header read into the existing object for E_MachineID.BRALANOR.
            If Me.TSC_Profil.Text = Texte("Alle Reste") Then
                _profil = New CLS_Profil
            Else
                _profil.ReadProfileKopf(Settings.Path_Profil, Me.TSC_Profil.Text, E_MachineID.BRALANOR)
            End If
            If _Loaded Then
                UpdateDGV()
            End If
        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every text change, including each keystroke. Each change saves the colour, puts it
    ''' into _profil and, after Load, reloads the grid.
    ''' </summary>
    Private Sub TSC_Farbe_TextChanged(sender As Object, e As System.EventArgs) Handles TSC_Farbe.TextChanged
        Try
            SaveSetting(Application.ProductName, "Settings", "LastAddedRestFarbe", Me.TSC_Farbe.Text)
            If _profil IsNot Nothing Then
                _profil.Profilfarbe = Me.TSC_Farbe.Text
            End If
            If _Loaded Then UpdateDGV()
        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try
    End Sub

    Private Sub DGV_CellMouseDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DGV.CellMouseDoubleClick
        ' Ignores double-clicks on the header (row index -1) and on the new-row placeholder.
        If e.RowIndex >= 0 AndAlso e.RowIndex <= Me.DGV.Rows.Count - 1 AndAlso Not Me.DGV.Rows(e.RowIndex).IsNewRow Then
            EditRow()
        End If
    End Sub

    ''' <summary>
    ''' Any width change saves all seven widths at once, under the same keys that Load reads.
    ''' </summary>
    Private Sub DGV_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DGV.ColumnWidthChanged
        If _Loaded Then
            SaveSetting(Application.ProductName, "Settings", "DGV.ProfilName.Width", CStr(Me.DGV.Columns("ProfilName").Width))
            SaveSetting(Application.ProductName, "Settings", "DGV.ProfilFarbe.Width", CStr(Me.DGV.Columns("ProfilFarbe").Width))
            SaveSetting(Application.ProductName, "Settings", "DGV.Laenge.Width", CStr(Me.DGV.Columns("Laenge").Width))
            SaveSetting(Application.ProductName, "Settings", "DGV.ID.Width", CStr(Me.DGV.Columns("ID").Width))
            SaveSetting(Application.ProductName, "Settings", "DGV.VerplantLos.Width", CStr(Me.DGV.Columns("VerplantLos").Width))
            SaveSetting(Application.ProductName, "Settings", "DGV.VerplantStabNr.Width", CStr(Me.DGV.Columns("VerplantStabNr").Width))
            SaveSetting(Application.ProductName, "Settings", "DGV.Benutzt.Width", CStr(Me.DGV.Columns("Benutzt").Width))
        End If
    End Sub

    Private Sub TSB_Add_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Add.Click
        Dim frm As New FRM_RestAdd
        ' The dialog receives the same _profil object, with the typed colour already in it. On OK
        ' the entered value is stored under that profile name and colour.
        If _profil IsNot Nothing Then _profil.Profilfarbe = Me.TSC_Farbe.Text
        frm.profil = _profil
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Call CLS_Rest.AddResteToDatabase(_profil.Name, _profil.Profilfarbe, frm.Value)
            Call UpdateDGV()
        End If
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Invoke runs UpdateDGV on the thread that owns the grid and blocks the caller until it
    ''' returns, so the event can be raised from any thread.
    ''' </summary>
    Private Sub UpdateDGV_Sub()
        Dim Calll As New UpdateDGV_Delegate(AddressOf UpdateDGV)
        Call Me.DGV.Invoke(Calll)
    End Sub
    Private Delegate Sub UpdateDGV_Delegate()
    ''' <summary>
    ''' Rebuilds all rows from the database and keeps the selection. For example, if rows with IDs 5
    ''' and 9 are selected and 9 is current, both are selected again after reloading and the current
    ''' cell moves to row 9, provided those IDs are still listed.
    ''' </summary>
    Private Sub UpdateDGV()
        ' Starts disabled. Restoring the selection below raises DGV_SelectionChanged, which
        ' enables the button again if a selected rest is planned.
        Me.TSB_VerplanungAufheben.Enabled = False
        Dim Selectedids As New List(Of Integer)
        Dim actid As Integer = -1
        If Me.DGV.SelectedRows IsNot Nothing AndAlso Me.DGV.SelectedRows.Count > 0 Then
            For Each row As DataGridViewRow In Me.DGV.SelectedRows
                Selectedids.Add(CInt(row.Cells("ID").Value))
            Next row
            actid = CInt(Me.DGV.CurrentRow.Cells("id").Value)
        End If
        Me.DGV.Rows.Clear()
        ' Resets the colour from the combo, which undoes the row colour that EditRow may have put
        ' into _profil.
        _profil.Profilfarbe = Me.TSC_Farbe.Text
        Dim Reste = CLS_Rest.GetReste(_profil.Name, _profil.Profilfarbe, True)
        For Each rest In Reste
            rest.ToDataGridView(Me.DGV)
        Next rest
        ' Refilling the items can move the caret in the colour box while the user is typing, so
        ' its position is put back when the text is still at least that long.
        Dim caretpos As Integer = Me.TSC_Farbe.SelectionStart
        Me.TSC_Farbe.Items.Clear()
        For Each member In CLS_Rest.GetFarben(Me.TSC_Profil.Text)
            Me.TSC_Farbe.Items.Add(member)
        Next member
        If Me.TSC_Farbe.Text.Length >= caretpos Then
            Me.TSC_Farbe.SelectionStart = caretpos
        End If
        For Each row As DataGridViewRow In Me.DGV.Rows
            row.Selected = Selectedids.Contains(CInt(row.Cells("ID").Value))
            If actid >= 0 AndAlso actid = row.Cells("ID").Value Then
                Me.DGV.CurrentCell = row.Cells("ID")
            End If
        Next row
        ' Under "Alle Reste" there is no single profile to add pieces to.
        Me.TSB_Add.Enabled = Me.TSC_Profil.Text <> Texte("Alle Reste")
    End Sub

    Private Sub TSB_Delete_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Delete.Click
        DeleteReste()
    End Sub

    Private Sub TSB_Edit_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Edit.Click
        EditRow()
    End Sub

    ''' <summary>
    ''' Deletes the selected rests after one confirmation. The question is worded for one piece or
    ''' for a count, so with 3 rows selected "{0}" becomes 3. Nothing happens if no row is selected
    ''' or the user answers No.
    ''' </summary>
    Private Sub DeleteReste()
        Dim Selectedids As New List(Of Integer)
        If Me.DGV.SelectedRows IsNot Nothing AndAlso Me.DGV.SelectedRows.Count > 0 Then
            For Each row As DataGridViewRow In Me.DGV.SelectedRows
                Selectedids.Add(CInt(row.Cells("ID").Value))
            Next row
        End If
        If Selectedids.Count = 1 AndAlso MsgBox(Texte("Wollen sie diesen Rest wirklich löschen?"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, Texte("Sicherheitsabfrage")) = MsgBoxResult.Yes Then
            Call CLS_Rest.DeleteReste(Selectedids)
            Call UpdateDGV()
        Else
            If Selectedids.Count > 1 AndAlso MsgBox(Texte("Wollen sie diese {0} Reste wirklich löschen?", Selectedids.Count), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, Texte("Sicherheitsabfrage")) = MsgBoxResult.Yes Then
                Call CLS_Rest.DeleteReste(Selectedids)
                Call UpdateDGV()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works only with exactly one selected row. The header of that row's own profile and its
    ''' colour are loaded into _profil, so the dialog shows the piece's data even under "Alle
    ''' Reste". Afterwards an empty profile is restored in that case so the unfiltered list stays
    ''' unfiltered.
    ''' </summary>
    Private Sub EditRow()
        If Me.DGV.SelectedRows Is Nothing OrElse Me.DGV.SelectedRows.Count <> 1 Then Exit Sub
        Dim frm As New FRM_RestAdd
        If _profil IsNot Nothing Then _profil.ReadProfileKopf(Settings.Path_Profil, CStr(Me.DGV.SelectedRows(0).Cells("ProfilName").Value), E_MachineID.BRALANOR)
        If _profil IsNot Nothing Then _profil.Profilfarbe = CStr(Me.DGV.SelectedRows(0).Cells("ProfilFarbe").Value)
        frm.profil = _profil
        frm.EditMode = True
        ' The rest is built from the grid row's cells. Only Laenge is changed, and Update writes
        ' it back when the user confirms; the grid is reloaded either way.
        Dim Rest As New CLS_Rest(Me.DGV.SelectedRows(0))
        frm.EditValue = Rest.Laenge
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Rest.Laenge = frm.EditValue
            Rest.Update()
        End If
        frm.Dispose()
        If Me.TSC_Profil.Text = Texte("Alle Reste") Then
            _profil = New CLS_Profil
        End If
        Call UpdateDGV()
    End Sub

    Private Sub DGV_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles DGV.PreviewKeyDown
        ' The Delete key in the grid uses the same confirmed deletion as the toolbar button.
        If e.KeyCode = Keys.Delete Then
            DeleteReste()
        End If
    End Sub

    Private Sub TSB_Refresh_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Refresh.Click
        UpdateDGV()
    End Sub

    ''' <summary>
    ''' Clears the planning (Los and StabNr) of the selected rests one after another.
    ''' </summary>
    Private Sub TSB_VerplanungAufheben_Click(sender As System.Object, e As System.EventArgs) Handles TSB_VerplanungAufheben.Click
        If Me.DGV.SelectedRows Is Nothing OrElse Me.DGV.SelectedRows.Count <= 0 Then Exit Sub
        ' The dialog result steers the loop. Yes clears this rest and asks again for the next one.
        ' Cancel clears this one and every later planned rest without asking, because once Cancel
        ' is stored the box is no longer shown. Any other result ends the loop and leaves the
        ' remaining rests planned.
        Dim OK_to_all As DialogResult = Windows.Forms.DialogResult.None
        For Each row As DataGridViewRow In Me.DGV.SelectedRows
            ' Rows with an empty VerplantLos cell are skipped. The rest is read fresh from the
            ' database and prompted for if it still has a Los name or a nonzero StabNr.
            If Not String.IsNullOrEmpty(CStr(row.Cells("VerplantLos").Value)) Then
                Dim Rest = CLS_Rest.GetRest(CInt(row.Cells("ID").Value))
                If Rest IsNot Nothing AndAlso (Not String.IsNullOrEmpty(Rest.VerplantLos) OrElse Rest.VerplantStabNr <> 0) Then
                    Dim mybox As New MyMessageBox(Texte("Wollen sie die Verplanung des Restes mit der ID={2} wirklich löschen? Verplant ist der Rest auf Losname ""{0}"" und Stabnummer ""{1}""!", Rest.VerplantLos, Rest.VerplantStabNr, Rest.ID), Texte("Sicherheitsabfrage"), MessageBoxButtons.YesNoCancel)
                    mybox.B2.Text = Texte("Alle")
                    mybox.B3.Text = Texte("Nein und Abbruch")
                    If OK_to_all <> Windows.Forms.DialogResult.Cancel Then OK_to_all = mybox.ShowDialog
                    If OK_to_all = Windows.Forms.DialogResult.Yes Or OK_to_all = Windows.Forms.DialogResult.Cancel Then
                        ' An empty Los and StabNr 0 together mark the rest as unplanned.
                        Call CLS_Rest.ChangeVerplanung(Rest.ID, "", 0)
                    Else
                        Exit For
                    End If
                End If
            End If
        Next row
        ' Reloads even when the loop stopped early, so the grid shows which rests were actually
        ' cleared.
        Call UpdateDGV()
    End Sub

    ''' <summary>
    ''' The unplan button is enabled as soon as any selected row has text in its VerplantLos cell.
    ''' </summary>
    Private Sub DGV_SelectionChanged(sender As Object, e As System.EventArgs) Handles DGV.SelectionChanged
        Dim Verplant As Boolean = False
        If Me.DGV.SelectedRows IsNot Nothing AndAlso Me.DGV.SelectedRows.Count > 0 Then
            For Each row As DataGridViewRow In Me.DGV.SelectedRows
                If Not String.IsNullOrEmpty(CStr(row.Cells("VerplantLos").Value)) Then
                    Verplant = True
                    Exit For
                End If
            Next row
        End If
        Me.TSB_VerplanungAufheben.Enabled = Verplant
    End Sub
#End Region
End Class
