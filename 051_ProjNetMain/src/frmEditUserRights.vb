' A modal dialog that edits a user-rights code, stored as a numeric string, with a checklist.
' `edit` fills the list for the requested right type, sizes the form, decodes the incoming code
' into checkmarks and shows the dialog. The OK, Delete and Cancel handlers decide what ends up in
' `ret` and `retVar`, and `edit` returns those once `ShowDialog` comes back. The check-change
' handlers keep the first row and the role rows mutually exclusive and refresh the "No
' Restrictions" label through `getRightInfo`.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports C1.Win.C1FlexGrid
Friend Class frmEditUserRights
    Inherits System.Windows.Forms.Form
    Public cFormRes As clsFormRes
    ''' <summary>
    ''' Encoded result handed back by `edit`: "" means no restriction, "0" the first row only,
    ''' "4096" invisible, and otherwise a bit sum of the role rows. Cancel leaves the value `edit`
    ''' stored here, so the caller gets its input back.
    ''' </summary>
    Private ret As String
    Private retVar As String
    Private aktRights As String
    Private aktGridRes As clsGridRes
    Private aktCol As String
    Private sRest As String

    ''' <summary>
    ''' Set by `edit` before `ShowDialog`, so `frmEditUserRights_Load` can already use it for the
    ''' window title.
    ''' </summary>
    Private editVisType As enumRightType


    Public Function edit(ByVal UserRights As String, ByRef UserRightsConnectVar As String, ByVal rightType As enumRightType, Optional ByVal col As String = "", Optional ByVal gridRes As clsGridRes = Nothing, Optional ByVal ctrlTyp As String = "") As String
        ' If anything below throws, for example `CInt` on a non-numeric string, the catch swallows
        ' it and the caller gets this unchanged value.
        edit = UserRights

        Try
            Dim iRight As Integer
            Dim loc As Point = New Point
            Dim si As Size = New Size

            aktRights = UserRights
            aktGridRes = gridRes
            aktCol = col

            editVisType = rightType

            ret = UserRights
            retVar = ""

            ' Layout starts where the Invisible checkbox sits. For type 1 that checkbox stays
            ' visible and the list is pushed down by its height.
            loc = chkInvisible.Location
            chkInvisible.Visible = False
            chkInvisible.Checked = False
            clbRights.Items.Clear()
            panPlcVar.Visible = False
            chkSetToAll.Visible = False
            ' Row 0 changes meaning with the type, while rows 1 to 5 are always the same five
            ' roles. The numbers compared here match `enumRightType` values.
            If editVisType = 2 Then
                clbRights.Items.Add("Invisible")
                chkSetToAll.Checked = False
                chkSetToAll.Visible = True
            ElseIf editVisType = 3 Then
                clbRights.Items.Add("Locked")
            ElseIf editVisType = 4 Then
                clbRights.Items.Add("Disabled")
            ElseIf editVisType = 0 Then
                clbRights.Items.Add("Disabled")
            ElseIf editVisType = 1 Then
                chkInvisible.BackColor = Color.Transparent
                chkInvisible.Visible = True
                loc.Y = loc.Y + chkInvisible.Height
                clbRights.Items.Add("Disabled")
            End If

            clbRights.Items.Add("Supervisor")
            clbRights.Items.Add("Service")
            clbRights.Items.Add("Chief staff")
            clbRights.Items.Add("Machine staff")
            clbRights.Items.Add("Guest")
            clbRights.Location = loc

            cBuild.getFontSizeAsGraphic(clbRights.Font, si)
            ' List height is estimated as one font line plus 2 pixels per item. With six items and
            ' a 13-pixel font, loc.Y grows by 90.
            loc.Y = loc.Y + (si.Height + 2) * clbRights.Items.Count
            If editVisType = 0 Then
                ' The variable-name panel appears only for type 0 on Button or Label controls.
                ' Otherwise the connect variable is cleared, and the caller sees the cleared value
                ' through ByRef.
                If ctrlTyp = "Button" Or ctrlTyp = "Label" Then
                    panPlcVar.Visible = True
                    loc.X = panPlcVar.Location.X
                    panPlcVar.Location = loc

                    loc.Y = loc.Y + panPlcVar.Height
                    retVar = UserRightsConnectVar
                    txtPlcVar.Text = UserRightsConnectVar
                Else
                    retVar = ""
                    UserRightsConnectVar = ""
                    txtPlcVar.Text = ""
                End If
            End If

            si = Me.Size
            ' The form height follows the computed bottom edge plus the key panel, the restriction
            ' label and a 40-pixel margin.
            si.Height = loc.Y + panKeyLayout.Height + lblRest.Height + 40
            Me.Size = si


            If ret <> "" Then
                iRight = CInt(ret)
                ' Checking `chkInvisible` also runs `chkInvisible_CheckedChanged`, which checks
                ' row 0 and clears the role rows. 4096 has none of the bits 1 to 16 set, so the
                ' branch below checks no role.
                If iRight = 4096 Then
                    clbRights.SetItemChecked(0, True)
                    chkInvisible.Checked = True
                End If
                If iRight = 0 Then
                    clbRights.SetItemChecked(0, True)
                ElseIf iRight > 0 Then
                    ' Bits map to rows: 1 to row 1, 2 to row 2, 4 to row 3, 8 to row 4 and 16 to
                    ' row 5. For example, "18" checks row 2 (Service) and row 5 (Guest).
                    If (iRight And 1) > 0 Then clbRights.SetItemChecked(1, True)
                    If (iRight And 2) > 0 Then clbRights.SetItemChecked(2, True)
                    If (iRight And 4) > 0 Then clbRights.SetItemChecked(3, True)
                    If (iRight And 8) > 0 Then clbRights.SetItemChecked(4, True)
                    If (iRight And 16) > 0 Then clbRights.SetItemChecked(5, True)
                End If
            End If
            Me.ShowDialog()

            Dim retRights As String
            retRights = ret
            ' The "#1" suffix is appended whenever the box is checked, whichever button closed the
            ' dialog.
            If chkSetToAll.Checked Then
                retRights = retRights & "#1"
            End If

            edit = retRights

            UserRightsConnectVar = retVar

        Catch dt As Exception

        End Try

    End Function


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' The result is rebuilt from scratch, so unchecked rows drop out of the code.
            ret = ""
            Dim iRight As Integer
            iRight = 0

            ' For type 2 (VisibleUserRights), row 0 is "Invisible" and encodes as 4096. For the
            ' other types, row 0 encodes as "0", and the Invisible checkbox overrides it with
            ' 4096.
            If editVisType = enumRightType.VisibleUserRights Then
                If clbRights.GetItemChecked(0) Then
                    iRight = 4096
                    ret = CStr(iRight)
                End If
            Else
                If clbRights.GetItemChecked(0) Then
                    iRight = 0
                    ret = CStr(iRight)
                End If

                If chkInvisible.Checked Then
                    iRight = 4096
                    ret = CStr(iRight)
                End If
            End If

            ' Role bits are combined only when no row-0 or invisible code was chosen. Service plus
            ' Guest gives 2 Or 16 = 18. If nothing is checked, `ret` stays "", meaning no
            ' restriction.
            If ret = "" Then
                If clbRights.GetItemChecked(1) Then iRight = iRight Or 1
                If clbRights.GetItemChecked(2) Then iRight = iRight Or 2
                If clbRights.GetItemChecked(3) Then iRight = iRight Or 4
                If clbRights.GetItemChecked(4) Then iRight = iRight Or 8
                If clbRights.GetItemChecked(5) Then iRight = iRight Or 16
                If iRight > 0 Then ret = CStr(iRight)
            End If

        Catch dt As Exception

        End Try

        Try
            ' Column visibility is updated only when a grid was passed and the rights passed into
            ' `edit` were non-empty. An empty result makes the column visible, and any other code
            ' is judged by `cUser.getVisibleAccess`.
            If Not aktGridRes Is Nothing Then
                If aktRights <> "" Then
                    If ret = "" Then
                        aktGridRes.setColumnVisible(aktCol, True)
                    Else
                        aktGridRes.setColumnVisible(aktCol, cUser.getVisibleAccess(ret))
                    End If
                End If
            End If
        Catch dt As Exception

        End Try

        Try
            ' The text is read back only while the field is visible. Otherwise `retVar` keeps the
            ' value `edit` set.
            If txtPlcVar.Visible Then
                retVar = txtPlcVar.Text
            End If

        Catch dt As Exception

        End Try

        Close()
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub clbRights_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbRights.SelectedValueChanged
        Try
            ' Selecting row 0 while it or the Invisible box is checked clears every role.
            ' Selecting any role row clears row 0 and the Invisible box. Either way the two groups
            ' never stay checked together.
            If clbRights.SelectedIndex = 0 Then
                If clbRights.GetItemChecked(0) Or chkInvisible.Checked Then
                    clbRights.SetItemChecked(1, False)
                    clbRights.SetItemChecked(2, False)
                    clbRights.SetItemChecked(3, False)
                    clbRights.SetItemChecked(4, False)
                    clbRights.SetItemChecked(5, False)
                End If
            Else
                clbRights.SetItemChecked(0, False)
                chkInvisible.Checked = False
            End If

        Catch dt As Exception

        End Try

        Try
            getRightInfo()

        Catch dt As Exception

        End Try
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Try
            clbRights.SetItemChecked(0, False)
            clbRights.SetItemChecked(1, False)
            clbRights.SetItemChecked(2, False)
            clbRights.SetItemChecked(3, False)
            clbRights.SetItemChecked(4, False)
            clbRights.SetItemChecked(5, False)

            ' An empty `ret` makes `edit` return "", which means no restriction, apart from a
            ' possible "#1" suffix.
            ret = ""
            Close()

        Catch dt As Exception

        End Try

    End Sub

  Private Sub frmEditUserRights_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    Try

      ' Releases the resource helper created in `frmEditUserRights_Load`. Opening the form again
      ' makes a new one.
      cFormRes.close()
      cFormRes = Nothing

    Catch dt As Exception

    End Try

  End Sub

  Private Sub frmEditUserRights_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    Try
      If e.KeyCode = Keys.Escape Then
        e.Handled = True
        ' Hiding leaves `ret` untouched, so `edit` returns the rights it was given, as with
        ' Cancel.
        Hide()
      End If

    Catch dt As Exception

    End Try

  End Sub

    Private Sub frmEditUserRights_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cFormRes = New clsFormRes(Me, "EditUserRights", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)

            res.resName = "System"
            ' The resource key is built from the enum name, for example "Edit VisibleUserRights"
            ' for type 2.
            Me.Text = res.resStr("Edit " & editVisType.ToString)
            res.resName = "System"
            ' Cached so `getRightInfo` can show it whenever nothing is checked.
            sRest = res.resStr("No Restrictions")

            getRightInfo()


        Catch dt As Exception

        End Try

    End Sub

    Private Sub chkInvisible_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInvisible.CheckedChanged
        Try
            ' Unchecking does nothing to the list, so row 0 stays checked until the user changes
            ' it.
            If chkInvisible.Checked Then
                clbRights.SetItemChecked(0, True)
                clbRights.SetItemChecked(1, False)
                clbRights.SetItemChecked(2, False)
                clbRights.SetItemChecked(3, False)
                clbRights.SetItemChecked(4, False)
                clbRights.SetItemChecked(5, False)
            End If

            getRightInfo()
        Catch dt As Exception

        End Try

    End Sub

    Private Sub getRightInfo()
        Try
            ' The label shows the "No Restrictions" text only when row 0, every role and the
            ' Invisible box are all unchecked. Any single check blanks it.
            Dim r As String
            r = sRest

            If clbRights.GetItemChecked(0) Then r = ""
            If clbRights.GetItemChecked(1) Then r = ""
            If clbRights.GetItemChecked(2) Then r = ""
            If clbRights.GetItemChecked(3) Then r = ""
            If clbRights.GetItemChecked(4) Then r = ""
            If clbRights.GetItemChecked(5) Then r = ""
            If chkInvisible.Checked Then r = ""

            lblRest.Text = r

        Catch dt As Exception

        End Try

    End Sub

    Private Sub frmEditUserRights_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' A modal dialog is not allowed to stay minimized. It is put back to normal size.
            If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                If Me.Modal Then
                    Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                End If
            End If
        Catch dt As Exception

        End Try

    End Sub

    Private Sub chkBox_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSetToAll.VisibleChanged, chkInvisible.VisibleChanged
        Try
            Dim chkBox As CheckBox
            chkBox = CType(sender, CheckBox)
            ' Both checkboxes share this handler. The sender is matched by control name to reapply
            ' a transparent background whenever visibility changes.
            If chkBox.Name = chkSetToAll.Name Then
                chkSetToAll.BackColor = Color.Transparent
            ElseIf chkBox.Name = chkInvisible.Name Then
                chkInvisible.BackColor = Color.Transparent
            End If

        Catch dt As Exception

        End Try

    End Sub

    ''' <summary>
    ''' `edit` compares these values as plain numbers 0 to 4, and `btnOK_Click` uses
    ''' `VisibleUserRights` to choose how row 0 is encoded.
    ''' </summary>
    Public Enum enumRightType
        UserRights = 0
        MenuUserRights = 1
        VisibleUserRights = 2
        LockedUserRights = 3
        EnabledUserRights = 4
    End Enum


End Class
