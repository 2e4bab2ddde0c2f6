''' <summary>
''' Lists, per profile, the bar lengths the optimisation plans to cut from leftovers, and lets the
''' user confirm, cancel or continue without optimisation. Assigning Optimierungen builds the tree
''' in TV at once. Closing returns OK, Cancel or Abort to the caller, and closing without a button
''' counts as Cancel.
''' </summary>
Public Class FRM_OptimierungenBenutzteResteAnzeigen
    Private _Optimierungen As List(Of CLS_DateiOptimierer)
    Public Property Optimierungen As List(Of CLS_DateiOptimierer)
        Get
            Return _Optimierungen
        End Get
        Set(value As List(Of CLS_DateiOptimierer))
            _Optimierungen = value
            ' A Nothing or empty list leaves the tree untouched.
            If _Optimierungen IsNot Nothing AndAlso _Optimierungen.Count > 0 Then
                For Each opt In _Optimierungen
                    Dim TN_SingleProfile As New TreeNode(Texte("Profilname: {0}  Profilfarbe {1}", opt.Profil.Name, opt.Profil.Profilfarbe))
                    Dim ResteCount As Integer = 0

                    For Each Stb In opt.Staebe
                        If Stb.ResteID > -1 Then 'Stab kommt aus Rest heraus
                            ' Each leftover-sourced bar becomes one child showing its Rohlaenge,
                            ' marked with image 1.
                            Dim TN As TreeNode = TN_SingleProfile.Nodes.Add(Texte("Länge: {0}", Stb.Rohlaenge))
                            TN.ImageIndex = 1
                            TN.SelectedImageIndex = 1
                            ResteCount += 1
                        End If
                    Next

                    ' Image 0 marks a profile that uses leftovers. It is overwritten by image 3
                    ' below when none were found, so the order of these assignments matters.
                    TN_SingleProfile.ImageIndex = 0
                    TN_SingleProfile.SelectedImageIndex = 0
                    If ResteCount = 0 Then
                        ' This placeholder child, with image 2, keeps a profile with zero leftover
                        ' bars visible instead of leaving an empty node.
                        Dim TN As TreeNode = TN_SingleProfile.Nodes.Add("Keine Reste eingeplant!")
                        TN.ImageIndex = 2
                        TN.SelectedImageIndex = 2
                        TN_SingleProfile.ImageIndex = 3
                        TN_SingleProfile.SelectedImageIndex = 3
                    End If

                    ' Nodes are appended without clearing TV, so assigning the property a second
                    ' time adds a second set of profiles.
                    TV.Nodes.Add(TN_SingleProfile)
                Next
                TV.ExpandAll()
            End If
        End Set
    End Property


    Private Sub FRM_OptimierungenBenutzteResteAnzeigen_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' A close through the title bar leaves DialogResult at None. Mapping it to Cancel leaves
        ' the caller only three outcomes to handle.
        If Me.DialogResult = Windows.Forms.DialogResult.None Then Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub FRM_ResteBenutzungAnzeige_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = Texte("Benutzte Reste quittieren")
        BTN_OK.Text = Texte("OK")
        BTN_Abbruch.Text = Texte("Abbruch")
        BTN_Ohne.Text = Texte("Ohne Optimierung fortsetzen")
    End Sub
    Private Sub BTN_OK_Click(sender As Object, e As EventArgs) Handles BTN_OK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BTN_Abbruch_Click(sender As Object, e As EventArgs) Handles BTN_Abbruch.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BTN_Ohne_Click(sender As Object, e As EventArgs) Handles BTN_Ohne.Click
        ' Abort is the result that means "continue without optimisation", as opposed to Cancel.
        Me.DialogResult = DialogResult.Abort
        Me.Close()
    End Sub
End Class
