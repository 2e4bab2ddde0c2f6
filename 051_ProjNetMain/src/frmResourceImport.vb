''' <summary>
''' Lets the user choose which languages to import from a checklist built from the owning resource
''' editor's colImport collection, and passes the choice back through that same collection. Load
''' strips the "LG_" prefix, leaves out Neutral and German, adds every other name pre-checked, and
''' then empties colImport. The import button refills colImport with only the checked names, keyed
''' by name, before closing. Escape and any other close leave colImport empty, so the editor sees no
''' selection. cFormRes is created at the end of Load and released when the form closes.
''' </summary>
Friend Class frmResourceImport
    Public cFormRes As clsFormRes
    Dim fEditRes As frmEditResource
    Private Sub frmResourceImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' If Load failed before cFormRes was created, this throws on Nothing and the catch
            ' ignores it.
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmResourceImport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Escape
                    e.Handled = True
                    Me.Close()
            End Select
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmResourceImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim vStr As String
        Try
            chkl.CheckOnClick = True
            chkl.Items.Clear()
            For Each vStr In fEditRes.colImport
                ' A name such as "LG_French" becomes "French", while "LG_Neutral" becomes
                ' "Neutral" and is dropped below.
                vStr = vStr.Replace("LG_", "")
                If vStr = "Neutral" Then vStr = ""
                If vStr = "German" Then vStr = ""
                If vStr <> "" Then
                    chkl.Items.Add(vStr, True)
                End If
            Next
            ' Emptying the collection here means a cancelled dialog hands back no languages.
            fEditRes.colImport = New Collection
        Catch ex As Exception

        End Try
        Try
            cFormRes = New clsFormRes(Me, "ImportLanguage", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles btnImport.Click
        Dim i%
        Try
            fEditRes.colImport = New Collection
            For i = 0 To chkl.Items.Count - 1
                If chkl.GetItemChecked(i) Then
                    ' The name is also the key, so a repeated name throws, and the catch ends the
                    ' loop with only the earlier names added.
                    fEditRes.colImport.Add(chkl.Items(i), chkl.Items(i))
                End If
            Next
        Catch ex As Exception

        End Try
        Me.Close()
    End Sub


    Public Sub New(ByVal fEditResource As frmEditResource)
        InitializeComponent()
        fEditRes = fEditResource
    End Sub

End Class
