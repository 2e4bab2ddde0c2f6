' Handles the actions of a resource-driven form: writing edited control texts back into the
' resource store, and turning a button or label press into a user-function event. handleButton and
' handleLabel look up the control's row by form resource name and control name. They may ask for
' confirmation, then write the row's PLC function, pack the UserFkt string into an evUserFktArgs,
' and offer it to callSystemFunc before passing it on through res.fireFktButtonEvent. The menu
' helpers detach mnu_Click from the system menu items, recursing into submenus, before that menu
' reference is dropped.
Imports ProjFip.clsMsgSize

Partial Public Class clsFormRes
    ''' <summary>
    ''' Returns 1 on success and 0 when saving fails.
    ''' </summary>
    Friend Function update() As Long
        ' Starts at 1 and drops to 0 only when an exception reaches the Catch.
        update = 1
        Dim tempStr As String
        Dim oldStr As String
        Try
            ' Each Control row can give two writes to the resource named subDir: Text under Key,
            ' and Msg under KeyMsg. A row whose key or text is empty skips that write.
            For Each dr As DataRow In ds.Tables("Control").Rows
                tempStr = dr.Item("Text").ToString.Trim
                oldStr = dr.Item("Key").ToString
                If oldStr <> "" And tempStr <> "" Then
                    Dim parts() As String
                    ' Only the part before the first '#' is stored, so a Text of "Start # hint" is
                    ' saved as "Start", and a Text beginning with '#' stores nothing.
                    parts = tempStr.Split("#"c)
                    tempStr = parts(0).Trim
                    If tempStr <> "" Then
                        res.resName = subDir
                        res.addResourceVal(tempStr, oldStr, False)
                    End If
                End If
                tempStr = dr.Item("Msg").ToString.Trim
                oldStr = dr.Item("KeyMsg").ToString
                If oldStr <> "" And tempStr <> "" Then
                    res.resName = subDir
                    res.addResourceVal(tempStr, oldStr, False)
                End If
            Next
            ' Save and refresh run once, after all rows. An exception in any row skips the
            ' remaining rows and skips Save.
            Save()
            refresh()
        Catch ex As Exception
            update = 0
            cLog.msgBoxComm(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' Because e is ByRef, the caller sees any changes the handlers make to it. Exceptions thrown
    ''' by handlers are swallowed here.
    ''' </summary>
    Friend Sub fireFktButtonEvent(ByRef e As evUserFktArgs)
        Try
            RaiseEvent evUserFkt(e)
        Catch ex As Exception
        End Try
    End Sub
    Private Function handleButton(ByVal btnName As String, ByVal buttonUp As Boolean, ByVal mouseClick As Boolean) As Long
        Dim dr As DataRow = Nothing
        Try
            Dim tempStr As String
            Dim oldStr As String
            Dim dResult As MsgBoxResult
            Dim RetVal As Keys
            Dim shift As Integer = 0
            tempStr = btnName
            Dim msgStr As String
            ' Names btnF01 to btnF12 map to the keys F1 to F12. Any other name gives Keys.None in
            ' e.keyCode.
            Select Case tempStr
                Case "btnF01"
                    RetVal = Keys.F1
                Case "btnF02"
                    RetVal = Keys.F2
                Case "btnF03"
                    RetVal = Keys.F3
                Case "btnF04"
                    RetVal = Keys.F4
                Case "btnF05"
                    RetVal = Keys.F5
                Case "btnF06"
                    RetVal = Keys.F6
                Case "btnF07"
                    RetVal = Keys.F7
                Case "btnF08"
                    RetVal = Keys.F8
                Case "btnF09"
                    RetVal = Keys.F9
                Case "btnF10"
                    RetVal = Keys.F10
                Case "btnF11"
                    RetVal = Keys.F11
                Case "btnF12"
                    RetVal = Keys.F12
                Case Else
                    RetVal = Keys.None
            End Select

            ' If no row exists for this control on this form, the press does nothing.
            dr = res.DataRowForm(resName, btnName)
            If dr IsNot Nothing Then
                Dim e As New evUserFktArgs
                Dim userRights As String
                Dim arrFkt As String() 'function~subfunction~path~parameter
                ' If the UserRights value cannot be read or checked, userRightsResult is -1, so
                ' handlers can tell the failure apart from a real result.
                Try
                    userRights = dr.Item("UserRights").ToString
                    e.userRightsResult = cUser.getUserRightsAccess(userRights)
                Catch ex As Exception
                    e.userRightsResult = -1
                End Try

                msgStr = ""
                tempStr = dr.Item("Msg").ToString
                oldStr = dr.Item("KeyMsg").ToString
                If oldStr <> "" And tempStr <> "" Then
                    res.resName = subDir
                    msgStr = res.resStr(tempStr, oldStr)
                End If
                ' A row without a MsgDone column counts as not done. A value of "1" suppresses the
                ' confirmation.
                Try
                    tempStr = dr.Item("MsgDone").ToString
                Catch ex As Exception
                    tempStr = ""
                End Try
                If tempStr = "1" Then
                    msgStr = ""
                End If
                If msgStr <> "" Then
                    Dim projName As String = projSettings.item("ProjectName")
                    ' Cancel leaves the Try at once, so neither the PLC write nor any event
                    ' happens. Ok is recorded in e for the handlers.
                    dResult = MsgBox(msgStr, MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal, projName)
                    If dResult = MsgBoxResult.Ok Then
                        e.msgBoxResult = MsgBoxResult.Ok
                    Else
                        Exit Try
                    End If
                End If
                ' The PLC write happens before dispatch and does not depend on userRightsResult.
                tempStr = dr.Item("PLCFkt").ToString
                If tempStr <> "" Then
                    cAds.WriteToPLC(tempStr, True, False)
                End If
                tempStr = dr.Item("UserFkt").ToString

                ' The fields go in the order function, subfunction, path, parameter. For example,
                ' "Open~Edit" sets fktName "Open" and subFktName "Edit" and leaves path and
                ' parameter unset. An empty UserFkt gives fktName "", and any part after the
                ' fourth is ignored.
                arrFkt = tempStr.Split("~"c)
                e.fktName = arrFkt(0)
                If arrFkt.GetUpperBound(0) > 0 Then
                    e.subFktName = arrFkt(1)
                End If
                If arrFkt.GetUpperBound(0) > 1 Then
                    e.path = arrFkt(2)
                End If
                If arrFkt.GetUpperBound(0) > 2 Then
                    e.parameter = arrFkt(3)
                End If

                e.keyCode = RetVal
                e.shift = shift
                e.mouseClick = mouseClick
                e.buttonUp = buttonUp
                e.cFormRes = Me
                ' callSystemFunc gets the first chance. The event is forwarded only if it leaves
                ' handled False.
                callSystemFunc(e)
                If Not e.handled Then
                    res.fireFktButtonEvent(e)
                End If
            End If
        Catch ex As Exception
            ' Any failure during lookup, the PLC write or dispatch is shown to the user instead of
            ' being passed up.
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal)
        End Try
    End Function
    ''' <summary>
    ''' Uses the same flow as handleButton, but it returns early when resName is empty. It also has
    ''' no key mapping, so keyCode stays at the default Keys.None.
    ''' </summary>
    Private Function handleLabel(ByVal lblName As String, ByVal buttonUp As Boolean, ByVal mouseClick As Boolean) As Long
        Dim RetVal As Keys
        If resName = "" Then Exit Function
        Dim dr As DataRow = Nothing
        Try
            Dim tempStr As String
            Dim oldStr As String
            Dim dResult As MsgBoxResult
            Dim shift As Integer = 0
            tempStr = lblName
            dr = res.DataRowForm(resName, lblName)
            If dr IsNot Nothing Then
                Dim msgStr As String
                Dim e As New evUserFktArgs
                Dim userRights As String
                Dim arrFkt As String() 'function~subfunction~path~parameter
                Try
                    userRights = dr.Item("UserRights").ToString
                    e.userRightsResult = cUser.getUserRightsAccess(userRights)
                Catch ex As Exception
                    e.userRightsResult = -1
                End Try

                msgStr = ""
                tempStr = dr.Item("Msg").ToString
                oldStr = dr.Item("KeyMsg").ToString
                If oldStr <> "" And tempStr <> "" Then
                    res.resName = subDir
                    msgStr = res.resStr(tempStr, oldStr)
                End If
                Try
                    tempStr = dr.Item("MsgDone").ToString
                Catch ex As Exception
                    tempStr = ""
                End Try
                If tempStr = "1" Then
                    msgStr = ""
                End If
                If msgStr <> "" Then
                    Dim projName As String = projSettings.item("ProjectName")
                    dResult = MsgBox(msgStr, MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal, projName)
                    If dResult = MsgBoxResult.Ok Then
                        e.msgBoxResult = MsgBoxResult.Ok
                    Else
                        Exit Try
                    End If
                End If
                tempStr = dr.Item("PLCFkt").ToString
                If tempStr <> "" Then
                    cAds.WriteToPLC(tempStr, True, False)
                End If
                tempStr = dr.Item("UserFkt").ToString

                arrFkt = tempStr.Split("~"c)
                e.fktName = arrFkt(0)
                If arrFkt.GetUpperBound(0) > 0 Then
                    e.subFktName = arrFkt(1)
                End If
                If arrFkt.GetUpperBound(0) > 1 Then
                    e.path = arrFkt(2)
                End If
                If arrFkt.GetUpperBound(0) > 2 Then
                    e.parameter = arrFkt(3)
                End If

                e.keyCode = RetVal
                e.shift = shift
                e.mouseClick = mouseClick
                e.buttonUp = buttonUp
                e.cFormRes = Me
                callSystemFunc(e)
                If Not e.handled Then
                    res.fireFktButtonEvent(e)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal)
        End Try
    End Function

    ''' <summary>
    ''' Walks the item tree depth first and removes mnu_Click at every level. Errors end the walk
    ''' silently.
    ''' </summary>
    Private Sub delSubMenu(ByVal sMnu As System.Windows.Forms.ToolStripItemCollection)
        Dim fi As ToolStripDropDownItem
        Try
            For Each fi In sMnu
                RemoveHandler fi.Click, AddressOf mnu_Click
                If fi.DropDownItems.Count > 0 Then
                    delSubMenu(fi.DropDownItems)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Does the same for the direct children of one top-level item, then hands deeper levels to
    ''' delSubMenu.
    ''' </summary>
    Private Sub delMenu(ByVal sMnu As System.Windows.Forms.ToolStripMenuItem)
        Dim fi As ToolStripDropDownItem
        Try
            For Each fi In sMnu.DropDownItems
                RemoveHandler fi.Click, AddressOf mnu_Click
                If fi.DropDownItems.Count > 0 Then
                    delSubMenu(fi.DropDownItems)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' First detaches the form's context menu. It then unhooks each top-level item and its whole
    ''' subtree before sysmenu is dropped.
    ''' </summary>
    Private Sub removeMenue()
        Dim mnu As System.Windows.Forms.ToolStripMenuItem
        Try
            If frmMain.ContextMenuStrip IsNot Nothing Then
                frmMain.ContextMenuStrip = Nothing
            End If
            If sysmenu IsNot Nothing Then
                For Each mnu In sysmenu.Items
                    RemoveHandler mnu.Click, AddressOf mnu_Click
                    delMenu(mnu)
                Next

                ' Cleared only after the handlers are removed, so the items no longer hold
                ' references back to this object.
                sysmenu = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
