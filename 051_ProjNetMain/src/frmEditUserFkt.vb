''' <summary>
''' Edits a user function string laid out as function~subFunction~path~parameter in a modal dialog.
''' edit fills the function box from res.colFktList, keeps every entry in colSubFkt, splits the
''' incoming string into the four controls, and waits in ShowDialog until the form stops showing; it
''' then returns ret. Changing the function narrows the sub-function list to matching entries, and
''' picking a sub-function copies its path and parameter into the text boxes. btnOK joins the
''' controls back with '~' and, for ShowCOMObject or ShowUserCtrl with the check box ticked, records
''' the path in one of three early-init project settings and creates the object with CreateObject.
''' </summary>
Friend Class frmEditUserFkt

    Public cFormRes As clsFormRes

#Region " private class "
    ''' <summary>
    ''' Holds one sub-function entry copied from a userFktData item; the instances are both the
    ''' items shown in cboSubFkt and the source selChange reads path and parameter from.
    ''' </summary>
    Private Class clsSubFkt
        Public fkt As String
        Public fktStr As String
        Public subFkt As String
        Public path As String
        Public parameter As String
        ''' <summary>
        ''' Builds the list text from the sub-function name, then path and parameter, each cut to
        ''' six characters plus "..." and joined by '~'. For subFkt "Run", path "" and parameter
        ''' "ABCDEFGH" it gives "Run~~ABCDEF...", where the extra '~' keeps the parameter in the
        ''' fourth position. Empty or Nothing fields are skipped, since VB compares Nothing equal to
        ''' "".
        ''' </summary>
        Public Overrides Function ToString() As String
            ToString = subFkt
            If path <> "" Then
                If path.Length > 6 Then
                    ToString = ToString & "~" & path.Substring(0, 6) + "..."
                Else
                    ToString = ToString & "~" & path
                End If
            End If
            If parameter <> "" Then
                If path = "" Then ToString = ToString & "~"
                If parameter.Length > 6 Then
                    ToString = ToString & "~" & parameter.Substring(0, 6) + "..."
                Else
                    ToString = ToString & "~" & parameter
                End If
            End If
        End Function
    End Class
