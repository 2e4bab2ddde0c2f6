' Shows a project-selection dialog. On load it lists the given tpy or pro file, checked, plus
' every other .pro file in the same folder, and ticks six option checkboxes. The list handler
' keeps a single entry checked and falls back to the first entry. Scan rebuilds tpyFile from the
' folder and the checked entry, asks for confirmation when that differs from the file the dialog
' opened with, and hides the form, while Cancel, Escape and a user close leave cancel True. The
' Friend fields cancel, projectChanged and tpyFile carry the outcome, and a separate button writes
' a temporary .tpe file defining a message-collecting PLC task beside the selected project.
Imports System.Windows.Forms
Imports System.IO

Class frmParser
    ''' <summary>
    ''' Set from tpyFile at load; Scan compares the rebuilt path against it case-insensitively to
    ''' detect that another project was picked.
    ''' </summary>
    Dim orgTpy As String  ' copy of the original tpy file

    Friend tpyFile As String ' full path of pro or tpy file
    Friend cancel As Boolean = False ' if cancel= false the Program will jump back to tpyparser/ frmParser
    Friend projectChanged As Boolean = False ' tpy file changed
    Private Sub frmParser_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only closes the user starts set cancel here. Closes made by code or by Windows leave the
        ' flag as it was; so does the hiding after Scan, which Mono reports as a user close of the
        ' dialog already hidden.
        If e.CloseReason = CloseReason.UserClosing And Me.Visible Then
            cancel = True
        End If
    End Sub

    Private Sub frmParser_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            ' Escape does the same as the Cancel button: cancel stays True and the form closes.
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                cancel = True
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmParser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Starts True so every way out except Scan counts as a cancel; btnScan_Click is the
            ' only handler that sets it back to False.
            cancel = True
            projectChanged = False

            chkListbox.Items.Clear()

            orgTpy = tpyFile

            Dim strFile, tpyNam As String
            tpyNam = IO.Path.GetFileName(tpyFile)
            If IO.File.Exists(tpyFile) Then
                ' The passed file is always entry 0, which is also the entry the ItemCheck handler
                ' falls back to.
                chkListbox.Items.Add(tpyNam, True)
            Else
                chkListbox.Items.Add("File " & tpyNam & " not found!", True)
            End If

            Dim path As String
            path = IO.Path.GetDirectoryName(tpyFile)
            lblPath.Text = path

            If IO.Directory.Exists(path) Then
                Dim DirPro() As String = IO.Directory.GetFiles(path, "*.pro")
                For Each strFile In DirPro
                    strFile = IO.Path.GetFileName(strFile)
                    ' Skips the passed file itself, compared case-insensitively, so a .pro given
                    ' as tpyFile is not listed twice.
                    If strFile.ToUpper <> tpyNam.ToUpper Then
                        chkListbox.Items.Add(strFile, False)
                    End If

                Next
            Else
                chkListbox.Items.Add("Directory " & path & " not found!", True)
            End If

        Catch ex As Exception

        End Try

        Try
            ' The same six option checkboxes that btnClear and btnAll switch off and on.
            Me.chkMdata.Checked = True
            Me.chkCdata.Checked = True
            Me.chkMan.Checked = True
            Me.chkMsg.Checked = True
            Me.chkWatch.Checked = True
            Me.chkLoc.Checked = True
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        cancel = True
        Me.Close()
        Exit Sub
    End Sub

    Private Sub btnScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScan.Click
        cancel = False

        Try

            ' Example: tpyFile "D:\proj\a.tpy" with "b.pro" checked gives "D:\proj\b.pro", which
            ' differs from orgTpy and triggers the confirmation below.
            tpyFile = IO.Path.GetDirectoryName(tpyFile) & "\" & chkListbox.CheckedItems(0)
            If orgTpy.ToUpper <> tpyFile.ToUpper Then

                Dim ret As Integer = MsgBox("!!!! Attention !!!!" & vbNewLine & _
                                 "You changed the Projekt!" & vbNewLine & _
                                 "All data will be lost!" & vbNewLine & _
                                 "Are you sure?", vbCritical + vbOKCancel + vbSystemModal, "!!!! Attention !!!!")

                ' Choosing Cancel keeps the new path in tpyFile but marks the dialog cancelled; OK
                ' leaves cancel False and flags the project change.
                If ret = MsgBoxResult.Cancel Then
                    cancel = True
                Else
                    projectChanged = True
                End If
            End If

            ' Hides rather than closes, so the form and its Friend fields stay reachable;
            ' FormClosing leaves cancel alone here because the form is no longer visible.
            Me.Hide()
            Exit Sub
        Catch ex As Exception

        End Try

    End Sub

    'allows just 1 active checkbox in the checkbox list
    Dim inSub As Boolean
    Private Sub chkListbox_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkListbox.ItemCheck
        ' SetItemChecked below raises ItemCheck again; this flag makes those nested calls return
        ' at once instead of recursing.
        If inSub = True Then Exit Sub
        inSub = True

        Try
            Select Case e.NewValue
                Case Is <> CheckState.Unchecked
                    Dim k As Integer = e.Index
                    For i As Integer = 0 To chkListbox.Items.Count - 1
                        ' Example with entries [a.tpy, b.pro]: checking b.pro clears both, then
                        ' re-checks index 1, so only b.pro stays checked.
                        chkListbox.SetItemChecked(i, False)
                    Next
                    chkListbox.SetItemChecked(k, True)

                Case Else ' CheckState == Unchecked
                    For i As Integer = 0 To chkListbox.Items.Count - 1
                        chkListbox.SetItemChecked(i, False)
                    Next
                    chkListbox.SetItemChecked(0, True)
                    ' NewValue is applied after this handler returns; without this, unchecking
                    ' entry 0 would undo the re-check just made and leave nothing checked.
                    If e.Index = 0 Then e.NewValue = CheckState.Checked
            End Select
        Catch ex As Exception

        End Try

        inSub = False
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Try
            chkCdata.Checked = False
            chkLoc.Checked = False
            chkMan.Checked = False
            chkMdata.Checked = False
            chkMsg.Checked = False
            chkWatch.Checked = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAll.Click
        Try
            chkCdata.Checked = True
            chkLoc.Checked = True
            chkMan.Checked = True
            chkMdata.Checked = True
            chkMsg.Checked = True
            chkWatch.Checked = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnDelMsgTask_Click(sender As System.Object, e As System.EventArgs) Handles btnDelMsgTask.Click
        Try
            Dim projectName, tpeName As String
            projectName = IO.Path.GetDirectoryName(tpyFile) & "\" & chkListbox.CheckedItems(0)

            tpeName = IO.Path.GetDirectoryName(projectName)
            ' Example: projectName "D:\proj\b.pro" gives tpeName "D:\proj\b.tpe".
            tpeName = tpeName & "\" & IO.Path.GetFileNameWithoutExtension(projectName) & ".tpe"

            If IO.File.Exists(tpeName) Then IO.File.Delete(tpeName)

            ' When testTwinCatOpen returns False, the PLC control program is started with the
            ' quoted .pro path; Shell is called with Wait False, so this method continues at once.
            If testTwinCatOpen(IO.Path.GetFileNameWithoutExtension(projectName) & ".pro") = False Then
                Dim ProFile As String
                ProFile = "C:\TwinCAT\Plc\TCatPlcCtrl.exe """ & IO.Path.GetDirectoryName(projectName) & "\" & IO.Path.GetFileNameWithoutExtension(projectName) & ".pro"""
                Shell(ProFile, AppWinStyle.NormalFocus, False, -1)
            End If

            ' The .tpe defines task collect_msg_task with cycle time 100 and priority 3 calling
            ' program COLLECT_MSG, which zeroes collect_msg_current_array; collect_msg_max_msg is
            ' 100, matching the ARRAY[0..99] bounds used by the loop.
            Dim str As String = "<PlcGivenDataInfo><ProjectInfo><Path /><IsLibrary>0</IsLibrary><Title /><Author>TwinCAT TPE Import</Author><Version>1.0</Version><Description>Automatically created by TwinCAT TPE Import</Description></ProjectInfo><DataTypes /><TaskInfos><Task><Name>collect_msg_task</Name><CycleTime>100</CycleTime><Priority>3</Priority><Calls><ProgramCall>COLLECT_MSG</ProgramCall></Calls></Task></TaskInfos><PouInfos><Pou><Name ReplaceExisting=""1"" ReadOnly=""0"">COLLECT_MSG</Name><Interface><![CDATA[PROGRAM COLLECT_MSG" & vbNewLine & _
            "VAR" & vbNewLine & _
            "   msgCounter : UDINT;" & vbNewLine & _
            "END_VAR]]></Interface><Implementation><ST><![CDATA[collect_msg_cur_index := 0;" & vbNewLine & _
            "" & vbNewLine & "collect_msg_current_prior := 0;" & vbNewLine & "" & vbNewLine & _
            "FOR collect_msg_cur_index := 0 TO collect_msg_max_msg - 1 BY 1 DO" & vbNewLine & _
            "   collect_msg_current_array[collect_msg_cur_index] := 0;" & vbNewLine & _
            "END_FOR;" & vbNewLine & "" & vbNewLine & "collect_msg_cur_index := 0;" & vbNewLine & "" & vbNewLine & vbNewLine & _
            "]]></ST></Implementation></Pou></PouInfos><Symbols /><WorksheetInfos><GlobalWorksheet><Name ReplaceExisting=""1"" ReadOnly=""0"" Folder="""">Global_Variables_COLLECT_MSG</Name><Interface><![CDATA[VAR_GLOBAL" & vbNewLine & _
            "   collect_msg_current_array : ARRAY[0..99] OF UDINT;" & vbNewLine & "   collect_msg_max_msg : UDINT := 100;" & vbNewLine & _
            "   collect_msg_cur_index : UDINT;" & vbNewLine & "   collect_msg_current_prior : DWORD;" & vbNewLine & _
            "END_VAR]]></Interface></GlobalWorksheet></WorksheetInfos></PlcGivenDataInfo>"


            IO.File.WriteAllText(tpeName, str)

            Dim msgBox As New frmMsgBox("Logoff and Logon your Projekt to get effect!" & vbNewLine & "Click OK, when done!", Nothing)
            ' The .tpe file exists only from the write above until this delete, which runs right
            ' after frmMsgBox is constructed.
            If IO.File.Exists(tpeName) Then IO.File.Delete(tpeName)

        Catch ex As Exception
            ' Unlike the other handlers, which swallow exceptions silently, failures here are
            ' shown to the user.
            MsgBox(ex.Message, vbCritical, "Error")
        End Try
    End Sub
End Class
