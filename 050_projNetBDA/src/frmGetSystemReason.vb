' Puts up a full-screen grid of stop-reason tiles whenever the PLC raises its SystemReason request
' over ADS, and writes the operator's choice back as the response. init registers callBackReCut on
' the request variable. The callback clears the request and calls showSystemReasonsDialog, which
' rebuilds the tile DataSet from dsUR in createDb and then binds and styles the grid in
' refreshFrm. drawTexte paints each tile from a "#"-separated cell text. A click, a typed reason,
' Escape, Exit, Ende or the close box all end in writeResponse, which writes the text, the ID, the
' pause flags and the Response flag to the PLC. initCap runs on open and on each timer tick while
' the form is visible, and copies the PLC pause bit and the current fault reason into the captions
' and into aktuellerStopGrund, which writeResponse checks before it overwrites a reason.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Data
Imports System.Runtime.InteropServices
Imports System.Math
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain
Imports ProjNetBDA.modBDA
''' <summary>
''' The form is reused between requests: a close by the user only hides it, and
''' showSystemReasonsDialog rebuilds the data and the resource helpers each time.
''' </summary>
Friend Class frmGetSystemReason
    ''' <summary>
    ''' Resource group under which init registers the request connection; init closes this group
    ''' before it adds the connection again.
    ''' </summary>
    Private Const RESNAMEADS As String = "SystemReason"
    Private Const plcVar As String = ".productionConfig.SystemReason"

    Private WithEvents fRes As clsFormRes
    Dim gRes As clsGridRes
    ''' <summary>
    ''' Names both the source table in dsUR and the table built in DS; set to "UserReasons" on each
    ''' open.
    ''' </summary>
    Dim DBTab As String
    ''' <summary>
    ''' Grid data built by createDb, with one cell per tile laid out row by row over maxCol columns.
    ''' </summary>
    Dim DS As DataSet
    ''' <summary>
    ''' Layout size taken from confMaxRow and confMaxCol; createDb lowers maxRow when fewer rows are
    ''' needed, and resizeGrid falls back to 10 rows and 2 columns when either is zero.
    ''' </summary>
    Dim maxRow As Integer
    Dim maxCol As Integer
    ''' <summary>
    ''' Tile numbers run from min (1) to max (the source row count); drawTexte turns a cell position
    ''' into a number in this range.
    ''' </summary>
    Dim min As Integer
    Dim max As Integer
    ''' <summary>
    ''' Pause flags sent to the PLC with every response; initCap loads pauseStart from the PLC, and
    ''' the F5/F6 handlers set both flags directly.
    ''' </summary>
    Dim pauseStart As Boolean
    Dim pauseStop As Boolean

    ''' <summary>
    ''' Set after the operator uses F5 or F6; while it is set, initCap stops following the PLC pause
    ''' bit until it is called with first = True on the next open.
    ''' </summary>
    Dim userPause As Boolean
    ''' <summary>
    ''' Current fault reason read by initCap, already formatted by getReasontext, or empty when the
    ''' PLC reports none.
    ''' </summary>
    Dim aktuellerStopGrund As String

    ''' <summary>
    ''' The empty response becomes either the current reason or "No given Reason" inside
    ''' writeResponse.
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            writeResponse("")
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' An empty response is written on every close, including a user close that is then turned into
    ''' a hide; only other close reasons go on to release gRes and fRes.
    ''' </summary>
    Private Sub frmGetSystemReasons_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            writeResponse("")
        Catch ex As Exception
        End Try
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                '   Wird die Resource vom Programm geschossen , closing auszuführen, sonst nur verstecken
                Me.Hide()
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try
            If gRes IsNot Nothing Then
                gRes.close()
                gRes = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If fRes IsNot Nothing Then
                fRes.close()
                fRes = Nothing
            End If
        Catch ex As Exception
        End Try


    End Sub
#Region "Init Stuff"

    ''' <summary>
    ''' callBackReCut calls this on each PLC request; everything is rebuilt from the current dsUR
    ''' contents, so changes to the reason table show up on the next request.
    ''' </summary>
    Public Sub showSystemReasonsDialog()
        DBTab = "UserReasons"
        ' Both flags start cleared here; initCap(True) inside refreshFrm then reloads pauseStart
        ' from the PLC.
        pauseStart = False
        pauseStop = False
        Try


            maxRow = confMaxRow
            maxCol = confMaxCol

            min = 1
            ' If dsUR or its table is missing, this throws and the error is swallowed, so max
            ' keeps its value from the previous open.
            max = dsUR.Tables(DBTab).Rows.Count

        Catch ex As Exception

        End Try
        Try
            ' The helpers from the previous open are released before refreshFrm creates new ones
            ' for the rebuilt grid.
            If gRes IsNot Nothing Then
                gRes.close()
                gRes = Nothing
            End If
        Catch ex As Exception
        End Try

        Try
            If fRes IsNot Nothing Then
                fRes.close()
                fRes = Nothing
            End If
        Catch ex As Exception
        End Try

        Try
            createDb()
        Catch ex As Exception
        End Try

        Try


            refreshFrm()
            Me.Show()
            Me.WindowState = FormWindowState.Maximized
            ' While resource editing is active, the form is still shown and maximized but is not
            ' brought to the front.
            If app.isResourceEditAktiv = False Then
                Me.BringToFront()


            End If

        Catch ex As Exception
            app.msgBoxComm(ex, Me.Name)
        End Try
    End Sub
