' Handles mouse, keyboard, text and check events for the "my" controls placed on picAnlage, each
' of which carries its settings in a DataRow exposed as crow. The state of mnuVerschiebungOnOff
' picks one of two modes. When it is checked, the events select controls through their selectit
' property and move or resize them by changing Xpos, Ypos, Width and Height in the row and handing
' it to showNewCtrlPos and setEdge. When it is unchecked, the events pass values to the PLC
' through cAdsCtrl, to writeMDBVal, or to doClickEvent. mMouseDown, nDragPos, checkTast and
' checkTastId are shared with the rest of the class, and nearly every step sits in its own Try
' with an empty Catch, so a failure just skips that step.
Option Strict Off
Option Explicit On

Imports ProjNetMain
Imports C1.Win.C1TrueDBGrid
Imports System.Windows.Forms
Imports projRuntimeControls.modControls
Imports projRuntimeControls.modRuntimeControls
Imports projRuntimeControls.modTools
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports C1.Win.C1Input
Imports Microsoft.VisualBasic


Partial Friend Class clsHandleRuntimeControls

#Region "private"
    '                                   und die Variable definiert
#End Region

#Region "button"
    ''' <summary>
    ''' In edit mode, moves or resizes every selected "my" control by one unit per key press. Ctrl
    ''' plus an arrow changes position and Alt plus an arrow changes size. e is ByRef so that
    ''' Handled reaches the caller.
    ''' </summary>
    Friend Sub ValueKeyDown(ByVal sender As Object, ByRef e As KeyEventArgs)
        Try
            ' Keys do nothing to the layout unless edit mode is on.
            If mnuVerschiebungOnOff.Checked = True Then
                Try
                    For Each objControl As Object In Me.picAnlage.Controls
                        ' Each control has its own Try, so a control without selectit or crow is
                        ' skipped and the loop goes on with the others.
                        Try
                            If objControl.GetType.Name.StartsWith("my") Then
                                If objControl.selectit Then
                                    Dim ctrl As Control = objControl
                                    Dim crow As DataRow = objControl.crow
                                    Dim nrow As DataRow
                                    If e.Control = True Then
                                        ' Pressing the Ctrl key alone is swallowed and the whole
                                        ' sub leaves at once, so neither the loop nor the refresh
                                        ' runs.
                                        If e.KeyCode = Keys.ControlKey Then
                                            e.Handled = True
                                            Exit Sub
                                        End If
                                        If e.KeyCode = Keys.Up Then
                                            ' nrow refers to the same DataRow as crow, so the
                                            ' change lands in crow, which showNewCtrlPos then
                                            ' applies to ctrl.
                                            nrow = crow
                                            nrow("Ypos") = nrow("Ypos") - 1
                                            showNewCtrlPos(ctrl, crow)
                                            e.Handled = True
                                        End If
                                        If e.KeyCode = Keys.Down Then
                                            nrow = crow
                                            nrow("Ypos") = nrow("Ypos") + 1
                                            showNewCtrlPos(ctrl, crow)
                                            e.Handled = True
                                        End If
                                        If e.KeyCode = Keys.Right Then
                                            nrow = crow
                                            nrow("Xpos") = nrow("Xpos") + 1
                                            showNewCtrlPos(ctrl, crow)
                                            e.Handled = True
                                        End If
                                        If e.KeyCode = Keys.Left Then
                                            nrow = crow
                                            nrow("Xpos") = nrow("Xpos") - 1
                                            showNewCtrlPos(ctrl, crow)
                                            e.Handled = True
                                        End If
                                    End If
                                    ' This is checked separately from Ctrl, so Ctrl+Alt+Up runs
                                    ' both blocks: Ypos 10 becomes 9 and Height 20 becomes 21.
                                    If e.Alt = True Then
                                        If e.KeyCode = Keys.Up Then
                                            nrow = crow
                                            ' Up makes the control taller and Down makes it
                                            ' shorter, while Ctrl+Up moves the control up.
                                            nrow("Height") = nrow("Height") + 1
                                            showNewCtrlPos(ctrl, crow)
                                            e.Handled = True
                                        End If
                                        If e.KeyCode = Keys.Down Then
                                            nrow = crow
                                            nrow("Height") = nrow("Height") - 1
                                            showNewCtrlPos(ctrl, crow)
                                            e.Handled = True
                                        End If
                                        If e.KeyCode = Keys.Right Then
                                            nrow = crow
                                            nrow("Width") = nrow("Width") + 1
                                            showNewCtrlPos(ctrl, crow)
                                            e.Handled = True
                                        End If
                                        If e.KeyCode = Keys.Left Then
                                            nrow = crow
                                            nrow("Width") = nrow("Width") - 1
                                            showNewCtrlPos(ctrl, crow)
                                            e.Handled = True
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    ' The canvas is redrawn once after all selected controls are updated, and only
                    ' if a key was used.
                    If e.Handled = True Then
                        picAnlage.Refresh()
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' On a left press in run mode, runs a "SetPLCBit" ClickEvent. In edit mode, starts a drag and
    ''' updates the selection.
    ''' </summary>
    Friend Sub ValueMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            If mnuVerschiebungOnOff.Checked = False And e.Button = MouseButtons.Left Then
                Dim crow As DataRow = sender.crow
                ' crow("ClickEvent") must convert to a String, or the Try is left and only the
                ' edit-mode part runs.
                Dim ClickEvent As String = crow("ClickEvent")
                Dim varName As String = ""
                Dim id As Integer = 0
                Try
                    id = crow("ID")
                Catch ex As Exception
                    id = 0
                End Try
                Dim sp As String() = ClickEvent.Split("#")
                ' The event needs an action and a target, so for example "SetPLCBit#Motor1" has an
                ' upper bound of 1 and passes, but a text with no "#" is ignored.
                If sp.GetUpperBound(0) < 1 Then Exit Sub
                Select Case sp(0)
                    Case "SetPLCBit"
                        Try
                            ' Any failure to get the prefix leaves it empty, so only sp(1) is sent
                            ' as the variable name.
                            varName = cAdsProp.varName("")
                        Catch ex As Exception
                            varName = ""
                        End Try
                        ClickEvent = varName & sp(1)
                        ' The bit is written True on press. For "SetPLCBit#Motor1#1", sp(2) gives
                        ' Val 1, which is greater than 0, so the name and id are also kept in
                        ' checkTast and checkTastId for the later releaseTast calls in
                        ' ValueMouseUp and ValueClick.
                        cAdsCtrl(cAdsProp, id).WriteToPLC(ClickEvent, True, False)
                        If sp.GetUpperBound(0) >= 2 Then
                            If Val(sp(2)) > 0 Then
                                checkTast = ClickEvent
                                checkTastId = id

                            End If
                        End If
                End Select
            End If
        Catch
        End Try
        Try
            ' This block runs after the run-mode block and does not depend on it, so an error
            ' above does not stop the drag setup.
            If mnuVerschiebungOnOff.Checked = True Then

                If e.Button = MouseButtons.Left Then
                    ' The press position and mMouseDown are kept for the drag. ValueMouseLeave
                    ' reads mMouseDown so that edges are not reset in the middle of a drag.
                    nDragPos = New Point(e.X, e.Y)
                    mMouseDown = True
                    Dim ctrl As Control = sender
                    setEdge(ctrl, e, False)
                    Try
                        ' Selection changes only when the cursor on the control, after the setEdge
                        ' call, is SizeAll.
                        If ctrl.Cursor = Cursors.SizeAll Then
                            Try
                                ' Each And gives a nonzero number when its modifier is held, so
                                ' the test is true if Shift, Ctrl or Alt is down, and the control
                                ' is added to the selection.
                                If (Control.ModifierKeys And Keys.Shift) Or
                            (Control.ModifierKeys And Keys.Control) Or
                            (Control.ModifierKeys And Keys.Alt) Then
                                    sender.selectit = True
                                Else
                                    ' With no modifier held, deselect clears every "my" control,
                                    ' so the toggle after it selects the sender if it was one of
                                    ' them.
                                    deselect()
                                    sender.selectit = Not sender.selectit
                                End If
                            Catch ex As Exception

                            End Try

                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Calls releaseTast on every mouse up in either mode. In edit mode it also resets the
    ''' control's edges, and then it always redraws the canvas.
    ''' </summary>
    Friend Sub ValueMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try

            releaseTast()

        Catch ex As Exception

        End Try

        Try
            If mnuVerschiebungOnOff.Checked = True Then
                Dim ctrl As Control = sender
                ' The Nothing event data with True is the same call ValueMouseLeave uses to end
                ' the edge state.
                setEdge(ctrl, Nothing, True)
            End If
        Catch
        End Try
        Try
            picAnlage.Refresh
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' In edit mode, passes each move to setEdge so it can follow a drag or resize.
    ''' </summary>
    Friend Sub ValueMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            If mnuVerschiebungOnOff.Checked = True Then
                setEdge(sender, e, False)
            End If
        Catch
        End Try
    End Sub

    Friend Sub ValueMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If mnuVerschiebungOnOff.Checked = True Then
                Dim ctrl As Control = sender
                ' While a button is held, leaving the control must not reset the edges, because a
                ' fast drag can move the pointer past the control's border.
                If mMouseDown = False Then
                    setEdge(ctrl, Nothing, True)
                End If
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Returns a Microsoft.VisualBasic.Collection holding the selected "my" controls, or sender
    ''' alone if none is selected.
    ''' </summary>
    Private Function getSelection(ByVal sender As Object) As Collection
        Dim col As New Collection
        getSelection = col
        Try
            If sender Is Nothing Then
                col.Add(sender)
                getSelection = col
            End If
            ' Outside edit mode this returns the empty collection, or one holding Nothing if
            ' sender was Nothing.
            If mnuVerschiebungOnOff.Checked = False Then Exit Function
        Catch ex As Exception
        End Try
        Try
            ' The collection is cleared here so an entry added for a Nothing sender does not mix
            ' with the selected controls.
            col.Clear()

            For Each objControl As Object In picAnlage.Controls
                If objControl.GetType.Name.StartsWith("my") Then
                    Try
                        If objControl.Selectit Then
                            col.Add(objControl)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
            ' When nothing is selected, the control that raised the event counts as the selection.
            If col.Count = 0 Then
                col.Add(sender)
            End If
        Catch ex As Exception
        End Try
        getSelection = col
    End Function
    ''' <summary>
    ''' In edit mode, selects sender. With Shift, Ctrl or Alt held the existing selection is kept,
    ''' and without them sender becomes the only selected control.
    ''' </summary>
    Private Sub selectSingle(ByVal sender As Object)
        Try
            If mnuVerschiebungOnOff.Checked = False Then Exit Sub
        Catch
        End Try
        Try
            If (Control.ModifierKeys And Keys.Shift) Then
                sender.selectit = True
                Exit Sub
            End If
            If (Control.ModifierKeys And Keys.Control) Then
                sender.selectit = True
                Exit Sub
            End If
            If (Control.ModifierKeys And Keys.Alt) Then
                sender.selectit = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        ' Reached only with no modifier held, so the old selection is cleared before sender is
        ' selected.
        Try
            deselect()
            sender.selectit = True
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clears selectit on all "my" controls on picAnlage, except in edit mode while Shift, Ctrl or
    ''' Alt is held, so that multi-selection is kept.
    ''' </summary>
    Private Sub deselect()
        Try
            If mnuVerschiebungOnOff.Checked = True Then
                ' These returns apply only in edit mode, so outside it the selection is always
                ' cleared.
                If (Control.ModifierKeys And Keys.Shift) Then Exit Sub
                If (Control.ModifierKeys And Keys.Control) Then Exit Sub
                If (Control.ModifierKeys And Keys.Alt) Then Exit Sub
            End If

        Catch ex As Exception
        End Try
        Try
            For Each objControl As Object In Me.picAnlage.Controls
                If objControl.GetType.Name.StartsWith("my") Then
                    Try
                        If objControl.Selectit Then
                            objControl.selectit = False
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
    Friend Sub ValueMouseHover(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
    ''' <summary>
    ''' Calls releaseTast, then in run mode runs the control's ClickEvent through doClickEvent. The
    ''' one exception is a "ShowForm" event while frmMain is Nothing.
    ''' </summary>
    Friend Sub ValueClick(ByVal sender As Object, ByVal e As EventArgs)
        Try

            releaseTast()

        Catch ex As Exception

        End Try
        ' In edit mode a click only edits the layout and runs no action.
        If mnuVerschiebungOnOff.Checked = True Then Exit Sub
        Try
            Dim crow As DataRow = sender.crow
            Dim ClickEvent As String
            Try
                ClickEvent = crow("ClickEvent")
            Catch
                ' A missing or null ClickEvent column gives an empty text, and then nothing is
                ' run.
                ClickEvent = ""
            End Try
            If ClickEvent <> "" Then
                Dim blnWriteBtnState As Boolean = False
                ' Holding Ctrl skips the "ShowForm" shortcut, so the event always goes to
                ' doClickEvent.
                If (Control.ModifierKeys And Keys.Control) = 0 Then
                    If frmMain Is Nothing Then
                        Dim sp As String() = ClickEvent.Split("#")
                        If sp.GetUpperBound(0) >= 1 Then
                            ' For "ShowForm#X" with frmMain Nothing and no Ctrl held,
                            ' loadDataSetSetting(ds, "X", True) runs and the flag stops
                            ' doClickEvent.
                            If sp(0) = "ShowForm" Then blnWriteBtnState = True : loadDataSetSetting(ds, sp(1), True)
                        End If
                    End If
                End If
                If blnWriteBtnState = False Then
                    doClickEvent(ClickEvent, frmMain, Me)
                End If
            End If
        Catch ex As Exception
            ' Unlike the other handlers, this one shows errors through cForm.msgBoxComm.
            Call cForm.msgBoxComm(ex)
        End Try

    End Sub
#End Region
#Region "text"
    ''' <summary>
    ''' Sends the control's new Text to the PLC variable named in PlcWriteText and to writeMDBVal
    ''' with MDBWriteText. Either, both or neither is done, depending on which columns are filled.
    ''' </summary>
    Friend Sub ValueTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctrl As Control
        Dim varValue As String = ""
        Dim PlcWriteText As String = ""
        Dim MdbWriteText As String = ""
        Dim varName As String
        Dim id As Integer = 0
        Dim crow As DataRow = Nothing
        Try
            crow = sender.crow
            ctrl = sender
            varValue = ctrl.Text
            ' A sender without crow, or a missing or DBNull column, fails the String conversion
            ' and gives an empty text, which turns that target off.
            PlcWriteText = crow("PlcWriteText")
        Catch
            PlcWriteText = ""
        End Try
        Try
            ' If crow is Nothing this throws, and id falls back to 0.
            id = crow("ID")
        Catch
            id = 0
        End Try
        Try
            varName = cAdsProp.varName("")
        Catch
            varName = ""
        End Try
        Try
            MdbWriteText = crow("MDBWriteText")
        Catch
            MdbWriteText = ""
        End Try
        Try
            If PlcWriteText <> "" Then
                ' The full PLC name is the prefix from cAdsProp followed by the column text, for
                ' example the prefix plus "Speed".
                varValue = varName & PlcWriteText
                cAdsCtrl(cAdsProp, id).WriteToPLC(varValue, ctrl.Text, False)
            End If
        Catch
        End Try
        Try
            If MdbWriteText <> "" Then
                ' This runs even if the PLC write failed, because each target has its own Try.
                writeMDBVal(MdbWriteText, ctrl.Text)
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "Checkbox"

    ''' <summary>
    ''' Writes the box state to the PLC when PlcWriteValue is set. Otherwise, when PlcReadValue is
    ''' set, it reads the PLC value and puts it back on the box.
    ''' </summary>
    Friend Sub CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctrl As myCheckBox = Nothing
        Dim varValue As CheckState = CheckState.Unchecked
        Dim PlcWriteValue As String = ""
        Dim varName As String
        Dim id As Integer = 0
        Dim crow As DataRow = Nothing
        Try
            crow = sender.crow
            ctrl = sender
            varValue = ctrl.CheckState
            PlcWriteValue = crow("PlcWriteValue")
        Catch
            PlcWriteValue = ""
        End Try
        Try
            id = crow("ID")
        Catch
            id = 0
        End Try
        Try
            varName = cAdsProp.varName("")
        Catch
            varName = ""
        End Try
        Try
            If PlcWriteValue <> "" Then
                PlcWriteValue = varName & PlcWriteValue
                ' Convert.ToBoolean on the CheckState gives False for Unchecked (0) and True for
                ' both Checked (1) and Indeterminate (2).
                cAdsCtrl(cAdsProp, id).WriteToPLC(PlcWriteValue, Convert.ToBoolean(varValue), False)
                Exit Sub
            Else
                Try
                    ' PlcWriteValue is reused here to hold the variable name to read.
                    PlcWriteValue = crow("PlcReadValue")
                Catch
                    PlcWriteValue = ""
                End Try
                If PlcWriteValue <> "" Then
                    Dim readValue As Integer = 0
                    PlcWriteValue = varName & PlcWriteValue
                    ' The read is used only when ReadFromPLC returns 0. With any other result the
                    ' box keeps what the user set.
                    If cAdsCtrl(cAdsProp, id).ReadFromPLC(PlcWriteValue, readValue, False) = 0 Then
                        ' A PLC true that arrives as -1 becomes 1, which is CheckState.Checked.
                        ' Other values are used as they are, so 2 becomes Indeterminate.
                        If readValue = -1 Then readValue = 1
                        varValue = readValue
                        ' With only a read column, a user click is undone: the box becomes
                        ' Checked, the PLC returns 0, so it is set back to Unchecked. The
                        ' inequality test stops the box being set to its own state, so if this
                        ' fires the handler again, the second pass finds them equal and stops.
                        If varValue <> ctrl.CheckState Then ctrl.CheckState = varValue
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

#End Region

End Class
