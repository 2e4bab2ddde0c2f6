' Event handlers of the main form edit the part and bar tables of DataSet1 through their binding
' sources and grids. They recalculate steel data with clsCalcStahl, read the results back from
' Variablen fields and write them into the Stahldaten rows. Many handlers share state through
' Variablen: cut IDs, angles, sort numbers and drawing flags, which the UI writes and other
' handlers read. When the current part changes, its stored values are shown in the list boxes.
' Range entries become Bearbeitungen rows placed along the part, and a profile DXF file is loaded
' for drawing.
Imports System.Data.OleDb
Imports System.Math
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.DirectoryServices
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.

#Region "Stahlmaße berechnen"

    ''' <summary>
    ''' Recalculates the steel values for every live Stahldaten row of the current bar. Each row
    ''' uses the length of the part it is linked to and the shared settings in the text boxes.
    ''' </summary>
    Private Sub cmdUpdateStahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdateStahl.Click
        If dgvStabdaten.RowCount = 0 Then Exit Sub
        If dgvStabdaten.SelectedRows.Count = 0 Then
            dgvStabdaten.Rows(dgvStabdaten.CurrentCell.RowIndex).Selected = True
        End If

        ' The bar is taken from the binding source's current item, not from the grid selection, so
        ' the highlighted row and the recalculated bar follow the same position.
        Dim myStab = DirectCast(DirectCast(Me.StabdatenBindingSource.Current, DataRowView).Row, DataSet1.StabdatenRow)
        Dim Stahlparameter As New clsCalcStahl
        Dim _Laenge As Double

        For i = 0 To Me.DataSet1.Stahldaten.Rows.Count - 1

            ' Rows marked Deleted are skipped because reading their fields throws
            ' DeletedRowInaccessibleException.
            If Not Me.DataSet1.Stahldaten(i).RowState = DataRowState.Deleted Then

                If Me.DataSet1.Stahldaten(i).StabID = myStab.StabID Then
                    ' The part lookup is a linear scan. The length of the last live part with a
                    ' matching TeilID is the one used.
                    For iTeile = 0 To Me.DataSet1.Teiledaten.Rows.Count - 1
                        If Not Me.DataSet1.Teiledaten(iTeile).RowState = DataRowState.Deleted Then
                            If Me.DataSet1.Teiledaten(iTeile).TeilID = Me.DataSet1.Stahldaten(i).TeilID Then
                                _Laenge = Me.DataSet1.Teiledaten(iTeile).Laenge
                            End If
                        End If
                    Next

                    ' After the call, the results are copied from Variablen.VarStahlNr,
                    ' VarStahllaenge and VarStahleinschubtiefe. The call and the copy must stay in
                    ' this order for each row.
                    Stahlparameter.Stahlberechnung(lstStahl.SelectedIndex, _Laenge, CDbl(txtStahllaenge.Text), CDbl(txtStahleinschubtiefe.Text), CDbl(txtKorrTiefe.Text), CDbl(txtInfoHöhe.Text), CDbl(txtInfoUeberschlag.Text), optStahlAutoCalc.Checked)
                    Me.DataSet1.Stahldaten(i).StahlNr = Variablen.VarStahlNr
                    Me.DataSet1.Stahldaten(i).Stahllaenge = Variablen.VarStahllaenge
                    Me.DataSet1.Stahldaten(i).Stahleinschubtiefe = Variablen.VarStahleinschubtiefe
                End If
            End If
        Next
    End Sub