#End Region
#Region "refresh Form und die Grid Inhalte"
    Private Sub refreshFrm()
        Try
            grid.DataSource = DS
            grid.DataMember = DBTab

            grid.Rebind(False)
            grid.MultiLineExtendColumns()

            grid.VisualStyle = VisualStyle.Custom
            grid.BackColor = System.Drawing.Color.FloralWhite
            grid.Splits(0).Caption = " "
            grid.Splits(0).CaptionStyle.BackColor = Color.Cyan
            fRes = New clsFormRes(Me, Me.Name, "BDA", Panel1, _
            Nothing, False, Nothing, "", _
            True, 0)
            gRes = New clsGridRes(fRes, Me, grid, "SystemReasons", "BDA", True, True)
            ' With first = True, the pause caption follows the PLC and any operator pause override
            ' from the previous open is cleared.
            initCap(True)

            ' Placeholder height; resizeGrid further down replaces it with a height that fits
            ' maxRow rows.
            grid.RowHeight = 200

            Dim dc As C1DisplayColumn
            ' Every column is owner drawn, so grid_OwnerDrawCell passes each cell to drawTexte;
            ' focus, sizing and filtering are turned off so that a click only picks a tile.
            For Each dc In grid.Splits(0).DisplayColumns

                dc.Width = 200
                dc.MinWidth = 200
                dc.DataColumn.Caption = ""
                dc.Style.HorizontalAlignment = AlignHorzEnum.Center
                dc.Style.VerticalAlignment = AlignVertEnum.Center
                dc.AllowFocus = False
                dc.Frozen = True
                dc.FetchStyle = True
                dc.AllowSizing = False
                dc.FilterButton = False

                dc.OwnerDraw = True
            Next

            grid.LinesPerRow = 2
            grid.DataView = DataViewEnum.Normal


            grid.FlatStyle = FlatModeEnum.Standard
            grid.BorderStyle = BorderStyle.None


            grid.AllowColSelect = False
            grid.AllowAddNew = False

            grid.AllowColMove = False

            grid.AllowDelete = False

            grid.AllowFilter = False

            grid.MultiSelect = MultiSelectEnum.None

            grid.Splits(0).AllowColSelect = False
            grid.Splits(0).AllowColMove = False
            grid.Splits(0).AllowFocus = False

            grid.Splits(0).AllowHorizontalSizing = False
            grid.Splits(0).AllowRowSelect = False
            grid.Splits(0).AllowRowSizing = RowSizingEnum.None
            grid.Splits(0).AllowVerticalSizing = False

            resizeGrid()

            grid.FetchRowStyles = False
            grid.AllowColMove = False

            ' The sub-function names given here are the keys matched in Fres_evUserFkt; F1 is
            ' registered under BDA-UserReason, which is why that handler accepts both function
            ' names.
            fRes.setFktButtonText(Keys.F12, 0, "Ende", getFktImage("Ende"), "BDA-SystemReason", "Ende", False)
            fRes.setFktButtonText(Keys.F1, 0, "Neuer Stopgrund", getFktImage("Plus"), "BDA-UserReason", "NeuerGrund", False)


            fRes.setFktButtonText(Keys.F5, 0, "Pause Start", getFktImage("PauseStart"), "BDA-SystemReason", "PauseStart", False)
            fRes.setFktButtonText(Keys.F6, 0, "Pause Ende", getFktImage("PauseStop"), "BDA-SystemReason", "PauseEnde", False)

            fRes.setFktButtonText(Keys.F8, 0, "Page UP", getFktImage("PageUp"), "BDA-SystemReason", "GridMovePageUp", False)
            fRes.setFktButtonText(Keys.F9, 0, "Page Down", getFktImage("PageDown"), "BDA-SystemReason", "GridMovePageDown", False)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Fres_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles fRes.evUserFkt
        Static ar As New Collection

        Try
            ' Only the release of a button or key acts, so each press is handled once.
            If Not e.buttonUp Then Exit Sub
        Catch ex As Exception
        End Try


        Try
            If e.fktName = "BDA-SystemReason" OrElse e.fktName = "BDA-UserReason" Then
                Select Case e.subFktName
                    Case "Show"

                    Case "Ende"

                        ' Hide does not raise FormClosing, so the response is written here as in
                        ' Exit, Escape and the close box.
                        writeResponse("")
                        Me.Hide()
                    Case "NeuerGrund"
                        neuerGrund()

                    Case "ReasonEnd"

                        ' Ends the reason in the PLC without answering the request or hiding the
                        ' form.
                        endReason()

                    Case "PauseStart"
                        setPauseStart()

                    Case "PauseEnde"
                        setPauseStop()

                    Case "GridMovePageDown"
                        doGridfunc(e)


                    Case "GridMovePageUp"
                        doGridfunc(e)

                End Select
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Moves the current grid row by the named step; any exception from a row assignment is
    ''' swallowed.
    ''' </summary>
    Friend Sub doGridfunc(ByVal e As clsFormRes.evUserFktArgs)
        Dim nextRow As Integer
        With Me.grid
            Try

                Select Case e.subFktName

                    Case "GridMovePageDown"
                        Me.grid.Focus()
                        ' nextRow holds the wanted target; if the grid stored a different row, one
                        ' more row step is tried.
                        nextRow = .Row + .VisibleRows
                        .Row = .Row + .VisibleRows

                        If nextRow <> .Row Then
                            .Row = .Row + 1
                        End If

                    Case "GridMovePageUp"
                        .Focus()
                        ' With 5 visible rows, row 3 goes to 0 and row 7 goes to 2, so the row
                        ' never goes below zero.
                        If .Row < .VisibleRows Then
                            .Row = 0
                        Else
                            .Row = .Row - .VisibleRows
                        End If

                    Case "GridMoveNext"
                        .Focus()
                        .Row = .Row + 1

                    Case "GridMovePrevius"
                        .Focus()
                        .Row = .Row - 1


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

