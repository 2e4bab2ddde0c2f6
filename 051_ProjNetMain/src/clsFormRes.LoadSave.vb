' Walks a form's control tree to register each control with the resource handling, adjusts menus,
' splitters and grids on the way, and stores the resource table as an XML file. loadFormRes
' recurses through each control's Controls collection, hands menu items to fillMenuRes and
' fillDropMenuRes, and calls getItem for the control types it recognizes. The collections colCtrl,
' colMouse, colSplit and colGrid are keyed by control name and shared across the walk; colCtrl is
' cleared only by a top-level call. edit trims the dataset to the names in colCtrl before opening
' the editor, so it relies on an earlier walk. loadSettings reads or creates ds, while
' saveSettings and Save write it back together with the splitter positions.
Imports System.IO
Imports System.Runtime.InteropServices
Imports C1.Win.C1TrueDBGrid
Imports TwinCAT.Ads
Imports C1.Win
Imports C1.C1Preview
Imports C1.Win.C1FlexGrid
Imports C1.Win.TouchToolKit
Imports C1.C1Zip
Imports projStyleIcons
Imports System.Web

Partial Public Class clsFormRes

    'vom LoadRes
    Private Function loadFormRes(ByVal obj As Control, ByVal firstCall As Boolean, Optional ByVal reEnter As Boolean = False, Optional ByVal subCall As Boolean = False) As Integer
        ' Visits obj and then every child. reEnter False marks the top-level entry, which resets
        ' colCtrl and the mouse-move hooks; subCall False registers frmMain. Returns 1 when the
        ' type switch or the child walk throws. A successful child walk resets a type-switch error
        ' to 0, and results of recursive calls are ignored.
        Dim objNext As Control
        Dim theType As System.Type = Nothing
        Dim item As Long

        loadFormRes = 0
        Try
            ' If obj is Nothing, theType stays Nothing, the Select below throws, the error is
            ' reported and the result becomes 1.
            theType = obj.GetType()
        Catch ex As Exception
        End Try
        Try
            ' Only the top-level call clears. Recursive calls pass reEnter True, so they add to
            ' the same collection and leave the hooks made earlier in the walk in place.
            If reEnter = False Then
                colCtrl.Clear()
                Try
                    Call Me.removeMouseMoveHandle()
                Catch ex As Exception
                End Try
                'avoid double binding
            End If
        Catch ex As Exception
        End Try
        Try
            If subCall = False Then
                ' frmMain is registered once per top-level walk, not again for every child.
                item = Me.getItem(Me.frmMain)
            End If
        Catch ex As Exception
        End Try

        Try
            Dim c As ToolStripItem
            Dim cs As ToolStripItemCollection
            Dim ctxtSt As ContextMenuStrip
            ctxtSt = obj.ContextMenuStrip
            If ctxtSt IsNot Nothing Then
                ' Only the height is compared, and the width is set to the same value, so a square
                ' size is enforced.
                If ctxtSt.ImageScalingSize.Height <> contextMenuStripImageMinSize Then
                    ctxtSt.ImageScalingSize = New System.Drawing.Size(contextMenuStripImageMinSize, contextMenuStripImageMinSize)
                End If
                cs = ctxtSt.Items
                item = Me.getItem(ctxtSt)
                ' Every context menu item goes through fillMenuRes with minDim False. Only
                ' ToolStripMenuItem entries are registered there; separators and other items pass
                ' through untouched.
                For Each c In cs
                    Try
                        Me.fillMenuRes(c, firstCall, False)
                    Catch ex As Exception
                    End Try
                Next
            End If
        Catch ex As Exception
        End Try
        Try
            ' Matching is on the exact runtime type name, so a class derived from Button under
            ' another name lands in Case Else and gets a mouse-move hook instead of a plain
            ' getItem.
            Select Case theType.Name
                Case "MenuStrip"
                    Try
                        Dim m As MenuStrip
                        Dim c As Object
                        m = CType(obj, System.Windows.Forms.MenuStrip)
                        ' mMenu holds the last MenuStrip met during the walk.
                        mMenu = m
                        If m.ImageScalingSize.Height <> menuStripImageMinSize Then
                            m.ImageScalingSize = New System.Drawing.Size(menuStripImageMinSize, menuStripImageMinSize)
                        End If
                        ' The hidden placeholder items are added only when mnuTmp1 is missing. The
                        ' checks for mnuTmp2 through mnuRootHome are nested inside this block, so
                        ' they are skipped whenever mnuTmp1 already exists.
                        If m.Items.ContainsKey("mnuTmp1") = False Then
                            mnuTmp1.Visible = False
                            mnuTmp1.Text = "Tmp"
                            mnuTmp1.Name = "mnuTmp1"
                            If m.Items.Count > 0 Then
                                ' Inserting at Count-1 keeps the current last item at the end.
                                ' With [File, Help], mnuTmp1 goes to index 1, giving [File,
                                ' mnuTmp1, Help]; mnuTmp2 then goes to index 2, giving [File,
                                ' mnuTmp1, mnuTmp2, Help].
                                m.Items.Insert(m.Items.Count - 1, mnuTmp1)
                            Else
                                m.Items.Add(mnuTmp1)
                            End If

                            If m.Items.ContainsKey("mnuTmp2") = False Then
                                mnuTmp2.Visible = False
                                mnuTmp2.Text = "Tmp"
                                mnuTmp2.Name = "mnuTmp2"
                                If m.Items.Count > 0 Then
                                    m.Items.Insert(m.Items.Count - 1, mnuTmp2)
                                Else
                                    m.Items.Add(mnuTmp2)
                                End If
                            End If
                            If m.Items.ContainsKey("mnuTmp3") = False Then
                                mnuTmp3.Visible = False
                                mnuTmp3.Text = "Tmp"
                                mnuTmp3.Name = "mnuTmp3"
                                If m.Items.Count > 0 Then
                                    m.Items.Insert(m.Items.Count - 1, mnuTmp3)
                                Else
                                    m.Items.Add(mnuTmp3)
                                End If
                            End If
                            If m.Items.ContainsKey("mnuTmpHelp") = False Then
                                mnuTmpHelp.Visible = False
                                mnuTmpHelp.Text = "Help"
                                mnuTmpHelp.Name = "mnuTmpHelp"
                                WriteStyleIconInfoToCtrlTag(mnuTmpHelp, StyleIcons.DefIconNames.Help, -1)

                                If m.Items.Count > 0 Then
                                    m.Items.Insert(m.Items.Count - 1, mnuTmpHelp)
                                Else
                                    m.Items.Add(mnuTmpHelp)
                                End If
                            End If
                            If m.Items.ContainsKey("mnuRootHome") = False Then
                                mnuRootHome.Visible = False
                                mnuRootHome.Text = "Home"
                                mnuRootHome.Name = "mnuRootHome"
                                WriteStyleIconInfoToCtrlTag(mnuRootHome, StyleIcons.DefIconNames.Home, -1)
                                mnuRootHome.Alignment = ToolStripItemAlignment.Right
                                mnuRootHome.AutoToolTip = True
                                ' The tooltip lookup runs with res.resName switched to subDir, and
                                ' that setting stays in place afterwards.
                                res.resName = subDir
                                mnuRootHome.ToolTipText = res.getLanguageResStr("Home", clsResourceKeys.menueText.ToString("HomeTooltip", "Home"), "German")
                                If m.Items.Count > 0 Then
                                    m.Items.Insert(m.Items.Count - 1, mnuRootHome)
                                Else
                                    m.Items.Add(mnuRootHome)
                                End If
                            End If
                        End If
                        ' Top-level menu items are registered with minDim True; nested items
                        ' reached through fillDropMenuRes never pass minDim.
                        For Each c In m.Items
                            Try
                                Select Case c.GetType().Name
                                    Case "ToolStripMenuItem"

                                        Me.fillMenuRes(CType(c, System.Windows.Forms.ToolStripMenuItem), firstCall, True)
                                    Case "ToolStripTextBox"
                                        item = Me.getItem(CType(c, System.Windows.Forms.ToolStripTextBox))

                                    Case Else

                                End Select
                            Catch ex As Exception
                            End Try
                        Next
                        ' Set after the placeholders are inserted, so items that do not fit on the
                        ' strip move to the overflow button instead of being cut off.
                        mMenu.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow

                    Catch ex As Exception
                    End Try

                ' Buttons, text boxes, labels, check boxes and tab controls are only registered
                ' through getItem; unlike Case Else, they get no mouse-move hook.
                Case "Button"
                    Dim m As Button
                    m = CType(obj, System.Windows.Forms.Button)

                    item = Me.getItem(m)


                Case "myButton1"
                    Dim m As Button
                    m = CType(obj, System.Windows.Forms.Button)

                    item = Me.getItem(m)

                Case "myButton3"
                    Dim m As Button
                    m = CType(obj, System.Windows.Forms.Button)

                    item = Me.getItem(m)

                Case "TextBox"
                    Dim m As TextBox
                    m = CType(obj, System.Windows.Forms.TextBox)

                    item = Me.getItem(m)
                Case "Label"
                    Dim m As Label
                    m = CType(obj, System.Windows.Forms.Label)

                    item = Me.getItem(m)
                Case "CheckBox"
                    Dim m As CheckBox
                    m = CType(obj, System.Windows.Forms.CheckBox)

                    item = Me.getItem(m)

                Case "GroupBox"
                    Dim m As GroupBox
                    m = CType(obj, System.Windows.Forms.GroupBox)
                    item = Me.getItem(m)
                    ' Group boxes are likewise registered without a hook, and the jump leaves the
                    ' Try straight for the child walk.
                    GoTo withoutMouseMoveEvent

                Case "TabControl"
                    Dim m As TabControl
                    m = CType(obj, System.Windows.Forms.TabControl)

                    item = Me.getItem(m)
                Case "SplitContainer"
                    Dim m As SplitContainer
                    m = CType(obj, System.Windows.Forms.SplitContainer)
                    ' cSplitter.add receives the current splitter value as a string and returns
                    ' the value that is applied to the splitter, so a value it returns can replace
                    ' the designer position.
                    item = cSplitter.add(m.Name, Me.splitterGetVal(m).ToString())
                    Me.splitterSetVal(m, item)

                    ' colSplit is keyed by name, so the SplitterMoving and SplitterMoved handlers
                    ' are attached only once even when the form is walked again.
                    If colSplit.Contains(m.Name) = False Then
                        colSplit.Add(m, m.Name)

                        AddHandler m.SplitterMoving, AddressOf Me.Split_SplitterMoving
                        AddHandler m.SplitterMoved, AddressOf Me.Split_SplitterMoved


                    End If
                    Try
                        ' Keeps the splitter bar out of the keyboard tab order.
                        m.TabStop = False

                        ' Any lock setting other than none fixes the splitter. The check runs on
                        ' every walk, so a change of user or lock setting takes effect on the next
                        ' load.
                        If cUser.currentLockResize <> modUserList.lockResize.none Then
                            m.IsSplitterFixed = True
                        Else

                            m.IsSplitterFixed = False
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If flagMultiTouch > 0 Then
                            If c1Zoom IsNot Nothing Then


                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Case "C1FlexGrid"


                    Try
                        ' hookMouseMove has its own Try, so a failure there does not stop the
                        ' MouseEnter registration below.
                        hookMouseMove(obj)
                    Catch ex As Exception
                    End Try

                    Try
                        Dim flagHandlrEnter As Boolean = True
                        ' The name check prevents a second MouseEnter handler on a re-walk. A
                        ' different control with the same name is not hooked at all.
                        If colMouse.Contains(obj.Name) = False Then
                            colMouse.Add(obj, obj.Name)
                            AddHandler obj.MouseEnter, AddressOf Me.MouseEnter
                        End If
                    Catch ex As Exception
                    End Try
                    Try


                        If flagMultiTouch > 0 Then
                            If c1Zoom IsNot Nothing Then


                            End If
                        End If
                    Catch ex As Exception
                    End Try

                Case "C1TrueDBGrid"

                    Try
                        hookMouseMove(obj)
                    Catch ex As Exception
                    End Try

                    Try
                        Dim flagHandlrEnter As Boolean = True
                        If colMouse.Contains(obj.Name) = False Then
                            colMouse.Add(obj, obj.Name)
                            AddHandler obj.MouseEnter, AddressOf Me.MouseEnter
                        End If


                    Catch ex As Exception
                    End Try
                    Try
                        ' True DBGrid controls are also collected once by name in colGrid,
                        ' separately from colMouse.
                        If colGrid.Contains(obj.Name) = False Then
                            colGrid.Add(obj, obj.Name)

                        End If
                    Catch ex As Exception
                    End Try
                    Try


                        If flagMultiTouch > 0 Then
                            If c1Zoom IsNot Nothing Then

                            End If
                        End If
                    Catch ex As Exception
                    End Try

                Case "C1TrueDBDropdown"

                    Try
                        hookMouseMove(obj)
                    Catch ex As Exception
                    End Try
                    Try

                        Dim flagHandlrEnter As Boolean = True
                        If colMouse.Contains(obj.Name) = False Then
                            colMouse.Add(obj, obj.Name)
                            AddHandler obj.MouseEnter, AddressOf Me.MouseEnter
                        End If


                    Catch ex As Exception
                    End Try


                Case "ctrlNetPictureBox"

                    Try
                        hookMouseMove(obj)
                    Catch ex As Exception
                    End Try
                    Try


                        If flagMultiTouch > 0 Then
                            If c1Zoom IsNot Nothing Then

                            End If
                        End If
                    Catch ex As Exception
                    End Try

                Case Else

                    ' The form itself, whose direct base type is named Form, gets no hook. Unnamed
                    ' controls are skipped here, but children reached through the walk below are
                    ' named before they arrive.
                    If theType.BaseType.Name = "Form" Then
                        Exit Select
                    Else
                        Try

                            If obj.Name <> "" Then
                                hookMouseMove(obj)
                            End If

                        Catch ex As Exception
                        End Try
                    End If
            End Select

        Catch ex As Exception
            ' The error is reported and the result set to 1, but the walk still goes on to the
            ' children.
            cLog.msgBoxComm(ex, True)
            loadFormRes = 1
        End Try

