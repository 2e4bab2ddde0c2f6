''' <summary>
''' Collects one or more leftover lengths for a single profile in the one-column grid DGV. It
''' returns them either as a list through Value or, in edit mode, as one number through EditValue.
''' The profil property must be assigned before the user types, because cell validation reads its
''' Rohlaenge and GrenzeRest and would throw on Nothing. Every accepted length lies between
''' GrenzeRest and Rohlaenge inclusive. EditMode removes the blank new-row, so a caller editing one
''' leftover sets EditMode and then EditValue, and reads EditValue back after OK.
''' </summary>
Public Class FRM_RestAdd
    Private _profil As CLS_Profil
    Property profil As CLS_Profil
        Get
            Return _profil
        End Get
        Set(value As CLS_Profil)
            _profil = value
            If Not value Is Nothing Then
                TB_Profil.Text = String.Format("{0} : {1}", _profil.Name, _profil.Bezeichnung)
                TB_Farbe.Text = String.Format("{0}", _profil.Profilfarbe)
            End If
        End Set
    End Property
    Private _EditMode As Boolean
    Property EditMode As Boolean
        Get
            Return _EditMode
        End Get
        Set(value As Boolean)
            _EditMode = value
            ' Only True is acted on. Setting False leaves AllowUserToAddRows as it was.
            If value Then
                DGV.AllowUserToAddRows = False

            End If
        End Set
    End Property
    Property EditValue As Double
        Get
            ' Reads only the first row, and throws if the grid is empty or the cell holds no
            ' number.
            Return Double.Parse(DGV.Rows(0).Cells(0).Value)
        End Get
        Set(value As Double)
            ' Clears first, so the grid holds exactly this one value afterwards.
            DGV.Rows.Clear()
            DGV.Rows.Add(value)
        End Set
    End Property
    Property Value As List(Of Double)
        Get
            Dim List As New List(Of Double)
            For Each row As DataGridViewRow In DGV.Rows
                ' The new-row placeholder has no value and would make Double.Parse fail, so it is
                ' skipped.
                If Not row.IsNewRow Then List.Add(Double.Parse(row.Cells(0).Value))
            Next
            Return List
        End Get
        Set(value As List(Of Double))
            ' Replaces rather than appends. An empty list leaves only the new-row, if it is
            ' allowed.
            DGV.Rows.Clear()
            For Each itm As Double In value
                DGV.Rows.Add(itm)
            Next
        End Set
    End Property
    Private Sub BTN_OK_Click(sender As Object, e As EventArgs) Handles BTN_OK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BTN_Abbruch_Click(sender As Object, e As EventArgs) Handles BTN_Abbruch.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

   
    Private Sub FRM_RestAdd_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Texte("Rest/Reste hinzufügen")
        LB_Farbe.Text = Texte("Farbe")
        LB_Profil.Text = Texte("Profil")
        DGV.Columns(0).HeaderText = Texte("Länge(n)")
        BTN_OK.Text = Texte("OK")
        BTN_Abbruch.Text = Texte("Abbruch")
    End Sub

    Private Sub DGV_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles DGV.CellValidating
        DGV.Rows(e.RowIndex).ErrorText = ""
        Dim wert As Double
        ' The blank placeholder is not validated, so the user can leave it without an error.
        If DGV.Rows(e.RowIndex).IsNewRow Then
            Exit Sub
        End If
        ' With Rohlaenge 6000 and GrenzeRest 500, an entry of 7000 fails here and 300 fails the
        ' next check. Text such as "abc" fails both, and the second message is the one that stays.
        If Not Double.TryParse(e.FormattedValue.ToString, wert) OrElse wert > _profil.Rohlaenge Then
            ' Cancelling keeps the focus in the cell until a valid length is entered.
            e.Cancel = True
            DGV.Rows(e.RowIndex).ErrorText = Texte("Wert größer als Profil-Rohlänge ({0})", _profil.Rohlaenge)
        End If
        If Not Double.TryParse(e.FormattedValue.ToString, wert) OrElse wert < _profil.GrenzeRest Then
            e.Cancel = True
            DGV.Rows(e.RowIndex).ErrorText = Texte("Wert kleiner als Profil Grenze-Rest ({0})", _profil.GrenzeRest)
        End If
    End Sub
End Class