#End Region
    'Sorgt das im Grid die massen und breiten passen
    Private Sub resizeGrid()
        Static w As Integer
        Try
            ' Falls back to the config sizes and then to 10 rows and 2 columns, so the divisions
            ' below never divide by zero.
            If maxRow = 0 Then maxRow = confMaxRow


            If maxRow = 0 Then maxRow = 10
            If maxCol = 0 Then maxCol = confMaxCol
            If maxCol = 0 Then maxCol = 2

            Dim dist As Integer

            dist = 2 * maxRow
            ' Each row gets an equal share of the height left after both captions and a 2-pixel
            ' gap per row: height 800, top 0, captions 30 and 20 and 5 rows give (800 - 50 - 10) /
            ' 5 = 148.
            grid.RowHeight = CInt((grid.Height - grid.Top - grid.CaptionHeight - grid.Splits(0).ColumnCaptionHeight - dist) / maxRow)

            ' Multiplication binds first, so this is the divider width times the number of
            ' columns, minus one.
            dist = grid.SplitDividerSize.Width * maxCol - 1

            ' Columns share the width left after the record selector, a scroll-bar allowance and
            ' the dividers: width 1000, left 0, selector 20, bar 17, dist 3 and 2 columns give 960
            ' / 2 = 480.
            w = CInt((grid.Width - grid.Left - grid.Splits(0).RecordSelectorWidth - grid.HScrollBar.Height - dist) / maxCol)
            For Each dc As C1DisplayColumn In grid.Splits(0).DisplayColumns
                dc.Width = w
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseDown
        Dim mtxt As String = ""
        Try
            Dim col As Integer
            Dim row As Integer

            grid.CellContaining(e.X, e.Y, row, col)
            ' Clicks for which the row or the column came back negative are ignored.
            If col >= 0 And row >= 0 Then
                grid.Row = row
                grid.Col = col
                mtxt = ""
                ' The raw cell text, e.g. "3 A#B#17", goes to writeResponse, which takes the ID
                ' from it and formats the text.
                mtxt = grid.Item(row, col).ToString
                Try
                    writeResponse(mtxt)

                Catch ex As Exception

                End Try

                Me.Hide()

            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub grid_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles grid.OwnerDrawCell
        Try
            drawTexte(e)

        Catch ex As Exception

        End Try
    End Sub
    'Initialisieren der ADS-Verbindung
    Public Sub init()
        Try
            'Before new references are added to server iteslf
            'A resource group should be closed at first
            'The resource string is given as parameter
            'All clients reference their considered resource
            'After releasing all references to this resource the server
            'closes the resource.
            cADS.close(RESNAMEADS)
            'Connection to PLC-Counter
            cADS.addConnect(".productionConfig.SystemReason.Request", _
            "GetSystemReason", 1, RESNAMEADS, _
            AddressOf callBackReCut)
        Catch ex As Exception
        End Try
    End Sub
    'Callfunktion nach dem die PLC was gemacht hat/wenn sich was ändert
    Function callBackReCut(ByVal userHdl As Integer, _
    ByVal Data As Object) As Integer
        callBackReCut = 0
        Try
            ' Handle 1 is the user handle passed in init for the Request variable; the request is
            ' reset to False before the dialog is built, and a false value does nothing.
            If userHdl = 1 Then
                If Data Then

                    cADS.WriteToPLC(".productionConfig.SystemReason.Request", False, False)
                    showSystemReasonsDialog()

                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    'Text als Antwort an die PLC
    Private Sub mnuOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim s As String = ""
        Try


            writeResponse(s)
        Catch ex As Exception

        End Try
    End Sub
    'Datensatz für die Antwort an die PLC erstellen
    Private Sub writeResponse(ByVal s As String)
        ' s is a tile text of the form "<n> <idText>#<msgText>#<MsgId>", a typed reason, or empty.
        ' Only with exactly three parts is the last part taken as the ID: "3 A#B#17" gives ID 17
        ' and text "3 A: B". Anything else gets ID 99, and so does the current reason when the
        ' operator declines to overwrite it (its own ID is not known here).
        Dim sVal() As String
        ' 99 marks a reason whose ID is not known, and 100 further down marks that no reason was
        ' given.
        Dim reasonId As Integer = 99
        Try

            Dim result As MsgBoxResult = MsgBoxResult.No
            If s <> "" Then
                sVal = s.Split("#"c)
                If sVal.GetUpperBound(0) = 2 Then
                    reasonId = CInt(sVal(2))
                Else
                    reasonId = 99
                End If

                s = getReasontext(s)
                If aktuellerStopGrund <> "" Then
                    If aktuellerStopGrund <> s Then
                        ' The operator is asked only when a different reason is already active;
                        ' with no current reason, or the same one, no dialog appears and result
                        ' stays No.
                        result = app.MsgBoxModal(Me, app.resStr("Alten Stopgrund überschreiben ?") + vbCrLf + vbCrLf + _
                                app.resStr("Alt:") + " " + _
                                aktuellerStopGrund + vbCrLf + _
                                app.resStr("Neu:") + " " + _
                                s, app.resStr("Überschreiben?"))

                        If result = MsgBoxResult.Cancel Then
                            result = MsgBoxResult.No

                        End If
                        If result = MsgBoxResult.No Then reasonId = 99
                    End If

                End If
            End If

            Try
                ' ReasonEnd is written True only when the dialog returned something other than No
                ' or Cancel; in every other case, including a first reason with none active, it is
                ' written False.
                If result = MsgBoxResult.No Then
                    ' On No the active reason is sent again; with no active reason the new text is
                    ' kept.
                    If aktuellerStopGrund <> "" Then
                        s = aktuellerStopGrund

                    End If
                    cADS.WriteToPLC(".productionConfig.ReasonEnd", False, False)
                Else
                    cADS.WriteToPLC(".productionConfig.ReasonEnd", True, False)
                End If

            Catch ex As Exception
            End Try

            ' In each branch Response is the last write, after the text, the ID and both pause
            ' flags.
            If s <> "" Then
                'Alles moegliche in die PLC schreiben
                cADS.WriteToPLC(".productionConfig.SystemReason.MsgText", s, False)
                cADS.WriteToPLC(".productionConfig.SystemReason.MsgID", reasonId, False)
                cADS.WriteToPLC(".productionConfig.PauseStart", pauseStart, False)
                cADS.WriteToPLC(".productionConfig.PauseStop", pauseStop, False)
                cADS.WriteToPLC(".productionConfig.SystemReason.Response", True, False)
            Else
                cADS.WriteToPLC(".productionConfig.SystemReason.MsgText", app.resStr("No given Reason"), False)
                cADS.WriteToPLC(".productionConfig.SystemReason.MsgID", 100, False)
                cADS.WriteToPLC(".productionConfig.PauseStart", pauseStart, False)
                cADS.WriteToPLC(".productionConfig.PauseStop", pauseStop, False)
                cADS.WriteToPLC(".productionConfig.SystemReason.Response", True, False)

            End If
        Catch ex As Exception
            ' Fallback after any failure above: the same fields are written, but the text is not
            ' localized.
            Try
                'Alles moegliche in die PLC schreiben
                cADS.WriteToPLC(".productionConfig.SystemReason.MsgText", "No given Reason", False)
                cADS.WriteToPLC(".productionConfig.SystemReason.MsgID", 100, False)
                cADS.WriteToPLC(".productionConfig.PauseStart", pauseStart, False)
                cADS.WriteToPLC(".productionConfig.PauseStop", pauseStop, False)
                cADS.WriteToPLC(".productionConfig.SystemReason.Response", True, False)
            Catch ex1 As Exception
            End Try

        End Try
    End Sub

