' Handles the user-interface events of a form wrapped by clsFormRes: system-menu commands, button,
' label and menu clicks, window activation, resizing, hiding and closing. Splitter positions are
' kept in cSplitter, keyed by container name. splitterGetVal turns each position into a percentage
' or a pixel size, and splitterSetVal applies it again on every size change. SplitterMoving tags a
' container "Save" so that SplitterMoved records it and sets flagSplitterSave, and closing or
' hiding the form then writes the store once. Message, confirmation and user-function texts come
' from the form's resource row for a control's name, and print commands choose a grid resource or
' a screen capture.
Imports projPublic

Partial Public Class clsFormRes


    '--- Fkt-Button-Group

    Private Function callSysMenuItemClicked(ByRef menu As ToolStripMenuItem) As Integer
        ' Dispatches a system-menu click by the menuId in the item's clsMenuTag. The return value
        ' is always 0, because iReturn is never changed.
        Dim iReturn As Integer = 0
        Try
            ' Tag must hold a clsMenuTag. A missing or different tag fails here or at
            ' menuTag.menuId, and the Catch below reports it.
            Dim menuTag As clsMenuTag = menu.Tag
            Select Case menuTag.menuId
                Case clsMenuTag.SystemMenuID.StartUp
                    modConnBuilder.cBuild.showStartUp()
                Case clsMenuTag.SystemMenuID.ScanTpy
                    modTpyImport.ScanTpyByForm()
                Case clsMenuTag.SystemMenuID.PLCError
                    modConnBuilder.cBuild.showPlcErrList()
                Case clsMenuTag.SystemMenuID.PLCHand
                    modConnBuilder.cBuild.showHandTree()
                ' All four print ids go through printIt with their own id, which decides whether a
                ' grid or the whole form is printed.
                Case clsMenuTag.SystemMenuID.Print
                    printIt(clsMenuTag.SystemMenuID.Print)
                Case clsMenuTag.SystemMenuID.PrintGrid1
                    printIt(clsMenuTag.SystemMenuID.PrintGrid1)
                Case clsMenuTag.SystemMenuID.PrintGrid2
                    printIt(clsMenuTag.SystemMenuID.PrintGrid2)
                Case clsMenuTag.SystemMenuID.PrintForm
                    printIt(clsMenuTag.SystemMenuID.PrintForm)
                Case clsMenuTag.SystemMenuID.About
                    modConnBuilder.cBuild.showAbout()
                Case clsMenuTag.SystemMenuID.Language
                    modConnBuilder.cBuild.showLanguage()
                Case clsMenuTag.SystemMenuID.Logdatei
                    modConnBuilder.cBuild.showLogdatei()
                Case clsMenuTag.SystemMenuID.Login
                    modConnBuilder.cBuild.showLogin()
                Case clsMenuTag.SystemMenuID.UserList
                    modConnBuilder.cBuild.showUserList()
                Case clsMenuTag.SystemMenuID.Resource
                Case clsMenuTag.SystemMenuID.System
                Case clsMenuTag.SystemMenuID.EditFormResource
                    edit()
                Case clsMenuTag.SystemMenuID.Favorites
                    modConnBuilder.cBuild.showFavorites()
                Case clsMenuTag.SystemMenuID.EditTooltipsOnOff

                ' Column moving toggles only when the form allows it at all. The on/off flag flips
                ' first, the grids are updated, and then the menu image is set to "checked" or
                ' "unchecked" to match the new state.
                Case clsMenuTag.SystemMenuID.MoveColumnOnOff
                    If flagAllowColMove Then
                        flagAllowColMoveOnOff = Not flagAllowColMoveOnOff
                        Try
                            setGridAllowColMove()
                            If flagAllowColMoveOnOff Then
                                menu.Image = getImageDef("checked", "")
                            Else
                                menu.Image = getImageDef("unchecked", "")
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                ' Edits only one grid resource: the first entry of dicGridRes, or the first of
                ' dicDataGridRes when there are no grids. With neither, nothing happens.
                Case clsMenuTag.SystemMenuID.EditGridResource
                    If dicGridRes.Count > 0 Then
                        dicGridRes.ElementAt(0).Value.edit()
                    ElseIf dicDataGridRes.Count > 0 Then
                        dicDataGridRes.ElementAt(0).Value.edit()
                    Else

                    End If
                Case clsMenuTag.SystemMenuID.EditPlcComm
                    cBuild.editPlcComm()
                Case clsMenuTag.SystemMenuID.Watch
                    cBuild.showWatchList("")
                Case clsMenuTag.SystemMenuID.ShutDown
                    cBuild.shutDown()
            End Select
        Catch ex As Exception
            ' A failing command is shown through cLog.msgBoxComm with the exception instead of
            ' being thrown to the menu.
            cLog.msgBoxComm(ex, "Error Open Menu", True)
        End Try
        Return iReturn
    End Function


    Private Sub cFktButton_evUserFkt(ByRef e As evUserFktArgs) Handles cFktButton.evUserFkt
        Try
            ' Passes the function-button event unchanged to the resource object, and ignores any
            ' error it raises.
            res.fireFktButtonEvent(e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With no fixed panel, val is a percentage of the container's height (horizontal) or width.
    ''' With Panel1 fixed, val is Panel1's size in pixels. With Panel2 fixed, val is Panel2's size,
    ''' so the distance is the size minus val; for example, height 400 and val 150 give a distance
    ''' of 250.
    ''' </summary>
    Private Sub splitterSetVal(ByVal split As SplitContainer, ByVal val As Long)
        Dim split_dist As Integer
        ' Negative values are ignored, including the -1 that splitterGetVal returns after a
        ' failure.
        If val < 0 Then
            Exit Sub
        End If
        Try
            ' Nothing is applied while the form is minimized. The SizeChanged handler applies the
            ' stored values again once the form is restored.
            If frmMain.WindowState = FormWindowState.Minimized Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            split_dist = 0

            If split.FixedPanel = FixedPanel.None Then
                If split.Orientation = Orientation.Horizontal Then
                    If split.Height > 0 Then
                        ' For example, height 600 and val 30 give a distance of 180.
                        split_dist = CInt(split.Height * val / 100)
                    End If
                Else
                    If split.Width > 0 Then
                        split_dist = CInt(split.Width * val / 100)
                    End If
                End If
            Else
                If split.FixedPanel = FixedPanel.Panel1 Then
                    split_dist = val
                Else
                    If split.Orientation = Orientation.Horizontal Then
                        If split.Height > CInt(val) Then
                            split_dist = split.Height - CInt(val)
                        End If
                    Else
                        If split.Width > CInt(val) Then
                            split_dist = split.Width - CInt(val)
                        End If
                    End If
                End If
            End If

            ' The distance is set only when it is strictly greater than Panel1MinSize and still
            ' leaves Panel2MinSize for panel 2. Otherwise the current position stays. A computed
            ' distance of 0 never passes this test.
            If split_dist > split.Panel1MinSize Then
                If split.Orientation = Orientation.Horizontal Then
                    If split_dist <= (split.Height - split.Panel2MinSize) Then
                        split.SplitterDistance = split_dist
                    End If
                Else
                    If split_dist <= (split.Width - split.Panel2MinSize) Then
                        split.SplitterDistance = split_dist
                    End If
                End If
            End If
            split.TabStop = False
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Works as the inverse of splitterSetVal: a percentage when no panel is fixed, otherwise the
    ''' fixed panel's pixel size. The result stays -1 only when an exception occurs.
    ''' </summary>
    Private Function splitterGetVal(ByVal split As SplitContainer) As Long
        Dim val As Long = -1

        Try

            If split.FixedPanel = FixedPanel.None Then
                If split.Orientation = Orientation.Horizontal Then
                    ' The / operator divides as Double, so the ratio is scaled before CLng rounds
                    ' it. For example, width 800 and distance 200 give 25.
                    val = CLng(split.SplitterDistance / split.Height * 100)
                Else
                    val = CLng(split.SplitterDistance / split.Width * 100)
                End If
                ' A result of zero falls back to 50 percent, so a collapsed splitter is not stored
                ' as zero.
                If val <= 0 Then
                    val = 50
                End If
            Else
                If split.FixedPanel = FixedPanel.Panel1 Then
                    val = split.SplitterDistance
                Else
                    If split.Orientation = Orientation.Horizontal Then
                        val = split.Height - split.SplitterDistance
                    Else
                        val = split.Width - split.SplitterDistance
                    End If
                End If
                ' A zero or negative fixed-panel size falls back to Panel1MinSize.
                If val <= 0 Then
                    val = split.Panel1MinSize
                End If
            End If

        Catch ex As Exception

        End Try

        Return val
    End Function

    Private Sub Split_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles split.SplitterMoved
        ' Only a container tagged "Save" by SplitterMoving is recorded here. Moves that are not
        ' preceded by SplitterMoving are not stored by this first step.
        Try
            Dim ctrl As Object = Nothing
            Dim splitCont As SplitContainer = CType(sender, Global.System.Windows.Forms.SplitContainer)
            ctrl = splitCont.Tag
            If ctrl Is Nothing Then
                Exit Try
            End If
            Dim str As String = splitCont.Tag.ToString()
            If str = "Save" Then
                ' Clearing the tag means the next move must be marked again before it is recorded.
                splitCont.Tag = ""
                Dim val As Long = splitterGetVal(splitCont)
                cSplitter(splitCont.Name) = val.ToString

                ' flagSplitterChanged triggers the refresh of every container below.
                ' flagSplitterSave stays set until the store is saved when the form closes or is
                ' hidden.
                flagSplitterChanged = True
                flagSplitterSave = True
            End If
        Catch ex As Exception

        End Try
        ' After a recorded move, the stored entries of all containers in colSplit are read again
        ' from their current layout.
        If flagSplitterChanged Then
            Try
                For Each splitCont As SplitContainer In colSplit
                    Dim val As Long = splitterGetVal(splitCont)
                    cSplitter(splitCont.Name) = val.ToString

                Next
            Catch ex As Exception

            End Try
            flagSplitterChanged = False
        End If
    End Sub

    Private Sub Split_SplitterMoving(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterCancelEventArgs) Handles split.SplitterMoving
        Try
            Dim splitCont As SplitContainer = CType(sender, Global.System.Windows.Forms.SplitContainer)

            ' Marks the container as moved by the user, so the following SplitterMoved records its
            ' position.
            splitCont.Tag = "Save"
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmMain.Activated
        ' The Static flag keeps its value between calls on this instance, so an Activated event
        ' raised while this handler is still running returns early.
        isActive = True
        Static flagActProcess As Boolean
        If flagActProcess Then
            Exit Sub
        End If
        flagActProcess = True
        Try
            If frmMain Is rootForm Then
                ' When the system is hidden for the current user, the root form is always kept
                ' maximized.
                If cUser.currentHideSystem Then
                    If frmMain.WindowState <> FormWindowState.Maximized Then
                        frmMain.WindowState = FormWindowState.Maximized
                    End If
                Else

                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' Reports this form's internal resource name to the PLC variable ".ActiveForm".
            cAds.WriteToPLC(".ActiveForm", internalResName, True)
        Catch ex As Exception

        End Try
        Try
            ' Keeps a two-step history: prevActiveForm receives the form that was last active, and
            ' lastActiveForm becomes this form. Empty entries fall back to the previous form or to
            ' this one.
            If fktContainer IsNot Nothing Then
                If lastActiveForm Is Nothing Then
                    lastActiveForm = prevActiveForm
                End If
                If lastActiveForm Is Nothing Then
                    lastActiveForm = frmMain
                End If
                prevActiveForm = lastActiveForm
                lastActiveForm = frmMain
            End If
        Catch ex As Exception

        End Try
        flagActProcess = False
    End Sub

    Private Sub frmMain_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmMain.Deactivate
        isActive = False
        Try
            ' A pending window id is reset to False in the PLC and then cleared, and the main
            ' splitter returns to fMain.splitMainDist.
            If delWindowsId <> "" Then
                cAds.WriteToPLC(delWindowsId, False, False)
                delWindowsId = ""
                fMain.SplitMain.SplitterDistance = fMain.splitMainDist
            End If
        Catch ex As Exception

        End Try
        Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles frmMain.FormClosing
        Try
            ' Zoom is reset and the pan window closed before the form goes away.
            If c1Zoom IsNot Nothing Then
                c1Zoom.ZoomFactor = 1
                c1Zoom.ClosePanWindow()
            End If
        Catch ex As Exception

        End Try
        Try
            If cSplitter IsNot Nothing Then
                ' The splitter store is saved only after a user move. The flag is then cleared, so
                ' hiding the form does not save it a second time.
                If flagSplitterSave Then
                    cSplitter.Save()
                    flagSplitterSave = False
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmMain_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmMain.Move
        ' The position goes to saveSize only for the root form, and only when the system is not
        ' hidden.
        If frmMain Is rootForm Then
            If cUser.currentHideSystem = 0 Then
                saveSize(frmMain)
            End If
        End If
    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmMain.Resize
        Try
            ' Applies the same maximize rule as SizeChanged. A minimized modal form is restored to
            ' Normal; when the system is hidden, the later Maximized assignment wins.
            If frmMain Is rootForm Then
                If cUser.currentHideSystem Then
                    If frmMain.WindowState <> FormWindowState.Maximized Then
                        frmMain.WindowState = FormWindowState.Maximized
                    End If
                Else
                    saveSize(frmMain)
                End If
            End If
            If frmMain.WindowState = FormWindowState.Minimized Then
                If frmMain.Modal Then
                    frmMain.WindowState = FormWindowState.Normal
                End If
                If cUser.currentHideSystem Then
                    frmMain.WindowState = FormWindowState.Maximized
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub saveSize(ByVal frm As Form)
        Try
            ' Acts only for programmer users, and reads the window only in the Normal state.
            If cUser.currentProgrammer Then
                Dim s As String = Application.ProductName
                If frm.WindowState = FormWindowState.Normal Then

                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmMain_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmMain.SizeChanged
        ' Non-root forms are also brought back from minimized to maximized when the system is
        ' hidden, while the root form is kept maximized.
        If frmMain Is rootForm Then
            If cUser.currentHideSystem Then
                If frmMain.WindowState <> FormWindowState.Maximized Then
                    frmMain.WindowState = FormWindowState.Maximized
                End If
            Else
                saveSize(frmMain)
            End If
        Else
            If cUser.currentHideSystem Then
                If frmMain.WindowState = FormWindowState.Minimized Then
                    frmMain.WindowState = FormWindowState.Maximized
                End If
            End If
        End If
        Try
            Dim flagReturn As Boolean = True
            ' Each size change resets the zoom factor to 1 before the splitters are applied again.
            If c1Zoom IsNot Nothing Then
                c1Zoom.ZoomFactor = 1
            End If
        Catch ex As Exception

        End Try
        Dim val As Long
        ' REset All SplitterSize
        Try
            ' Applies every stored value again against the new size. A missing or non-numeric
            ' entry makes CLng throw, and because the Try wraps the whole loop, the remaining
            ' containers are then skipped.
            For Each splitCont As SplitContainer In colSplit
                val = CLng(cSplitter(splitCont.Name))
                splitterSetVal(splitCont, val)
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub button_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles button.MouseUp
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim name As String = CType(sender, Button).Name
                If name <> "" Then
                    ' Left-button releases on buttons whose names start with "btnF", "btnShftF" or
                    ' "btnStrgF" are not handled here. Every other named button goes to
                    ' handleButton.
                    If name.StartsWith("btnF") Then
                    ElseIf name.StartsWith("btnShftF") Then
                    ElseIf name.StartsWith("btnStrgF") Then
                    Else
                        handleButton(name, True, True)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub label_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles label.MouseUp
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim name As String = CType(sender, Label).Name
                If name <> "" Then
                    ' Labels with a name go to handleLabel on a left-button release.
                    handleLabel(name, True, True)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub menu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Menu clicks follow the same handleLabel path, using the name that getName returns
            ' for the sender.
            Dim name As String = getName(sender)
            If name <> "" Then
                handleLabel(name, True, True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub menu_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim menu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            ' Enabling or disabling a menu item is passed on to setMenuStripDropDownEnable.
            setMenuStripDropDownEnable(menu)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmMain_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmMain.VisibleChanged
        Try
            ' Hiding the form saves a changed splitter store the same way closing does.
            If Not frmMain.Visible Then
                Try
                    If cSplitter IsNot Nothing Then
                        If flagSplitterSave Then
                            cSplitter.Save()
                            flagSplitterSave = False
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub textbox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles textbox.Click
        Try
            Dim txt As TextBox = CType(sender, TextBox)
            If txt.Enabled Then
                ' In touch-only mode, clicking an enabled textbox opens a number-entry dialog that
                ' is created once and reused. It is seeded with the current text, and ok is reset
                ' before each showing so an earlier confirmation does not carry over. The text is
                ' replaced only when the dialog sets ok.
                If flagOnlyTouch Then
                    If fNumInput Is Nothing Then
                        fNumInput = New frmNumInput
                    End If
                    fNumInput.Value = txt.Text
                    fNumInput.ok = False
                    fNumInput.ShowDialog()
                    If fNumInput.ok Then
                        txt.Text = fNumInput.Value
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuRootHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRootHome.Click
        Try
            ' Home first clicks the menu's "mnuExit" item if it exists, and then shows the root
            ' form and brings it to the front.
            If mMenu IsNot Nothing Then
                If mMenu.Items.ContainsKey("mnuExit") Then
                    mMenu.Items("mnuExit").PerformClick()
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            If rootForm IsNot Nothing Then
                rootForm.Show()
                rootForm.BringToFront()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Function getMsgText(ByVal Ctrl As Object) As String
        Dim Msg As String
        Msg = ""
        Dim sRet As String = ""
        Try
            ' The name is read by late binding through CallByName, so any object with a Name
            ' property works.
            Dim name As String = CallByName(Ctrl, "Name", CallType.Get)
            Dim ds As DataRow = res.DataRowForm(resName, name)
            Dim sMsg As String = ""
            If ds IsNot Nothing Then
                Dim keyMsg As String = ""
                sMsg = ds("Msg").ToString
                keyMsg = ds("KeyMsg").ToString
                ' The message is translated through res.resStr only when both Msg and KeyMsg are
                ' set. res.resName is switched to subDir for this and stays set afterwards.
                If keyMsg <> "" And sMsg <> "" Then
                    res.resName = subDir
                    sMsg = res.resStr(sMsg, keyMsg)
                End If
                ' A non-empty message is returned and marks the row's MsgDone as "1". Without a
                ' row or a text, the result is an empty string.
                If sMsg <> "" Then
                    Msg = sMsg
                    ds("MsgDone") = "1"
                End If

            End If
        Catch ex As Exception

        End Try
        Return Msg
    End Function

    Public Function doMsgPopUp(ByVal Ctrl As Object) As Boolean
        ' Performs the same lookup as getMsgText, but asks the user to confirm: OK returns True
        ' and Cancel returns False. A missing row, an empty message or any exception returns True.
        doMsgPopUp = True
        Try
            Dim sMsg As String = ""
            Dim name As String = CallByName(Ctrl, "Name", CallType.Get)
            Dim ds As DataRow = res.DataRowForm(resName, name)
            If ds IsNot Nothing Then
                Dim keyMsg As String = ""
                sMsg = ds("Msg").ToString
                keyMsg = ds("KeyMsg").ToString
                If keyMsg <> "" And sMsg <> "" Then
                    res.resName = subDir
                    sMsg = res.resStr(sMsg, keyMsg)
                End If
                If sMsg <> "" Then
                    ds("MsgDone") = "1"
                    Try
                        name = projSettings("ProjectName")
                        ' The dialog title is the ProjectName setting, and showFktButton(0) is
                        ' called before the box is shown.
                        Me.showFktButton(0)
                        Dim i As MsgBoxResult = MsgBox(sMsg, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, name)
                        If i = MsgBoxResult.Ok Then
                            Return True
                        Else
                            Return False
                        End If

                    Catch ex As Exception

                    End Try
                End If

            End If
        Catch ex As Exception

        End Try
        Return doMsgPopUp
    End Function

    Public Function getUserFkt(ByVal Ctrl As Object) As String
        Dim Msg As String
        Msg = ""
        Dim sRet As String = ""
        Try
            Dim name As String = CallByName(Ctrl, "Name", CallType.Get)
            Dim ds As DataRow = res.DataRowForm(resName, name)
            Dim sMsg As String = ""
            If ds IsNot Nothing Then
                Dim keyMsg As String = ""
                ' Returns the row's UserFkt column, or an empty string when there is no row or
                ' value.
                sMsg = ds("UserFkt").ToString
                If sMsg <> "" Then
                    Msg = sMsg
                End If
            End If
        Catch ex As Exception

        End Try
        Return Msg
    End Function

    Public Sub printIt()
        Dim it As KeyValuePair(Of String, clsGridRes)
        ' Prints only the first grid and returns. The form capture runs when there is no grid, or
        ' when printing the grid throws.
        Try
            For Each it In dicGridRes
                it.Value.printGrid()
                Exit Sub
            Next
        Catch ex As Exception

        End Try
        Try

            printForm()
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub printIt(ByVal cIt As clsMenuTag.SystemMenuID)
        Try
            ' Print and any id not listed use the default printIt. PrintGrid1 and PrintGrid2 print
            ' the first or second grid in dictionary order, but only when that grid exists.
            Select Case cIt
                Case clsMenuTag.SystemMenuID.Print
                    printIt()
                Case clsMenuTag.SystemMenuID.PrintGrid1
                    Try
                        If dicGridRes.Count > 0 Then
                            dicGridRes.ElementAt(0).Value.printGrid()
                        End If
                    Catch ex As Exception

                    End Try
                Case clsMenuTag.SystemMenuID.PrintGrid2
                    Try
                        If dicGridRes.Count > 1 Then
                            dicGridRes.ElementAt(1).Value.printGrid()
                        End If
                    Catch ex As Exception

                    End Try
                Case clsMenuTag.SystemMenuID.PrintForm
                    Try

                        printForm()
                    Catch ex As Exception

                    End Try
                Case Else
                    printIt()
            End Select
        Catch ex As Exception

        End Try
    End Sub
#Disable Warning IDE0051
    Public Sub printForm()

        Dim pd As New PrintDialog
#Enable Warning IDE0051
        Try
            ' The form is printed as a screen capture of frmMain, and any error from the capture
            ' is ignored.
            CaptureScreen(frmMain, True)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub c1Zoom_ControlFontZooming(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.ControlFontZoomingEventArgs) Handles c1Zoom.ControlFontZooming
        ' Marking the zoom event as handled for the control and its children tells the zoom
        ' component not to scale their fonts itself.
        e.Handled = True
        e.ChildrenHandled = True
    End Sub

End Class
