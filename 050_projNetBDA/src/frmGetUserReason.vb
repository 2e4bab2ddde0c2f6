' Presents the stop reasons held in dsUR as a grid of tiles and hands the operator's choice to PLC
' variables under .productionConfig.UserReason. A request arrives on the cADS connection that init
' registers, or through getUserReason; either path clears Request and runs showUserReasonsDialog,
' which builds a local DataSet in createDb, binds it in refreshFrm and shows the form maximized.
' Each tile holds a "number label#text#ID" string that drawTexte paints and writeResponse parses.
' Clicking a tile, entering a new reason, F12, Esc or closing the form all end in writeResponse,
' which writes text, ID and pause flags before setting Response. initCap runs on the timer and
' keeps aktuellerStopGrund and the pause fields current for the pause buttons and writeResponse.
Option Explicit On
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain
Friend Class frmGetUserReason
    ''' <summary>
    ''' Connection name passed to cADS in init; closing it first keeps a single registration under
    ''' this name.
    ''' </summary>
    Const RESNAMEADS As String = "UserReason"
    ''' <summary>
    ''' Prefix of every UserReason PLC variable used here: Request, Response, MsgText and MsgID.
    ''' </summary>
    Const plcVar As String = ".productionConfig.UserReason"
    ''' <summary>
    ''' Created anew in each refreshFrm call; its evUserFkt event delivers the function-key presses
    ''' routed in Fres_evUserFkt.
    ''' </summary>
    Private WithEvents fRes As clsFormRes
    Dim gRes As clsGridRes

    ''' <summary>
    ''' Table name that serves both as the source table in dsUR and as the local table in DS, so
    ''' createDb and the grid binding must use the same value.
    ''' </summary>
    Dim DBTab As String 'Tabelle im ADO
    Dim DS As DataSet
    ''' <summary>
    ''' Grid rows and columns to lay out; createDb may lower maxRow to the number of rows actually
    ''' needed.
    ''' </summary>
    Dim maxRow As Integer
    Dim maxCol As Integer
    ''' <summary>
    ''' Range of reason numbers shown: min is 1 and max is the row count of the dsUR table, so
    ''' drawTexte can map a cell to a reason number.
    ''' </summary>
    Dim min As Integer
    Dim max As Integer
    ''' <summary>
    ''' Pause flags that writeResponse sends with every answer; set by the pause buttons or taken
    ''' from the PLC Pause flag in initCap.
    ''' </summary>
    Dim pauseStart As Boolean
    Dim pauseStop As Boolean
    ''' <summary>
    ''' True after a pause button press, so the timer-driven initCap does not overwrite that caption
    ''' until the next initCap(True).
    ''' </summary>
    Dim userPause As Boolean
    ''' <summary>
    ''' Formatted text of the stop reason currently reported by the PLC, or empty; kept by initCap
    ''' and used by writeResponse and neuerGrund.
    ''' </summary>
    Dim aktuellerStopGrund As String
    ''' <summary>
    ''' Leaving by the menu answers with no selection, so writeResponse falls back to the active
    ''' reason or to "No given Reason".
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            writeResponse("")
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Every close first sends an empty answer. A user close only hides the form so the same
    ''' instance can be shown again; other close reasons go on to release the grid and form
    ''' resources.
    ''' </summary>
    Private Sub frmGetSystemReasons_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            writeResponse("")
        Catch ex As Exception

        End Try
        Try
            ' Cancelling the close and exiting here keeps gRes and fRes alive for the next
            ' request.
            If (e.CloseReason = CloseReason.UserClosing) Then
                Me.Hide()
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        'gidt es eine Ressource, die ich anmelden muss?
        Try
            If Not gRes Is Nothing Then
                gRes.close()
                gRes = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not fRes Is Nothing Then
                fRes.close()
                fRes = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Entry point for each request. It resets the pause flags, reads the layout and reason count,
    ''' releases the previous resource objects, then rebuilds the local table and grid before
    ''' showing the form maximized and, unless resource editing is active, in front.
    ''' </summary>
    Sub showUserReasonsDialog()
        DBTab = "UserReasons"

        pauseStart = False
        pauseStop = False
        app.WriteStyleIconInfoToCtrlTag(mnuExit, projStyleIcons.StyleIcons.DefIconNames.INVALID, -1)
        Try
            ' If any of these reads fails, the values from the previous call stay in place.
            maxRow = confMaxRow
            maxCol = confMaxCol
            min = 1
            ' With min = 1 this makes max the number of the last reason, e.g. 7 rows in dsUR give
            ' the range 1..7.
            max = dsUR.Tables(DBTab).Rows.Count
        Catch ex As Exception

        End Try
        'gidt es eine Ressource, die ich anmelden muss?
        Try
            ' refreshFrm creates fresh clsGridRes and clsFormRes objects on every call, so the
            ' ones from the previous request are closed and released first.
            If Not gRes Is Nothing Then
                gRes.close()
                gRes = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not fRes Is Nothing Then
                fRes.close()
                fRes = Nothing
            End If
        Catch ex As Exception

        End Try
        ' createDb replaces DS, which refreshFrm then binds to the grid; the order of these two
        ' calls matters.
        Try
            createDb()
        Catch ex As Exception

        End Try


        Try
            refreshFrm()
            Me.Show()
            Me.WindowState = FormWindowState.Maximized
            If Not app.isResourceEditAktiv Then
                Me.BringToFront()
            End If

        Catch ex As Exception
            app.msgBoxComm(ex, Me.Name)
        End Try


    End Sub
    ''' <summary>
    ''' Binds DS to the grid, fixes the tile look (no focus, sizing, moving, filtering or selection,
    ''' all cells owner-drawn), creates the resource helpers and sets the function-key buttons.
    ''' initCap(True) here forces the captions to be rebuilt and clears userPause.
    ''' </summary>
    Private Sub refreshFrm()
        Try
            Me.grid.DataSource = Me.DS
            Me.grid.DataMember = DBTab
            Me.grid.Rebind(False)
            Me.grid.MultiLineExtendColumns()
            Me.grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            Me.grid.BackColor = Color.FloralWhite

            Me.grid.Splits(0).Caption = " "

            ' fRes must exist before clsGridRes, which receives it, and before the button texts
            ' below are set.
            Me.fRes = New clsFormRes(Me, Me.Name, "BDA", Me.Panel1, Nothing, False, Nothing, "", True, 0)

            Me.gRes = New clsGridRes(Me.fRes, Me, Me.grid, "UserReasons", "BDA", True, True)
            Me.initCap(True)

            ' Placeholder sizes; resizeGrid further down replaces row height and column width to
            ' fit the form.
            Me.grid.RowHeight = 200
            Dim colDef As C1.Win.C1TrueDBGrid.C1DisplayColumn
            ' OwnerDraw on every column makes grid_OwnerDrawCell, and so drawTexte, paint each
            ' cell; the data column captions are cleared because the tiles carry their own labels.
            For Each colDef In Me.grid.Splits(0).DisplayColumns
                colDef.Width = 200
                colDef.MinWidth = 200
                colDef.DataColumn.Caption = ""
                colDef.Style.HorizontalAlignment = AlignHorzEnum.Center
                colDef.Style.VerticalAlignment = AlignVertEnum.Center
                colDef.AllowFocus = False
                colDef.Frozen = True
                colDef.FetchStyle = True
                colDef.AllowSizing = False
                colDef.FilterButton = False
                colDef.OwnerDraw = True
            Next

            Me.grid.LinesPerRow = 2
            Me.grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Normal
            Me.grid.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard
            Me.grid.BorderStyle = BorderStyle.None
            Me.grid.AllowColSelect = False
            Me.grid.AllowAddNew = False
            Me.grid.AllowColMove = False
            Me.grid.AllowDelete = False
            Me.grid.AllowFilter = False
            Me.grid.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
            Me.grid.Splits(0).AllowColSelect = False
            Me.grid.Splits(0).AllowColMove = False
            Me.grid.Splits(0).AllowFocus = False
            Me.grid.Splits(0).AllowHorizontalSizing = False
            Me.grid.Splits(0).AllowRowSelect = False
            Me.grid.Splits(0).AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
            Me.grid.Splits(0).AllowVerticalSizing = False

            ' Called after the layout flags so the final row height and column widths are computed
            ' for the bound columns.
            resizeGrid()

            Me.grid.FetchRowStyles = False
            Me.grid.AllowColMove = False


            ' Each button carries the function group "BDA-UserReason" and a sub-function name;
            ' Fres_evUserFkt matches on exactly these strings, so both places must change
            ' together.
            Me.fRes.setFktButtonText(Keys.F12, 0, "Ende",
                                    getFktImage("Ende"), "BDA-UserReason", "Ende", False)
            Me.fRes.setFktButtonText(Keys.F1, 0, "Neuer Stopgrund",
                                    getFktImage("Plus"), "BDA-UserReason", "NeuerGrund", False)
            Me.fRes.setFktButtonText(Keys.F5, 0, "Pause Start",
                                   getFktImage("PauseStart"), "BDA-UserReason", "PauseStart", False)
            Me.fRes.setFktButtonText(Keys.F6, 0, "Pause Ende",
                                   getFktImage("PauseStop"), "BDA-UserReason", "PauseEnde", False)

            Me.fRes.setFktButtonText(Keys.F8, 0, "Page UP",
                              getFktImage("PageUp"), "BDA-UserReason", "GridMovePageUp", False)
            Me.fRes.setFktButtonText(Keys.F9, 0, "Page Down",
                             getFktImage("PageDown"), "BDA-UserReason", "GridMovePageDown", False)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Reacts only on button release and only to the "BDA-UserReason" group; the sub-function name
    ''' picks the action. "Show" does nothing, and "ReasonEnd" has no button set in refreshFrm.
    ''' </summary>
    Private Sub Fres_evUserFkt(ByRef Args As clsFormRes.evUserFktArgs) Handles fRes.evUserFkt
        Static aw As New Collection
        Try
            ' Both press and release raise the event; returning on press keeps each action from
            ' running twice.
            If Not Args.buttonUp Then Exit Sub
        Catch ex As Exception

        End Try
        Try
            If Args.fktName = "BDA-UserReason" Then

                Select Case Args.subFktName
                    Case "Show" ' temp
                    Case "Ende"
                        writeResponse("")
                        Me.Hide()
                    Case "NeuerGrund"
                        neuerGrund()
                    Case "ReasonEnd"
                        endReason()
                    Case "PauseStart"
                        setPauseStart()
                    Case "PauseEnde"
                        setPauseStop()
                    Case "GridMovePageDown"
                        doGridfunc(Args)
                    Case "GridMovePageUp"
                        doGridfunc(Args)
                End Select
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Moves the grid's current row for the paging buttons and for further navigation names; the
    ''' grid gets focus first so the move takes effect there.
    ''' </summary>
    Friend Sub doGridfunc(ByVal e As clsformres.evUserFktArgs)

        With Me.grid
            Dim y As Integer
            Try
                Select Case e.subFktName
                    Case "GridMovePageDown"
                        Me.grid.Focus()
                        ' y is the row the jump aims at. If the grid does not take the whole jump,
                        ' so .Row differs from y, one more step is tried.
                        y = .Row + .VisibleRows
                        .Row += .VisibleRows
                        If y <> .Row Then .Row += 1

                    Case "GridMovePageUp"
                        Me.grid.Focus()
                        ' Paging up stops at row 0, e.g. Row 2 with 5 visible rows goes to 0
                        ' instead of -3.
                        If .Row >= .VisibleRows Then
                            .Row -= .VisibleRows
                        Else
                            .Row = 0
                        End If

                    Case "GridMoveNext"
                        Me.grid.Focus()
                        .Row += 1

                    Case "GridMovePrevius"
                        Me.grid.Focus()
                        .Row -= 1

                    Case "GridMoveFirst"
                        Me.grid.Focus()
                        .MoveFirst()

                    Case "GridMoveLast"
                        Me.grid.Focus()
                        .MoveLast()

                    Case "GridPrint"
                End Select
            Catch ex As Exception

            End Try
        End With

    End Sub

    ''' <summary>
    ''' Spreads maxRow rows over the grid height and maxCol columns over its width, so all tiles fit
    ''' without scrolling; run from refreshFrm and on every form resize.
    ''' </summary>
    Private Sub resizeGrid()
        Dim c As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Dim xBorder As Integer
        Static aktColWidth As Integer

        Try

            ' Fallbacks when the configuration gives 0: 10 rows and 2 columns.
            If maxRow = 0 Then maxRow = confMaxRow
            If maxRow = 0 Then maxRow = 10
            If maxCol = 0 Then maxCol = confMaxCol
            If maxCol = 0 Then maxCol = 2

            ' Two pixels per row are held back for row borders. Example: Height 600, Top 0,
            ' caption 30, column caption 20, maxRow 5 gives (600 - 30 - 20 - 10) / 5 = 108.
            xBorder = 2 * maxRow
            Me.grid.RowHeight = CInt((Me.grid.Height - Me.grid.Top - Me.grid.CaptionHeight - Me.grid.Splits(0).ColumnCaptionHeight - xBorder) / maxRow)


            'rechte Position
            xBorder = Me.grid.SplitDividerSize.Width * maxCol - 1  'muß eins ziehen, sonst erscheint eine zusätzlliche leere Spalte
            ' Kept in a Static variable but recomputed and applied to every display column on each
            ' call.
            aktColWidth = CInt((Me.grid.Width - Me.grid.Left - Me.grid.Splits(0).RecordSelectorWidth - Me.grid.HScrollBar.Height - xBorder) / maxCol)
            For Each c In Me.grid.Splits(0).DisplayColumns
                c.Width = aktColWidth

            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A click on a tile is the selection: the cell's text goes to writeResponse and the form
    ''' hides. Clicks outside any cell leave row or col at -1 and are ignored.
    ''' </summary>
    Sub grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseDown
        Dim cellText As String = ""
        Dim col As Integer = -1
        Dim row As Integer = -1
        Try
            ' Fills row and col with the cell under the mouse position, or leaves them at -1.
            Me.grid.CellContaining(e.X, e.Y, row, col)
            If col >= 0 And row >= 0 Then
                grid.Row = row
                grid.Col = col
                cellText = ""
                ' The text has the "number label#text#ID" form built in createDb; writeResponse
                ' treats an empty text as no selection.
                cellText = Me.grid(row, col).ToString()
                Try
                    writeResponse(cellText)
                Catch ex As Exception

                End Try
                Me.Hide()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub grid_OwnerDrawCell(ByVal sender As Object, ByVal e As OwnerDrawCellEventArgs) Handles grid.OwnerDrawCell
        Try
            drawTexte(e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Registers callBackReCut on the Request variable with user handle 1; closing RESNAMEADS first
    ''' keeps repeated init calls from adding a second connection.
    ''' </summary>
    Sub init()
        Try
            cADS.close(RESNAMEADS)
            cADS.addConnect(plcVar & ".Request", "GetUserReason", 1, RESNAMEADS, AddressOf callBackReCut)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Called by cADS for the connection from init. For handle 1 and a true Data value it resets
    ''' Request to False and opens the dialog; it always returns 0.
    ''' </summary>
    Friend Function callBackReCut(ByVal userHdl As Integer, ByVal Data As Object) As Integer
        'call from ADSManager, wenn connection definiert mit connect(....)
        Dim ret As Integer = 0

        Try
            Select Case userHdl
                Case 1  'ist von mir beim connect gesetzt worden.
                    ' Request is cleared before the dialog opens, so the same request is not
                    ' handled twice.
                    If Data Then
                        cADS.WriteToPLC(plcVar & ".Request", False)
                        Call showUserReasonsDialog()
                    End If
            End Select

        Catch ex As Exception

        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Opens the dialog without waiting for a request, resetting Request just as callBackReCut
    ''' does.
    ''' </summary>
    Sub getUserReason()
        Try
            cADS.WriteToPLC(plcVar & ".Request", False)
        Catch ex As Exception

        End Try
        Try
            Call showUserReasonsDialog()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sends the answer to the PLC. A "label#text#ID" string gives its third part as MsgID, other
    ''' strings give 99, and an empty string gives the active reason or "No given Reason" with ID
    ''' 100. ReasonEnd turns True only when a different reason has been confirmed over the active
    ''' one. Example: active "2 A: x", tile "5 B#y#17" and Yes give MsgText "5 B: y", MsgID 17,
    ''' ReasonEnd True.
    ''' </summary>
    Private Sub writeResponse(ByVal s As String)
        Dim msgBoxRes As MsgBoxResult
        Dim ss() As String
        Dim MsgID As Integer = 99
        Try
            msgBoxRes = MsgBoxResult.No
            ' Stays No when s is empty or no reason is active; with No, ReasonEnd is False and any
            ' active reason is resent.
            If s <> "" Then
                ss = s.Split(CChar("#"))
                ' Only three parts give a MsgID, e.g. "5 B#y#17" gives 17; "5 B#y" and plain texts
                ' keep 99.
                If ss.GetUpperBound(0) = 2 Then
                    MsgID = CInt(ss(2))
                Else
                    MsgID = 99
                End If
                ' Applied before the comparison because aktuellerStopGrund holds the same "label:
                ' text" form built by initCap.
                s = getReasontext(s)

                ' The operator is asked only when a different stop reason is already active.
                ' Cancel counts as No. On No the active reason is kept; its ID is not known here,
                ' so it goes with 99 like a text without one, not with the new tile's ID.
                If aktuellerStopGrund <> "" Then
                    If aktuellerStopGrund <> s Then
                        msgBoxRes = app.MsgBoxModal(Me, app.resStr("Alten Stopgrund überschreiben ?") & vbCrLf & vbCrLf & app.resStr("Alt:") & " " & aktuellerStopGrund & vbCrLf & app.resStr("Neu:") & " " & s, app.resStr("Überschreiben?"))
                        If msgBoxRes = MsgBoxResult.Cancel Then msgBoxRes = MsgBoxResult.No
                        If msgBoxRes = MsgBoxResult.No Then MsgID = 99
                    End If
                End If

            End If
            Try
                ' Choosing the same reason as the active one also lands here, so it is sent with
                ' ReasonEnd False and the tile's ID.
                If msgBoxRes = MsgBoxResult.No Then
                    If aktuellerStopGrund <> "" Then
                        s = aktuellerStopGrund
                    End If
                    cADS.WriteToPLC(".productionConfig.ReasonEnd", False)


                Else
                    cADS.WriteToPLC(".productionConfig.ReasonEnd", True)
                End If


            Catch ex As Exception

            End Try

            ' Text, ID and pause flags are written before Response, so they are already in place
            ' when Response turns True.
            If s <> "" Then
                cADS.WriteToPLC(plcVar & ".MsgText", s)
                cADS.WriteToPLC(plcVar & ".MsgID", MsgID)
                cADS.WriteToPLC(".productionConfig.PauseStart", pauseStart)
                cADS.WriteToPLC(".productionConfig.PauseStop", pauseStop)
                cADS.WriteToPLC(plcVar & ".Response", True)
            Else
                ' No reason given and none active: fixed ID 100 with a translated placeholder
                ' text.
                cADS.WriteToPLC(plcVar & ".MsgText", app.resStr("No given Reason"))
                cADS.WriteToPLC(plcVar & ".MsgID", 100)
                cADS.WriteToPLC(".productionConfig.PauseStart", pauseStart)
                cADS.WriteToPLC(".productionConfig.PauseStop", pauseStop)

                cADS.WriteToPLC(plcVar & ".Response", True)
            End If
        Catch ex As Exception
            ' Fallback answer when any step above fails; the text is not translated, and Response
            ' is still set so the request is answered.
            Try
                cADS.WriteToPLC(".productionConfig.UserReason.MsgText", "No given Reason")
                cADS.WriteToPLC(".productionConfig.UserReason.MsgID", 100)
                cADS.WriteToPLC(".productionConfig.PauseStart", pauseStart)
                cADS.WriteToPLC(".productionConfig.PauseStop", pauseStop)
                cADS.WriteToPLC(plcVar & ".Response", True)
            Catch exp As Exception

            End Try

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds DS with maxCol text columns and as many rows as the reasons need, then fills the
    ''' cells row by row with "number label#text#ID" strings from dsUR. The number is the 1-based
    ''' position in dsUR, which matches the idx that drawTexte computes for the same cell.
    ''' </summary>
    Private Sub createDb()

        Dim aColumn As DataColumn
        Dim aDataTable As DataTable

        Dim primaryKeyColumn(0) As DataColumn
        Dim iCol, iRow As Integer
        Dim aRow As DataRow
        Dim msgText As String
        Dim subtext As String
        Dim MsgID As Integer

        Try
            DS = New System.Data.DataSet("DataSet")

            aDataTable = New DataTable(DBTab)
            If maxCol = 0 Then maxCol = 2
            ' Str puts a leading space before non-negative numbers, so the columns are named " 0",
            ' " 1" and so on.
            For iCol = 0 To maxCol - 1
                ' create an empty column
                aColumn = New DataColumn(Str(iCol)) 'textSpalten
                aDataTable.Columns.Add(aColumn)
            Next

            DS.Tables.Add(aDataTable)
            ' Number of reasons in the range min..max, e.g. 1..7 gives 7.
            iRow = max + 1 - min


            ' Rows needed for maxCol columns: 7 reasons and 2 columns give CInt(3.5 + 0.5) = 4
            ' rows.
            iRow = CInt(iRow / maxCol + 0.5)
            ' With fewer rows than configured, maxRow shrinks so resizeGrid makes the rows taller
            ' to fill the grid.
            If iRow < maxRow Then maxRow = iRow
            ' fill dataTable with data
            For iCol = 0 To iRow - 1
                aRow = aDataTable.NewRow()
                aDataTable.Rows.Add(aRow)
            Next

            'Create Text
            iRow = 0
            iCol = 0
            ' Fills row by row: with maxCol 2, reasons 0 and 1 go to row 0, reason 2 starts row 1.
            For i = 0 To dsUR.Tables(DBTab).Rows.Count - 1
                If iCol >= maxCol Then
                    iCol = 0
                    iRow += 1
                End If


                aRow = DS.Tables(DBTab).Rows(iRow)
                Try
                    MsgID = 0
                    ' If the MsgId lookup or the translation fails, both texts stay empty but the
                    ' cell is still written with the ID read so far, 0 if parsing failed.
                    MsgID = CInt(dsUR.Tables(DBTab).Rows(i)("MsgId").ToString)
                    subtext = ""
                    ' colIDUR is looked up by the MsgId as a string; its entry is the label shown
                    ' next to the number.
                    subtext = CStr(colIDUR(MsgID.ToString))
                    If subtext <> "" Then subtext = app.resStr(subtext, clsResourceKeys.cellText)

                    msgText = ""
                    msgText = dsUR.Tables(DBTab).Rows(i).Item("MsgText").ToString
                    If msgText <> "" Then msgText = app.resStr(msgText, clsResourceKeys.cellText)
                Catch ex As Exception
                    subtext = ""
                    msgText = ""
                End Try
                ' Example: the third reason with label "B", text "y" and ID 17 becomes "3 B#y#17".
                aRow(iCol) = (i + 1).ToString & " " & subtext & "#" & msgText & "#" & MsgID.ToString

                iCol += 1
            Next


        Catch ex As Exception
            app.msgBoxComm(ex, "Error create DataSet")
        End Try

    End Sub
    ''' <summary>
    ''' Paints one tile: a gradient from LightCyan to white with a raised border, the group label in
    ''' small bold print at the top left and the reason text centered below in confFontSize. Cells
    ''' past the last reason are left to the grid because e.Handled stays unset for them.
    ''' </summary>
    Public Sub drawTexte(ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs)
        ' by using Owerdraw every cell will be painted by itself

        Dim txt As String
        Dim unittext As String
        Dim textBrush As Brush
        Dim drawFont As Font
        Dim SizeF As SizeF
        Dim strFormat As New StringFormat()
        Dim r As Rectangle
        Dim point1 As Point
        Dim point2 As Point
        Dim linGrBrush As Drawing2D.LinearGradientBrush
        Dim rectf As RectangleF

        Dim c As C1DisplayColumn


        Try
            Dim idx As Integer
            Dim parts() As String 'Texteinträge nach # Stopgrund, Text2, Text3.....
            Dim strGruppe As String
            Dim cellColor As Color


            c = Me.grid.Splits(0).DisplayColumns(e.Col)

            ' Reason number of the cell, row-major like createDb, e.g. maxCol 2, min 1, Row 1, Col
            ' 1 gives 4.
            idx = e.Row * maxCol + e.Col + min
            ' Trailing cells of the last row hold no reason, e.g. idx 8 when max is 7.
            If idx > max Then Exit Sub
            txt = c.DataColumn.CellText(e.Row)
            ' "3 B#y#17" splits into the label "3 B", the text "y" and the ID, which is not drawn.
            parts = txt.Split("#"c)
            ' A cell without "#" shows its whole text with the reason number as label; otherwise
            ' the first part is the label, replaced by the number if empty.
            Select Case parts.GetUpperBound(0)
                Case 0 'old
                    txt = parts(0)
                    cellColor = Color.LightCyan
                    strGruppe = CStr(idx)
                Case 1
                    txt = parts(1)
                    cellColor = Color.LightCyan
                    strGruppe = parts(0)
                    If strGruppe <> "" Then
                    Else
                        strGruppe = CStr(idx)
                    End If

                Case Else
                    txt = parts(1)
                    cellColor = Color.LightCyan
                    strGruppe = parts(0)
                    If strGruppe <> "" Then
                    Else
                        strGruppe = CStr(idx)
                    End If


            End Select

            ' Vertical gradient from cell top to bottom, starting with the tile color.
            point1 = New Point(0, e.CellRect.Y)
            point2 = New Point(0, e.CellRect.Bottom)
            linGrBrush = New Drawing2D.LinearGradientBrush(point1, point2, cellColor, Color.White)

            rectf = New RectangleF(e.CellRect.X, e.CellRect.Y, e.CellRect.Width, CSng(e.CellRect.Height))
            e.Graphics.FillRectangle(linGrBrush, e.CellRect)
            linGrBrush.Dispose()
            DrawGridBorder(e.Graphics, e.CellRect, BorderStyle.Fixed3D, False)

            unittext = strGruppe
            ' The label font is fixed at 7.8 points; only the family comes from the column style.
            drawFont = New Font(c.Style.Font.FontFamily.Name, 7.8!, FontStyle.Bold)

            ' The height of "1" gives the label line height; plus 1 it is the label box, plus 4
            ' more it is the offset where the body text starts.
            SizeF = e.Graphics.MeasureString("1", drawFont) 'für Höhe 
            SizeF.Height = SizeF.Height + 1
            rectf = New RectangleF(e.CellRect.X + 3, e.CellRect.Y + 3, e.CellRect.Width - 6, SizeF.Height) '

            strFormat.Alignment = StringAlignment.Near
            strFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip

            textBrush = New SolidBrush(Color.DarkBlue)          ' Brush für Text
            e.Graphics.DrawString(unittext, drawFont, textBrush, rectf, strFormat) 'Ausgabe Zusatztext in grösserer Schrift
            textBrush.Dispose()                                     'Brush freigeben

            SizeF.Height = SizeF.Height + 4

            drawFont.Dispose()
            drawFont = Nothing
            ' Body text uses confFontSize, so larger settings can run past the tile, since NoClip
            ' is set and wrapping is off.
            drawFont = New Font(e.Style.Font.FontFamily.Name, confFontSize)
            rectf = New RectangleF(e.CellRect.X, e.CellRect.Y + SizeF.Height, e.CellRect.Width, e.CellRect.Height - SizeF.Height)

            strFormat.Alignment = StringAlignment.Center
            strFormat.LineAlignment = StringAlignment.Center
            strFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
            Dim sizeF2 As SizeF = New SizeF(rectf.Width, rectf.Height)

            ' The text color comes from ContrastColor of the tile color so it stays readable on
            ' the background.
            textBrush = New SolidBrush(ContrastColor(cellColor))     'Brush Text

            If drawFont Is Nothing Then

                e.Graphics.DrawString(txt, e.Style.Font, textBrush, rectf, strFormat)

            Else
                e.Graphics.DrawString(txt, drawFont, textBrush, rectf, strFormat)
            End If


            textBrush.Dispose()                                     'Brush freigeben
        Catch ex As Exception

        Finally
            If drawFont IsNot Nothing Then drawFont.Dispose()
            strFormat.Dispose()
        End Try

        ' Tells the grid the cell is painted, so it skips its own drawing for this cell.
        e.Handled = True



    End Sub
    ''' <summary>
    ''' Draws a cell frame into rect. FixedSingle draws one black rectangle; Fixed3D draws a
    ''' two-pixel bevel, dark at top-left and light at bottom-right when sunken, the other way round
    ''' when raised as in drawTexte.
    ''' </summary>
    Private Sub DrawGridBorder(ByVal gr As Graphics, _
           ByVal rect As Rectangle, _
           ByVal border_style As BorderStyle, _
           Optional ByVal sunken As Boolean = True)

        Select Case border_style
            ' DrawRectangle covers one pixel more than width and height, so shrinking by 1 keeps
            ' the frame inside rect.
            Case BorderStyle.FixedSingle
                rect.Width -= 1
                rect.Height -= 1
                gr.DrawRectangle(Pens.Black, rect)
            Case BorderStyle.Fixed3D
                Dim clrs() As Color
                If sunken Then
                    clrs = New Color() {SystemColorsControlDark, _
                        SystemColorsControlDarkDark, _
                        SystemColorsControlLightLight, _
                        SystemColorsControlLight}
                Else
                    clrs = New Color() {SystemColorsControlLightLight, _
                        SystemColorsControlLight, _
                        SystemColorsControlDark, _
                        SystemColorsControlDarkDark}
                End If
                ' Outer top-left lines use clrs(0), inner top-left clrs(1), outer bottom-right
                ' clrs(2), inner bottom-right clrs(3).
                Dim pen As New Pen(clrs(0))
                gr.DrawLine(pen, rect.X, rect.Y + rect.Height - 1, rect.X, rect.Y)
                gr.DrawLine(pen, rect.X, rect.Y, rect.X + rect.Width - 1, rect.Y)
                pen.Dispose()
                pen = New Pen(clrs(1))
                gr.DrawLine(pen, rect.X + 1, rect.Y + rect.Height - 2, rect.X + 1, rect.Y + 1)
                gr.DrawLine(pen, rect.X + 1, rect.Y + 1, rect.X + rect.Width - 2, rect.Y + 1)
                pen.Dispose()
                pen = New Pen(clrs(2))
                gr.DrawLine(pen, rect.X, rect.Y + rect.Height - 1, rect.X + rect.Width - 1, rect.Y + rect.Height - 1)
                gr.DrawLine(pen, rect.X + rect.Width - 1, rect.Y + rect.Height - 1, rect.X + rect.Width - 1, rect.Y)
                pen.Dispose()
                pen = New Pen(clrs(3))
                gr.DrawLine(pen, rect.X + 1, rect.Y + rect.Height - 2, rect.X + rect.Width - 2, rect.Y + rect.Height - 2)
                gr.DrawLine(pen, rect.X + rect.Width - 2, rect.Y + rect.Height - 2, rect.X + rect.Width - 2, rect.Y + 1)
                pen.Dispose()
        End Select
    End Sub
    ''' <summary>
    ''' Esc works like F12: answer with no selection, then hide.
    ''' </summary>
    Private Sub frmGetUserReason_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Try
            If e.KeyCode = Keys.Escape Then 'Esc
                Try
                    e.Handled = True
                    writeResponse("")
                    Me.Hide()
                Catch ex As Exception

                End Try
            End If


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Recomputes row height and column width whenever the form size changes, including the
    ''' maximize in showUserReasonsDialog.
    ''' </summary>
    Private Sub frmGetSystemReason_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            resizeGrid()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Refreshes the captions only while the form is shown, so hidden instances do not read from
    ''' the PLC.
    ''' </summary>
    Private Sub tmrRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        Try
            If Me.Visible Then
                initCap()
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Formats seconds as h:mm:ss, m:ss or :ss with a leading "-" for negative values, then
    ''' left-pads with spaces. Example: 3725 gives "1:02:05", 7 characters, padded by CInt(1.5) = 2
    ''' spaces; 125 gives "2:05" plus 6 spaces; 45 gives ":45" plus 8 spaces.
    ''' </summary>
    Function formatDuration(ByVal sec As Integer) As String
        Dim h As Integer
        Dim erg As String = "0"
        Dim vorz As String
        Try

            vorz = ""
            If sec < 0 Then
                sec = 0 - sec
                vorz = "-"
            End If
            erg = ""

            ' Hours come first; the rest of the seconds carries on into the minutes step.
            h = sec \ 3600
            If (h > 0) Then
                erg = CStr(h) & ":"
                sec = CInt(sec Mod (3600))  'Rest der Stunden wegnehmen
            End If
            h = sec \ 60
            If (h > 0) Then
                sec = CInt(sec Mod (60))
            End If

            If erg = "" Then
                If (h > 0) Then
                    erg = CStr(h) & ":"
                End If
            Else
                erg = erg & Format(h, "00") & ":"
            End If

            ' Seconds appear without a leading part only if they are above zero, so 0 seconds give
            ' an empty string padded to 12 spaces.
            If erg = "" Then
                If (sec > 0) Then
                    erg = erg & ":" & Format(sec, "00")
                End If
            Else
                erg = erg & Format(sec, "00")
            End If
            erg = vorz & erg


            ' Pads by 1.5 spaces per missing character, taken from an 18-space string, which
            ' covers every length from 0 to 7.
            If erg.Length < 8 Then 'except time (0:00:00:00)
                erg = "                  ".Substring(0, CInt((8 - erg.Length) * 1.5)) & erg 'ggf. vorne mit Blank füllen
            End If

            formatDuration = erg
        Catch ex As Exception
            erg = "0"
        End Try
        Return erg

    End Function
    ''' <summary>
    ''' Updates the two captions. The split caption shows the pause state, read from the PLC Pause
    ''' flag, but only on the first call or when that flag changes while no pause button was
    ''' pressed. The grid caption shows the active stop reason with start time and duration, and
    ''' aktuellerStopGrund is set to the same formatted text.
    ''' </summary>
    Private Sub initCap(Optional ByVal first As Boolean = False)
        Static prevPause As Boolean
        Try
            Me.grid.Caption = app.resStr("BDA", "~grid.cap~UserReasons")
        Catch ex As Exception

        End Try
        ' Reading Pause before the checks keeps prevPause in step whenever the caption is changed.
        Try
            Dim ispause As Boolean = False
            cADS.ReadFromPLC(".productionConfig.Pause", ispause)
            ' On timer calls the caption stays as it is when Pause is unchanged or a pause button
            ' set it; userPause is cleared only on a call with first = True.
            If Not first Then
                If ispause = prevPause Then
                    GoTo unchanged
                End If
                If userPause Then
                    GoTo unchanged
                End If
            End If
            prevPause = ispause
            pauseStart = ispause
            pauseStop = False
            If ispause Then
                Me.grid.Splits(0).Caption = app.resStr("Pause", "~grid.cap~Pause")
                Me.grid.Splits(0).CaptionStyle.BackColor = Color.Red
            Else
                Me.grid.Splits(0).Caption = " "
                Me.grid.Splits(0).CaptionStyle.BackColor = Color.Cyan
            End If
            ' Reached only when the caption was taken from the PLC state.
            userPause = False
unchanged:
        Catch ex As Exception

        End Try

        Try

            Dim txt As String = ""
            Dim time As String = Nothing
            Dim dauer As Integer
            dauer = 0
            'Ein stopgrund
            cADS.ReadFromPLC(".productionConfig.ReasonFaultText", txt)
            ' Duration in seconds and start time are shown as read; the duration goes through
            ' formatDuration.
            cADS.ReadFromPLC(".productionConfig.ReasonFaultDuration", dauer)
            cADS.ReadFromPLC(".productionConfig.ReasonFaultStartTime", time)

            ' An active reason such as "2 A#x#5" is shown as "2 A: x" on a green caption.
            If txt <> "" Then
                txt = CStr(getReasontext(txt))
                Me.grid.Caption = txt & "    " & app.resStr("Begin:") & time & "    " & app.resStr("Dauer:") & formatDuration(dauer)
                Me.grid.CaptionStyle.BackColor = Color.LawnGreen
            Else
                Me.grid.Caption = app.resStr("Kein Stoppgrund angegeben!")
                Me.grid.CaptionStyle.BackColor = Color.SkyBlue
            End If
            ' Set to "" when no reason is active, which makes writeResponse send new reasons
            ' without asking.
            aktuellerStopGrund = txt

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Marks a pause start for the next answer, shows it in red in the split caption and sets
    ''' userPause so the timer does not reset it; then calls clsBDA.PauseStart.
    ''' </summary>
    Private Sub setPauseStart()
        Dim ret As Integer

        Try
            pauseStart = True
            pauseStop = False
            Me.grid.Splits(0).Caption = app.resStr("Pause", "~grid.cap~Pause")
            Me.grid.Splits(0).CaptionStyle.BackColor = Color.Red
            userPause = True
        Catch ex As Exception

        End Try
        Try
            clsBDA.PauseStart()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Counterpart of setPauseStart: flags a pause end for the next answer, shows it in green and
    ''' calls clsBDA.PauseStop.
    ''' </summary>
    Private Sub setPauseStop()
        Dim ret As Integer
        Dim X As String

        Try
            pauseStart = False
            pauseStop = True
            Me.grid.Splits(0).Caption = app.resStr("Pause Ende", "~grid.cap~PauseEnd")
            Me.grid.Splits(0).CaptionStyle.BackColor = Color.Green
            userPause = True
        Catch ex As Exception

        End Try
        Try
            clsBDA.PauseStop()
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Sets ReasonEnd on the PLC directly, without writing an answer or hiding the form.
    ''' </summary>
    Private Sub endReason()

        Try
            cADS.WriteToPLC(".productionConfig.ReasonEnd", True)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Lets the operator type a reason, prefilled with the active one. Only OK with a non-empty
    ''' text answers and hides the form; otherwise the dialog stays open.
    ''' </summary>
    Private Sub neuerGrund()
        Dim neu As String = ""
        Dim mbOK As MsgBoxResult
        Dim neuText As String = ""
        Dim count As Integer
        Try

            neu = aktuellerStopGrund
            mbOK = app.inputBoxModal(Me, app.resStr("Neuer Grund:"), neu, app.resStr("Stopgrund"))

            ' A typed text without "#" passes getReasontext unchanged and goes out with MsgID 99.
            If mbOK = MsgBoxResult.Ok Then
                If neu <> "" Then
                    neu = CStr(getReasontext(neu))
                    writeResponse(neu)
                    Me.Hide()
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Turns "label#text#ID" into "label: text" and leaves a text without "#" unchanged. Examples:
    ''' "3 B#y#17" gives "3 B: y", "3 B#y" gives "3 B: y", "abc" stays "abc".
    ''' </summary>
    Private Function getReasontext(ByVal s As String)

        'Reasontext durch Gruppe ergänzen
        getReasontext = s

        Try
            Dim Array() As String = s.Split("#"c)
            Dim upper As Integer = Array.GetUpperBound(0)
            ' Any text with at least one "#" uses only its first two parts; an ID part is dropped.
            Select Case upper
                Case 0
                    getReasontext = Array(0) 'missing number

                Case Else
                    getReasontext = Array(0) & ": " & Array(1) 'reverence number & text
            End Select

        Catch ex As Exception

        End Try

        Return getReasontext

    End Function
    ''' <summary>
    ''' After the resource texts are edited, initCap reloads the captions so they show the new
    ''' texts.
    ''' </summary>
    Private Sub fRes_refreshFormAfterEdit() Handles fRes.refreshFormAfterEdit
        Try
            initCap()

        Catch ex As Exception

        End Try
    End Sub
End Class