#Region "DB für das Grid"
    'Erstellt eine Tabelle bzw inhalte für den Grid
    Private Sub createDb()
        Try

            Dim col As DataColumn
            Dim tab As DataTable
            Dim mKey(0) As DataColumn
            Dim r As Integer
            Dim c As Integer
            Dim rowCount As Integer
            Dim row As DataRow
            Dim strText As String
            Dim s As String
            Dim nr As Integer
            DS = New DataSet("DataSet")

            tab = New DataTable(DBTab)
            If maxCol = 0 Then maxCol = 2
            For c = 0 To maxCol - 1
                ' Str puts a leading space before non-negative numbers, so the columns are named "
                ' 0", " 1" and so on; cells are addressed by index, not by name.
                col = New DataColumn(Str(c))
                tab.Columns.Add(col)
            Next

            DS.Tables.Add(tab)
            ' Number of tiles, since min is 1 and max is the source row count.
            rowCount = max - min + 1

            ' Grid rows needed for that many tiles: 7 tiles in 3 columns give CInt(2.33 + 0.5) = 3
            ' rows, and the empty cells left over are not drawn as tiles.
            rowCount = CInt(rowCount / maxCol + 0.5)

            ' When fewer rows are needed than configured, maxRow shrinks so that resizeGrid lets
            ' the existing rows fill the height.
            If rowCount < maxRow Then
                maxRow = rowCount
            End If
            'Datensätze anlegen
            For r = 0 To rowCount - 1
                row = tab.NewRow
                tab.Rows.Add(row)
            Next
            'Datensätze anlegen
            Dim cp As Integer
            cp = 0
            rowCount = 0

            ' Fills the cells row by row: with 3 columns, source index 4 wraps to grid row 1,
            ' column 1.
            For r = 0 To dsUR.Tables(DBTab).Rows.Count - 1

                If cp >= maxCol Then
                    cp = 0
                    rowCount = rowCount + 1
                End If

                row = DS.Tables(DBTab).Rows(rowCount)

                Try
                    nr = 0
                    ' A missing or non-numeric MsgId, or a failed lookup in colIDUR, empties both
                    ' texts; nr keeps what was parsed, or 0 if parsing failed.
                    nr = CInt(dsUR.Tables(DBTab).Rows(r).Item("MsgId").ToString)
                    s = ""
                    s = CStr(colIDUR.Item(nr.ToString))
                    If s <> "" Then
                        s = app.resStr(s, clsResourceKeys.cellText)
                    End If
                    strText = ""
                    strText = (dsUR.Tables(DBTab).Rows(r).Item("MsgText").ToString)
                    If strText <> "" Then
                        strText = app.resStr(strText, clsResourceKeys.cellText)
                    End If
                Catch ex As Exception
                    s = ""
                    strText = ""
                End Try

                ' The leading number is r + 1, so tiles count from 1 in source order; the part
                ' after the last "#" is the ID that writeResponse reads back.
                row.Item(cp) = ((r + 1).ToString & " " & s & "#" & strText & "#" & nr.ToString)


                cp = cp + 1


            Next
        Catch ex As Exception
            app.msgBoxComm(ex, "Error create DataSet")
        End Try
    End Sub
