' Shows the part-tracking data for one position of a clsVerfolgung in a C1FlexGrid tree grid and
' lets the user send part commands to the PLC through cVerf.cAds. showPosTeile stores the tracking
' object and position, rebuilds the grid and the clsFormRes function bar via refreshFrm, shows the
' form maximized, and then creates or repositions the clsVerfolgungRefreshTeil that fills the
' grid. Function-key events from resF are routed to the menu handlers or to position stepping, so
' both paths share the same confirmations. A user close, Escape, F12 or Exit only hides the form
' through ende, so the instance is reused by later showPosTeile calls.
Imports C1.Win.C1FlexGrid

Friend Class frmVerfolgungShowTeile
    ''' <summary>
    ''' Tracking object from the last showPosTeile call; every PLC write and the next/previous
    ''' bounds go through it.
    ''' </summary>
    Dim cVerf As clsVerfolgung
    ''' <summary>
    ''' Fills the grid for the current position; created lazily in showPosTeile and set to Nothing
    ''' by ende and endIt, so the next show builds a new one.
    ''' </summary>
    Dim cVerfPos As clsVerfolgungRefreshTeil
    ''' <summary>
    ''' Position currently displayed; the menu handlers copy it into a local before showing their
    ''' dialogs.
    ''' </summary>
    Dim pos As Integer
    ''' <summary>
    ''' Function-bar and layout helper; recreated on every refreshFrm, and its errLine, evUserFkt
    ''' and refreshFormAfterEdit events drive this form.
    ''' </summary>
    Private WithEvents resF As clsFormRes
    Dim resG As clsGridRes


    ''' <summary>
    ''' Final teardown used only for non-user close reasons; unlike ende it closes resF without
    ''' calling Save, and each object gets its own Try so one failure does not stop the other from
    ''' closing.
    ''' </summary>
    Friend Sub endIt()
        Try
            If cVerfPos IsNot Nothing Then
                cVerfPos.close()
                cVerfPos = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            If resF IsNot Nothing Then
                resF.close()
                resF = Nothing
            End If
        Catch ex As Exception

        End Try

    End Sub
    '
    '----------------------------------------------------------------------
    Sub New()
        ' ---
        ' NEW
        ' ---

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    '
    '----------------------------------------------------------------------
    ' cmd Teiledaten anzeigen ..
    Public Sub showPosTeile(ByVal cVerfolgung As clsVerfolgung, ByVal position As Integer)
        Try
            cVerf = cVerfolgung
            pos = position

            ' For non-admins edit mode is switched off before refreshFrm, whose editOnOff call
            ' then makes every grid column read-only.
            If Not cUser.isAdmin() Then mnuEditOnOff.Checked = False

            ' On the first call this runs before Show, and Show then raises Load, which runs
            ' refreshFrm a second time.
            refreshFrm()

            Me.Show()
            Try
                cBuild.resizeFrm(Me)
            Catch ex As Exception

            End Try

            Me.WindowState = FormWindowState.Maximized

            ' A new helper is bound to this form and grid only when none exists; otherwise the
            ' existing one is just moved to the new position, which is how the next/previous
            ' buttons reuse it.
            If cVerfPos Is Nothing Then
                cVerfPos = New clsVerfolgungRefreshTeil(cVerf, pos, Me, flex)
            Else
                cVerfPos.showPos(cVerf, pos)
            End If

        Catch ex As Exception

        End Try

    End Sub
    '
    '----------------------------------------------------------------------
    Private Sub frmVerfolgung_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A user close is cancelled and turned into a hide through ende, so the form and its
            ' grid survive for the next showPosTeile; only closes for other reasons fall through
            ' to endIt.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                ende()
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try

            Try
                endIt()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub
    '
    '----------------------------------------------------------------------
    Private Sub refreshFrm()

        Try

            ' Resets the grid to one fixed header row and two columns, the fixed first column
            ' being the tree column set below; rows are added later by cVerfPos.
            flex.Rows.Count = 1
            flex.Rows.Fixed = 1
            flex.Cols.Count = 2
            flex.Cols.Fixed = 1
            flex.AllowEditing = False
            flex.AllowResizing = AllowResizingEnum.BothUniform
            flex.AllowSorting = AllowSortingEnum.MultiColumn
            flex.AllowMerging = AllowMergingEnum.Spill
            flex.AllowDragging = AllowDraggingEnum.None
            flex.AllowDelete = False
            flex.AllowAddNew = False
            flex.ExtendLastCol = True
            flex.Item(0, 0) = "No Data"
            flex.Item(0, 1) = "Value"
            With flex.Styles.Normal
                .BackColor = Color.AliceBlue
            End With

            With flex.Styles.Add("Data", flex.Styles.Normal)
                .Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Vertical
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Flat
                .TextDirection = C1.Win.C1FlexGrid.TextDirectionEnum.Normal
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .BackColor = SystemColors.Info
                .ForeColor = Color.Black

            End With

            With flex.Styles.Add("SourceNode", flex.Styles.Normal)
                .WordWrap = True
                .Trimming = StringTrimming.EllipsisCharacter
                .TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Flat
                .TextDirection = C1.Win.C1FlexGrid.TextDirectionEnum.Normal
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                .BackColor = Color.Blue
                .Font = New Font(flex.Font, FontStyle.Bold)
            End With
            ' Column 0 holds the tree nodes with complete-leaf lines and a button bar for
            ' expanding and collapsing.
            flex.Tree.Column = 0
            flex.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf Or C1.Win.C1FlexGrid.TreeStyleFlags.ButtonBar
            flex.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Spill
            flex.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
            flex.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox

            flex.AutoSizeCols()
            flex.AutoSizeRows()
            ' Row count is forced back to the header only after autosizing, so sizes reflect the
            ' header texts.
            flex.Rows.Count = 1
            ' Toggling Enabled and Visible off and on before the final autosize and Refresh makes
            ' the grid repaint with the new settings.
            flex.Enabled = False
            flex.Visible = False
            flex.Enabled = True
            flex.Visible = True

            flex.AutoSizeCols()
            flex.AutoSizeRows()

            flex.Refresh()

        Catch ex As Exception

        End Try

        Try
            ' Because refreshFrm can run more than once per show, the old clsFormRes is closed
            ' before a new one is built, so only one instance raises events into this form.
            If resF IsNot Nothing Then
                resF.close()
                resF = Nothing
            End If

            resF = New clsFormRes(Me, "VerfolgungTeile", "System", Panel1, Nothing, False, Nothing, "", True, 0)
            mnuWriteUserXML.Visible = cUser.isAdmin

            lblSPS.Visible = False

            ' F12 is labelled to raise the Teileverfolgung/EndeTeile function, which the evUserFkt
            ' handler maps to ende.
            resF.setFktButtonText(Keys.F12, 0, "Ende", getImageDef("Ende", ""), "Teileverfolgung", "EndeTeile", False)

            ' Registers the user functions that resF_evUserFkt dispatches; the names must match
            ' the Case labels there exactly or the button does nothing.
            resF.addUserFkt("Teileverfolgung", "EditOnOff", False, projStyleIcons.StyleIcons.DefIconNames.NULL)
            resF.addUserFkt("Teileverfolgung", "InitPos", False, projStyleIcons.StyleIcons.DefIconNames.NULL)
            resF.addUserFkt("Teileverfolgung", "InsTeil", False, projStyleIcons.StyleIcons.DefIconNames.NULL)
            resF.addUserFkt("Teileverfolgung", "DelTeil", False, projStyleIcons.StyleIcons.DefIconNames.NULL)
            resF.addUserFkt("Teileverfolgung", "ShowNextPosition", False, projStyleIcons.StyleIcons.DefIconNames.NULL)
            resF.addUserFkt("Teileverfolgung", "ShowPrevPosition", False, projStyleIcons.StyleIcons.DefIconNames.NULL)

            ' The production-data menu is shown only when flagProdDatOnOff is positive; zero or
            ' negative hides it.
            If flagProdDatOnOff > 0 Then
                mnuProduktionsdatenanzeige.Visible = True
            Else
                mnuProduktionsdatenanzeige.Visible = False
            End If


        Catch ex As Exception

        End Try

        Try
            ' Applies the current edit checkbox to the freshly built columns; without this,
            ' columns would not follow the menu state after a rebuild.
            editOnOff()
        Catch ex As Exception

        End Try


    End Sub
    '
    '--------------------------------------------------------
    Private Sub frmVerfolgungShowTeile_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Escape takes the same hide path as the Exit menu; Handled stops further key
            ' processing.
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Try
                    ende()
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub
    '
    '--------------------------------------------------------
    Private Sub frmVerfolgungShowTeile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            refreshFrm()
        Catch ex As Exception

        End Try

    End Sub
    '
    '-------------------------------------------------------
    Public Sub rebind()
        ' Public entry for rebuilding the grid layout and function bar without changing position
        ' or the cVerfPos helper.
        Try
            refreshFrm()
        Catch ex As Exception

        End Try

    End Sub
    '
    '--------------------------------------------------------
    Private Sub frmVerfolgung_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Drives the status label: with a bereich it shows "bereich =&gt; meldetext", with only a
    ''' meldetext it shows that text, and with both empty it hides the label; colours are applied
    ''' first in every case.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles resF.errLine
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
        Catch ex As Exception

        End Try
        Try

            If e.bereich <> "" Then
                lblSPS.Text = e.bereich & " => " & e.meldetext
                lblSPS.Visible = True
            Else
                If e.meldetext = "" Then
                    lblSPS.Visible = False
                Else
                    lblSPS.Text = e.meldetext
                    lblSPS.Visible = True
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Raised by resF for its function buttons; only the button-up event is handled, so one press
    ''' runs a command once.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static collFktButtonSems As Collection = New Collection()


        Try
            If Not e.buttonUp Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try
            If e.fktName = "Teileverfolgung" Then
                Select Case e.subFktName
                    Case "ShowTeile"
                    ' Like Escape, this goes through ende(), which saves resF and closes cVerfPos.
                    Case "EndeTeile"
                        ende()
                    Case "EditOnOff"
                        ' Menu-backed functions go through PerformClick so the menu handlers and
                        ' their confirmation dialogs run exactly as for a mouse click.
                        mnuEditOnOff.PerformClick()
                    Case "InitPos"
                        mnuInitPos.PerformClick()
                    Case "InsTeil"
                        mnuInsTeil.PerformClick()
                    Case "DelTeil"
                        mnuLoescheTeil.PerformClick()
                    Case "ShowNextPosition"
                        ' Stepping is limited to the range cVerf.min to cVerf.max: with min 1 and
                        ' max 10, next is ignored at pos 10 and previous is ignored at pos 1; the
                        ' new position reuses the whole showPosTeile path.
                        If pos + 1 <= cVerf.max Then
                            showPosTeile(cVerf, pos + 1)
                        End If
                    Case "ShowPrevPosition"
                        If pos > cVerf.min Then
                            showPosTeile(cVerf, pos - 1)
                        End If
                End Select
            End If
        Catch ex As Exception

        End Try

    End Sub
    '
    '----------------------------------------------------------------------
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            ende()
        Catch ex As Exception

        End Try

    End Sub
    '
    '----------------------------------------------------------------------_
    Private Sub ende()
        ' Saves the function-bar settings before tearing down, unlike endIt; resF itself stays
        ' alive so the hidden form keeps its function bar.
        Try
            If Not resF Is Nothing Then
                resF.Save()
            End If
        Catch ex As Exception

        End Try
        Try

            ' Dropping cVerfPos means the next showPosTeile builds a fresh helper for the grid.
            If cVerfPos IsNot Nothing Then
                cVerfPos.close()
                cVerfPos = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub
    '
    '-------------------------------------------------------
    Public Sub ringMove(ByVal quelle As Long, ByVal ziel As Long)

        Dim frage As String

        Try


            res.resName = "System"
            frage = res.resStr("Wollen Sie die Teiledaten wirklich verschieben ?", clsResourceKeys.msgText, "VerfolgungFrageVerschieben")

            Dim msgRet As MsgBoxResult = MsgBox(frage & vbCrLf & vbCrLf & quelle & " -> " & ziel, MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
            If msgRet = MsgBoxResult.Ok Then
                cVerf.cAds.WriteToPLC("ringservice.quelle", quelle, False)
                cVerf.cAds.WriteToPLC("ringservice.ziel", ziel, False)
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Grid edits are handed straight to cVerfPos; if the form was hidden through ende, cVerfPos is
    ''' Nothing and the call fails inside the Try, so nothing is written.
    ''' </summary>
    Private Sub flex_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flex.AfterEdit
        Try
            cVerfPos.write(e)
        Catch ex As Exception

        End Try
    End Sub
    '
    '--------------------------------------------------
    Private Sub mnuInitPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInitPos.Click
        Try
            Dim frage As String
            ' pos is copied before the dialog so the confirmed position is the one shown in the
            ' prompt.
            Dim lPos As Integer = pos

            res.resName = "System"
            frage = res.resStr("Wollen Sie die Teiledaten wirklich löschen ?", clsResourceKeys.msgText, "VerfolgungFrageInitPos")
            Dim msgRet As MsgBoxResult = MsgBox(frage & vbCrLf & vbCrLf & " Position: " & lPos, MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
            If msgRet = MsgBoxResult.Ok Then
                ' The position is written before the boolean flag, the same order used by the
                ' insert and delete handlers.
                cVerf.cAds.WriteToPLC(cVerf.plcAnwTeilePos, lPos, False)
                cVerf.cAds.WriteToPLC(cVerf.plcAnwDelPos, True, False)
            End If
        Catch ex As Exception
        End Try
    End Sub
    '
    '--------------------------------------------------
    Private Sub mnuInsTeil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsTeil.Click
        Try
            Dim frage As String
            Dim lPos As Integer = pos
            Dim value As String

            res.resName = "System"
            frage = res.resStr("Position:" & lPos & "  Eingabedaten:", clsResourceKeys.msgText, "VerfolgungEingabedaten")

            ' The dialog's text and OK state are read before Dispose; the entered text is written
            ' to the PLC as a string only when the dialog reports OK.
            Dim frm As New frmInput(frage, "", "", "", "", "", "")
            frm.ShowDialog()
            value = frm.txtInput1.Text
            Dim inputOk As Boolean = frm.OK
            frm.Dispose()
            If inputOk Then
                cVerf.cAds.WriteToPLC(cVerf.plcAnwTeilePos, lPos, False)
                cVerf.cAds.WriteToPLC(cVerf.plcAnwWertEingVal, value, False)
                cVerf.cAds.WriteToPLC(cVerf.plcAnwWertEing, True, False)
            End If
        Catch ex As Exception
        End Try
    End Sub
    '
    '--------------------------------------------------
    Private Sub mnuLoescheTeil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoescheTeil.Click
        Try
            Dim idx As Integer
            Dim frage As String
            Dim lPos As Integer

            ' The part index comes from the grid helper's current selection; zero or negative
            ' means no valid part is selected and only a message is shown.
            idx = cVerfPos.getTeileIndx()
            If idx > 0 Then
                lPos = pos
                res.resName = "System"
                frage = res.resStr("Wollen Sie die Teiledaten", clsResourceKeys.msgText, "VerfolgungFrageDelTeilPart1")
                ' The prompt is assembled from two resource strings around the index, e.g. index 3
                ' at position 7 gives "... 3 ..." followed by " Position:7".
                frage = frage & " " & idx & " "
                res.resName = "System"
                frage = frage & res.resStr("wirklich löschen?", clsResourceKeys.msgText, "VerfolgungFrageDelTeilPart2")
                Dim msgRet As MsgBoxResult = MsgBox(frage & vbCrLf & vbCrLf & " Position:" & lPos, MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                If msgRet = MsgBoxResult.Ok Then
                    ' Position, then part index, then the boolean flag are written in that order,
                    ' each as a separate PLC call.
                    cVerf.cAds.WriteToPLC(cVerf.plcAnwTeilePos, lPos, False)
                    cVerf.cAds.WriteToPLC(cVerf.plcAnwTeileIndx, idx, False)
                    cVerf.cAds.WriteToPLC(cVerf.plcAnwDelTeil, True, False)
                End If
            Else
                res.resName = "System"
                cBuild.msgBoxComm(res.resStr("Wrong selection!"))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuWriteUserXML_Click(sender As Object, e As EventArgs) Handles mnuWriteUserXML.Click
        Try
            Dim out As String = ""
            Dim rc As Long

            ' Exports the cVerf.plcTeiledaten symbol; a return code of 0 is the only case in which
            ' a file is written.
            rc = cVerf.cAds.writeSymbolToXML(cVerf.plcTeiledaten, out, "")
            If rc = 0 Then
                Dim file = appPath & "\System\Teiledaten.xml"
                ' An existing file is replaced only after OK: it is deleted first, so the append
                ' leaves exactly the new text; Cancel leaves the old file untouched.
                If IO.File.Exists(file) Then
                    res.resName = "System"
                    Dim msgRet As MsgBoxResult = MsgBox(res.resStr("Overwrite existing Configuration?"), MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                    If msgRet = MsgBoxResult.Ok Then
                        '--- löschen..
                        IO.File.Delete(file)
                        IO.File.AppendAllText(file, out)
                    End If
                Else
                    IO.File.AppendAllText(file, out)
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuEditOnOff_Click(sender As Object, e As EventArgs) Handles mnuEditOnOff.Click
        Try
            ' The menu toggles its own check state here, and editOnOff then reads that state back.
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            editOnOff()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Applies the edit checkbox to the menu icon and to the AllowEditing flag of every grid
    ''' column, including the fixed tree column.
    ''' </summary>
    Private Sub editOnOff()
        Dim editieren As Boolean = mnuEditOnOff.Checked

        Try
            mnuEditOnOff.Checked = editieren
            If editieren Then
                mnuEditOnOff.Image = getImageDef("checked", "")
            Else
                mnuEditOnOff.Image = getImageDef("unchecked", "")
            End If


            For col As Integer = 0 To flex.Cols.Count - 1
                flex.Cols(col).AllowEditing = editieren
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' After resF reports an edit of its form settings, the form is hidden through ende, which
    ''' saves them.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            ende()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuProduktionsdatenanzeige_Click(sender As Object, e As EventArgs) Handles mnuProduktionsdatenanzeige.Click
        Try
            Dim where As String = ""

            ' A non-empty where clause from cVerfPos is appended to a tilde-separated command so
            ' the production-data view is filtered; an empty one requests an unfiltered show and
            ' refresh.
            where = cVerfPos.getWhereClause()

            If where <> "" Then
                cBuild.handleFkt("ProdFlexData~ShowWhereClause~" & where)
            Else
                cBuild.handleFkt("ProdFlexData~ShowAndRefresh")
            End If

        Catch ex As Exception

        End Try
    End Sub
End Class
