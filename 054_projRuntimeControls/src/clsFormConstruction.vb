' Puts a tray icon for the start form and rebuilds its context menu each time it opens, so a user
' can exit through the start form, hide every form held in colForm, show one of them, or, when the
' admin flag is set, add a new form by name. The constructor registers this object in cForm, keeps
' the application path, creates the icon and menu with the start form's icon, and calls
' getForms(False). Closing the start form closes cAdsCtrl first and then disposes the tray icon.
' Each step sits in its own Try with an empty Catch, so a failure is swallowed and the following
' steps still run.
Imports System

''' <summary>
''' The formconstruction is a communication and debugging tool
''' which is able to show any forms instantiated by the application
''' </summary>
''' <remarks></remarks>

Public Class clsFormConstruction
    '----------- EVENT --------------
    Public Event FormEnd()
    ' ------------- END ------------

    '-------------------- Variable Declarations ------------------------
    Private WithEvents nfIcon As NotifyIcon = Nothing
    Private WithEvents mnuNotify As ContextMenuStrip
    Private WithEvents frmStart As Form


    '---------------------- PUBLIC METHODES ----------------------------
    Public Sub setAdmin(ByVal Admin As Boolean)
        Try
            ' flagAdmin is only read when the menu opens, so a change shows or hides the Insert
            ' entry from the next opening on.
            flagAdmin = Admin
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub FormEnde()
        Try
            ' An exception thrown by any FormEnd handler is swallowed here and never reaches the
            ' caller.
            RaiseEvent FormEnd()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The constructor only will be invoked via the first clsapp; if then no instance of formconstruction already exists
    ''' </summary>
    ''' <param name="frmStartUp">Application handle of Formobject for windows-exit</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal frmStartUp As Form, ByVal applicationPath As String)
        Try
            ' A second construction shows a system-modal message and leaves before appPath, cForm
            ' or a second tray icon are touched, so the first object stays the registered one.
            If Not cForm Is Nothing Then MsgBox("clsFormConstruction allready has an Instance! Double Initialisation not allowed !""", MsgBoxStyle.SystemModal) : Exit Sub
        Catch ex As Exception

        End Try
        Try
            appPath = applicationPath
        Catch ex As Exception

        End Try
        Try
            ' Set only after the check above, so later constructions are measured against this
            ' object.
            cForm = Me
        Catch ex As Exception

        End Try

        Try
            frmStart = frmStartUp
            nfIcon = New NotifyIcon
            mnuNotify = New ContextMenuStrip
            nfIcon.Icon = frmStart.Icon
            nfIcon.Visible = True
        Catch ex As Exception

        End Try
        Try
            getForms(False)                  'To save memory because more forms would be constructed 
        Catch ex As Exception

        End Try


    End Sub

    '-------------------------------------------- Form Functions --------------------------------------
    ''' <summary>
    ''' Shows a form of the running application
    ''' </summary>
    ''' <param name="formName">Objectname of the form to show</param>
    ''' <remarks></remarks>
    Public Sub showForm(ByVal formName As String)
        Try
            modRuntimeControls.showForm(formName)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuNotify_Exit(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Closing the start form raises FormClosing and FormClosed below, which close cAdsCtrl
            ' and dispose the tray icon.
            frmStart.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuNotify_Close(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' This local cForm hides the shared cForm within this method and serves only as the
            ' loop variable.
            Dim cForm As Form
            mnuNotify.Close()
            For Each cForm In colForm
                cForm.Visible = False
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuNotify_InsNewForm(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim cForm As Form, NewFormName As String
            mnuNotify.Close()
            For Each cForm In colForm
                cForm.Visible = False
            Next
            NewFormName = InputBox("New Formname")
            ' Only a nonempty name reaches addForm.
            If NewFormName <> "" Then addForm(NewFormName)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuNotify_FormConstruction(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim showItem As Form
            mnuNotify.Close()
            For Each showItem In colForm
                showItem.Visible = False
            Next
            ' Tag holds the form stored when the menu was built; all forms are hidden first, so
            ' only the chosen one is visible afterwards.
            showItem = sender.tag
            showItem.Show()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuNotify_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuNotify.Opening
        Dim mnuItem As ToolStripItem, cForm As Form
        Try
            ' Clearing and re-adding on every opening makes the list match colForm at that moment,
            ' so a form added through Insert appears on the next opening.
            mnuNotify.Items.Clear()
            mnuItem = mnuNotify.Items.Add("Exit", fRefresh.iml.Images.Item("Exit"), AddressOf mnuNotify_Exit)
            mnuItem.BackColor = Color.LightSalmon
            mnuItem = mnuNotify.Items.Add("Close", fRefresh.iml.Images.Item("Close"), AddressOf mnuNotify_Close)
            mnuItem.BackColor = Color.LightSalmon
            ' An item with empty text serves as a separator row.
            mnuItem = mnuNotify.Items.Add("")
            mnuItem.BackColor = Color.FloralWhite
            For Each cForm In colForm
                mnuItem = mnuNotify.Items.Add(" Show Form " & cForm.Name, Nothing, AddressOf mnuNotify_FormConstruction)
                ' The Tag carries the form to mnuNotify_FormConstruction.
                mnuItem.Tag = cForm
                mnuItem.BackColor = Color.LightGray
            Next
            If flagAdmin = True Then
                mnuItem = mnuNotify.Items.Add("")
                mnuItem.BackColor = Color.FloralWhite
                mnuItem = mnuNotify.Items.Add(" Insert new Form", Nothing, AddressOf mnuNotify_InsNewForm)
                mnuItem.BackColor = Color.LightGray
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub NotifyIcon1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nfIcon.Click
        Try
            ' Both single and double click open the same menu at the mouse position.
            mnuNotify.Show(Cursor.Position)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles nfIcon.DoubleClick
        Try
            mnuNotify.Show(Cursor.Position)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub frmStart_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles frmStart.FormClosing
        Try
            ' The Nothing check and reset make a repeated close harmless.
            If Not cAdsCtrl Is Nothing Then cAdsCtrl.close() : cAdsCtrl = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmStart_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles frmStart.FormClosed
        Try
            ' The tray icon goes with the start form, so none is left behind in the tray.
            If Not nfIcon Is Nothing Then nfIcon.Dispose() : nfIcon = Nothing
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each msgBoxComm overload forwards text to cApp.msgBoxComm and swallows any failure there.
    ''' </summary>
    Friend Overridable Sub msgBoxComm(ByVal e As Exception)
        Try
            cApp.msgBoxComm(e.ToString)
        Catch ex As Exception

        End Try
    End Sub
    Friend Overridable Sub msgBoxComm(ByVal e As Exception, ByVal Msg As String)
        Try
            ' The caller's message comes first, then CR LF, then the exception text.
            cApp.msgBoxComm(Msg & Chr(13) & Chr(10) & e.ToString)
        Catch ex As Exception

        End Try
    End Sub
    Friend Overridable Sub msgBoxComm(ByVal Msg As String)
        Try
            cApp.msgBoxComm(Msg)
        Catch ex As Exception

        End Try
    End Sub

End Class