#End Region

    ''' <summary>
    ''' Result handed back by edit; it is set to the incoming string before the dialog opens and
    ''' then replaced by Cancel or OK.
    ''' </summary>
    Dim ret As String
    ''' <summary>
    ''' Value Cancel restores; Delete empties it, so a later Cancel returns "".
    ''' </summary>
    Dim oldFkt As String
    ''' <summary>
    ''' Every sub-function entry, rebuilt on each edit call; cboFkt_TextChanged filters it by
    ''' function name.
    ''' </summary>
    Dim colSubFkt As Collection
    ''' <summary>
    ''' Reloads both lists on every call. Errors while loading or splitting are swallowed, so a bad
    ''' list or string leaves the controls partly filled but still opens the dialog.
    ''' </summary>
    Public Function edit(ByVal Fkt As String) As String
        edit = ""

        ret = ""
        oldFkt = Fkt
        Try
            cboFkt.Items.Clear()
            cboFkt.Items.Add("None")
            colSubFkt = New Collection
            For Each fktData As userFktData In res.colFktList
                ' Each function name goes into cboFkt only once, but every entry, duplicates
                ' included, goes to colSubFkt. A function with three sub-functions therefore
                ' yields one box item and three entries.
                If Not cboFkt.Items.Contains(fktData.FuncName) Then cboFkt.Items.Add(fktData.FuncName)
                Dim clsSub As New clsSubFkt
                clsSub.fkt = fktData.FuncName
                clsSub.fktStr = fktData.FuncStr
                clsSub.subFkt = fktData.SubFuncName
                clsSub.path = fktData.Path
                clsSub.parameter = fktData.Param
                colSubFkt.Add(clsSub)
            Next
        Catch ex As Exception

        End Try
        Dim tmpStr As String = ""
        Try
            chkEarlyInit.BackColor = Color.Transparent
            cboFkt.Text = ""
            cboSubFkt.Text = ""
            txtPath.Text = ""
            txtParameter.Text = ""
            ret = Fkt
            ' Order matters here. Setting cboFkt.Text clears the sub-function box through
            ' cboFkt_TextChanged, and setting cboSubFkt.Text runs selChange, which can clear or
            ' overwrite path and parameter, so each part is assigned after the one it depends on.
            ' For "Shell~Run~C:\X" the upper bound is 2, so the parameter box stays empty.
            Dim tmp() As String = Fkt.Split("~"c)
            cboFkt.Text = tmp(0)
            If tmp.GetUpperBound(0) > 0 Then cboSubFkt.Text = tmp(1)
            If tmp.GetUpperBound(0) > 1 Then txtPath.Text = tmp(2)
            If tmp.GetUpperBound(0) > 2 Then txtParameter.Text = tmp(3)
        Catch ex As Exception

        End Try
        Try
            ' Modal call; ret is read only after the form stops showing.
            ShowDialog()
            edit = ret
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the string as it was when edit started, or "" after Delete.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ret = oldFkt
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' Rebuilds the layout that edit splits: "F~S", "F~S~Path", "F~S~~Param" or
            ' "F~S~Path~Param". With an empty sub-function the Exit Try below jumps straight to
            ' Close while ret holds only the function name. Path, parameter and early-init
            ' registration are then all dropped.
            ret = cboFkt.Text
            Dim DStr As String = cboSubFkt.Text
            If DStr = "" Then Exit Try
            If cboSubFkt.Text <> "" Then
                DStr = ret & "~" & cboSubFkt.Text
                ret = DStr
            End If
            If txtPath.Text <> "" Then
                If cboSubFkt.Text = "" Then ret = ret & "~"
                DStr = ret & "~" & txtPath.Text
                ret = DStr
                If txtParameter.Text <> "" Then
                    DStr = ret & "~" & txtParameter.Text
                    ret = DStr
                End If
            Else
                If txtParameter.Text <> "" Then
                    If cboSubFkt.Text = "" Then ret = ret & "~"
                    DStr = ret & "~~" & txtParameter.Text
                    ret = DStr
                End If
            End If

            ' create early Init
            Try
                Dim tmpStr As String = txtPath.Text
                ' The GoTo skips both the class block and the user-control block below.
                If earlyInitOff Then GoTo skipEarlyInit
                If tmpStr = "" Then Exit Try
                ' The three EarlyInitNClass settings are first compared case-insensitively with
                ' the path; a path already stored in any slot ends this block with nothing
                ' changed.
                If cboSubFkt.Text = "ShowCOMObject" And chkEarlyInit.Checked Then
                    DStr = projSettings.item("EarlyInit1Class")
                    If DStr <> "" Then
                        If DStr.ToUpper = tmpStr.ToUpper Then Exit Try
                    End If

                    DStr = projSettings.item("EarlyInit2Class")
                    If DStr <> "" Then
                        If DStr.ToUpper = tmpStr.ToUpper Then Exit Try
                    End If

                    DStr = projSettings.item("EarlyInit3Class")
                    If DStr <> "" Then
                        If DStr.ToUpper = tmpStr.ToUpper Then Exit Try
                    End If

                    ' The first empty slot, checked in order 1, 2, 3, gets the path as typed. The
                    ' object is created from the upper-cased name and kept in colObj under that
                    ' key unless the key already exists, and then the settings are saved. With all
                    ' three slots filled the path is not recorded anywhere.
                    DStr = projSettings.item("EarlyInit1Class")
                    If DStr = "" Then
                        DStr = txtPath.Text
                        projSettings.item("EarlyInit1Class") = DStr
                        DStr = DStr.ToUpper
                        If Not colObj.Contains(DStr) Then
                            Try
                                Dim eObj As Object = CreateObject(DStr)
                                If eObj Is Nothing = False Then
                                    colObj.Add(eObj, DStr)
                                End If
                            Catch ex As Exception
                                ' A creation failure is only reported; the slot stays assigned and
                                ' the settings are still saved.
                                cLog.msgBoxComm(ex, "Error Create Class:" & DStr, True)
                            End Try
                        End If
                        projSettings.saveToDisk()
                        Exit Try
                    End If
                    DStr = projSettings.item("EarlyInit2Class")
                    If DStr = "" Then
                        DStr = txtPath.Text
                        projSettings.item("EarlyInit2Class") = DStr
                        DStr = DStr.ToUpper
                        If Not colObj.Contains(DStr) Then
                            Try
                                Dim eObj As Object = CreateObject(DStr)
                                If eObj Is Nothing = False Then
                                    colObj.Add(eObj, DStr)
                                End If
                            Catch ex As Exception
                                cLog.msgBoxComm(ex, "Error Create Class:" & DStr, True)
                            End Try
                        End If
                        projSettings.saveToDisk()
                        Exit Try
                    End If
                    DStr = projSettings.item("EarlyInit3Class")
                    If DStr = "" Then
                        DStr = txtPath.Text
                        projSettings.item("EarlyInit3Class") = DStr
                        DStr = DStr.ToUpper
                        If Not colObj.Contains(DStr) Then
                            Try
                                Dim eObj As Object = CreateObject(DStr)
                                If eObj Is Nothing = False Then
                                    colObj.Add(eObj, DStr)
                                End If
                            Catch ex As Exception
                                cLog.msgBoxComm(ex, "Error Create Class:" & DStr, True)
                            End Try
                        End If
                        projSettings.saveToDisk()
                        Exit Try
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                ' This block runs after the class block whatever that one did, because each Exit
                ' Try leaves only its own Try.
                Dim tmpStr As String = txtPath.Text
                If tmpStr = "" Then Exit Try
                ' As in the COM block, a ShowUserCtrl path is registered only when the early
                ' start-up check box is ticked and a slot is free. The slot rules match the
                ' class slots above.
                If cboSubFkt.Text = "ShowUserCtrl" And chkEarlyInit.Checked Then
                    ' These are separate keys from the class slots, so across several clicks the
                    ' same path can sit in a class slot and a user-control slot at once.
                    DStr = projSettings.item("EarlyInit1UserCtrl")
                    If DStr <> "" Then
                        If DStr.ToUpper = tmpStr.ToUpper Then Exit Try
                    End If

                    DStr = projSettings.item("EarlyInit2UserCtrl")
                    If DStr <> "" Then
                        If DStr.ToUpper = tmpStr.ToUpper Then Exit Try
                    End If

                    DStr = projSettings.item("EarlyInit3UserCtrl")
                    If DStr <> "" Then
                        If DStr.ToUpper = tmpStr.ToUpper Then Exit Try
                    End If

                    DStr = projSettings.item("EarlyInit1UserCtrl")
                    If DStr = "" Then
                        DStr = txtPath.Text
                        projSettings.item("EarlyInit1UserCtrl") = DStr
                        DStr = DStr.ToUpper
                        If Not colObj.Contains(DStr) Then
                            Try
                                Dim eObj As Object = CreateObject(DStr)
                                If eObj Is Nothing = False Then
                                    colObj.Add(eObj, DStr)
                                End If
                            Catch ex As Exception
                                cLog.msgBoxComm(ex, "Error Create Class:" & DStr, True)
                            End Try
                        End If
                        projSettings.saveToDisk()
                        Exit Try
                    End If
                    DStr = projSettings.item("EarlyInit2UserCtrl")
                    If DStr = "" Then
                        DStr = txtPath.Text
                        projSettings.item("EarlyInit2UserCtrl") = DStr
                        DStr = DStr.ToUpper
                        If Not colObj.Contains(DStr) Then
                            Try
                                Dim eObj As Object = CreateObject(DStr)
                                If eObj Is Nothing = False Then
                                    colObj.Add(eObj, DStr)
                                End If
                            Catch ex As Exception
                                cLog.msgBoxComm(ex, "Error Create Class:" & DStr, True)
                            End Try
                        End If
                        projSettings.saveToDisk()
                        Exit Try
                    End If
                    DStr = projSettings.item("EarlyInit3UserCtrl")
                    If DStr = "" Then
                        DStr = txtPath.Text
                        projSettings.item("EarlyInit3UserCtrl") = DStr
                        DStr = DStr.ToUpper
                        If Not colObj.Contains(DStr) Then
                            Try
                                Dim eObj As Object = CreateObject(DStr)
                                If eObj Is Nothing = False Then
                                    colObj.Add(eObj, DStr)
                                End If
                            Catch ex As Exception
                                cLog.msgBoxComm(ex, "Error Create Class:" & DStr, True)
                            End Try
                        End If
                        projSettings.saveToDisk()
                        Exit Try
                    End If
                End If
            Catch ex As Exception

            End Try
skipEarlyInit:
        Catch ex As Exception

        End Try
        ' Close also runs when building the string fails partway, in which case ret keeps whatever
        ' part was already joined.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Builds the designer controls; the lists stay empty until edit fills them.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs on every change to the function text, whether typed or assigned by edit, selChange or
    ''' Delete. It empties the sub-function box and refills it only with entries whose function name
    ''' equals the text.
    ''' </summary>
    Private Sub cboFkt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFkt.TextChanged
        Try
            Dim tmp As String = cboFkt.Text
            cboSubFkt.Items.Clear()
            cboSubFkt.Text = ""
            If tmp <> "" Then
                For Each clsSub As clsSubFkt In colSubFkt
                    If clsSub.fkt = tmp Then cboSubFkt.Items.Add(clsSub)
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes and drops cFormRes; any failure here, including cFormRes already being Nothing, is
    ''' ignored.
    ''' </summary>
    Private Sub frmEditUserFkt_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Escape hides the form without touching ret, so edit gets whatever ret holds, normally the
    ''' string it was given.
    ''' </summary>
    Private Sub frmEditUserFkt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = System.Windows.Forms.Keys.Escape Then
                e.Handled = True
                Me.Hide()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Creates cFormRes for this form; FormClosing closes it again, and an error here is ignored.
    ''' </summary>
    Private Sub frmEditUserFkt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            cFormRes = New clsFormRes(Me, "EditUserFkt", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shell and Help take a file and other functions take a folder. Both dialogs start from the
    ''' path box, or from appPath when the box is empty, after SetPath. The chosen value is written
    ''' back upper-cased.
    ''' </summary>
    Private Sub btnOpenDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenDir.Click
        Try
            Dim DStr As String
            Dim isFktName As Boolean = False
            Try
                If cboFkt.Text = "Shell" Or cboFkt.Text = "Help" Then isFktName = True


                If Not isFktName Then
                    Dim fbd As New FolderBrowserDialog
                    DStr = txtPath.Text
                    If DStr = "" Then DStr = appPath
                    DStr = SetPath(DStr)
                    fbd.SelectedPath = DStr
                    fbd.ShowDialog()
                    ' A cancelled folder dialog keeps its SelectedPath, so the start folder is
                    ' written back upper-cased.
                    DStr = fbd.SelectedPath
                    DStr = DStr.ToUpper
                    SetPath(DStr)
                    txtPath.Text = DStr
                Else
                    Dim fbd As New OpenFileDialog
                    DStr = txtPath.Text
                    If DStr = "" Then DStr = appPath
                    DStr = SetPath(DStr)
                    fbd.InitialDirectory = DStr
                    fbd.CheckFileExists = True
                    fbd.CheckPathExists = True
                    fbd.AutoUpgradeEnabled = True
                    fbd.Multiselect = False
                    fbd.ReadOnlyChecked = True
                    fbd.ShowReadOnly = True
                    fbd.ShowHelp = True
                    fbd.FileName = txtPath.Text
                    fbd.ShowDialog()
                    DStr = System.IO.Path.GetFileName(fbd.FileName)
                    DStr = fbd.FileName
                    ' An empty file name, as when the box was empty and the dialog was cancelled,
                    ' leaves the path box empty.
                    If DStr <> "" Then
                        DStr = DStr.ToUpper
                        SetPath(DStr)
                    End If
                    txtPath.Text = DStr
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears every control and oldFkt. ret is not changed here, so the result becomes "" only
    ''' through a following OK or Cancel.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            oldFkt = ""
            cboFkt.Text = ""
            cboSubFkt.Text = ""
            txtPath.Text = ""
            txtParameter.Text = ""

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Keeps the check box and the path and parameter boxes in step with the sub-function. isBusy
    ''' stops re-entry, because the assignments to cboFkt.Text and cboSubFkt.Text below fire
    ''' TextChanged handlers that call this method again.
    ''' </summary>
    Private Sub selChange(Optional ByVal indexChanged As Boolean = False)
        Static isBusy As Boolean = False
        If isBusy Then Exit Sub
        isBusy = True
        Try
            If cboSubFkt.Text = "ShowCOMObject" Or cboSubFkt.Text = "ShowUserCtrl" Then
                chkEarlyInit.Visible = True
            Else
                chkEarlyInit.Visible = False
                ' A hidden box is also unticked, so a tick does not carry over to another
                ' sub-function.
                chkEarlyInit.Checked = False
            End If
        Catch ex As Exception

        End Try
        Try
            ' When no list item is selected, both boxes are cleared.
            Dim clsSub As clsSubFkt = cboSubFkt.SelectedItem
            If clsSub Is Nothing Then
                txtParameter.Text = ""
                txtPath.Text = ""
            Else
                If clsSub.fkt <> cboFkt.Text Then cboFkt.Text = clsSub.fkt
                ' After a pick from the list, the box text is set to the bare sub-function name
                ' instead of the ToString form. That form holds '~' and abbreviated values, which
                ' btnOK would otherwise copy into the result.
                If indexChanged Then
                    If cboSubFkt.Text <> clsSub.subFkt Then cboSubFkt.Text = clsSub.subFkt
                End If
                txtParameter.Text = clsSub.parameter
                txtPath.Text = clsSub.path
            End If
        Catch ex As Exception
            txtParameter.Text = ""
            txtPath.Text = ""
        End Try
        isBusy = False
    End Sub
    ''' <summary>
    ''' A pick from the list passes True so the bare name replaces the display text; plain text
    ''' changes pass False.
    ''' </summary>
    Private Sub cboSubFkt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSubFkt.SelectedIndexChanged
        Try
            Call selChange(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cboSubFkt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSubFkt.TextChanged
        Try
            Call selChange(False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Resets the background whenever selChange shows or hides the box, as edit also does once
    ''' before the dialog opens.
    ''' </summary>
    Private Sub chkEarlyInit_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEarlyInit.VisibleChanged
        Try
            chkEarlyInit.BackColor = Color.Transparent
        Catch ex As Exception

        End Try
    End Sub
End Class