#End Region
    'Zeichnet die Inhalte auf das C1Grid
    Public Sub drawTexte(ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs)
        Dim brush As Brush
        Dim sf As New StringFormat

        Dim gtPoint1 As Point
        Dim gtPoint2 As Point
        Dim gtBrush As System.Drawing.Drawing2D.LinearGradientBrush
        Dim rect As RectangleF
        Dim strText As String
        Dim nr As Integer
        Dim colD As C1DisplayColumn
        Dim fontCaption As Font
        Dim sze As SizeF
        Dim v() As String
        Dim col As Color
        Dim lbl As String
        Try

            colD = grid.Splits(0).DisplayColumns.Item(e.Col)

            ' Tile number from the cell position: row 1, column 0 with 3 columns and min 1 gives
            ' 4. For cells past max, Exit Sub also skips e.Handled, so the grid paints them
            ' itself.
            nr = e.Row * maxCol + e.Col + min
            If nr > max Then
                Exit Sub
            End If
            strText = colD.DataColumn.CellText(e.Row)
            v = strText.Split("#")
            ' Texts from createDb have three parts: the label is the part before the first "#"
            ' (e.g. "3 A") and the body is the message text. One- and two-part texts use the tile
            ' number as the label when none is given.
            Select Case v.GetUpperBound(0)
                Case 0
                    strText = v(0)
                    col = Color.Yellow
                    lbl = nr

                Case 1
                    strText = v(1)
                    col = Color.Yellow
                    lbl = v(0)
                    If lbl <> "" Then

                    Else
                        lbl = nr
                    End If
                Case Else
                    strText = v(1)
                    If strText <> "" Then
                        strText = app.resStr(strText, clsResourceKeys.cellText)
                    End If

                    col = Color.Yellow
                    lbl = v(0)
                    If lbl <> "" Then

                    Else
                        lbl = nr
                    End If
            End Select

            'Konturlinien zeichnen
            gtPoint1 = New Point(0, e.CellRect.Y)
            gtPoint2 = New Point(0, e.CellRect.Bottom)
            ' Vertical gradient from the tile colour at the top of the cell to white at the
            ' bottom.
            gtBrush = New System.Drawing.Drawing2D.LinearGradientBrush(gtPoint1, gtPoint2, col, Color.White)
            rect = New RectangleF(e.CellRect.X, e.CellRect.Y, e.CellRect.Width, CSng(e.CellRect.Height))
            e.Graphics.FillRectangle(gtBrush, e.CellRect)
            gtBrush.Dispose()

            ' Raised 3D edge, since sunken is False.
            DrawGridBorder(e.Graphics, e.CellRect, BorderStyle.Fixed3D, False)

            ' Small bold label in the top-left corner, one line high and not wrapped.
            fontCaption = New Font(colD.Style.Font.FontFamily.Name, 7.8, FontStyle.Bold)
            sze = e.Graphics.MeasureString("1", fontCaption)


            sze.Height = sze.Height + 1
            rect = New RectangleF(e.CellRect.X + 3, e.CellRect.Y + 3, e.CellRect.Width - 6, sze.Height)
            sf.Alignment = StringAlignment.Near
            sf.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip



            brush = New SolidBrush(Color.DarkBlue)
            e.Graphics.DrawString(lbl, fontCaption, brush, rect, sf)
            brush.Dispose()
            ' The body area starts below the label line plus a 4-pixel gap.
            sze.Height = sze.Height + 4

            'Zellen Inhalt anzeigen
            fontCaption.Dispose()
            fontCaption = Nothing

            ' The body text uses the configured font size and is centred on one line in the rest
            ' of the cell.
            fontCaption = New Font(e.Style.Font.FontFamily.Name, CSng(confFontSize))

            rect = New RectangleF(e.CellRect.X, e.CellRect.Y + sze.Height, e.CellRect.Width, e.CellRect.Height - sze.Height)
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            sf.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
            sze = New SizeF(rect.Width, rect.Height)


            brush = New SolidBrush(ContrastColor(col))

            If fontCaption Is Nothing Then
                e.Graphics.DrawString(strText, e.Style.Font, brush, rect, sf)
            Else
                e.Graphics.DrawString(strText, fontCaption, brush, rect, sf)
                fontCaption.Dispose()
            End If
            fontCaption = Nothing

            brush.Dispose()
        Catch ex As Exception

        End Try
        ' Marks the cell as painted so the grid draws nothing over it; this line is also reached
        ' after an exception during drawing.
        e.Handled = True
    End Sub
    Private Sub DrawGridBorder(ByVal gr As Graphics, ByVal rect As Rectangle, _
  ByVal border_style As BorderStyle, Optional ByVal sunken As Boolean = True)

        ' FixedSingle draws a one-pixel box, Fixed3D draws a two-pixel edge, and any other style
        ' draws nothing.
        Select Case border_style

            Case BorderStyle.FixedSingle
                ' Draw a simple border.
                rect.Width -= 1
                rect.Height -= 1
                gr.DrawRectangle(Pens.Black, rect)

            Case BorderStyle.Fixed3D
                ' Draw the border.
                Dim clrs() As Color
                ' Get the colors for drawing the edges.
                If sunken Then
                    ' Sunken puts the dark colours on the top and left edges; raised, as drawTexte
                    ' uses it, puts the light colours there and the dark ones on the bottom and
                    ' right.
                    clrs = New Color() {SystemColorsControlDark, SystemColorsControlDarkDark, SystemColorsControlLightLight, SystemColorsControlLight}
                Else
                    clrs = New Color() {SystemColorsControlLightLight, SystemColorsControlLight, SystemColorsControlDark, SystemColorsControlDarkDark}
                End If
                ' Draw the top, left edges.
                Dim the_pen As New Pen(clrs(0))
                gr.DrawLine(the_pen, rect.X, _
                            rect.Y + rect.Height - 1, rect.X, rect.Y)
                gr.DrawLine(the_pen, rect.X, rect.Y, _
                            rect.X + rect.Width - 1, rect.Y)
                ' Draw the inner top, left edges.
                the_pen.Dispose()
                the_pen = New Pen(clrs(1))
                gr.DrawLine(the_pen, rect.X + 1, _
                            rect.Y + rect.Height - 2, rect.X + 1, rect.Y + 1)
                gr.DrawLine(the_pen, rect.X + 1, rect.Y + 1, _
                            rect.X + rect.Width - 2, rect.Y + 1)
                ' Draw the bottom, right edges.
                the_pen.Dispose()
                the_pen = New Pen(clrs(2))
                gr.DrawLine(the_pen, rect.X, rect.Y + rect.Height - 1, _
                            rect.X + rect.Width - 1, rect.Y + rect.Height - 1)
                gr.DrawLine(the_pen, rect.X + rect.Width - 1, _
                            rect.Y + rect.Height - 1, rect.X + rect.Width - 1, rect.Y)
                ' Draw the inner bottom, right edges.
                the_pen.Dispose()
                the_pen = New Pen(clrs(3))
                gr.DrawLine(the_pen, rect.X + 1, rect.Y + rect.Height - 2, _
                            rect.X + rect.Width - 2, rect.Y + rect.Height - 2)
                gr.DrawLine(the_pen, rect.X + rect.Width - 2, _
                            rect.Y + rect.Height - 2, rect.X + rect.Width - 2, rect.Y + 1)
                the_pen.Dispose()

        End Select
    End Sub