withoutMouseMoveEvent:
        Dim colTmp As Control.ControlCollection

        Try
            ' The Controls collection is read late-bound through CallByName; a Nothing result ends
            ' the walk at this node.
            colTmp = CType(CallByName(obj, "Controls", CallType.Get), Control.ControlCollection)

            ' Resets the result, which overwrites a 1 set by a failure in the type switch.
            loadFormRes = 0
            If colTmp Is Nothing Then
                Exit Function
            Else

                For Each objNext In colTmp
                    Try
                        If objNext.Name = "" Then
                            ' A nameless child is named from its type name plus its window handle,
                            ' for example "Panel" followed by the handle number, so the name-keyed
                            ' collections can hold it. Reading Handle creates the window handle if
                            ' it does not exist yet.
                            objNext.Name = objNext.GetType.Name & objNext.Handle.ToString

                        End If

                        ' Recurses with reEnter and subCall both True, so no collections are
                        ' cleared and frmMain is not registered again.
                        loadFormRes(objNext, firstCall, True, True)

                    Catch ex As Exception
                    End Try
                Next

            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
            loadFormRes = 1
        End Try
        Try
            ' Applies only when obj's direct base type is Form. The language and user are compared
            ' with the values cached at the last refresh; a change in either updates both caches
            ' and raises refreshForm once.
            If theType.BaseType Is GetType(System.Windows.Forms.Form) Then
                'Form is rising refresh to itself and childs
                If currLangStr <> modLanguage.aktLanguageStr Then
                    currLangStr = modLanguage.aktLanguageStr
                    currUser = modUserList.cUser.currentUser
                    RaiseEvent refreshForm()
                Else
                    If Me.currUser <> modUserList.cUser.currentUser Then
                        currLangStr = modLanguage.aktLanguageStr
                        currUser = modUserList.cUser.currentUser
                        RaiseEvent refreshForm()

                    End If
                End If

            End If
        Catch ex As Exception
        End Try


    End Function
    'vom LoadRes
    Private Function fillMenuRes(ByVal m As ToolStripItem, ByVal firstCall As Boolean, ByVal minDim As Boolean) As Integer
        ' Registers m through getItem with minDim only when its exact type is ToolStripMenuItem,
        ' then descends into its drop-down items. Always returns 0; errors are reported.
        Dim t As ToolStripDropDownItem
        Dim item As Long
        Try
            If m.GetType().Name = "ToolStripMenuItem" Then
                item = Me.getItem(m, minDim)
                Dim obj As Object
                Dim tt As ToolStripMenuItem = CType(m, System.Windows.Forms.ToolStripMenuItem)
                For Each obj In tt.DropDownItems
                    ' Only ToolStripMenuItem children are followed; separators, combo boxes and
                    ' other drop-down entries are skipped.
                    If obj.GetType().Name = "ToolStripMenuItem" Then
                        Try
                            t = CType(obj, System.Windows.Forms.ToolStripDropDownItem)
                            Me.fillDropMenuRes(t, firstCall)
                        Catch ex As Exception
                        End Try
                    End If
                Next

            End If

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
        Return 0
    End Function
    'vom LoadRes
    Private Function fillDropMenuRes(ByVal m As ToolStripDropDownItem, ByVal firstCall As Boolean) As Integer
        ' Registers m regardless of its exact type, then recurses depth-first through nested
        ' ToolStripMenuItem children. Always returns 0.
        Dim t As ToolStripDropDownItem
        Dim item As Long
        Dim obj As Object
        Try

            item = Me.getItem(m)

            For Each obj In m.DropDownItems
                If obj.GetType().Name = "ToolStripMenuItem" Then
                    Try
                        t = CType(obj, System.Windows.Forms.ToolStripDropDownItem)
                        Me.fillDropMenuRes(t, firstCall)
                    Catch ex As Exception
                    End Try
                End If
            Next
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Opens the resource editor for this form, after a rights check and after trimming ds to the
    ''' controls found by the last walk.
    ''' </summary>
    Public Sub edit()


        Try
            ' Bit 0 of currentMember must be set. For example, 6 (binary 110) is refused and 7 is
            ' allowed.
            If (cUser.currentMember And 1) = 0 Then
                res.resName = "System"
                cLog.msgBoxComm(res.resStr("Funktion is locked (No Rights) !"))

                Exit Sub

            End If
        Catch ex As Exception
        End Try


        Try
