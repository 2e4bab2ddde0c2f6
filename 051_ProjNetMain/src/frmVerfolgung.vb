''' <summary>
''' Shows a tracking ring as a grid of owner-drawn cells and lets the operator move, insert and
''' delete part data at ring positions by writing commands to a PLC. Each cell maps to a ring
''' position as min + col + row * maxCol; when spiegeln is set, that position is mirrored to max -
''' pos + min. The data, drawing and PLC access come from cVerf; refreshFrm rebinds and restyles the
''' grid each time opt switches to a different option. Mouse handlers track a press in cDrag for
''' drag-and-drop and in cDel for the context-menu actions. A user close only hides the form so it
''' can be reused, while endIt releases cVerf and the resource helpers.
''' </summary>
Friend Class frmVerfolgung

    ''' <summary>
    ''' Supplies the grid data, the ring dimensions (min, max, maxRow, maxCol, spiegeln), the cell
    ''' drawing and the PLC connection; created in New and released in endIt.
    ''' </summary>
    Friend cVerf As clsVerfolgung

    Private WithEvents resF As clsFormRes
    Private resG As clsGridRes

    ''' <summary>
    ''' Mouse-press state for one grid cell; a row or column of -1 means no cell was pressed.
    ''' </summary>
    Public Class clsDragGrid
        Public dragRow As Integer = -1
        Public dragCol As Integer = -1
        Public Drag As Boolean
        Public ptStartDrag As Point = Point.Empty
        ''' <summary>
        ''' Marks a drag as begun and shows the DRAGMOVE.CUR cursor, loaded as an embedded resource
        ''' next to this type.
        ''' </summary>
        Public Sub start()
            Drag = True
            Cursor.Current = New Cursor(Me.GetType(), "DRAGMOVE.CUR")
        End Sub
        ''' <summary>
        ''' Clears the pressed cell and start point and restores the default cursor, so the next
        ''' MouseMove cannot start a drag.
        ''' </summary>
        Public Sub init()
            dragRow = -1
            dragCol = -1
            Drag = False
            ptStartDrag = Point.Empty
            Cursor.Current = Cursors.Default
        End Sub
    End Class

    ''' <summary>
    ''' Drag state; it is reset by every press, release, enter and leave of the grid.
    ''' </summary>
    Private cDrag As New clsDragGrid
    ''' <summary>
    ''' Cell of the last press, used by the context-menu handlers; it is replaced by a new instance
    ''' on each MouseDown, so cDrag.init never clears it, and it stays Nothing until the first
    ''' press.
    ''' </summary>
    Private cDel As clsDragGrid

    ''' <summary>
    ''' Closes the grid and form resource helpers first, then cVerf, in separate Try blocks so a
    ''' failure in the first group still lets cVerf be closed.
    ''' </summary>
    Friend Sub endIt()
        Try
            If Not resG Is Nothing Then
                resG.close()
                resG = Nothing
            End If
            If Not resF Is Nothing Then
                resF.close()
                resF = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            If Not cVerf Is Nothing Then
                cVerf.close()
                cVerf = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Choosing the option already shown only sets run again; a different option clears run,
    ''' switches cVerf, rebuilds the grid through refreshFrm and then sets run again.
    ''' </summary>
    Public Sub opt(ByVal opt As String)
        Try
            If cVerf.aktOpt = opt Then
                cVerf.run = True
            Else
                cVerf.run = False
                cVerf.opt(opt)
                refreshFrm()
                cVerf.run = True
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A user close is cancelled and turned into a hide, so the instance stays usable; any other
    ''' close reason also runs closeIt but lets the close go ahead.
    ''' </summary>
    Private Sub frmVerfolgung_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                closeIt()
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            closeIt()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clears cVerf.run, saves the grid layout and hides the form; each step has its own Try so one
    ''' failure does not skip the rest.
    ''' </summary>
    Private Sub closeIt()
        Try
            cVerf.run = False
        Catch ex As Exception
        End Try
        Try
            If Not resG Is Nothing Then
                resG.Save()
            End If
        Catch ex As Exception
        End Try
        Try
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rebinds the grid to cVerf's current data and rebuilds its styles, resource helpers, title
    ''' and column layout; called for each option change and by rebind.
    ''' </summary>
    Private Sub refreshFrm()
        Try
            Try
                ' A binding failure is reported through the log message box, and the styling below
                ' still runs.
                grid.DataSource = cVerf.dataSource
                grid.DataMember = cVerf.dataMember

                grid.Rebind(False)

            Catch ex As Exception
                modLogdatei.cLog.msgBoxComm(ex, "Error create ringbuf DataSet!", True)
            End Try
            'Setup the grid's styles
            grid.MultiLineExtendColumns()

            ' Several properties are set twice in this method (VisualStyle, BackColor,
            ' BorderStyle, AllowColMove); the later assignment is the one that takes effect.
            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            grid.BackColor = Color.FloralWhite

            grid.BorderStyle = BorderStyle.None
            grid.BackColor = MainBackColor

            grid.CaptionStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
            grid.CaptionStyle.BackColor = Color.DarkRed
            grid.CaptionStyle.BackColor2 = Color.Blue
            grid.CaptionStyle.ForeColor = Color.Black
            grid.CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Splits(0).CaptionStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
            grid.Splits(0).CaptionStyle.BackColor = Color.LightBlue
            grid.Splits(0).CaptionStyle.BackColor2 = Color.WhiteSmoke
            grid.Splits(0).CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Splits(0).CaptionStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

            grid.Splits(0).HeadingStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
            grid.Splits(0).HeadingStyle.BackColor = Color.Cyan
            grid.Splits(0).HeadingStyle.BackColor2 = Color.White
            grid.Splits(0).HeadingStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Splits(0).HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

            grid.Style.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
            grid.Style.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Style.BackColor = Color.WhiteSmoke
            grid.Style.BackColor2 = Color.White
            grid.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.NoWrap
            grid.Style.Trimming = StringTrimming.EllipsisCharacter

            '-----------------
            If Not resG Is Nothing Then
                resG.close()
                resG = Nothing
            End If
            If Not resF Is Nothing Then
                resF.close()
                resF = Nothing
            End If

            ' Any earlier resource helpers were closed just above, so each refresh works with one
            ' fresh clsFormRes and clsGridRes pair.
            resF = New clsFormRes(Me, "Verfolgung", "System", Panel1, Nothing, False, Nothing, "", True, 0)
            resG = New clsGridRes(resF, Me, grid, "Verfolgung", "System", True, True)
            grid.Caption = resG.GetCaptionText("Verfolgung")

            ' The option name gets a space before "Buffer" before it is looked up for the title,
            ' e.g. "RingBuffer" becomes "Ring Buffer".
            Dim st As String = cVerf.aktOpt
            st = st.Replace("Buffer", " Buffer")
            res.resName = "System"
            Me.Text = res.resStr("Teileverfolgung")
            res.resName = "System"
            Me.Text = Me.Text & "  " & res.resStr(st)
            lblSPS.Visible = False


            ' Fixed row height and column width of 200 are only starting values; resizeGrid below
            ' recomputes both from the grid size.
            grid.RowHeight = 200

            Dim dc As C1.Win.C1TrueDBGrid.C1DisplayColumn
            ' Every column is owner-drawn and locked, so grid_OwnerDrawCell paints all cell
            ' contents and the user cannot focus, resize, filter or move columns.
            For Each dc In grid.Splits(0).DisplayColumns

                dc.Width = 200
                dc.MinWidth = 200
                dc.DataColumn.Caption = ""
                dc.Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
                dc.Style.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Top

                dc.AllowFocus = False 'Das Feld kann per Tastatur/Maus nicht aktiviert werden
                dc.Frozen = True 'Das Feld wird fest links als 1 Spalte gehalten
                dc.FetchStyle = True 'alle Zellen des Feldes werden in der Formatierung überschrieben, sobal das Feld eingblendet wird, notwendig bei OwnerDraw

                dc.AllowSizing = False 'Die Breite des Feldes kann nicht verändert werden
                dc.FilterButton = False 'Die Spaltenfunktionen sind hier nicht aufrufbar, auch wenn im Grid so eingestellt
                dc.OwnerDraw = True 'die Zellen des Feldes werden nicht von der Grid gezeichnet sondern von uns im Event OwnerDrawCell
            Next dc

            ' Captions and column headers are hidden, so all of the grid height is given to ring
            ' rows when resizeGrid divides it.
            grid.Splits(0).Caption = ""
            grid.CaptionHeight = 0
            grid.Splits(0).ColumnCaptionHeight = 0
            grid.ColumnHeaders = False
            grid.LinesPerRow = 2

            grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Normal
            grid.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard
            grid.BorderStyle = BorderStyle.None
            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Blue
            grid.AllowColSelect = False
            grid.AllowAddNew = False
            grid.AllowColMove = False
            grid.AllowDelete = False
            grid.AllowFilter = False
            grid.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None

            grid.Splits(0).AllowColSelect = False
            grid.Splits(0).AllowColMove = False
            grid.Splits(0).AllowFocus = False
            grid.Splits(0).AllowHorizontalSizing = False
            grid.Splits(0).AllowRowSelect = False

            grid.Splits(0).AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
            grid.Splits(0).AllowVerticalSizing = False

            resizeGrid()

            grid.FetchRowStyles = False
            grid.AllowColMove = False

            ' Assigns F12 to the "Ende" button; pressing it arrives in resF_evUserFkt as function
            ' "Teileverfolgung", sub-function "Ende".
            resF.setFktButtonText(Keys.F12, 0, "Ende", getImageDef("Ende", ""), "Teileverfolgung", "Ende", False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Escape hides the form in the same way as a user close.
    ''' </summary>
    Private Sub frmVerfolgung_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then 'cancel
                e.Handled = True
                closeIt()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmVerfolgung_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Public entry point for rebuilding the grid without changing the option.
    ''' </summary>
    Public Sub rebind()
        Try
            refreshFrm()
        Catch ex As Exception
        End Try
    End Sub
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Try
            ' If this throws, cVerf stays Nothing; resizeGrid skips its work, and the other
            ' handlers fail inside their own Try blocks.
            cVerf = New clsVerfolgung(Me, grid)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the row and column sizes matched to the form size.
    ''' </summary>
    Private Sub frmVerfolgung_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            resizeGrid()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sizes rows and columns so that maxRow rows and maxCol columns fill the visible grid. If
    ''' maxRow or maxCol is 0, the division gives a non-finite Double, CInt throws, and the
    ''' exception is swallowed with the sizes unchanged.
    ''' </summary>
    Private Sub resizeGrid()
        Try
            Dim dc As C1.Win.C1TrueDBGrid.C1DisplayColumn
            If Not cVerf Is Nothing Then
                Dim h As Integer = 2 * cVerf.maxRow
                ' Example: Height 600, Top 0 and CaptionHeight 0 (set in refreshFrm) with maxRow 4
                ' give a RowHeight of 150.
                grid.RowHeight = CInt((grid.Height - grid.Top - grid.CaptionHeight) / (cVerf.maxRow))
                ' Evaluated as (divider width * maxCol) - 1, so a divider width of 0 gives br =
                ' -1.
                Dim br As Integer = grid.SplitDividerSize.Width * cVerf.maxCol - 1
                ' Example: Width 830, Left 0, selector 10, scroll bar 20, br -1 and maxCol 4 give
                ' 801 / 4 = 200.25, which CInt rounds to a column width of 200.
                fj = CInt((grid.Width - grid.Left - grid.Splits(0).RecordSelectorWidth - _
                grid.HScrollBar.Height - br) / (cVerf.maxCol))
                For Each dc In grid.Splits(0).DisplayColumns
                    dc.Width = fj
                Next dc

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows the status line reported by resF in lblSPS, colored as the event specifies.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles resF.errLine
        'Melden SPS
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
        Catch ex As Exception

        End Try
        Try
            ' With an area, the text reads "area => message"; with neither area nor message, the
            ' label is hidden.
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
    ''' Handles the form's function buttons; only the "Ende" sub-function of "Teileverfolgung" acts,
    ''' and it hides the form.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static dummycol As New Collection

        Try
            ' Acts only on button release, so one press does not trigger the function twice.
            If Not e.buttonUp Then Exit Sub
        Catch ex As Exception
        End Try

        Try
            If e.fktName = "Teileverfolgung" Then
                Select Case e.subFktName
                    Case "Show"
                    Case "Ende"

                        closeIt()
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            closeIt()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Styles a cell through a FetchCellStyle event: a two-pixel border on every side, a gradient
    ''' from the given color to white, and the image as background when one is given.
    ''' </summary>
    Private Sub showButton(ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs, ByVal color As Color, ByVal img As Image)
        Dim w As Integer = 2
        Try

            e.CellStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
            e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Top
            e.CellStyle.Trimming = StringTrimming.EllipsisPath

            e.CellStyle.Borders.BorderType = CType(6, C1.Win.C1TrueDBGrid.BorderTypeEnum)

            e.CellStyle.BackColor = color
            e.CellStyle.BackColor2 = Color.White
            e.CellStyle.Borders.Left = w
            e.CellStyle.Borders.Right = w
            e.CellStyle.Borders.Bottom = w
            e.CellStyle.Borders.Top = w
            e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Top

            If Not img Is Nothing Then
                e.CellStyle.BackgroundImage = img
                e.CellStyle.BackgroundPictureDrawMode = CType(5, C1.Win.C1TrueDBGrid.BackgroundPictureDrawModeEnum)
            End If
            e.CellStyle.GradientMode = grid.Style.GradientMode

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Asks for confirmation and then writes the source and the target ring position to the PLC
    ''' move command variables.
    ''' </summary>
    Public Sub ringMove(ByVal quelle As Long, ByVal ziel As Long)
        Try
            ' The enabled state of the Init-Position menu item serves as the permission check;
            ' when it is disabled, only a message is shown.
            If Not mnuInitPos.Enabled Then
                res.resName = "System"
                cLog.msgBoxComm(res.resStr("Funktion is locked (No Rights) !"))
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            res.resName = "System"
            Dim st As String = res.resStr("Wollen Sie die Teiledaten wirklich verschieben ?", "~msg.txt~VerfolgungFrageVerschieben")
            ' OkOnly is 0, so this is an OK/Cancel box, system-modal, that also shows "source ->
            ' target".
            Dim dlg As MsgBoxResult = MsgBox(st & vbCrLf & vbCrLf & _
            CStr(quelle) & " -> " & CStr(ziel), MsgBoxStyle.OkOnly _
            + MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal, Nothing)
            If dlg = MsgBoxResult.Ok Then 'Insert Data
                ' The source is written before the target, both through cVerf's PLC connection
                ' without the extra option flag.
                cVerf.cAds.WriteToPLC(cVerf.plcAnwQuelle, quelle, False)
                cVerf.cAds.WriteToPLC(cVerf.plcAnwZiel, ziel, False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the part data at the last pressed cell: after confirmation it writes the position
    ''' and then sets the delete flag to True.
    ''' </summary>
    Private Sub mnuInitPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInitPos.Click
        Try
            If cDel.dragRow >= 0 And cDel.dragCol >= 0 Then
                ' Example: min 1, maxCol 10, row 2, col 3 gives 1 + 3 + 20 = 24.
                Dim ziel As Integer = cVerf.min + cDel.dragCol + cDel.dragRow * cVerf.maxCol
                ' Mirroring with max 100 and min 1 turns 24 into 100 - 24 + 1 = 77, so the grid
                ' order runs from max down to min.
                If cVerf.spiegeln Then
                    ziel = cVerf.max - ziel + cVerf.min
                End If
                res.resName = "System"
                Dim st As String = res.resStr("Wollen Sie die Teiledaten wirklich löschen ?", "~msg.txt~VerfolgungFrageInitPos")
                Dim dlg As MsgBoxResult = MsgBox(st & vbCrLf & vbCrLf & " Position: " & CStr(ziel), MsgBoxStyle.OkOnly _
                + MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal, Nothing)
                If dlg = MsgBoxResult.Ok Then
                    cVerf.cAds.WriteToPLC(cVerf.plcAnwTeilePos, ziel, False)
                    cVerf.cAds.WriteToPLC(cVerf.plcAnwDelPos, True, False)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Inserts part data at the last pressed cell: it asks for the text in frmInput and sends the
    ''' position, the text and a trigger flag to the PLC.
    ''' </summary>
    Private Sub mnuInsTeil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsTeil.Click
        Try
            Dim st As String
            Dim ziel As Integer
            Dim msg As String = ""

            If cDel.dragRow >= 0 And cDel.dragCol >= 0 Then
                ziel = cVerf.min + cDel.dragCol + cDel.dragRow * cVerf.maxCol
                If cVerf.spiegeln Then
                    ziel = cVerf.max - ziel + cVerf.min
                End If
                res.resName = "System"
                st = res.resStr("Position:", "~msg.txt~VerfolgungInsTeileposition")
                st = st & CStr(ziel) & vbCrLf
                msg = ""
                ' A prompt stored for this menu item replaces the built-in "[Los] [TeileNr]"
                ' prompt.
                msg = resF.getMsgText(mnuInsTeil)
                If msg <> "" Then
                    st = st & msg
                Else
                    res.resName = "System"
                    st = st & res.resStr("Insert Teiledaten (Eingabeformat ""[Los] [TeileNr]"") :", "~msg.txt~VerfolgungInsTeiledaten")
                End If
                Dim frm As New frmInput(st, "", "", "", "", "", "")
                frm.ShowDialog(Me)
                ' The text is read before OK is checked and before the dialog is disposed below.
                st = frm.txtInput1.Text

                If frm.OK Then 'Insert Data
                    ' The trigger flag is written last, after the position and value it refers to.
                    cVerf.cAds.WriteToPLC(cVerf.plcAnwTeilePos, ziel, False)
                    cVerf.cAds.WriteToPLC(cVerf.plcAnwWertEingVal, st, False)
                    cVerf.cAds.WriteToPLC(cVerf.plcAnwWertEing, True, False)
                End If
                frm.Dispose()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same delete sequence as mnuInitPos_Click: position first, then the delete flag.
    ''' </summary>
    Private Sub mnuDelTeil_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If cDel.dragRow >= 0 And cDel.dragCol >= 0 Then
                Dim ziel As Integer = cVerf.min + cDel.dragCol + cDel.dragRow * cVerf.maxCol
                If cVerf.spiegeln Then
                    ziel = cVerf.max - ziel + cVerf.min
                End If
                res.resName = "System"
                Dim st As String = res.resStr("Wollen Sie die Teiledaten wirklich löschen ?", "~msg.txt~VerfolgungFrageInitPos")
                Dim dlg As MsgBoxResult = MsgBox(st & vbCrLf & vbCrLf & " Position: " & CStr(ziel), MsgBoxStyle.OkOnly _
                + MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal, Nothing)
                If dlg = MsgBoxResult.Ok Then 'Insert Data
                    cVerf.cAds.WriteToPLC(cVerf.plcAnwTeilePos, ziel, False)
                    cVerf.cAds.WriteToPLC(cVerf.plcAnwDelPos, True, False)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records the pressed cell in both cDrag (for a possible drag) and a fresh cDel (for the
    ''' context menu); a press outside any cell leaves both at -1, so the menu actions then do
    ''' nothing.
    ''' </summary>
    Private Sub grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseDown
        Try
            cDel = New clsDragGrid
            cDrag.init()
            Dim row As Integer
            Dim col As Integer
            If grid.CellContaining(e.X, e.Y, row, col) Then
                If row >= 0 And col >= 0 Then
                    cDrag.dragRow = row
                    cDrag.dragCol = col
                    cDrag.Drag = False
                    cDrag.ptStartDrag = New Point(e.X, e.Y)
                    cDel.dragRow = row
                    cDel.dragCol = col
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            Dim col As Integer = grid.ColContaining(e.X)
            Dim row As Integer = grid.RowContaining(e.Y)
            If row >= 0 And col >= 0 Then

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Starts the drag once the pointer leaves a small box, about two pixels each way, around the
    ''' press point; small jitter during a click does not count as a drag.
    ''' </summary>
    Private Sub grid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseMove
        If cDrag.dragRow >= 0 And cDrag.dragCol >= 0 Then
            If Not cDrag.ptStartDrag.IsEmpty Then
                ' A zero-size rectangle at the press point, inflated by 2, covers X-2 up to just
                ' below X+2; Contains excludes the right and bottom edges.
                Dim r As New Rectangle(cDrag.ptStartDrag, Size.Empty)
                r.Inflate(2, 2)
                If Not cDrag.Drag AndAlso Not r.Contains(e.X, e.Y) Then
                    cDrag.start()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends a drag: when it is released over a cell different from the start cell, the move is
    ''' offered through ringMove.
    ''' </summary>
    Private Sub grid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseUp


        Try
            If cDrag.Drag Then
                Dim row As Integer
                Dim col As Integer
                If grid.CellContaining(e.X, e.Y, row, col) Then
                    If row >= 0 And col >= 0 Then
                        ' Source and target use the same cell-to-position mapping and the same
                        ' mirroring, so a move between mirrored positions is sent in ring
                        ' numbering.
                        Dim quelle As Integer = cVerf.min + cDrag.dragCol + cDrag.dragRow * cVerf.maxCol
                        Dim ziel As Integer = cVerf.min + col + row * cVerf.maxCol
                        If cVerf.spiegeln Then
                            quelle = cVerf.max - quelle + cVerf.min
                            ziel = cVerf.max - ziel + cVerf.min
                        End If
                        ' Releasing on the start cell sends no command.
                        If Not ziel = quelle Then
                            ringMove(quelle, ziel)

                        End If
                    End If
                End If
                cDrag.init()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        ' Resets the drag state in every case, including after a shown exception or a release
        ' without a drag.
        cDrag.init()
    End Sub

    ''' <summary>
    ''' Leaving the grid cancels any drag in progress, so a release outside the grid never moves
    ''' data.
    ''' </summary>
    Private Sub grid_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.MouseLeave
        Try
            cDrag.init()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grid_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.MouseEnter
        Try
            cDrag.init()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Column width computed by resizeGrid.
    ''' </summary>
    Dim fj As Integer
    ''' <summary>
    ''' cVerf paints every cell; Handled keeps the grid from drawing over it.
    ''' </summary>
    Private Sub grid_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles grid.OwnerDrawCell
        Try
            cVerf.drawVerftext(e)
            e.Handled = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the part details for the double-clicked cell, using the same mapping and mirroring as
    ''' the other actions.
    ''' </summary>
    Private Sub grid_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseDoubleClick
        Try
            Dim rowIndex As Integer
            Dim colIndex As Integer
            If grid.CellContaining(e.X, e.Y, rowIndex, colIndex) Then
                Dim pos As Integer = cVerf.min + colIndex + rowIndex * cVerf.maxCol
                If cVerf.spiegeln Then
                    pos = cVerf.max - pos + cVerf.min
                End If
                ' Shown through a shared form instance held in modConnBuilder, not a new form.
                modConnBuilder.fVerfolgungTeil.showPosTeile(cVerf, pos)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Like the other free menu items, this only writes the unmirrored position of the last pressed
    ''' cell, with no confirmation or flag.
    ''' </summary>
    Private Sub mnuPopUpFrei1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpFrei1.Click
        Try
            If cDel.dragRow >= 0 And cDel.dragCol >= 0 Then
                Dim ziel As Integer = cVerf.min + cDel.dragCol + cDel.dragRow * cVerf.maxCol
                Dim s As String = " "
                If s <> "" Then
                    cVerf.cAds.WriteToPLC(cVerf.plcAnwTeilePos, ziel, False)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes only the position of the last pressed cell, without mirroring.
    ''' </summary>
    Private Sub mnuPopUpFrei2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpFrei2.Click
        Try


            If cDel.dragRow >= 0 And cDel.dragCol >= 0 Then
                Dim ziel As Integer = cVerf.min + cDel.dragCol + cDel.dragRow * cVerf.maxCol
                cVerf.cAds.WriteToPLC(cVerf.plcAnwTeilePos, ziel, False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes only the position of the last pressed cell, without mirroring.
    ''' </summary>
    Private Sub mnuPopUpFrei3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpFrei3.Click
        Try


            If cDel.dragRow >= 0 And cDel.dragCol >= 0 Then
                Dim ziel As Integer = cVerf.min + cDel.dragCol + cDel.dragRow * cVerf.maxCol
                cVerf.cAds.WriteToPLC(cVerf.plcAnwTeilePos, ziel, False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes only the position of the last pressed cell, without mirroring.
    ''' </summary>
    Private Sub mnuPopUpFrei4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpFrei4.Click
        Try


            If cDel.dragRow >= 0 And cDel.dragCol >= 0 Then
                Dim ziel As Integer = cVerf.min + cDel.dragCol + cDel.dragRow * cVerf.maxCol
                cVerf.cAds.WriteToPLC(cVerf.plcAnwTeilePos, ziel, False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes only the position of the last pressed cell, without mirroring.
    ''' </summary>
    Private Sub mnuPopUpFrei5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpFrei5.Click
        Try


            If cDel.dragRow >= 0 And cDel.dragCol >= 0 Then
                Dim ziel As Integer = cVerf.min + cDel.dragCol + cDel.dragRow * cVerf.maxCol
                cVerf.cAds.WriteToPLC(cVerf.plcAnwTeilePos, ziel, False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' After the resources are edited, the form is hidden; the new texts are read when refreshFrm
    ''' next builds the helpers.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            closeIt()
        Catch ex As Exception

        End Try
    End Sub
End Class
