''' <summary>
''' Attaches a runtime-control designer to a panel on an existing form. The constructor builds a
''' clsHandleRuntimeControls for the panel and registers the form name in the shared colPanelConstr
''' collection. The parent form's Activated, FormClosing, KeyDown and Shown events are then
''' forwarded to that designer, each inside a Try that swallows errors. When a name is already
''' registered, the new designer is created disabled, so only the first registration for a name
''' stays active.
''' </summary>
Public Class clsPanelConstruction

    Public Enum enumConstructType
        None
        Form
        Panel
        Manual
        Maschdat
        Maschkonst
    End Enum

    Private cCtrl As clsHandleRuntimeControls
    Private frmName As String

    Public Sub setAdmin(ByVal Admin As Boolean)
        Try
            flagAdmin = Admin
        Catch ex As Exception

        End Try
    End Sub

    Public Sub close()
        Try
            ' cCtrl stays Nothing if the constructor failed before creating it.
            If Not cCtrl Is Nothing Then
                cCtrl.frmEnde()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private WithEvents frmParent As System.Windows.Forms.Form

    Public Sub New(ByVal parentForm As System.Windows.Forms.Form, ByVal formName As String, _
                    ByVal panPic As System.Windows.Forms.Panel, ByVal panelType As enumConstructType)
        Try
            frmName = formName
            frmParent = parentForm
        Catch ex As Exception

        End Try

        Try
            getForms(False)
        Catch ex As Exception

        End Try

        Try
            ' The designer is always created as a Panel type, whatever panelType is passed.
            cCtrl = New clsHandleRuntimeControls(Nothing, Nothing, panPic, frmName, clsPanelConstruction.enumConstructType.Panel)
            If colPanelConstr.Contains(frmName) Then
                cCtrl.Disabled = True
            Else
                colPanelConstr.Add(frmName, frmName)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmParent_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmParent.Activated

        ' The Static flag persists per instance and blocks re-entry if frmActivated causes another
        ' Activated before it returns.
        Static flagActive As Boolean
        If flagActive = False Then
            flagActive = True
            Try
                cCtrl.frmActivated(sender, e)
            Catch ex As Exception

            End Try
            flagActive = False
        End If
    End Sub

    Private Sub frmParent_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles frmParent.FormClosing
        Try
            cCtrl.frmFormClosing(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmParent_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles frmParent.KeyDown
        Try
            cCtrl.frmKeyDown(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmParent_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frmParent.Shown
        Try
            cCtrl.frmShown(sender, e)
        Catch ex As Exception

        End Try
    End Sub
End Class