#End Region

    Private Sub TextBox_SelectAll(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
      txtteilelaenge.Click, txtkappab.Click, txtkappan.Click, txtXpos.Click, txtBabposEnde.Click, _
      txtBabposAnfang.Click, txtZwischenwinkelAb.Click, txtZwischenwinkelAn.Click, txtQuamevexAnzahl.Click, _
      txtQuamevexSchritte.Click, txtStahleinschubtiefe.Click, txtStahllaenge.Click, txtKorrTiefe.Click, _
      BezeichnungTextBox.Click
        ' The Static variable keeps its value between calls. Select-all therefore happens only on
        ' the first click after moving to a different box, and later clicks in the same box place
        ' the caret normally.
        Static letzterSender As Object
        If sender IsNot letzterSender Then
            letzterSender = sender
            Dim myTextBox As TextBox = DirectCast(sender, TextBox)
            ' An existing selection made by the user is left as it is.
            If Not (myTextBox.SelectedText.ToString.Length > 0) Then
                myTextBox.SelectAll()
            End If
        End If
    End Sub

    Private Sub TextBox_Empty(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
      txtteilelaenge.Leave, txtkappab.Leave, txtkappan.Leave, txtXpos.Leave, txtBabposEnde.Leave, _
      txtBabposAnfang.Leave, txtZwischenwinkelAb.Leave, txtZwischenwinkelAn.Leave, txtQuamevexAnzahl.Leave, _
      txtQuamevexSchritte.Leave, txtStahleinschubtiefe.Leave, txtStahllaenge.Leave, txtKorrTiefe.Leave, _
      BezeichnungTextBox.Leave
        Dim myTextBox As TextBox = DirectCast(sender, TextBox)
        ' An emptied box is given "0" on leave, so later CDbl and CInt conversions of these fields
        ' get a number.
        If myTextBox.Text = "" Then myTextBox.Text = "0"
    End Sub

    ''' <summary>
    ''' Keeps the two numbering types mutually exclusive, so exactly one stays checked. After each
    ''' switch it offers to reset the compartments through a fresh SortiererFach.
    ''' </summary>
    Private Sub chkNummerntyp1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNummernTyp1.Click, chkNummernTyp11.Click
        Dim antwort As DialogResult
        Dim sortierer As New SortiererFach
        If sender.ToString = chkNummernTyp1.ToString Then
            chkNummernTyp11.Checked = False
            chkNummernTyp1.Checked = True
            antwort = MessageBox.Show("Fächer zurücksetzen?", "", MessageBoxButtons.YesNo)
            If antwort = DialogResult.Yes Then sortierer.reset()
        End If
        If sender.ToString = chkNummernTyp11.ToString Then
            chkNummernTyp11.Checked = True
            chkNummernTyp1.Checked = False
            antwort = MessageBox.Show("Fächer zurücksetzen?", "", MessageBoxButtons.YesNo)
            If antwort = DialogResult.Yes Then sortierer.reset()
        End If
    End Sub

    Private Sub cmdTeilUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTeilUp.Click
        If TeiledatenBindingSource.Current Is Nothing Then Exit Sub
        Dim zwischenOrder As Integer
        ' The current part is read before the move. After MovePrevious the current item is the
        ' part above it. At the first row MovePrevious does not move, so both references are the
        ' same part and nothing changes.
        Dim aktuellesTeil = DirectCast(DirectCast(TeiledatenBindingSource.Current, DataRowView).Row, DataSet1.TeiledatenRow)
        TeiledatenBindingSource.MovePrevious()
        Dim vorigesTeil = DirectCast(DirectCast(TeiledatenBindingSource.Current, DataRowView).Row, DataSet1.TeiledatenRow)
        Dim teil1 As DataSet1.TeiledatenRow = Me.DataSet1.Teiledaten.FindByTeilID(aktuellesTeil.TeilID)
        zwischenOrder = teil1.TeilOrder
        Dim teil2 As DataSet1.TeiledatenRow = Me.DataSet1.Teiledaten.FindByTeilID(vorigesTeil.TeilID)
        ' The TeilOrder values of the two rows are swapped, and the second MovePrevious keeps the
        ' cursor on the part that was moved.
        teil1.TeilOrder = teil2.TeilOrder
        teil2.TeilOrder = zwischenOrder
        TeiledatenBindingSource.MovePrevious()
    End Sub

    ''' <summary>
    ''' Mirror of cmdTeilUp, swapping TeilOrder with the next part. At the last row MoveNext stays
    ''' put, so the part is swapped with itself.
    ''' </summary>
    Private Sub cmdTeilDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTeilDown.Click
        If TeiledatenBindingSource.Current Is Nothing Then Exit Sub
        Dim zwischenOrder As Integer
        Dim aktuellesTeil = DirectCast(DirectCast(TeiledatenBindingSource.Current, DataRowView).Row, DataSet1.TeiledatenRow)
        TeiledatenBindingSource.MoveNext()
        Dim naechstesTeil = DirectCast(DirectCast(TeiledatenBindingSource.Current, DataRowView).Row, DataSet1.TeiledatenRow)
        Dim teil1 As DataSet1.TeiledatenRow = Me.DataSet1.Teiledaten.FindByTeilID(aktuellesTeil.TeilID)
        zwischenOrder = teil1.TeilOrder
        Dim teil2 As DataSet1.TeiledatenRow = Me.DataSet1.Teiledaten.FindByTeilID(naechstesTeil.TeilID)
        teil1.TeilOrder = teil2.TeilOrder
        teil2.TeilOrder = zwischenOrder
        TeiledatenBindingSource.MoveNext()
    End Sub

    Private Sub cmdStabUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStabUp.Click
        ' The guard needs at least two bars and a current bar that is not the first, so pos - 1 is
        ' a valid index.
        If StabdatenBindingSource.Count < 2 OrElse StabdatenBindingSource.Position < 1 Then Exit Sub
        Dim pos As Integer = StabdatenBindingSource.Position
        Dim stab1 = DirectCast(DirectCast(StabdatenBindingSource(pos), DataRowView).Row, DataSet1.StabdatenRow)
        Dim stab2 = DirectCast(DirectCast(StabdatenBindingSource(pos - 1), DataRowView).Row, DataSet1.StabdatenRow)
        Dim zwischenOrder As Integer = stab1.StabOrder
        stab1.StabOrder = stab2.StabOrder
        stab2.StabOrder = zwischenOrder
        ' After the swap the position goes one row up, so the cursor follows the moved bar when
        ' the list is ordered by StabOrder.
        StabdatenBindingSource.Position = pos - 1
    End Sub

    Private Sub cmdStabDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStabDown.Click
        ' The guard needs the current bar to have a successor, so pos + 1 is a valid index.
        If StabdatenBindingSource.Count < 2 OrElse Not (StabdatenBindingSource.Position < StabdatenBindingSource.Count - 1) Then Exit Sub
        Dim pos As Integer = StabdatenBindingSource.Position
        Dim stab1 = DirectCast(DirectCast(StabdatenBindingSource(pos), DataRowView).Row, DataSet1.StabdatenRow)
        Dim stab2 = DirectCast(DirectCast(StabdatenBindingSource(pos + 1), DataRowView).Row, DataSet1.StabdatenRow)
        Dim zwischenOrder As Integer = stab1.StabOrder
        stab1.StabOrder = stab2.StabOrder
        stab2.StabOrder = zwischenOrder
        StabdatenBindingSource.Position = pos + 1
    End Sub

    Private Sub _TeilAuswahlupdate() Handles StabdatenBindingSource.PositionChanged, TeiledatenBindingSource.PositionChanged
        ' Under Mono a part list that has just been refilled can have position -1, and Current then
        ' throws instead of giving Nothing, so the position is checked first.
        If TeiledatenBindingSource.Position < 0 OrElse TeiledatenBindingSource.Current Is Nothing Then Exit Sub
        ' Copies the stored data of the newly current part into the editing controls: its length,
        ' its start and end cut and its steel choice.
        Dim myTeil = DirectCast(DirectCast(TeiledatenBindingSource.Current, DataRowView).Row, DataSet1.TeiledatenRow)
        txtteilelaenge.Text = CStr(myTeil.Laenge)
        Dim filter As String
        Dim stahlZeilen As DataRow()

        ' OnCutID 0 means a free start angle and sets Winkel_ID to 1. IDs 1 to 5 map to fixed list
        ' entries and set Winkel_ID to 0. PerformClick runs the cmdWinkel_ID handler with that
        ' value.
        Select Case myTeil.OnCutID
            Case 0
                Variablen.Winkel_ID = 1
                cmdWinkel_ID.PerformClick()
                ' For a free cut, 45 and 90 select their own entries. Any other angle, for example
                ' 30, selects the in-between entry and puts 30 into the angle box.
                Select Case myTeil.AnGehrung
                    Case 45
                        lstAnGehrung.SelectedItem = Variablen._Cut45
                    Case 90
                        lstAnGehrung.SelectedItem = Variablen._Cut90
                    Case Else
                        lstAnGehrung.SelectedItem = Variablen._CutZwischen
                        txtZwischenwinkelAn.Text = CStr(myTeil.AnGehrung)
                End Select
            Case 1
                Variablen.Winkel_ID = 0
                cmdWinkel_ID.PerformClick()
                lstAnGehrung.SelectedItem = Variablen._Cut45
            Case 2
                Variablen.Winkel_ID = 0
                cmdWinkel_ID.PerformClick()
                lstAnGehrung.SelectedItem = Variablen._Cut90
            Case 3
                Variablen.Winkel_ID = 0
                cmdWinkel_ID.PerformClick()
                lstAnGehrung.SelectedItem = Variablen._CutSpitz
            Case 4
                Variablen.Winkel_ID = 0
                cmdWinkel_ID.PerformClick()
                lstAnGehrung.SelectedItem = Variablen._Cut4
            Case 5
                Variablen.Winkel_ID = 0
                cmdWinkel_ID.PerformClick()
                lstAnGehrung.SelectedItem = Variablen._Cut5
        End Select

        Select Case myTeil.OffCutID
            Case 0
                ' Same mapping for the end cut, using AbGehrung and the end-side controls.
                ' Winkel_ID is not changed here.
                Select Case myTeil.AbGehrung
                    Case 45
                        lstAbGehrung.SelectedItem = Variablen._Cut45
                    Case 90
                        lstAbGehrung.SelectedItem = Variablen._Cut90
                    Case Else
                        lstAbGehrung.SelectedItem = Variablen._CutZwischen
                        txtZwischenwinkelAb.Text = CStr(myTeil.AbGehrung)
                End Select
            Case 1
                lstAbGehrung.SelectedItem = Variablen._Cut45
            Case 2
                lstAbGehrung.SelectedItem = Variablen._Cut90
            Case 3
                lstAbGehrung.SelectedItem = Variablen._CutSpitz
            Case 4
                lstAbGehrung.SelectedItem = Variablen._Cut4
            Case 5
                lstAbGehrung.SelectedItem = Variablen._Cut5
        End Select

        ' The filter has the form column=ID, so for TeilID 17 it selects the Stahldaten rows whose
        ' TeilID is 17.
        filter = Me.DataSet1.Stahldaten.TeilIDColumn.ToString & "=" & CStr(myTeil.TeilID)
        stahlZeilen = Me.DataSet1.Stahldaten.Select(filter)
        ' If several steel rows match, each one overwrites the selection, so the last row decides
        ' what lstStahl and cmbStahlNr show.
        For Each zeile As DataRow In stahlZeilen
            Dim myStahl = DirectCast(zeile, DataSet1.StahldatenRow)
            Select Case myStahl.Stahlanwahl
                Case 0
                    lstStahl.SelectedIndex = 0
                Case 1
                    lstStahl.SelectedIndex = 1
                Case 2
                    lstStahl.SelectedIndex = 2
                Case 3
                    lstStahl.SelectedIndex = 3
            End Select
            cmbStahlNr.Text = myStahl.StahlNr
        Next
    End Sub

    Private Sub cmdUpdateTeil_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUpdateTeil.Click
        ' A length of "0" means no part length was entered, so nothing is written.
        If txtteilelaenge.Text = "0" Or TeiledatenBindingSource.Current Is Nothing Then Exit Sub
        Dim myTeil = DirectCast(DirectCast(TeiledatenBindingSource.Current, DataRowView).Row, DataSet1.TeiledatenRow)
        myTeil.Laenge = CDbl(txtteilelaenge.Text)
        ' If either Variablen cut ID is 0, both OnCutID and OffCutID are stored as 0. For example
        ' oncutid 2 with offcutid 0 stores 0 and 0, while 1 with 3 stores 1 and 3.
        If Variablen.offcutid = 0 Then
            myTeil.OnCutID = 0
        Else
            myTeil.OnCutID = Variablen.oncutid
        End If
        If Variablen.oncutid = 0 Then
            myTeil.OffCutID = 0
        Else
            myTeil.OffCutID = Variablen.offcutid
        End If
        Dim Stahlparameter As clsCalcStahl
        Dim filter As String
        Dim stahlZeilen As DataRow()

        ' When the other side's cut ID is 3, 4 or 5, the angle field is stored as 0 and not as the
        ' entered angle.
        Select Case Variablen.offcutid
            Case 3, 4, 5
                myTeil.AnGehrung = 0
            Case Else
                myTeil.AnGehrung = Variablen.AnWinkel
        End Select
        Select Case Variablen.oncutid
            Case 3, 4, 5
                myTeil.AbGehrung = 0
            Case Else
                myTeil.AbGehrung = Variablen.AbWinkel
        End Select
        myTeil.KappHoeheAnschnitt = Variablen.KappAn
        myTeil.KappHoeheAbschnitt = Variablen.KappAb

        Stahlparameter = New clsCalcStahl
        ' The steel calculation uses the length from the text box, not the stored row value,
        ' although both are equal after the assignment above.
        Stahlparameter.Stahlberechnung(lstStahl.SelectedIndex, CDbl(txtteilelaenge.Text), CDbl(txtStahllaenge.Text), CDbl(txtStahleinschubtiefe.Text), CDbl(txtKorrTiefe.Text), CDbl(txtInfoHöhe.Text), CDbl(txtInfoUeberschlag.Text), optStahlAutoCalc.Checked)
        filter = Me.DataSet1.Stahldaten.TeilIDColumn.ToString & "=" & CStr(myTeil.TeilID)
        stahlZeilen = Me.DataSet1.Stahldaten.Select(filter)
        ' Every Stahldaten row linked to this part receives the same results, including the
        ' selection index from VarStahlanwahl.
        For Each zeile As DataRow In stahlZeilen
            Dim myStahl = DirectCast(zeile, DataSet1.StahldatenRow)
            myStahl.Stahlanwahl = CShort(Variablen.VarStahlanwahl)
            myStahl.StahlNr = Variablen.VarStahlNr
            myStahl.Stahllaenge = Variablen.VarStahllaenge
            myStahl.Stahleinschubtiefe = Variablen.VarStahleinschubtiefe
        Next
        ' The remaining length is recalculated last, so it sees the updated part length.
        RestlaengeBerechnen()
    End Sub

    Private Sub txtWagenNr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWagenNr.LostFocus
        Variablen._SortWagen = CInt(txtWagenNr.Text)
    End Sub

    Private Sub txtFachNr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFachNr.LostFocus
        If chkNummernTyp11.Checked Then
            ' In the 11-type numbering, numbers below 11 are shifted up by 10. The tens form the
            ' main compartment and the units the sub-compartment, with units above 4 becoming 1.
            ' For example 7 becomes 17, giving main 10 and sub 1, so the box shows 11. 23 stays 23
            ' with main 20 and sub 3.
            If CInt(txtFachNr.Text) < 11 Then txtFachNr.Text = CStr(CInt(txtFachNr.Text) + 10)
            Variablen._SortHauptfach = CInt(txtFachNr.Text) \ 10
            Variablen._SortHauptfach = Variablen._SortHauptfach * 10
            Dim nebenfach As Integer = CInt(txtFachNr.Text) - Variablen._SortHauptfach
            If nebenfach > 4 Then
                Variablen._SortNebenfach = 1
            Else
                Variablen._SortNebenfach = nebenfach
            End If
            txtFachNr.Text = CStr(Variablen._SortHauptfach + Variablen._SortNebenfach)
        Else
            ' In simple numbering, a number above the maximum compartment count falls back to
            ' compartment 1, and the sub-compartment is always 0.
            If Val(txtFachNr.Text) > Val(txtMaxFächer.Text) Then
                txtFachNr.Text = "1"
                Variablen._SortHauptfach = 1
                Variablen._SortNebenfach = 0
            Else
                Variablen._SortHauptfach = CInt(txtFachNr.Text)
                Variablen._SortNebenfach = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inverts the check state on each click.
    ''' </summary>
    Private Sub chkWagenIndex_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWagenIndex.Click
        If chkWagenIndex.Checked Then
            chkWagenIndex.Checked = False
        Else
            chkWagenIndex.Checked = True
        End If
    End Sub

    Private Sub KeyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KeyToolStripMenuItem.Click
        Dim seriennummer As String = String.Empty
        ' The drive of the program folder is queried through WMI. For example "C:\" becomes "C:"
        ' to match Win32_LogicalDisk.Name, and each matching disk's VolumeSerialNumber is shown in
        ' a message box.
        Dim laufwerkRoot As String = Path.GetPathRoot(Application.StartupPath)
        Dim laufwerk As String = laufwerkRoot.Replace("\", "")
        Dim abfrage As String = "SELECT VolumeSerialNumber FROM Win32_LogicalDisk Where Name = '" & laufwerk & "'"
        Using searcher As New ManagementObjectSearcher(abfrage)
            Using ergebnisse As ManagementObjectCollection = searcher.Get()
                For Each datentraeger As ManagementObject In ergebnisse
                    seriennummer = Convert.ToString(datentraeger("VolumeSerialNumber"))
                    MessageBox.Show(seriennummer)
                Next
            End Using
        End Using
    End Sub

    Private Sub mnuToDo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToDo.Click
        ' The form's own DataSet and binding sources are handed to the default FormToDo instance,
        ' so both forms work on the same tables.
        My.Forms.FormToDo.DataSet1 = Me.DataSet1
        My.Forms.FormToDo.ToDoBindingSource = ToDoBindingSource
        My.Forms.FormToDo.NotizBindingSource = NotizBindingSource
        Dim frmToDo As FormToDo = Nothing
        ' frmToDo starts as Nothing, so this always takes the default instance. The
        ' Variablen.FormToDo_show flag keeps it from being shown a second time.
        If frmToDo Is Nothing OrElse frmToDo.IsDisposed Then frmToDo = My.Forms.FormToDo
        If Not Variablen.FormToDo_show Then
            frmToDo.Show()
            Variablen.FormToDo_show = True
        End If
    End Sub

    Private Sub cmdRange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRange.Click
        Dim frmRange As New SelectRange
        ' Needs a selected cell in the parts grid. The range dialog then sets
        ' Variablen._QuamevexRangeMin and _QuamevexRangeMax, which are read after OK.
        If dgvTeiledaten.SelectedCells.Count = 0 Then Exit Sub
        Dim abstand As Double
        Dim position As Double
        Dim myTeil = DirectCast(DirectCast(TeiledatenBindingSource.Current, DataRowView).Row, DataSet1.TeiledatenRow)
        frmRange.ShowDialog()

        If frmRange.DialogResult = DialogResult.OK Then
            Dim quamevexListe As New List(Of Integer)
            ' Only entries of txtQuamevex that lie inside the inclusive range from the SelectRange
            ' dialog are used. They are kept in list order, and that order decides which number
            ' gets which position.
            For Each quamevexNummer As Integer In txtQuamevex.Items
                If quamevexNummer >= Variablen._QuamevexRangeMin And quamevexNummer <= Variablen._QuamevexRangeMax Then quamevexListe.Add(quamevexNummer)
            Next

            ' Count mode spreads the entries evenly from the start offset to length minus end
            ' offset. For length 1000, offsets 50 and 50 and three entries, the spacing is 900 / 2
            ' = 450, giving 50, 500 and 950. With fewer than two entries it leaves before anything
            ' is added or drawn.
            If optQuamevexPosAnzahl.Checked Then
                If quamevexListe.Count < 2 Then Exit Sub
                abstand = (myTeil.Laenge - CDbl(txtBabposAnfang.Text) - CDbl(txtBabposEnde.Text)) / (quamevexListe.Count - 1)
                position = CDbl(txtBabposAnfang.Text)
                For Each quamevexNummer As Integer In quamevexListe
                    Dim quamevexNr As String = CStr(quamevexNummer)
                    Dim myQuamevex As DataSet1.BearbeitungenRow = Me.DataSet1.Bearbeitungen.NewBearbeitungenRow
                    myQuamevex.TeilID = myTeil.TeilID
                    myQuamevex.QuamevexNr = quamevexNr
                    myQuamevex.XPos = Math.Round(position, 2)
                    myQuamevex.YPos = 0
                    myQuamevex.ZPos = 0
                    Me.DataSet1.Bearbeitungen.AddBearbeitungenRow(myQuamevex)
                    position += abstand
                Next
            ElseIf optQuamevexPosAnzahlSymetrisch.Checked Then
                ' Symmetric mode divides the length into Count + 1 equal gaps. For length 1000 and
                ' three entries the spacing is 250, giving 250, 500 and 750. An empty list adds
                ' nothing.
                abstand = myTeil.Laenge / (quamevexListe.Count + 1)
                position = abstand
                For Each quamevexNummer As Integer In quamevexListe
                    Dim quamevexNr As String = CStr(quamevexNummer)
                    Dim myQuamevex As DataSet1.BearbeitungenRow = Me.DataSet1.Bearbeitungen.NewBearbeitungenRow
                    myQuamevex.TeilID = myTeil.TeilID
                    myQuamevex.QuamevexNr = quamevexNr
                    myQuamevex.XPos = Math.Round(position, 2)
                    myQuamevex.YPos = 0
                    myQuamevex.ZPos = 0
                    Me.DataSet1.Bearbeitungen.AddBearbeitungenRow(myQuamevex)
                    position += abstand
                Next
            ElseIf optQuamevexPosAbstand.Checked Then
                ' Step mode starts at the start offset and adds the step value each time. For
                ' start 100, step 300 and length 1000, the positions are 100, 400, 700 and 1000. A
                ' fifth entry at 1300 shows the error and stops, and the rows already added stay
                ' in the table.
                position = CDbl(txtBabposAnfang.Text)
                For Each quamevexNummer As Integer In quamevexListe
                    Dim quamevexNr As String = CStr(quamevexNummer)
                    If position > myTeil.Laenge Then
                        MessageBox.Show("Bearbeitungsposition liegt ausserhalb des Teiles !", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                        Exit Sub
                    End If
                    Dim myQuamevex As DataSet1.BearbeitungenRow = Me.DataSet1.Bearbeitungen.NewBearbeitungenRow
                    myQuamevex.TeilID = myTeil.TeilID
                    myQuamevex.QuamevexNr = quamevexNr
                    myQuamevex.XPos = Math.Round(position, 2)
                    myQuamevex.YPos = 0
                    myQuamevex.ZPos = 0
                    Me.DataSet1.Bearbeitungen.AddBearbeitungenRow(myQuamevex)
                    position += CDbl(txtQuamevexSchritte.Text)
                Next
            End If
            ' The part is redrawn once after all rows are added, so the new positions appear.
            Visualisierung.ZeichneTeil()
        End If
    End Sub

    Private Sub txtInfoProfilname_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInfoProfilname.TextChanged
        If txtInfoProfilname.Text = String.Empty Then Exit Sub
        ' The flag is false while the tables are emptied and refilled. Invalidate only queues
        ' a repaint, so the drawing happens after the flag is true again.
        Variablen._ZeichnenProfil = False
        Dim reader As New DxfReader
        Me.GrafikElementeDataSet.Clear()
        ' Clearing first removes the previous profile's elements. A name such as P100 reads ATName
        ' & "Bilder/Profile/P100.dxf" into the "Profil" table.
        reader.ReadDxf(Variablen.ATName & "Bilder/Profile/" & txtInfoProfilname.Text & ".dxf", Me.GrafikElementeDataSet, "Profil")
        panDraw.Invalidate()
        Variablen._ZeichnenProfil = True
    End Sub

    Private Sub WagenNr0ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WagenNr0ToolStripMenuItem.Click
        ' Inverts the menu item's check mark on each click.
        If WagenNr0ToolStripMenuItem.Checked Then
            WagenNr0ToolStripMenuItem.Checked = False
        Else
            WagenNr0ToolStripMenuItem.Checked = True
        End If
    End Sub

    Private Sub XML2ProdToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XML2ProdToolStripMenuItem.Click
        ' Switches the menu item between checked and unchecked through CheckState.
        If XML2ProdToolStripMenuItem.Checked Then
            XML2ProdToolStripMenuItem.CheckState = CheckState.Unchecked
        Else
            XML2ProdToolStripMenuItem.CheckState = CheckState.Checked
        End If
    End Sub

#Region "TelleNummern"
    ''' <summary>
    ''' Runs on every change of the parts list and writes 1..n into the TeileNr column in the grid's
    ''' display order, so the numbers follow sorting, moving and deleting.
    ''' </summary>
    Private Sub SetTeileNummer() Handles TeiledatenBindingSource.ListChanged
        Dim myZwischenID As Integer = 0
        For i = 0 To dgvTeiledaten.RowCount - 1
            myZwischenID += 1
            dgvTeiledaten.Rows(i).Cells(dgvTeiledaten.Columns("TeileNr").Index).Value = myZwischenID
        Next
    End Sub
#End Region

#Region "Bearbeitungen"
    ''' <summary>
    ''' Has no body. The Handles clause keeps the events wired, but selecting a bar or toggling the
    ''' checkbox does nothing here.
    ''' </summary>
    Private Sub dgvStabdaten_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
      dgvStabdaten.SelectionChanged, chkdateinameprofilname.CheckedChanged
    End Sub

    Private Sub lststabeinfügen_changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lststabeinfügen.SelectedIndexChanged
    End Sub

    Private Sub Start_Visualisierung(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvTeiledaten.SelectionChanged
    End Sub
#End Region

    ''' <summary>
    ''' The cut-height and in-between angle boxes have empty TextChanged handlers. Their values take
    ''' effect through other handlers, not on each keystroke.
    ''' </summary>
    Private Sub Kapp_AB(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtkappab.TextChanged
    End Sub
    Private Sub Kapp_AN(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtkappan.TextChanged
    End Sub
    Private Sub AbSchnittWinkel(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZwischenwinkelAb.TextChanged

    End Sub

    Private Sub AnSchnittWinkel(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZwischenwinkelAn.TextChanged

    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is disposed only when called with disposing True. The Finally
        ' block makes sure the base form is disposed even if that step throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