Begain:
            ' Removing a row invalidates the For Each enumerator, so after each removal the loop
            ' restarts from the first row via Begain. With n stale rows, the table is scanned up
            ' to n+1 times. If the table is missing, the exception is swallowed and no trimming
            ' happens.
            For Each r As DataRow In ds.Tables("Control").Rows
                Try
                    If colCtrl.Contains(r.Item("Name").ToString) = False Then
                        ds.Tables("Control").Rows.Remove(r)
                        GoTo Begain

                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        Try
            ' For SystemRes, other open edit forms are closed first; both branches then load this
            ' resource into the editor, resize it and maximize it.
            If subDir = "SystemRes" Then
                res.closeEditForms()
                fEditFrmRes.edit(Me)
                cBuild.resizeFrm(fEditFrmRes)
                fEditFrmRes.WindowState = FormWindowState.Maximized
            Else

                fEditFrmRes.edit(Me)
                cBuild.resizeFrm(fEditFrmRes)
                fEditFrmRes.WindowState = FormWindowState.Maximized
            End If
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Loads ds from resFileName, or builds and saves a new one when the file does not exist.
    ''' Always returns 0.
    ''' </summary>
    Private Function loadSettings() As Long
        Dim ret As Long
        Dim f As String
        Dim dc(0) As DataColumn

        ret = 0

        Try
            f = resFileName
            ds = New DataSet
            If System.IO.File.Exists(f) = True Then

                ds.ReadXml(f)
                ' Runs after the read, so it acts on whatever tables the file contained.
                addTable("Control")
            Else

                ' createDataset assigns ds itself and returns the same object. Saving right away
                ' means the next load finds a file.
                ds = createDataset(resName)

                Me.saveSettings()
            End If

        Catch ex As Exception
            ' If reading fails, the error is reported and an existing file is left as it is.
            cLog.msgBoxComm(ex, True)
            ' A file is written from the current ds only if none exists yet.
            If System.IO.File.Exists(f) = False Then
                Me.saveSettings()
            End If

        End Try
        Return ret
    End Function

    Private Function saveSettings() As Long
        Dim dsNew As DataSet
        Dim ret As Long
        ret = 1
        Try
            ' The columns are removed from a copy, so the in-memory ds keeps Key, KeyMsg and
            ' MsgDone for the editor and message handling.
            dsNew = Me.ds.Copy
            Try
                ' The removals run in order. If one column is missing, Remove throws and the
                ' columns after it stay in the copy, which is then written anyway.
                dsNew.Tables("Control").Columns.Remove("Key")
                dsNew.Tables("Control").Columns.Remove("KeyMsg")
                dsNew.Tables("Control").Columns.Remove("MsgDone")
            Catch ex As Exception
            End Try

            ' Write errors are reported. The result is 1 in every case.
            dsNew.WriteXml(resFileName)
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
        Return ret
    End Function
    Private Function createDataset(ByVal table As String) As DataSet
        Dim dc(0) As DataColumn
        ' Replaces the member ds before addTable builds the Control table on it.
        ds = New DataSet
        ds.DataSetName = "FormResource"

        Try
            addTable("Control")


        Catch ex As Exception
            cLog.msgBoxComm(ex, True)

        End Try

        Return ds
    End Function

    Friend Function Save() As Long
        Dim ret As Long
        ret = 0
        ' saveSettings reports its own errors. cSplitter.Save always follows it, and exceptions
        ' from cSplitter.Save are not caught here.
        Me.saveSettings()

        If cSplitter IsNot Nothing Then
            cSplitter.Save()
            ' The flag is cleared only when a splitter store exists.
            flagSplitterSave = False
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Returns frmMain, the form that loadFormRes walks and registers.
    ''' </summary>
    Friend Function form() As Form

        form = frmMain


    End Function

End Class
