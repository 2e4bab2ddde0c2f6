' Lets the user resize and drag runtime controls on picAnlage with the mouse while
' mnuVerschiebungOnOff is checked, and writes each new geometry back into the control's data row.
' setEdge serves hover, drag and release in one routine: without a pressed button it hit-tests the
' pointer and stores the grabbed border in mEdge; with mMouseDown and the left button it applies
' that edge or a move. It shares mMouseDown, mEdge and nDragPos with the class's other mouse
' handling. Positions are stored as picture pixels divided by picAnlage size over xBase/yBase, and
' flagSave marks the rows as changed.
Imports System.Resources
Imports System.Text
Imports C1.Win.C1TrueDBGrid


Partial Class clsHandleRuntimeControls

    ''' <summary>
    ''' c is late bound and must expose Cursor, Width, Height, SetBounds and a crow property holding
    ''' its DataRow; passing off = True, or e = Nothing, only ends a pending drag and restores the
    ''' default cursor.
    ''' </summary>
    Sub setEdge(ByVal c As Object, ByVal e As MouseEventArgs, Optional ByVal off As Boolean = False)
        If Not mnuVerschiebungOnOff.Checked Then
            ' With moving switched off, a call during a drag forces a reset below, while a call
            ' with no button held does nothing at all.
            If mMouseDown Then off = True Else Exit Sub
        End If
        Dim nRow As DataRow
        Dim X, Y As Double
        Dim sng_X, sng_Y As Double
        Try
            If (mnuVerschiebungOnOff.Checked) Then
                If e IsNot Nothing Then
                    ' A mouse event with no button while mMouseDown is still set is treated as the
                    ' release of the drag.
                    If e.Button = MouseButtons.None Then If (mMouseDown) Then off = True
                    ' Hit-testing runs only while no drag is active, so mEdge stays fixed for the
                    ' whole drag even if the pointer leaves the border band.
                    If Not mMouseDown Then
                        Select Case True
                            ' Corners are tested before sides, so a point inside both bands picks
                            ' the diagonal resize; with mWidth = 4 and a 100 x 60 control, the
                            ' point (2, 2) gives TopLeft and (97, 58) gives ButtonRight.
                            Case e.X <= mWidth * 1 And e.Y <= mWidth * 1
                                c.Cursor = System.Windows.Forms.Cursors.SizeNWSE
                                mEdge = EdgeEnum.TopLeft
                            Case e.X > c.Width - mWidth * 1 And e.Y > c.Height - mWidth * 1
                                c.Cursor = System.Windows.Forms.Cursors.SizeNWSE
                                mEdge = EdgeEnum.ButtonRight
                            Case e.X <= mWidth * 1 And e.Y > c.Height - mWidth * 1
                                c.Cursor = System.Windows.Forms.Cursors.SizeNESW
                                mEdge = EdgeEnum.ButtonLeft
                            Case e.X > c.Width - mWidth * 1 And e.Y <= mWidth * 1
                                c.Cursor = System.Windows.Forms.Cursors.SizeNESW
                                mEdge = EdgeEnum.TopRight
                            ' Side bands: with mWidth = 4 and Width = 100, X <= 4 is Left and X >
                            ' 95 is Right; any other point falls through to None, which means
                            ' move.
                            Case e.X <= mWidth
                                c.Cursor = System.Windows.Forms.Cursors.VSplit
                                mEdge = EdgeEnum.Left
                            Case e.X > c.Width - (mWidth + 1)
                                c.Cursor = System.Windows.Forms.Cursors.VSplit
                                mEdge = EdgeEnum.Right
                            Case e.Y <= mWidth
                                c.Cursor = System.Windows.Forms.Cursors.HSplit
                                mEdge = EdgeEnum.Top
                            Case e.Y > c.Height - (mWidth + 1)
                                c.Cursor = System.Windows.Forms.Cursors.HSplit
                                mEdge = EdgeEnum.Bottom
                            Case Else
                                c.Cursor = System.Windows.Forms.Cursors.SizeAll
                                mEdge = EdgeEnum.None
                        End Select
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            ' Release, a missing event or moving switched off all clear the drag state and stop
            ' here before any geometry is touched.
            If off Or e Is Nothing Or Not (mnuVerschiebungOnOff.Checked) Then
                mMouseDown = False
                mEdge = EdgeEnum.None
                c.Cursor = Cursors.Default
                c.Refresh()
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            ' If the control has no crow member the late-bound read throws, and the drag is
            ' cancelled instead of resizing a control that has no row to record it in.
            nRow = c.crow
        Catch ex As Exception
            mMouseDown = False
            mEdge = EdgeEnum.None
            c.Cursor = Cursors.Default
            c.Refresh()
            Exit Sub
        End Try

        Try
            sng_X = (picAnlage.Width)
            ' Scale factors from pixels to stored units: a picture 800 px wide with xBase = 1000
            ' gives X = 0.8, so a Left of 400 px is stored as Xpos 500.
            X = sng_X / xBase
            sng_Y = (picAnlage.Height)
            Y = sng_Y / yBase
        Catch ex As Exception
        End Try
        Try
            If e IsNot Nothing Then
                ' Geometry changes only for the left button while a drag is active; other buttons
                ' leave the control untouched.
                If mMouseDown And e.Button = MouseButtons.Left Then

                    ' The tooltip text is captured before the change so it is reset only when the
                    ' recomputed text differs.
                    Dim oldstring As String = tooltips.GetToolTip(c)
                    ' re-position and/or resize the control
                    c.SuspendLayout()

                    Select Case mEdge
                        Case EdgeEnum.TopLeft
                            ' e is relative to the control, so adding e.X and e.Y to Left and Top
                            ' and subtracting them from the size moves the top-left corner to the
                            ' pointer while the bottom-right corner stays put.
                            c.SetBounds(c.Left + e.X, c.Top + e.Y, c.Width - e.X, c.Height - e.Y)
                            nRow("Xpos") = System.Convert.ToInt64((c.Left) / X)
                            nRow("Ypos") = System.Convert.ToInt64((c.Top) / Y)
                            nRow("Width") = System.Convert.ToInt64((c.Width) / X)
                            nRow("Height") = System.Convert.ToInt64((c.Height) / Y)
                            ' The MIN_WH floor applies only to the stored values; the control
                            ' itself keeps whatever size SetBounds gave it.
                            If nRow("Width") < MIN_WH Then nRow("Width") = MIN_WH
                            If nRow("Height") < MIN_WH Then nRow("Height") = MIN_WH
                            flagSave = True

                        Case EdgeEnum.TopRight
                            Dim mt As Long = e.Y

                            ' Right edge goes to the pointer (width = e.X) and the top edge
                            ' follows e.Y, keeping the bottom edge fixed.
                            c.SetBounds(c.Left, c.Top + mt, e.X, c.Height - mt)
                            nRow("Xpos") = System.Convert.ToInt64((c.Left) / X)
                            nRow("Ypos") = System.Convert.ToInt64((c.Top) / Y)
                            nRow("Width") = System.Convert.ToInt64((c.Width) / X)
                            nRow("Height") = System.Convert.ToInt64((c.Height) / Y)

                            If nRow("Width") < MIN_WH Then nRow("Width") = MIN_WH
                            If nRow("Height") < MIN_WH Then nRow("Height") = MIN_WH
                            flagSave = True

                        Case EdgeEnum.ButtonLeft
                            Dim mt As Long = e.X
                            ' Mirror of TopRight: the left edge follows e.X and the height becomes
                            ' e.Y, keeping the top-left Y and the right edge.
                            c.SetBounds(c.Left + mt, c.Top, c.Width - mt, e.Y)
                            nRow("Xpos") = System.Convert.ToInt64((c.Left) / X)
                            nRow("Ypos") = System.Convert.ToInt64((c.Top) / Y)
                            nRow("Width") = System.Convert.ToInt64((c.Width) / X)
                            nRow("Height") = System.Convert.ToInt64((c.Height) / Y)
                            If nRow("Width") < MIN_WH Then nRow("Width") = MIN_WH
                            If nRow("Height") < MIN_WH Then nRow("Height") = MIN_WH
                            flagSave = True

                        Case EdgeEnum.ButtonRight
                            ' The bottom-right corner goes straight to the pointer, since e.X and
                            ' e.Y are already the distances from the control's origin.
                            c.SetBounds(c.Left, c.Top, e.X,
                               e.Y)
                            nRow("Xpos") = System.Convert.ToInt64((c.Left) / X)
                            nRow("Ypos") = System.Convert.ToInt64((c.Top) / Y)
                            nRow("Width") = System.Convert.ToInt64((c.Width) / X)
                            nRow("Height") = System.Convert.ToInt64((c.Height) / Y)
                            If nRow("Width") < MIN_WH Then nRow("Width") = MIN_WH
                            If nRow("Height") < MIN_WH Then nRow("Height") = MIN_WH
                            flagSave = True

                        Case EdgeEnum.Left
                            c.SetBounds(c.Left + e.X, c.Top,
                               c.Width - e.X, c.Height)
                            nRow("Xpos") = System.Convert.ToInt64((c.Left) / X)
                            nRow("Ypos") = System.Convert.ToInt64((c.Top) / Y)
                            nRow("Width") = System.Convert.ToInt64((c.Width) / X)
                            nRow("Height") = System.Convert.ToInt64((c.Height) / Y)
                            If nRow("Width") < MIN_WH Then nRow("Width") = MIN_WH
                            If nRow("Height") < MIN_WH Then nRow("Height") = MIN_WH
                            flagSave = True

                        Case EdgeEnum.Right
                            ' The expression reduces to e.X + 2, so the width is set two pixels
                            ' past the pointer.
                            c.SetBounds(c.Left, c.Top, c.Width - (c.Width - e.X - 2), c.Height)
                            nRow("Xpos") = System.Convert.ToInt64((c.Left) / X)
                            nRow("Ypos") = System.Convert.ToInt64((c.Top) / Y)
                            nRow("Width") = System.Convert.ToInt64((c.Width) / X)
                            nRow("Height") = System.Convert.ToInt64((c.Height) / Y)
                            If nRow("Width") < MIN_WH Then nRow("Width") = MIN_WH
                            If nRow("Height") < MIN_WH Then nRow("Height") = MIN_WH
                            flagSave = True

                        Case EdgeEnum.Top
                            c.SetBounds(c.Left, c.Top + e.Y, c.Width, c.Height - e.Y)
                            nRow("Xpos") = System.Convert.ToInt64((c.Left) / X)
                            nRow("Ypos") = System.Convert.ToInt64((c.Top) / Y)
                            nRow("Width") = System.Convert.ToInt64((c.Width) / X)
                            nRow("Height") = System.Convert.ToInt64((c.Height) / Y)
                            If nRow("Width") < MIN_WH Then nRow("Width") = MIN_WH
                            If nRow("Height") < MIN_WH Then nRow("Height") = MIN_WH
                            flagSave = True

                        Case EdgeEnum.Bottom
                            c.SetBounds(c.Left, c.Top, c.Width,
                               c.Height - (c.Height - e.Y))
                            nRow("Xpos") = System.Convert.ToInt64((c.Left) / X)
                            nRow("Ypos") = System.Convert.ToInt64((c.Top) / Y)
                            nRow("Width") = System.Convert.ToInt64((c.Width) / X)
                            ' The stored height is taken from e.Y itself, the same value just
                            ' passed to SetBounds.
                            nRow("Height") = System.Convert.ToInt64((c.Height - (c.Height - e.Y)) / Y)
                            If nRow("Width") < MIN_WH Then nRow("Width") = MIN_WH
                            If nRow("Height") < MIN_WH Then nRow("Height") = MIN_WH
                            flagSave = True

                        Case EdgeEnum.None
                            ' A move happens only when the pointer has left the grab point
                            ' nDragPos inside the control.
                            If Not (e.X = nDragPos.X) Or Not (e.Y = nDragPos.Y) Then
                                'Move the Control(s)

                                Try
                                    ' Because the dragged control is shifted by this delta, the
                                    ' pointer ends up at nDragPos again in control coordinates, so
                                    ' nDragPos stays valid as the reference for the next event.
                                    Dim delta As New Point(e.X - nDragPos.X,
                                                           e.Y - nDragPos.Y)
                                    ' Every selected control is shifted by the same delta, keeping
                                    ' their relative layout during a group move.
                                    Dim selList As Collection = getSelection(c)
                                    For Each curObj As Object In selList 'Move all selected objects
                                        Try
                                            Dim selRow As DataRow = curObj.crow
                                            With CType(curObj, Control)
                                                Dim newLoc As Point = New Point(.Location.X + delta.X,
                                                                                .Location.Y + delta.Y)
                                                ' Clamping to the picture's client area applies only
                                                ' when a single control is selected; group moves are
                                                ' not bounded.
                                                If selList.Count = 1 Then
                                                    'testcode ggf we der selected nur 1, dann begrenzen wirdie bew aufs Bild
                                                    If newLoc.X < picAnlage.ClientRectangle.Left Then newLoc.X = picAnlage.ClientRectangle.Left 'Move out of screen
                                                    If newLoc.X + .Width > picAnlage.ClientRectangle.Right Then newLoc.X = picAnlage.ClientRectangle.Right - .Width 'Move out of screen
                                                    If newLoc.Y < picAnlage.ClientRectangle.Top Then newLoc.Y = picAnlage.ClientRectangle.Top 'Move out of screen
                                                    If newLoc.Y + .Height > picAnlage.ClientRectangle.Bottom Then newLoc.Y = picAnlage.ClientRectangle.Bottom - .Height 'Move out of screen
                                                End If
                                                ' Position and stored row change together, so the
                                                ' row's Xpos and Ypos track the control's pixel
                                                ' location through the scale factors.
                                                If mnuVerschiebungOnOff.Checked Then
                                                    .Location = newLoc
                                                    ' The bang syntax writes the Xpos column of the
                                                    ' selected control's own row, not nRow, so each
                                                    ' moved control updates its own data.
                                                    selRow!Xpos = System.Convert.ToInt64((newLoc.X) / X)
                                                    selRow!Ypos = System.Convert.ToInt64((newLoc.Y) / Y)
                                                    flagSave = True
                                                End If
                                            End With
                                        Catch ex As Exception
                                        End Try
                                    Next
                                    ' The whole picture is repainted once after the loop rather
                                    ' than once per moved control.
                                    picAnlage.Refresh()
                                Catch ex As Exception
                                End Try
                            End If
                    End Select

                    ' adjust the tooltip
                    Dim newstring = getToolTip(nRow)
                    ' The tooltip is rebuilt from nRow, which holds the values just written, so it
                    ' reflects the new position and size.
                    If Not oldstring = newstring Then tooltips.SetToolTip(c, newstring)
                    ' Pairs the SuspendLayout above; it is reached only on the left-button drag
                    ' path where the suspend happened.
                    c.ResumeLayout()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
