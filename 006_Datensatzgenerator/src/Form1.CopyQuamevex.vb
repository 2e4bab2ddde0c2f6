' Copies bars (Stabdaten) and parts (Teiledaten) in DataSet1 together with their machining rows
' (Bearbeitungen) and steel rows (Stahldaten). It also places machining positions along the
' selected part and loads profile data from an Access database into DataSet2. A copied child is
' linked to its new parent by reading the ID of the last row in the parent table right after the
' parent is added, so each parent must be added before its children are built. DataSet2 supplies
' the profile info boxes and the Quamevex and steel combo boxes whenever a bar is selected. The
' menu handlers set PfadDatenbank, PfadDatensatz and ATName, which decide where the profile
' database is read from.
Imports System.Data.OleDb
Imports System.IO
Imports Datensatzgenerator.Datensatz

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Duplicates the current bar, each of its parts, and each part's machining and steel rows,
    ''' then selects the new bar.
    ''' </summary>
    Private Sub cmdStabKopieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStabKopieren.Click

        ' With no rows there is no current DataRowView to cast below, so nothing is copied.
        If dgvStabdaten.RowCount <= 0 Then Exit Sub
        Dim s = CType(CType(StabdatenBindingSource.Current, DataRowView).Row, DataSet1.StabdatenRow)
        Dim n = DataSet1.Stabdaten.NewStabdatenRow()

        n.Profilname = s.Profilname
        n.Rohlaenge = s.Rohlaenge
        n.Restlaenge = s.Restlaenge
        ' The copy's order is one above the highest positive StabOrder, so it sorts after every
        ' existing bar; rows with order 0 or less are ignored by the filter. Example: orders 1, 2
        ' and 5 give 6.
        n.StabOrder = CInt(DataSet1.Stabdaten.Compute("MAX(StabOrder)", "StabOrder > 0")) + 1
        DataSet1.Stabdaten.Rows.Add(n)

        ' The loop bound is fixed when the For starts, so parts appended as copies inside this
        ' loop are never visited and copied a second time; appending also leaves the indexes of
        ' earlier rows unchanged.
        For m As Integer = 0 To DataSet1.Teiledaten.Rows.Count - 1
            ' Deleted rows are skipped because reading a field of a deleted DataRow throws.
            If DataSet1.Teiledaten(m).RowState = DataRowState.Deleted Then Continue For
            Dim t = DataSet1.Teiledaten(m)
            If DataSet1.Teiledaten(m).StabID = s.StabID Then
                Dim i = DataSet1.Teiledaten.NewTeiledatenRow()

                'Neue Id
                i.StabID = DataSet1.Stabdaten(DataSet1.Stabdaten.Count - 1).StabID

                'Kopie der Daten
                i.Laenge = t.Laenge
                i.OnCutID = t.OnCutID
                i.OffCutID = t.OffCutID
                i.AnGehrung = t.AnGehrung
                i.AbGehrung = t.AbGehrung
                i.KappHoeheAnschnitt = t.KappHoeheAnschnitt
                i.KappHoeheAbschnitt = t.KappHoeheAbschnitt
                ' Each copied part gets the next free TeilOrder in turn. Example: if the highest
                ' is 7, two copied parts get 8 and 9.
                i.TeilOrder = CInt(DataSet1.Teiledaten.Compute("MAX(TeilOrder)", "TeilOrder > 0")) + 1
                DataSet1.Teiledaten.Rows.Add(i)

                'Kopie der Bearbeitungen anlegen
                For p As Integer = 0 To DataSet1.Bearbeitungen.Rows.Count - 1
                    If DataSet1.Bearbeitungen(p).RowState = DataRowState.Deleted Then Continue For
                    ' Machining rows are matched on the source part's TeilID and attached to the
                    ' new part, which is the last Teiledaten row after the Add above.
                    If DataSet1.Bearbeitungen(p).TeilID = DataSet1.Teiledaten(m).TeilID Then
                        Dim z = DataSet1.Bearbeitungen.NewBearbeitungenRow
                        Dim o = DataSet1.Bearbeitungen(p)

                        'Neue Id
                        z.TeilID = DataSet1.Teiledaten(DataSet1.Teiledaten.Count - 1).TeilID

                        'Kopie der Daten
                        z.QuamevexNr = o.QuamevexNr
                        z.XPos = o.XPos
                        z.YPos = o.YPos
                        z.ZPos = o.ZPos
                        z.Laenge = o.Laenge
                        DataSet1.Bearbeitungen.Rows.Add(z)
                    End If
                Next
                'Kopie der Stahldaten anlagen
                For k As Integer = 0 To DataSet1.Stahldaten.Rows.Count - 1
                    If DataSet1.Stahldaten(k).RowState = DataRowState.Deleted Then Continue For
                    ' Steel rows are matched the same way, but they are also given the new bar's
                    ' StabID, so they point to both new parents.
                    If DataSet1.Stahldaten(k).TeilID = DataSet1.Teiledaten(m).TeilID Then
                        Dim g = DataSet1.Stahldaten.NewStahldatenRow
                        Dim h = DataSet1.Stahldaten(k)

                        'Neue Id
                        g.TeilID = DataSet1.Teiledaten(DataSet1.Teiledaten.Count - 1).TeilID

                        'Kopie der Daten
                        g.Stahlanwahl = h.Stahlanwahl
                        g.StahlNr = h.StahlNr
                        g.Stahllaenge = h.Stahllaenge
                        g.Stahleinschubtiefe = h.Stahleinschubtiefe
                        g.StabID = DataSet1.Stabdaten(DataSet1.Stabdaten.Count - 1).StabID
                        DataSet1.Stahldaten.Rows.Add(g)
                    End If
                Next
            End If
        Next
        ' The new bar was appended last, so this moves the grid selection onto it.
        StabdatenBindingSource.MoveLast()
    End Sub

    ''' <summary>
    ''' Duplicates the current part within the same bar, together with its steel and machining rows,
    ''' then recalculates the bar's remaining length.
    ''' </summary>
    Private Sub cmdTeilKopieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTeilKopieren.Click

        If dgvTeiledaten.RowCount = 0 Then Exit Sub
        Dim t = CType(CType(TeiledatenBindingSource.Current, DataRowView).Row, DataSet1.TeiledatenRow)
        Dim n = DataSet1.Teiledaten.NewTeiledatenRow()

        'Id und Order
        n.StabID = t.StabID

        'Kopie der Daten
        n.Laenge = t.Laenge
        n.OnCutID = t.OnCutID
        n.OffCutID = t.OffCutID
        n.AnGehrung = t.AnGehrung
        n.AbGehrung = t.AbGehrung
        n.KappHoeheAnschnitt = t.KappHoeheAnschnitt
        n.KappHoeheAbschnitt = t.KappHoeheAbschnitt
        ' The copy takes the next TeilOrder, the same way as in the bar copy.
        n.TeilOrder = CInt(DataSet1.Teiledaten.Compute("MAX(TeilOrder)", "TeilOrder > 0")) + 1
        DataSet1.Teiledaten.AddTeiledatenRow(n)

        'Kopie der Stahldaten anlagen
        For m As Integer = 0 To DataSet1.Stahldaten.Count - 1
            ' Only the original part's rows match t.TeilID, and the bound was fixed before any
            ' copies were appended, so each steel row is copied once.
            If DataSet1.Stahldaten(m).RowState = DataRowState.Deleted Then Continue For
            Dim s = DataSet1.Stahldaten(m)
            If s.TeilID = t.TeilID Then
                Dim b = DataSet1.Stahldaten.NewStahldatenRow()

                'Neue Id
                b.TeilID = DataSet1.Teiledaten(DataSet1.Teiledaten.Count - 1).TeilID

                'Kopie der Daten
                b.Stahlanwahl = s.Stahlanwahl
                b.StahlNr = s.StahlNr
                b.Stahllaenge = s.Stahllaenge
                b.Stahleinschubtiefe = s.Stahleinschubtiefe
                ' Unlike the bar copy, the steel copy keeps the source bar's StabID because the
                ' part stays on the same bar.
                b.StabID = t.StabID
                DataSet1.Stahldaten.AddStahldatenRow(b)
            End If
        Next

        'Kopie der Bearbeitungen anlegen

        For m As Integer = 0 To DataSet1.Bearbeitungen.Count - 1
            If DataSet1.Bearbeitungen(m).RowState = DataRowState.Deleted Then Continue For
            Dim b = DataSet1.Bearbeitungen(m)
            If b.TeilID = t.TeilID Then
                Dim z = DataSet1.Bearbeitungen.NewBearbeitungenRow()

                'Neue Id
                z.TeilID = DataSet1.Teiledaten(DataSet1.Teiledaten.Count - 1).TeilID
                'Kopie der Daten
                z.QuamevexNr = b.QuamevexNr
                z.XPos = b.XPos
                z.YPos = b.YPos
                z.ZPos = b.ZPos
                z.Laenge = b.Laenge
                DataSet1.Bearbeitungen.AddBearbeitungenRow(z)
            End If
        Next
        ' Selecting the appended part moves the part grid onto the copy.
        TeiledatenBindingSource.MoveLast()
        ' Called so that Restlaenge also counts the copied part's length and allowance.
        RestlaengeBerechnen()
    End Sub


    ''' <summary>
    ''' Adds machining rows to the current part, with positions measured from its start; the checked
    ''' option picks the layout. Every X position is rounded to two decimals, and Y and Z are set to
    ''' 0.
    ''' </summary>
    Private Sub cmdBabanlegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuamevexAnAnlegen.Click

        If dgvTeiledaten.SelectedCells.Count = 0 Then Exit Sub
        Dim Teil As DataSet1.TeiledatenRow = CType(CType(TeiledatenBindingSource.Current, DataRowView).Row, DataSet1.TeiledatenRow)
        Dim Abstand As Double
        Dim AktuellePosition As Double


        If txtQuamevex.Text = "" Then Exit Sub

        ' A single position is taken from txtXpos as entered.
        If optBabposKeine.Checked Then
            Dim Bearbeitungsposition = DataSet1.Bearbeitungen.NewBearbeitungenRow()
            Bearbeitungsposition.TeilID = Teil.TeilID
            Bearbeitungsposition.QuamevexNr = txtQuamevex.Text
            Bearbeitungsposition.XPos = Math.Round(CDbl(txtXpos.Text), 2)
            Bearbeitungsposition.YPos = 0
            Bearbeitungsposition.ZPos = 0
            DataSet1.Bearbeitungen.AddBearbeitungenRow(Bearbeitungsposition)

        ElseIf optQuamevexPosAnzahl.Checked Then
            ' At least two positions are needed because the spacing divides by the count minus
            ' one.
            If CInt(txtQuamevexAnzahl.Text) < 2 Then Exit Sub
            ' The end margin is subtracted so the last position lands at Laenge minus Ende.
            ' Example: Laenge 1000, Anfang 100, Ende 100 and Anzahl 5 give a spacing of 800 / 4 =
            ' 200, so the positions are 100, 300, 500, 700 and 900.
            Abstand = (Teil.Laenge - CDbl(txtBabposAnfang.Text) - CDbl(txtBabposEnde.Text)) / (CInt(txtQuamevexAnzahl.Text) - 1)
            AktuellePosition = CDbl(txtBabposAnfang.Text)
            For i = 0 To CInt(txtQuamevexAnzahl.Text) - 1
                Dim Bearbeitungsposition = DataSet1.Bearbeitungen.NewBearbeitungenRow()

                Bearbeitungsposition.TeilID = Teil.TeilID
                Bearbeitungsposition.QuamevexNr = txtQuamevex.Text
                Bearbeitungsposition.XPos = Math.Round(AktuellePosition, 2)
                Bearbeitungsposition.YPos = 0
                Bearbeitungsposition.ZPos = 0
                DataSet1.Bearbeitungen.AddBearbeitungenRow(Bearbeitungsposition)

                AktuellePosition += Abstand
            Next

        ElseIf optQuamevexPosAnzahlSymetrisch.Checked Then

            ' Splits the part into count + 1 equal gaps and places a position at each inner
            ' boundary. Example: Laenge 1000 and Anzahl 3 give a spacing of 250, so the positions
            ' are 250, 500 and 750. A count of 0 adds nothing.
            Abstand = Teil.Laenge / (CInt(txtQuamevexAnzahl.Text) + 1)
            AktuellePosition = Abstand


            For i = 0 To CInt(txtQuamevexAnzahl.Text) - 1
                Dim Bearbeitungsposition = DataSet1.Bearbeitungen.NewBearbeitungenRow()

                Bearbeitungsposition.TeilID = Teil.TeilID
                Bearbeitungsposition.QuamevexNr = txtQuamevex.Text
                Bearbeitungsposition.XPos = Math.Round(AktuellePosition, 2)
                Bearbeitungsposition.YPos = 0
                Bearbeitungsposition.ZPos = 0
                DataSet1.Bearbeitungen.AddBearbeitungenRow(Bearbeitungsposition)

                AktuellePosition += Abstand
            Next
        ElseIf optQuamevexPosAbstand.Checked Then
            AktuellePosition = CDbl(txtBabposAnfang.Text)
            For i = 0 To CInt(txtQuamevexAnzahl.Text) - 1
                ' The check runs before each row is added, so a position equal to Laenge is
                ' accepted. At the first position past the end, rows already added stay and
                ' Visualisierung.ZeichneTeil is not called. Example: Laenge 800, Anfang 100, Schritte 300
                ' and Anzahl 4 add 100, 400, 700 and stop at 1000.
                If AktuellePosition > Teil.Laenge Then
                    MessageBox.Show("Bearbeitungsposition liegt ausserhalb des Teiles !", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                Dim Bearbeitungsposition = DataSet1.Bearbeitungen.NewBearbeitungenRow()

                Bearbeitungsposition.TeilID = Teil.TeilID
                Bearbeitungsposition.QuamevexNr = txtQuamevex.Text
                Bearbeitungsposition.XPos = Math.Round(AktuellePosition, 2)
                Bearbeitungsposition.YPos = 0
                Bearbeitungsposition.ZPos = 0
                DataSet1.Bearbeitungen.AddBearbeitungenRow(Bearbeitungsposition)

                ' The step comes from txtQuamevexSchritte and is re-read on every pass.
                AktuellePosition += CDbl(txtQuamevexSchritte.Text)
            Next
        End If


        ' Redraws the part so the new positions show.
        Visualisierung.ZeichneTeil()

    End Sub

    ''' <summary>
    ''' Mirrors start-based placement from the part's end: positions are Laenge minus the entered
    ''' offset.
    ''' </summary>
    Private Sub cmdQuamevexAbAnlegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuamevexAbAnlegen.Click
        Dim Teil As DataSet1.TeiledatenRow
        Dim AktuellePosition As Double

        If txtQuamevex.Text = "" Then Exit Sub
        If dgvTeiledaten.SelectedCells.Count = 0 Then Exit Sub

        Teil = CType(CType(TeiledatenBindingSource.Current, DataRowView).Row, DataSet1.TeiledatenRow)

        ' Only the Keine and Abstand options add rows here. With any other option, nothing is
        ' added but Visualisierung.ZeichneTeil still runs.
        If optBabposKeine.Checked Then
            Dim Bearbeitungsposition = DataSet1.Bearbeitungen.NewBearbeitungenRow()
            Bearbeitungsposition.TeilID = Teil.TeilID
            Bearbeitungsposition.QuamevexNr = txtQuamevex.Text
            ' Example: Laenge 1200 and Xpos 150 give a position of 1050.
            Bearbeitungsposition.XPos = Math.Round(Teil.Laenge - CDbl(txtXpos.Text), 2)
            Bearbeitungsposition.YPos = 0
            Bearbeitungsposition.ZPos = 0
            DataSet1.Bearbeitungen.AddBearbeitungenRow(Bearbeitungsposition)

        ElseIf optQuamevexPosAbstand.Checked Then
            ' Steps toward the start of the part. Example: Laenge 1000, Anfang 50, Schritte 400
            ' and Anzahl 3 give 950, 550 and 150.
            AktuellePosition = Teil.Laenge - CDbl(txtBabposAnfang.Text)
            For i = 0 To CInt(txtQuamevexAnzahl.Text) - 1
                ' Checked before each row is added, so 0 is accepted. Rows already added stay when
                ' a later position falls below 0, and the redraw is skipped.
                If AktuellePosition < 0 Then
                    MessageBox.Show("Bearbeitungsposition liegt ausserhalb des Teiles !", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                Dim Bearbeitungsposition = DataSet1.Bearbeitungen.NewBearbeitungenRow()

                Bearbeitungsposition.TeilID = Teil.TeilID
                Bearbeitungsposition.QuamevexNr = txtQuamevex.Text
                Bearbeitungsposition.XPos = Math.Round(AktuellePosition, 2)
                Bearbeitungsposition.YPos = 0
                Bearbeitungsposition.ZPos = 0
                DataSet1.Bearbeitungen.AddBearbeitungenRow(Bearbeitungsposition)

                AktuellePosition -= CDbl(txtQuamevexSchritte.Text)
            Next

        End If

        Visualisierung.ZeichneTeil()
    End Sub

    ''' <summary>
    ''' Places machining positions starting from the middle of the current part.
    ''' </summary>
    Private Sub cmdQuamevexMitte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuamevexMitte.Click
        Dim Teil As DataSet1.TeiledatenRow
        Dim Aktellepos As Double

        If txtQuamevex.Text = "" Then Exit Sub
        If dgvTeiledaten.SelectedCells.Count = 0 Then Exit Sub

        Teil = CType(CType(TeiledatenBindingSource.Current, DataRowView).Row, DataSet1.TeiledatenRow)

        If optBabposKeine.Checked Then
            Dim Bearbeitungsposition = DataSet1.Bearbeitungen.NewBearbeitungenRow()
            Bearbeitungsposition.TeilID = Teil.TeilID
            Bearbeitungsposition.QuamevexNr = txtQuamevex.Text
            Bearbeitungsposition.XPos = Math.Round(Teil.Laenge / 2, 2)
            Bearbeitungsposition.YPos = 0
            Bearbeitungsposition.ZPos = 0
            DataSet1.Bearbeitungen.AddBearbeitungenRow(Bearbeitungsposition)

        ElseIf optQuamevexPosAbstand.Checked Then
            ' Both bounds are checked because the step may be negative. Example: Laenge 600,
            ' Anzahl 3 and Schritte 100 give 300, 400 and 500; Schritte -200 gives 300 and 100,
            ' then stops at -100 with the message.
            Aktellepos = Teil.Laenge / 2
            For i = 0 To CInt(txtQuamevexAnzahl.Text) - 1
                If Aktellepos < 0 Or Aktellepos > Teil.Laenge Then
                    MessageBox.Show("Bearbeitungsposition liegt ausserhalb des Teiles !", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                Dim Bearbeitungsposition = DataSet1.Bearbeitungen.NewBearbeitungenRow()

                Bearbeitungsposition.TeilID = Teil.TeilID
                Bearbeitungsposition.QuamevexNr = txtQuamevex.Text
                Bearbeitungsposition.XPos = Math.Round(Aktellepos, 2)
                Bearbeitungsposition.YPos = 0
                Bearbeitungsposition.ZPos = 0
                DataSet1.Bearbeitungen.AddBearbeitungenRow(Bearbeitungsposition)

                Aktellepos += CDbl(txtQuamevexSchritte.Text)
            Next
        End If

        Visualisierung.ZeichneTeil()
    End Sub

    ''' <summary>
    ''' Redraws whenever the part selection in the grid changes.
    ''' </summary>
    Private Sub Start_Visualisierung() Handles dgvTeiledaten.SelectionChanged
        Visualisierung.ZeichneTeil()
    End Sub

    ''' <summary>
    ''' Appends a copy of each selected machining row with the same TeilID and position, so the
    ''' duplicates land on the same part.
    ''' </summary>
    Private Sub cmdQuamevexKopieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuamevexKopieren.Click
        Dim Bearbeitungszeile As DataSet1.BearbeitungenRow

        Dim p = BearbeitungenBindingSource.Current
        ' Without a current machining row there is nothing selected to copy.
        If p Is Nothing Then Exit Sub

        ' The selected rows are read from the last to the first, and each is copied field by field
        ' into a new row.
        For i As Integer = dgvBearbeitungen.SelectedRows.Count - 1 To 0 Step -1
            Dim ob = dgvBearbeitungen.SelectedRows(i).DataBoundItem
            Dim b As DataSet1.BearbeitungenRow = CType(CType(ob, DataRowView).Row, DataSet1.BearbeitungenRow)

            Bearbeitungszeile = DataSet1.Bearbeitungen.NewBearbeitungenRow

            Bearbeitungszeile.QuamevexNr = b.QuamevexNr
            Bearbeitungszeile.XPos = b.XPos
            Bearbeitungszeile.YPos = b.YPos
            Bearbeitungszeile.ZPos = b.ZPos
            Bearbeitungszeile.TeilID = b.TeilID
            Bearbeitungszeile.Laenge = b.Laenge
            DataSet1.Bearbeitungen.AddBearbeitungenRow(Bearbeitungszeile)
        Next

    End Sub

    ''' <summary>
    ''' Reloads DataSet2 from Profildatenbank.mdb in the database folder, reading profiles, their
    ''' machining numbers and their steel names in three queries over one connection.
    ''' </summary>
    Private Sub cmdProfildatenbankLaden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProfildatenbankLaden.Click

        Dim objconn As New OleDbConnection
        Dim objcmd As New OleDbCommand
        Dim objreader As OleDbDataReader = Nothing
        Dim objdt As New DataTable
        Dim objRow As DataSet2.StabdatenRow
        Dim objrow2 As DataSet2.QuamevexRow
        Dim objrow3 As DataSet2.StahldatenRow

        ' If the folder or the file is missing, it returns without a message and DataSet2 keeps
        ' its previous contents.
        If Directory.Exists(PfadDatenbank) = False Then Exit Sub
        If File.Exists(System.IO.Path.Combine(PfadDatenbank, "Profildatenbank.mdb")) = False Then Exit Sub

        ' Cleared first so that loading again does not duplicate rows.
        DataSet2.Clear()
        ' Uses the Jet OLE DB provider for the Access file.
        objconn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & System.IO.Path.Combine(PfadDatenbank, "Profildatenbank.mdb")
        objcmd.Connection = objconn
        objcmd.CommandText = "select * from profilliste"

        Try
        objconn.Open()
        objreader = objcmd.ExecuteReader()

        While objreader.Read()
            objRow = DataSet2.Stabdaten.NewStabdatenRow
            objRow.IDProfilname = objreader("IDProfilname")
            objRow.Profilname = objreader("Profilname")
            objRow.Rohlaenge = objreader("Rohlaenge")
            objRow.ProfilBreite = objreader("Profilbreite")
            objRow.ProfilHoehe = objreader("Profilhoehe")
            ' Any error while reading or assigning these two optional fields is ignored, and the
            ' row is still added without them.
            Try : objRow.Bezeichnung = objreader("Bezeichnung") : Catch : End Try
            Try : objRow.Ueberschlag = objreader("Ueberschlag") : Catch : End Try

            DataSet2.Stabdaten.AddStabdatenRow(objRow)

        End While

        ' The reader and connection are closed before the next query reopens the same connection.
        objreader.Close()
        objconn.Close()

        ' The insert list is rebuilt from the profile names just loaded.
        lststabeinfügen.Items.Clear()
        For i As Integer = 0 To DataSet2.Stabdaten.Rows.Count() - 1
            If DataSet2.Stabdaten(i).RowState = DataRowState.Deleted Then Continue For
            lststabeinfügen.Items.Add(DataSet2.Stabdaten(i).Profilname)
        Next


        objcmd.CommandText = "select * from Bearbeitungsdaten"


        objconn.Open()
        objreader = objcmd.ExecuteReader()

        While objreader.Read()
            ' Each machining number is linked to its profile by IDProfilname.
            objrow2 = DataSet2.Quamevex.NewQuamevexRow
            objrow2.IDProfilname = objreader("IDProfilname")
            objrow2.BNr = objreader("BNr")
            DataSet2.Quamevex.AddQuamevexRow(objrow2)

        End While

        objreader.Close()
        objconn.Close()

        objcmd.CommandText = "select * from Stahldaten"


        objconn.Open()
        objreader = objcmd.ExecuteReader()

        While objreader.Read()
            ' Each steel name is linked to its profile by IDProfilname.
            objrow3 = DataSet2.Stahldaten.NewStahldatenRow
            objrow3.IDProfilname = objreader("IDProfilname")
            objrow3.Stahlname = objreader("Stahlname")
            DataSet2.Stahldaten.AddStahldatenRow(objrow3)

        End While

        objreader.Close()
        objconn.Close()
        Finally
            ' Closing again after the normal path has no further effect on an already closed
            ' reader or connection; this also closes them when a query throws.
            If objreader IsNot Nothing Then objreader.Close()
            objconn.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Walks the project folders under a fixed root and offers each one's paths for confirmation.
    ''' </summary>
    Private Sub ScanToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanToolStripMenuItem.Click

        Dim ChangeDirectory As New System.IO.DirectoryInfo("c:\ordnerTC\Solvaren\")
        Dim Answer As DialogResult


        If ChangeDirectory.Exists = False Then
            MessageBox.Show("Kein Projektpfad vorhanden!", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Folders starting with AT are offered first, then those starting with SE.
        Dim DirectoryList As DirectoryInfo() = ChangeDirectory.GetDirectories("AT*")

        For Each objFolder As DirectoryInfo In DirectoryList
            ' ATName ends with a backslash so the subfolder names can be appended directly.
            ATName = String.Format("C:\ordnerTC\Solvaren\{0}\Projekt\", objFolder)
            PfadDatenbank = ATName & "Profil"
            PfadDatensatz = ATName & "01_Datensatz"
            PfadProd = ATName & "Prod"

            Answer = MessageBox.Show(PfadDatenbank & vbCrLf & PfadDatensatz, "Pfandangabe bestätigen", MessageBoxButtons.YesNo)
            ' Yes keeps this folder's paths and stops. No moves on, so if every folder is
            ' declined, the paths of the last folder offered stay set.
            If Answer = Windows.Forms.DialogResult.Yes Then Exit Sub
        Next

        Dim DirectoryList2 As DirectoryInfo() = ChangeDirectory.GetDirectories("SE*")


        For Each objFolder As DirectoryInfo In DirectoryList2
            ATName = String.Format("C:\ordnerTC\Solvaren\{0}\Projekt\", objFolder)
            PfadDatenbank = ATName & "Profil"
            PfadDatensatz = ATName & "01_Datensatz"
            PfadProd = ATName & "Prod"

            Answer = MessageBox.Show(PfadDatenbank & vbCrLf & PfadDatensatz, "Pfandangabe bestätigen", MessageBoxButtons.YesNo)
            If Answer = Windows.Forms.DialogResult.Yes Then Exit Sub
        Next

    End Sub

    ''' <summary>
    ''' On cancel, only a message is shown and PfadDatenbank keeps its value.
    ''' </summary>
    Private Sub ProfildatenbankToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfildatenbankToolStripMenuItem.Click
        Dim objPathAuswahl As New FolderBrowserDialog

        objPathAuswahl.RootFolder = Environment.SpecialFolder.Desktop
        objPathAuswahl.ShowNewFolderButton = False
        objPathAuswahl.Description = "Verzeichnis auswählen"
        If objPathAuswahl.ShowDialog = Windows.Forms.DialogResult.OK Then
            PfadDatenbank = objPathAuswahl.SelectedPath
        Else
            MessageBox.Show("Abbruch")
        End If
    End Sub

    ''' <summary>
    ''' On cancel, PfadDatensatz keeps its value.
    ''' </summary>
    Private Sub DatensatzToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatensatzToolStripMenuItem.Click
        Dim objPathAuswahl As New FolderBrowserDialog

        objPathAuswahl.RootFolder = Environment.SpecialFolder.Desktop
        objPathAuswahl.ShowNewFolderButton = False
        objPathAuswahl.Description = "Verzeichnis auswählen"
        If objPathAuswahl.ShowDialog = Windows.Forms.DialogResult.OK Then
            PfadDatensatz = objPathAuswahl.SelectedPath
        Else
            MessageBox.Show("Abbruch")
        End If
    End Sub

    ''' <summary>
    ''' Derives the database and data set folders from the chosen project folder.
    ''' </summary>
    Private Sub ProjektpfadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjektpfadToolStripMenuItem.Click
        Dim objPathAuswahl As New FolderBrowserDialog

        objPathAuswahl.RootFolder = Environment.SpecialFolder.Desktop
        objPathAuswahl.ShowNewFolderButton = False
        objPathAuswahl.Description = "Verzeichnis auswählen"
        If objPathAuswahl.ShowDialog = Windows.Forms.DialogResult.OK Then
            ATName = objPathAuswahl.SelectedPath
            ' The chosen path has no trailing backslash, so one is added here, unlike in the scan.
            ' PfadProd is not changed here.
            PfadDatenbank = ATName & "\Profil"
            PfadDatensatz = ATName & "\01_Datensatz"
        Else
            MessageBox.Show("Abbruch")
        End If
    End Sub

    ''' <summary>
    ''' Shows the raw length of the profile picked in the list; if a name occurs more than once, the
    ''' last match wins.
    ''' </summary>
    Private Sub lststabeinfügen_changed() Handles lststabeinfügen.SelectedIndexChanged
        For i As Integer = 0 To DataSet2.Stabdaten.Count - 1
            If DataSet2.Stabdaten(i).RowState = DataRowState.Deleted Then Continue For
            If lststabeinfügen.Text = DataSet2.Stabdaten(i).Profilname Then
                lstrohlänge.Text = DataSet2.Stabdaten(i).Rohlaenge
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the info boxes and the Quamevex and steel combo boxes for the selected bar from
    ''' DataSet2. It also runs when the check box toggles, so the file name follows the setting.
    ''' </summary>
    Private Sub dgvStabdaten_SelectionChanged() Handles dgvStabdaten.SelectionChanged, chkdateinameprofilname.CheckedChanged
        Dim ID As Integer

        txtQuamevex.Items.Clear()

        If dgvStabdaten.SelectedCells.Count = 0 Then Exit Sub


        Dim t = CType(CType(StabdatenBindingSource.Current, DataRowView).Row, DataSet1.StabdatenRow)

        txtInfoProfilname.Text = t.Profilname

        ' These defaults stay when the bar's profile name is not found in DataSet2.
        txtInfoBreite.Text = "0"
        txtInfoHöhe.Text = "0"
        txtInfoUeberschlag.Text = "0"

        For i As Integer = 0 To DataSet2.Stabdaten.Count - 1
            If DataSet2.Stabdaten(i).RowState = DataRowState.Deleted Then Continue For
            If DataSet2.Stabdaten(i).Profilname = t.Profilname Then
                txtInfoBreite.Text = DataSet2.Stabdaten(i).ProfilBreite
                txtInfoHöhe.Text = DataSet2.Stabdaten(i).ProfilHoehe
                txtInfoUeberschlag.Text = DataSet2.Stabdaten(i).Ueberschlag
                ' The last matching profile wins. If none matches, ID keeps its default of 0, and
                ' the lists below are filtered on 0.
                ID = DataSet2.Stabdaten(i).IDProfilname
            End If
        Next

        ' The machining numbers are gathered and sorted before they fill the combo box.
        _TempQuamevexList.Clear()

        For i As Integer = 0 To DataSet2.Quamevex.Count - 1
            If ID = DataSet2.Quamevex(i).IDProfilname Then
                _TempQuamevexList.Add(DataSet2.Quamevex(i).BNr)
            End If
        Next
        _TempQuamevexList.Sort()
        For Each x As String In _TempQuamevexList
            txtQuamevex.Items.Add(x)
            ' Set on each pass, so after the loop the first sorted entry is selected.
            txtQuamevex.SelectedIndex = 0
        Next

        If chkdateinameprofilname.Checked Then
            txtDateiname.Text = t.Profilname
        End If

        cmbStahlNr.Items.Clear()


        For i As Integer = 0 To DataSet2.Stahldaten.Count - 1
            If ID = DataSet2.Stahldaten(i).IDProfilname Then
                cmbStahlNr.Items.Add(DataSet2.Stahldaten(i).Stahlname)
                ' Selects the first steel name whenever at least one is added.
                cmbStahlNr.SelectedIndex = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs when the current part changes or is edited. It sets the current bar's Restlaenge to
    ''' Rohlaenge minus 10, minus each of its parts' length plus 7. Example: Rohlaenge 6000 with
    ''' parts of 1000 and 2000 gives 6000 - 10 - 1007 - 2007 = 2976.
    ''' </summary>
    Private Sub RestlaengeBerechnen() Handles TeiledatenBindingSource.CurrentItemChanged
        Try
            Dim s = CType(CType(StabdatenBindingSource.Current, DataRowView).Row, DataSet1.StabdatenRow)
            Dim rl = s.Rohlaenge - 10

            For i As Integer = 0 To DataSet1.Teiledaten.Count - 1
                If DataSet1.Teiledaten(i).RowState = DataRowState.Deleted Then Continue For
                If DataSet1.Teiledaten(i).StabID = s.StabID Then
                    rl -= DataSet1.Teiledaten(i).Laenge + 7
                End If
            Next
            s.Restlaenge = rl
        Catch e As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The menu item and the button both produce the data set through Generate_Datensatz.
    ''' </summary>
    Private Sub XMLErzeugenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XMLErzeugenToolStripMenuItem.Click, cmdGenXML.Click
        Generate_Datensatz()
    End Sub

End Class