#Region "abfragen und im Kopf anzeigen"
    'Zum Kopf Tastatur abfangen
    Private Sub frmGetSystemReason_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            ' Escape answers the PLC with an empty response and hides the form, like Exit.
            If e.KeyCode = Keys.Escape Then
                Try
                    Try
                        e.Handled = True
                        writeResponse("")
                        Me.Hide()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmGetSystemReason_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Recomputes the row heights and column widths for the new form size.
            resizeGrid()


        Catch ex As Exception

        End Try
    End Sub

    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        Try
            ' The captions and aktuellerStopGrund are kept current only while the dialog is
            ' visible.
            If Me.Visible = True Then
                initCap()

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Formats seconds as h:mm:ss, m:ss or :ss, with a leading minus for negative input, then pads
    ''' short results on the left. 3725 gives "1:02:05" after 2 spaces, 125 gives "2:05" after 6, 45
    ''' gives ":45" after 8, and 0 gives 12 spaces only.
    ''' </summary>
    Public Function formatDuration(ByVal sec As Integer) As String
        Dim ret As String = "0"
        Try

            Dim str As String = ""
            Dim h As String = ""

            If sec < 0 Then
                sec = sec * (-1)
                str = "-"
            End If
            h = ""
            Dim r As Integer

            r = sec \ 3600
            If r > 0 Then
                h = CStr(r) & ":"
                sec = sec Mod 3600
            End If

            r = sec \ 60
            If r > 0 Then
                sec = sec Mod 60
            End If

            If h = "" Then
                If r > 0 Then
                    h = CStr(r) & ":"
                End If

            Else
                h = h & Format(r, "00") & ":"
            End If

            If h = "" Then
                If sec > 0 Then
                    h = h & ":" & Format(sec, "00")
                End If
            Else
                h = h & Format(sec, "00")
            End If

            h = str & h


            If h.Length < 8 Then
                ' Pads with 1.5 spaces per missing character, rounded by CInt; at most 12 of the
                ' 18 available spaces are ever used.
                h = "                  ".Substring(0, CInt((8 - h.Length) * 1.5)) & h
            End If

            ret = h
        Catch ex As Exception
            ret = "0"
        End Try
        Return ret
    End Function

    Private Sub initCap(Optional ByVal first As Boolean = False)
        ' lastPause keeps the last PLC pause bit across calls and across openings of the dialog.
        Static lastPause As Boolean

        Try

            ' Default caption, replaced by the fault-reason caption further down when the PLC
            ' reads succeed.
            grid.Caption = app.resStr("BDA", "~grid.cap~SystemReasons")

        Catch ex As Exception

        End Try
        Try


            Dim p As Boolean
            p = False

            cADS.ReadFromPLC(".productionConfig.Pause", p, False)

            ' Follows the PLC pause bit on the first call after opening, or when the bit changed
            ' and the operator has not used F5/F6. userPause is cleared only in this branch, so
            ' the operator's choice stays until the next first call.
            If first OrElse (p <> lastPause AndAlso Not userPause) Then
                lastPause = p
                pauseStart = p
                pauseStop = False

                If pauseStart Then
                    grid.Splits(0).Caption = app.resStr("Pause", "~grid.cap~Pause")
                    grid.Splits(0).CaptionStyle.BackColor = Color.Red

                Else
                    grid.Splits(0).Caption = " "
                    grid.Splits(0).CaptionStyle.BackColor = Color.Cyan

                End If
                userPause = False
            End If

        Catch ex As Exception

        End Try

        Try


            Dim txt As String = ""
            Dim dur As Integer
            Dim sTime As String = Nothing
            dur = 0

            ' The duration is in seconds, as formatDuration expects; an empty fault text means
            ' that no stop reason is active.
            cADS.ReadFromPLC(".productionConfig.ReasonFaultText", txt, False)
            cADS.ReadFromPLC(".productionConfig.ReasonFaultDuration", dur, False)
            cADS.ReadFromPLC(".productionConfig.ReasonFaultStartTime", sTime, False)
            If txt <> "" Then
                txt = getReasontext(txt)
                grid.Caption = txt & "    " & app.resStr("Begin:") & sTime & "    " & app.resStr("Dauer:") & formatDuration(dur)
                grid.CaptionStyle.BackColor = Color.LawnGreen

            Else
                grid.Caption = app.resStr("Kein Stoppgrund angegeben!")
                grid.CaptionStyle.BackColor = Color.SkyBlue

            End If

            ' Stored already formatted, so writeResponse can compare it directly with the
            ' formatted new reason.
            aktuellerStopGrund = txt
        Catch ex As Exception

        End Try

    End Sub
    Private Sub setPauseStart()
        Try
            ' These flags go to the PLC with the next response; userPause keeps initCap from
            ' resetting them from the PLC pause bit.
            pauseStart = True
            pauseStop = False
            grid.Splits(0).Caption = app.resStr("Pause", "~grid.cap~Pause")
            grid.Splits(0).CaptionStyle.BackColor = Color.Red
            userPause = True
        Catch ex As Exception
        End Try
        Try
            clsBDA.PauseStart()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub setPauseStop()
        Try
            ' Same as setPauseStart with the flags reversed and a green Pause Ende caption.
            pauseStart = False
            pauseStop = True
            grid.Splits(0).Caption = app.resStr("Pause Ende", "~grid.cap~PauseEnd")
            grid.Splits(0).CaptionStyle.BackColor = Color.Green
            userPause = True
        Catch ex As Exception
        End Try
        Try
            clsBDA.PauseStop()
        Catch ex As Exception
        End Try
    End Sub

#End Region
    Private Sub endReason()
        Try
            cADS.WriteToPLC(".productionConfig.ReasonEnd", True, False)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub neuerGrund()
        Dim s As String = ""
        Try
            s = aktuellerStopGrund
            ' The input box starts with the current reason; Cancel or an empty text sends nothing
            ' and leaves the form open.
            Dim r As MsgBoxResult = app.inputBoxModal(Me, app.resStr("Neuer Grund:"), s, app.resStr("Stopgrund"))
            If r = MsgBoxResult.Ok Then
                If s <> "" Then
                    ' After getReasontext the typed text contains no "#" (e.g. "a#b" becomes "a:
                    ' b"), so writeResponse always sends it with ID 99.
                    s = getReasontext(s)
                    writeResponse(s)
                    Me.Hide()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist erforderlich für den Designer.
        InitializeComponent()

        Try
            ' Each text that the form looks up later is requested once here, and the results are
            ' not used.
            app.resStr("Alten Stopgrund überschreiben ?")
            app.resStr("Neuer Grund:")
            app.resStr("Stopgrund")
            app.resStr("Pause Ende", "~grid.cap~PauseEnd")
            app.resStr("Pause", "~grid.cap~Pause")
            app.resStr("Kein Stoppgrund angegeben!")
            app.resStr("Begin:")
            app.resStr("Dauer:")
            app.resStr("Alt:")
            app.resStr("Neu:")
            app.resStr("Überschreiben?")
            app.resStr("No given Reason")
            app.resStr("BDA", "~grid.cap~SystemReasons")


            app.WriteStyleIconInfoToCtrlTag(mnuExit, _
                projStyleIcons.StyleIcons.DefIconNames.Exit_Quit, -1)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Turns a "#"-separated text into "first: second" and drops anything after the second "#";
    ''' text without "#" comes back unchanged. Returns an Object holding a String, which callers
    ''' assign to strings under Option Strict Off.
    ''' </summary>
    Private Function getReasontext(ByVal s As String) As Object
        Dim sVal() As String
        Dim ret As Object
        ret = s
        Try


            sVal = s.Split("#"c)
            Select Case sVal.GetUpperBound(0)
                Case 0
                    ret = sVal(0)
                Case Else
                    ret = sVal(0) & ": " & sVal(1)

            End Select

        Catch ex As Exception

        End Try
        Return ret
    End Function

    Private Sub fRes_refreshFormAfterEdit() Handles fRes.refreshFormAfterEdit
        Try
            ' After a resource edit the captions are rebuilt without first, so the operator's
            ' pause choice is kept.
            initCap()
        Catch ex As Exception

        End Try

    End Sub
End Class
