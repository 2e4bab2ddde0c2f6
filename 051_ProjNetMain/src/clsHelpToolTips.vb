' Lets users attach HTML help text to the controls and menu items of one form and shows that text
' in a C1SuperTooltip. Each help text lives in its own file, named after the control, inside a
' folder named after the form under the given help path. Edit mode is switched on and off by the
' menu item passed in. Switching it on walks the form's control tree and menu hierarchy and hooks
' a right-click handler that asks whether to edit or delete that file, and switching it off
' unhooks the handler again. MouseMoveCtrl loads the file for the sender and sets or clears its
' tooltip, and clicked links are started through the shell.
Imports System.Resources
Imports System.IO
Imports System.Drawing

Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1FlexGrid


Imports C1.Win.C1SuperTooltip

Friend Class clsHelpToolTips


    Const constHtml As String = ""
    Const constExtension As String = ".htxt"

    Const constOpenVerb As String = "open"

    ''' <summary>
    ''' True while edit mode is on. activateEdit and deActivateEdit check it so the handlers are
    ''' attached or detached only once per switch, since a second AddHandler would attach the same
    ''' handler again and open the dialog twice.
    ''' </summary>
    Private isActive As Boolean = False

    ''' <summary>
    ''' Public and WithEvents so that its LinkClicked event is handled by tt_LinkClicked in this
    ''' class.
    ''' </summary>
    Public WithEvents tt As C1.Win.C1SuperTooltip.C1SuperTooltip = Nothing

    Private mainFrm As Form = Nothing
    Private WithEvents menuOnOff As ToolStripItem = Nothing
    Private first As Boolean = True
    ''' <summary>
    ''' The constructor replaces this with the per-form folder; the startup path remains only if
    ''' building that path fails.
    ''' </summary>
    Private resPath As String = Application.StartupPath

#Region "Internal Functions"
    ''' <summary>
    ''' Each step has its own Try, so one failure does not skip the rest. If frm is Nothing, the
    ''' first block stops before tt is created, resPath stays at the startup path and the later
    ''' blocks fail quietly.
    ''' </summary>
    Public Sub New(ByVal frm As Form, ByVal resourceHlpPath As String, ByVal MenuItemOnOff As ToolStripItem)
        Try
            mainFrm = frm
            menuOnOff = MenuItemOnOff
            ' With a help path C:\Help and a form named frmMain, help files go to C:\Help\frmMain.
            resPath = resourceHlpPath + "\" + mainFrm.Name
            tt = New C1.Win.C1SuperTooltip.C1SuperTooltip
        Catch ex As Exception
        End Try

        Try
            If Not Directory.Exists(resPath) Then Directory.CreateDirectory(resPath)
        Catch ex As Exception
        End Try
        Try
            ' A tooltip stays up for 10 seconds and appears 100 ms after hovering. Hit testing
            ' stays off until MouseMoveCtrl finds a link in the text.
            tt.AutomaticDelay = 10000
            tt.AutoPopDelay = 10000
            tt.ReshowDelay = 100
            tt.Active = True
            tt.ShowAlways = True
            tt.InitialDelay = 100
            tt.HitTestVisible = False
        Catch ex As Exception
        End Try
        Try
            menuOnOff.Image = getImageDef("unchecked", "")
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Leaves edit mode first, while mainFrm is still set, so the handlers come off the form before
    ''' the references are dropped.
    ''' </summary>
    Friend Sub closeIt()
        Try
            If isActive Then deActivateEdit()
            tt.RemoveAll()
            tt.Dispose()
            tt = Nothing
            menuOnOff = Nothing
            mainFrm = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same toggle as a click on the menu item.
    ''' </summary>
    Friend Sub changeEdit()
        Try
            If isActive Then
                deActivateEdit()
            Else
                activateEdit()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub activateEdit()
        Try
            If Not isActive Then
                isActive = True
                setContext(mainFrm, isActive)
            End If
            first = False
            menuOnOff.Image = getImageDef("checked", "")
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub deActivateEdit()
        Try
            If isActive Then
                isActive = False
                setContext(mainFrm, isActive)
            End If
            first = False
            menuOnOff.Image = getImageDef("unchecked", "")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recursively walks a menu item's submenus, attaching or detaching the right-click handler.
    ''' Entries that are not ToolStripMenuItem, such as separators, are skipped together with any
    ''' children.
    ''' </summary>
    Private Sub insertDropDown(ByVal it As ToolStripMenuItem, ByVal setIt As Boolean)
        Try
            For Each entry As ToolStripItem In it.DropDownItems
                Dim item As ToolStripMenuItem = TryCast(entry, ToolStripMenuItem)
                If item Is Nothing Then Continue For
                Try
                    ' The toggle item itself never gets the handler, so right-clicking it does not
                    ' open the edit dialog.
                    If menuOnOff Is item Then
                    ElseIf setIt Then
                        AddHandler item.MouseDown, AddressOf clickOnHelp
                    Else
                        RemoveHandler item.MouseDown, AddressOf clickOnHelp
                    End If
                Catch ex As Exception
                End Try
                Try
                    If item.HasDropDownItems Then insertDropDown(item, setIt)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Walks o.Controls through late binding, so o may be the form or any control. A control whose
    ''' runtime type name is exactly MenuStrip gets its items and submenus hooked instead of itself;
    ''' every other control gets MouseDown directly. Each level has its own Try, so one failing
    ''' control does not stop the walk.
    ''' </summary>
    Private Sub setContext(ByVal o As Object, ByVal setIt As Boolean)
        Try
            For Each ctl As Control In o.Controls
                Try
                    Dim typeName As String = ctl.GetType.Name
                    If typeName = "MenuStrip" Then
                        ' The loop variable's type requires every top-level item to be a
                        ' ToolStripMenuItem; any other item raises an exception in the per-control
                        ' Catch, which ends the walk over that strip's items.
                        For Each it As ToolStripMenuItem In DirectCast(ctl, MenuStrip).Items

                            Try
                                Dim doIt As Boolean = True
                                If menuOnOff Is it Then doIt = False
                                If doIt Then
                                    If setIt Then
                                        AddHandler it.MouseDown, AddressOf clickOnHelp
                                    Else
                                        RemoveHandler it.MouseDown, AddressOf clickOnHelp
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            Try
                                If it.HasDropDownItems Then insertDropDown(it, setIt)
                            Catch ex As Exception
                            End Try

                        Next
                    Else

                        Try
                            If setIt Then
                                AddHandler ctl.MouseDown, AddressOf clickOnHelp
                            Else
                                RemoveHandler ctl.MouseDown, AddressOf clickOnHelp
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As Exception
                End Try
                ' Runs for every control, menu strips included, so controls nested in containers
                ' are reached as well.
                Try
                    ' Unterkomponenten 
                    setContext(ctl, setIt)
                Catch ex As Exception
                End Try

            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "ToolTip(Edit, Delete, Show)"
    ''' <summary>
    ''' Only the right button reacts. sender.name is late-bound, so it works for both controls and
    ''' menu items. The dialog's edit flag is checked before its delete flag, so if both are set the
    ''' file is opened and then deleted.
    ''' </summary>
    Private Sub clickOnHelp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim ctlName As String = sender.name

                Using frm As New frmQuestToolTip(ctlName)
                    frm.ShowDialog()
                    If frm.edit Then
                        editToolTip(ctlName)
                    End If
                    If frm.delete Then
                        deleteToolTip(ctlName)
                    End If
                End Using
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error Edit Help:", True)
        End Try
    End Sub

    Private Sub editToolTip(ByVal ctlName As String)
        Try
            ' A missing file is seeded with a one-line placeholder so the shell has something to
            ' open; existing text is left as it is.
            Dim fname As String = resPath + "\" + ctlName + constExtension
            Dim psi As New ProcessStartInfo
            Dim created As Boolean
            If Not File.Exists(fname) Then
                created = True
                File.WriteAllText(fname, "Help :" + ctlName)
            End If
            ' The open verb lets the shell pick the program associated with the extension. If that
            ' start fails, a plain Process.Start on the file name is tried before an error is
            ' shown.
            psi.Verb = constOpenVerb
            psi.FileName = fname
            Try
                Process.Start(psi)
            Catch ex As Exception
                Try
                    Process.Start(fname)
                Catch ex0 As Exception
                    cLog.msgBoxComm(ex0, "Error Edit Help: " + fname, True)
                End Try

            End Try

        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error Edit Help:", True)
        End Try
    End Sub

    Private Sub deleteToolTip(ByVal ctlName As String)
        Try
            Dim fname As String = resPath + "\" + ctlName + constExtension
            ' File.Delete raises no error for a missing file; any other failure is ignored.
            File.Delete(fname)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the sender's help file on every call, so saved edits appear on the next mouse move.
    ''' </summary>
    Friend Sub MouseMoveCtrl(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim html As String = ""
        With tt
            Dim q As Object = sender
            Try

                Dim fname As String = resPath + "\" & q.name & constExtension
                If File.Exists(fname) Then
                    html = File.ReadAllText(fname)
                End If
                ' Hit testing is enabled only when the text holds a link, so plain tooltips do not
                ' catch the mouse.
                tt.HitTestVisible = html.Contains("href=")
                If html <> "" Then
                    If isActive Then
                        ' In edit mode a hint naming the control goes right after <body>, or at
                        ' the front if there is none. For btnSave with the file
                        ' <body>Saves</body>, the result is <body>, a line break, the hint ending
                        ' in (btnSave), a line break, then Saves</body>.
                        If html.Contains("<body>") Then
                            html = html.Replace("<body>", _
                            "<body>" + vbCrLf + _
                            "RightClick to Edit helptext  " + _
                            " (" & q.name & ")" & vbCrLf)
                        Else
                            html = "RightClick to Edit helptext  " + _
                            " (" & q.name & ")" & vbCrLf & html
                        End If
                    End If
                Else
                    ' With no file, edit mode still shows the hint so that every hooked control
                    ' can be found and right-clicked.
                    If isActive Then
                        html = "RightClick to Edit helptext  " + _
                        " (" & q.name & ")"
                    End If
                End If


                ' RemoveAll clears the tooltips of all controls, not only the sender's. SetToolTip
                ' runs only when the text changed, so repeated mouse moves do not reset the
                ' tooltip on screen.
                If html = "" Then
                    .RemoveAll()
                Else
                    If html <> .GetToolTip(q) Then
                        .SetToolTip(q, html)
                    End If
                End If

            Catch ex As Exception
                ' Any failure also clears all tooltips.
                Try
                    .RemoveAll()
                Catch ex0 As Exception
                End Try

            End Try
        End With
    End Sub

    Private Sub menuOnOff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menuOnOff.Click
        Try
            If isActive Then
                deActivateEdit()
            Else
                activateEdit()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A change of the toggle item's visibility in either direction ends edit mode and unhooks the
    ''' handlers.
    ''' </summary>
    Private Sub menuOnOff_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles menuOnOff.VisibleChanged
        Try
            If isActive Then
                deActivateEdit()
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

    Private Sub tt_LinkClicked(ByVal sender As Object,  _
         ByVal e As C1.Win.C1SuperTooltip.C1SuperLabelLinkClickedEventArgs) Handles tt.LinkClicked
        Dim link As String = ""
        Try
            ' The link is lowercased before #apppath# is replaced, so the placeholder matches in
            ' any case while appPath is inserted unchanged.
            link = e.HRef.ToLower.Replace("#apppath#", appPath)
            System.Diagnostics.Process.Start(link)
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error call Href:" + link, True)
        End Try

    End Sub

  
End Class
