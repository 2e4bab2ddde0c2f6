' Shows two read-only grids of error messages produced outside this form: the current list and a
' history, each loaded from an XML file under errorPath\XML. The constructor builds the table
' schema. showErrorList sets the file paths and shows the form, and Load binds and styles both
' grids. While the form is visible, tmrRefresh starts the BackgroundWorker, whose DoWork marshals
' readData onto the UI thread; readData reloads a file only when its last write time has changed.
' RunWorkerCompleted then calls updateCap to rewrite the captions. A close by the user is
' cancelled and the form is hidden, so the same instance and its tables are reused on the next
' show.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports C1.Win.C1TrueDBGrid


Friend Class frmExternErrorList
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Last write time of the current-list file as a string, compared in readData to skip reloading
    ''' an unchanged file. An empty value means nothing is loaded yet, which also makes the caption
    ''' time prefix in updateCap fail and be left out.
    ''' </summary>
    Private lastAccessErr As String = ""
    ''' <summary>
    ''' Same role as lastAccessErr, for the history file.
    ''' </summary>
    Private lastAccessHist As String = ""
    ''' <summary>
    ''' Folder under which readData looks for XML\CurrendErrList.xml and XML\CurrendErrListHist.xml.
    ''' It must be set before showErrorList is called, because the paths are built there.
    ''' </summary>
    Public errorPath As String
    ''' <summary>
    ''' Used as the window title and appended to the resource keys, so each error source keeps its
    ''' own layout and function-key settings.
    ''' </summary>
    Public errorName As String
    Private errorFile As String
    Private errorFileHist As String
    Private errDS As DataSet
    Private errDSView As DataView
    ''' <summary>
    ''' Current-list table, and the table the main grid is bound to through errDSView. readData
    ''' clears and refills it.
    ''' </summary>
    Friend errTbl As DataTable
    ''' <summary>
    ''' History table in the cloned DataSet, bound to gridHist through errDSHistView.
    ''' </summary>
    Friend errTblHist As DataTable
    Private errDSHist As DataSet
    Private errDSHistView As DataView

    ''' <summary>
    ''' Form resource object that owns the function-key panel. Its evUserFkt and
    ''' refreshFormAfterEdit events are handled below.
    ''' </summary>
    Private WithEvents resF As clsFormRes
    Private resG As clsGridRes
    ''' <summary>
    ''' Display-column index of "Prior" in the main grid, computed in Load. grid_FetchRowStyle reads
    ''' the priority with it for every row.
    ''' </summary>
    Private col As Integer
    ''' <summary>
    ''' Same as col, for gridHist.
    ''' </summary>
    Private colHist As Integer
    Private resGHist As clsGridRes
    ''' <summary>
    ''' Images loaded for the Picture column, keyed by full file path. The Disposed handler empties
    ''' it.
    ''' </summary>
    Private picCache As New Dictionary(Of String, Image)

    Private Sub frmExternErrorList_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            clearImageCache(picCache)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Builds the DataSet schema before any grid is bound, so Load can bind to the views straight
    ''' away. A failure is swallowed and leaves errDS Nothing.
    ''' </summary>
    Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
        Try
            createErrDb()
        Catch e As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Both file paths are derived here, so changing errorPath afterwards has no effect until this
    ''' is called again. Until then errorFile is Nothing, File.Exists returns False, and readData
    ''' shows the placeholder row.
    ''' </summary>
    Sub showErrorList()
        Try
            errorFile = errorPath & "\XML\CurrendErrList.xml"
            errorFileHist = errorPath & "\XML\CurrendErrListHist.xml"
            Me.Show()
        Catch e As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Persists both grid layouts before hiding. The form itself stays alive for the next show.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            If resG IsNot Nothing Then resG.Save()
            If resGHist IsNot Nothing Then resGHist.Save()
        Catch ex As Exception

        End Try
        Try
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub
    '''''''''''''''''''''Klasse Formular''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub initCap()
        ' Re-applies the language-dependent parts that can change while the form is hidden:
        ' whether the German column is shown, and the Date caption. It then refreshes the captions
        ' through updateCap. Each step has its own Try, so one missing column does not stop the
        ' others.
        Try
            Try
                ' The German column is hidden when the UI language is already German, presumably
                ' because it would duplicate Meldetext.
                If aktLanguageStr = "German" Then
                    Me.grid.Splits(0).DisplayColumns("German").Visible = False
                Else
                    Me.grid.Splits(0).DisplayColumns("German").Visible = True
                End If
            Catch ex As Exception

            End Try
            Try
                If aktLanguageStr = "German" Then
                    Me.gridHist.Splits(0).DisplayColumns("German").Visible = False
                Else
                    Me.gridHist.Splits(0).DisplayColumns("German").Visible = True
                End If
            Catch ex As Exception

            End Try


            Try
                grid.Columns("Date").Caption = resG.GetColCaptionText("Date", "Time")
            Catch ex As Exception

            End Try
            Try
                ' The history Date caption is read from resG, the main grid's resource object, so
                ' both grids show the same text.
                gridHist.Columns("Date").Caption = resG.GetColCaptionText("Date", "Time")
            Catch ex As Exception

            End Try
            updateCap()

        Catch e As Exception

        End Try
    End Sub

    Private Sub frmErrorList_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ' Static guard against re-entry: if initCap causes another Activated event while it runs,
        ' that nested call returns at once.
        Static doing As Boolean = False

        If doing = True Then Exit Sub
        doing = True
        Try

            initCap()

        Catch ex As Exception

        End Try
        doing = False
    End Sub

    Private Sub frmExternErrorList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A close by the user is cancelled, the layouts are saved and the form is hidden. Only
            ' other close reasons fall through to stopping the worker and releasing the resource
            ' objects below.
            If e.CloseReason = CloseReason.UserClosing Then

                '' Cancel the Closing event from closing the form.
                e.Cancel = True
                resG.Save()
                resGHist.Save()
                Me.Hide()
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try
            ' Cancellation has to be enabled before CancelAsync can be called. A run already in
            ' progress still finishes, and readErrorList checks CancellationPending only before it
            ' invokes readData.
            work.WorkerSupportsCancellation = True
            work.CancelAsync()
            work.Dispose()
        Catch ex As Exception

        End Try


        Try

            resG.close()
            resG = Nothing
            If resGHist IsNot Nothing Then
                resGHist.close()
                resGHist = Nothing
            End If
            resF.close()
            resF = Nothing
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmErrorList_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Hide()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Configures both grids. Any resource objects left from an earlier load are closed first, so
    ''' that the new ones built here register against the current controls. Both grids are bound
    ''' before styling because DisplayColumns are looked up by name and exist only after Rebind.
    ''' </summary>
    Private Sub frmErrorList_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Try
            Try
                If Not (resF Is Nothing) Then
                    resF.close()
                    resF = Nothing
                End If
            Catch ex As Exception

            End Try
            Try
                If Not (resG Is Nothing) Then
                    resG.close()
                    resG = Nothing
                End If
            Catch ex As Exception

            End Try
            Try
                If Not (resGHist Is Nothing) Then
                    resGHist.close()
                    resGHist = Nothing
                End If
            Catch ex As Exception

            End Try

            Try
                Me.grid.DataSource = dataSource()
                Me.grid.DataMember = dataMember()
                Me.grid.Rebind(False)
            Catch ex As Exception

            End Try
            Try
                gridHist.DataSource = dataSourceHist()
                gridHist.DataMember = dataMemberHist()
                Me.gridHist.Rebind(False)
            Catch ex As Exception

            End Try

            ' Main-grid styling: red caption gradient, fixed minimum column widths and a row
            ' height of 37, tall enough for the status images.
            grid.MultiLineExtendColumns()
            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom

            grid.BackColor = Color.FloralWhite
            grid.BorderStyle = BorderStyle.None

            ' This overrides the FloralWhite set just above, so the grid background follows
            ' MainBackColor.
            grid.BackColor = MainBackColor


            grid.CaptionStyle.GradientMode = GradientModeEnum.DiagonalBackward
            grid.CaptionStyle.BackColor = Color.DarkRed
            grid.CaptionStyle.BackColor2 = Color.Tomato
            grid.CaptionStyle.ForeColor = Color.White
            grid.CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None

            grid.Splits(0).HeadingStyle.GradientMode = GradientModeEnum.DiagonalBackward
            grid.Splits(0).HeadingStyle.BackColor = Color.OrangeRed
            grid.Splits(0).HeadingStyle.BackColor2 = Color.Indigo
            grid.Splits(0).HeadingStyle.ForeColor = Color.White
            grid.Splits(0).HeadingStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Splits(0).HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far

            grid.Style.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Style.BackColor = Color.WhiteSmoke
            grid.Style.BackColor2 = Color.White

            grid.RowHeight = 37
            Me.grid.Splits(0).DisplayColumns("Picture").Width = 10

            Me.grid.Splits(0).DisplayColumns("Picture").MinWidth = 10
            grid.Splits(0).DisplayColumns("ID").Width = 42
            grid.Splits(0).DisplayColumns("ID").MinWidth = 42
            grid.Splits(0).DisplayColumns("Lfd-Nr").Width = 50
            grid.Splits(0).DisplayColumns("Lfd-Nr").MinWidth = 50
            grid.Splits(0).DisplayColumns("Prior").Width = 40
            grid.Splits(0).DisplayColumns("Prior").MinWidth = 40
            grid.Splits(0).DisplayColumns("Bereich").Width = 330
            grid.Splits(0).DisplayColumns("Bereich").MinWidth = 330
            grid.Splits(0).DisplayColumns("Meldetext").Width = 600
            grid.Splits(0).DisplayColumns("Meldetext").MinWidth = 600
            grid.Splits(0).DisplayColumns("PLCVar").Width = 200
            grid.Splits(0).DisplayColumns("PLCVar").MinWidth = 200
            grid.Splits(0).DisplayColumns("German").Width = 60
            grid.Splits(0).DisplayColumns("German").MinWidth = 60

            grid.Splits(0).DisplayColumns("Date").Width = 60
            grid.Splits(0).DisplayColumns("Date").MinWidth = 60


            grid.Columns("Date").EnableDateTimeEditor = False
            ' Date is shown as hours and minutes only. The column is stored as text, so this
            ' format takes effect only where the grid can read the value as a date.
            grid.Columns("Date").NumberFormat = "HH:mm"

            ' resF must exist before resG, which takes it as its first argument. Both use the key
            ' "ExternErrorList" & errorName, which resF_evUserFkt also matches.
            resF = New clsFormRes(Me, "ExternErrorList" & errorName, "System", Panel1, Nothing, False, Nothing, "", True, 0)
            resF.setFktButtonText(Keys.F12, 0, "Ende", getImageDef("Ende", ""), "ExternErrorList" & errorName, "Ende", False, False)

            resG = New clsGridRes(resF, Me, grid, "ExternErrorList" & errorName, "System", False, True)

            Me.grid.Splits(0).DisplayColumns("Date").Style.HorizontalAlignment = AlignHorzEnum.Far


            Dim c1col As C1.Win.C1TrueDBGrid.C1DisplayColumn

            ' Locking every display column makes the grid read-only for the user.
            ' grid_OwnerDrawCell still writes Lfd-Nr through code.
            For Each c1col In Me.grid.Splits(0).DisplayColumns
                c1col.Locked = True
            Next

            ' MDB and ID stay hidden. ID is the primary key of the current table.
            grid.Splits(0).DisplayColumns("MDB").Visible = False
            grid.Splits(0).DisplayColumns("ID").Visible = False
            If aktLanguageStr = "German" Then
                grid.Splits(0).DisplayColumns("German").Visible = False
            Else
                grid.Splits(0).DisplayColumns("German").Visible = True
            End If
            col = grid.Splits(0).DisplayColumns.IndexOf(grid.Columns("Prior"))

            ' These flags switch on the callbacks used below. FetchRowStyles raises
            ' grid_FetchRowStyle for each row, FetchStyle on Picture raises grid_FetchCellStyle,
            ' and OwnerDraw on Lfd-Nr raises grid_OwnerDrawCell.
            grid.FetchRowStyles = True
            grid.Splits(0).DisplayColumns("Picture").FetchStyle = True
            grid.Splits(0).DisplayColumns("Lfd-Nr").OwnerDraw = True
            grid.SelectedStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None
            grid.AllowColMove = False
        Catch ex As Exception

        End Try


        Try

            ' History grid: same layout as the main grid, with a blue caption and a split caption.
            ' Owner-draw on Lfd-Nr is not switched on here, so history numbers are shown as
            ' stored.
            gridHist.MultiLineExtendColumns()
            gridHist.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom

            gridHist.BackColor = Color.Khaki
            gridHist.BorderStyle = BorderStyle.None


            gridHist.BackColor = MainBackColor


            gridHist.CaptionStyle.GradientMode = GradientModeEnum.DiagonalBackward
            gridHist.CaptionStyle.BackColor = Color.Blue
            gridHist.CaptionStyle.BackColor2 = Color.Cyan
            gridHist.CaptionStyle.ForeColor = Color.White
            gridHist.CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None

            gridHist.Splits(0).CaptionStyle.GradientMode = GradientModeEnum.DiagonalBackward
            gridHist.Splits(0).CaptionStyle.BackColor = Color.Red
            gridHist.Splits(0).CaptionStyle.BackColor2 = Color.WhiteSmoke
            gridHist.Splits(0).CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            gridHist.Splits(0).CaptionStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far


            gridHist.Splits(0).HeadingStyle.GradientMode = GradientModeEnum.DiagonalBackward
            gridHist.Splits(0).HeadingStyle.BackColor = Color.OrangeRed
            gridHist.Splits(0).HeadingStyle.BackColor2 = Color.Indigo
            gridHist.Splits(0).HeadingStyle.ForeColor = Color.Black
            gridHist.Splits(0).HeadingStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            gridHist.Splits(0).HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far

            gridHist.Style.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            gridHist.Style.BackColor = Color.WhiteSmoke
            gridHist.Style.BackColor2 = Color.White

            gridHist.RowHeight = 37
            gridHist.Splits(0).DisplayColumns("Picture").Width = 10

            gridHist.Splits(0).DisplayColumns("Picture").MinWidth = 10
            gridHist.Splits(0).DisplayColumns("ID").Width = 42
            gridHist.Splits(0).DisplayColumns("ID").MinWidth = 42
            gridHist.Splits(0).DisplayColumns("Lfd-Nr").Width = 50
            gridHist.Splits(0).DisplayColumns("Lfd-Nr").MinWidth = 50
            gridHist.Splits(0).DisplayColumns("Prior").Width = 40
            gridHist.Splits(0).DisplayColumns("Prior").MinWidth = 40
            gridHist.Splits(0).DisplayColumns("Bereich").Width = 330
            gridHist.Splits(0).DisplayColumns("Bereich").MinWidth = 330
            gridHist.Splits(0).DisplayColumns("Meldetext").Width = 600
            gridHist.Splits(0).DisplayColumns("Meldetext").MinWidth = 600
            gridHist.Splits(0).DisplayColumns("PLCVar").Width = 200
            gridHist.Splits(0).DisplayColumns("PLCVar").MinWidth = 200
            gridHist.Splits(0).DisplayColumns("German").Width = 60
            gridHist.Splits(0).DisplayColumns("German").MinWidth = 60

            gridHist.Splits(0).DisplayColumns("Date").Width = 60
            gridHist.Splits(0).DisplayColumns("Date").MinWidth = 60


            gridHist.Columns("Date").EnableDateTimeEditor = False
            gridHist.Columns("Date").NumberFormat = "HH:mm"

            ' Reuses the resF created for the main grid, under its own key, so the history layout
            ' is saved separately.
            resGHist = New clsGridRes(resF, Me, gridHist, "ExternErrorListHist" & errorName, "System", False, True)

            Me.gridHist.Splits(0).DisplayColumns("Date").Style.HorizontalAlignment = AlignHorzEnum.Far

            Dim c1col As C1.Win.C1TrueDBGrid.C1DisplayColumn

            For Each c1col In Me.gridHist.Splits(0).DisplayColumns
                c1col.Locked = True
            Next

            gridHist.Splits(0).DisplayColumns("MDB").Visible = False
            gridHist.Splits(0).DisplayColumns("ID").Visible = False
            If aktLanguageStr = "German" Then
                gridHist.Splits(0).DisplayColumns("German").Visible = False
            Else
                gridHist.Splits(0).DisplayColumns("German").Visible = True
            End If
            colHist = gridHist.Splits(0).DisplayColumns.IndexOf(gridHist.Columns("Prior"))

            gridHist.FetchRowStyles = True
            gridHist.Splits(0).DisplayColumns("Picture").FetchStyle = True
            gridHist.AllowColMove = False
        Catch ex As Exception

        End Try
        ' Run once at the end of Load so the captions and the German column are right before the
        ' first Activated event.
        Try
            initCap()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes both grid captions from the row counts. Example: 3 current rows with a file time of
    ''' 14:05 give "14:05   3 Error's", using the resource texts under "System". Static counters
    ''' hold the last count seen; they start at -1, so the first call always refreshes.
    ''' </summary>
    Sub updateCap()
        Static countLFD As Long = -1
        Static countID As Long = -1
        Dim count As Integer = 0
        Dim countHist As Integer = 0
        Try
            ' If a table is Nothing, its count stays 0 and the caption reports no entries.
            count = errTbl.Rows.Count
            countHist = errTblHist.Rows.Count
        Catch ex As Exception

        End Try

        Try
            Me.Text = Me.errorName
        Catch ex As Exception

        End Try

        Try
            ' The grid is repainted only when the row count differs from the last call. A change
            ' of content with the same count is not repainted here.
            If count <> countID Then
                grid.Refresh()
                countID = count
            End If
            If count = 0 Then
                res.resName = "System"
                grid.Caption = res.resStr("No Error's", clsResourceKeys.captionText)
            Else
                If count = 1 Then
                    res.resName = "System"
                    grid.Caption = CStr(count) + " " + res.resStr("Error", clsResourceKeys.captionText)
                Else
                    res.resName = "System"
                    grid.Caption = CStr(count) + " " + res.resStr("Error's", clsResourceKeys.captionText)
                End If
            End If
            ' Date.Parse throws when lastAccessErr is empty (the file is missing). The exception
            ' is caught, and the caption is left without the time prefix.
            grid.Caption = Date.Parse(Me.lastAccessErr).ToShortTimeString & "   " & grid.Caption
        Catch ex As Exception

        End Try
        Try

            If countHist <> countLFD Then
                gridHist.Refresh()
                countLFD = countHist
            End If
            ' For the history, the count is taken from the static countLFD, which was just updated
            ' to countHist above, so it holds the current value.
            If countLFD = 0 Then
                res.resName = "System"
                gridHist.Caption = res.resStr("No History", clsResourceKeys.captionText)
            Else
                res.resName = "System"
                gridHist.Caption = " " + res.resStr("History", clsResourceKeys.captionText) + " (" + CStr(countLFD) + ")"

            End If
            gridHist.Caption = Date.Parse(Me.lastAccessHist).ToShortTimeString & "   " & gridHist.Caption

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Picks the image for the Picture cell. The file named in PLCPicVar comes first. If that value
    ''' is empty or its file under appPath\Bilder does not exist, the file named in Picture is
    ''' tried.
    ''' </summary>
    Private Sub grid_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle
        Try
            If e.Column.DataColumn.DataField = "Picture" Then
                Try
                    Dim pic As String = ""
                    pic = grid(e.Row, "PLCPicVar").ToString
                    If pic <> "" Then
                        pic = appPath + "\Bilder\" + pic
                        If System.IO.File.Exists(pic) Then
                            Try
                                e.CellStyle.ForegroundImage = getCachedImage(picCache, pic)
                                e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.TopLeft
                            Catch ex As Exception
                            End Try

                            ' Exit Try leaves the surrounding Try block, skipping the Picture
                            ' fallback once the PLCPicVar image is found.
                            Exit Try

                        End If
                    End If
                    pic = grid(e.Row, "Picture").ToString
                    If pic <> "" Then
                        pic = appPath + "\Bilder\" + pic
                        If System.IO.File.Exists(pic) Then
                            Try
                                e.CellStyle.ForegroundImage = getCachedImage(picCache, pic)
                                e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.TopLeft
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Colours each row by its priority. If the cell is empty or not numeric, prior stays 0 and the
    ''' colour for 0 is applied.
    ''' </summary>
    Private Sub grid_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles grid.FetchRowStyle
        Dim prior As Integer = 0
        Try
            prior = CInt(grid(e.Row, col))


        Catch ex As Exception

        End Try
        Try
            Call setErrBackColor(prior, e.CellStyle)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same image lookup as grid_FetchCellStyle, for the history grid. No picture position is set
    ''' here.
    ''' </summary>
    Private Sub gridHist_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles gridHist.FetchCellStyle
        Try
            If e.Column.DataColumn.DataField = "Picture" Then
                Try
                    Dim pic As String = ""
                    pic = gridHist(e.Row, "PLCPicVar").ToString
                    If pic <> "" Then
                        pic = appPath + "\Bilder\" + pic
                        If System.IO.File.Exists(pic) Then
                            Try
                                e.CellStyle.ForegroundImage = getCachedImage(picCache, pic)
                            Catch ex As Exception
                            End Try
                            Exit Try

                        End If
                    End If
                    pic = gridHist(e.Row, "Picture").ToString
                    If pic <> "" Then
                        pic = appPath + "\Bilder\" + pic
                        If System.IO.File.Exists(pic) Then
                            Try
                                e.CellStyle.ForegroundImage = getCachedImage(picCache, pic)
                            Catch ex As Exception
                            End Try

                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' History rows are coloured by priority. Values 101 to 107 get Cyan, and every other value,
    ''' including 0 for unreadable cells, gets Gold. Example: Prior "104" becomes Cyan and "3"
    ''' becomes Gold, each over a White second colour.
    ''' </summary>
    Private Sub gridHist_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles gridHist.FetchRowStyle
        Dim prior As Integer = 0
        Try
            prior = CInt(gridHist(e.Row, colHist))


        Catch
        End Try
        e.CellStyle.BackColor2 = Color.White
        Select Case prior
            Case 0
                e.CellStyle.BackColor = Color.Gold
            Case 101
                e.CellStyle.BackColor = Color.Cyan
            Case 102
                e.CellStyle.BackColor = Color.Cyan
            Case 103
                e.CellStyle.BackColor = Color.Cyan
            Case 104
                e.CellStyle.BackColor = Color.Cyan
            Case 105
                e.CellStyle.BackColor = Color.Cyan
            Case 106
                e.CellStyle.BackColor = Color.Cyan
            Case 107
                e.CellStyle.BackColor = Color.Cyan
            Case Else
                e.CellStyle.BackColor = Color.Gold
        End Select
    End Sub
    ''' <summary>
    ''' Handles function-key events from resF. It reacts only on button release and only to keys
    ''' registered under this form's own key, which prevents double handling when the key is
    ''' pressed.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static systemKeyColl As New Collection

        Try
            If e.buttonUp = False Then Exit Sub
        Catch
        End Try
        Try
            ' Setting handled stops other listeners from acting on the event. "Ende" (the F12
            ' button from Load) hides the form, and "Show" does nothing.
            If e.fktName = "ExternErrorList" + errorName Then
                e.handled = True
                Select Case e.subFktName
                    Case "Show"
                    Case "Ende"
                        GoTo formExit
                End Select
                Exit Sub
formExit:
                Me.Hide()
                Exit Sub
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Renumbers Lfd-Nr to the row's position in the sorted view as each cell is drawn. Example:
    ''' the newest entry at row 0 showing 5 is rewritten to 1. The value is written into the bound
    ''' data, and only when it differs, which avoids endless redraws.
    ''' </summary>
    Private Sub grid_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles grid.OwnerDrawCell
        Try
            If e.Column.DataColumn.DataField = "Lfd-Nr" Then
                If Val(grid(e.Row, "Lfd-Nr")) <> e.Row + 1 Then
                    grid(e.Row, "Lfd-Nr") = e.Row + 1
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A modal instance is not allowed to stay minimized and is restored to Normal. A non-modal
    ''' instance can stay minimized.
    ''' </summary>
    Private Sub frmErrorList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                If Me.Modal = True Then
                    Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                Else
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Raised after the form resources have been edited, so the captions and column visibility are
    ''' re-applied.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try

            initCap()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A new read is started only while the form is visible and no run is in progress. Ticks that
    ''' arrive during a run are skipped.
    ''' </summary>
    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        Try
            If Me.Visible = True Then

                Try
                    If work.IsBusy <> True Then
                        ' Start the asynchronous operation.
                        work.RunWorkerAsync()
                    End If
                Catch
                End Try

            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex, "Error read extern Error's:")
        End Try


    End Sub

    '------------Klasse Zugriff-----------------
    Function dataSource() As DataView
        ' Binds to the table's DefaultView and sorts it by Date, newest first. Date is a string
        ' column, so the order is a text comparison of the stored values. On failure the previous
        ' view, or Nothing, is returned.
        Try

            '' Create a new DataView
            errDSView = errDS.Tables("errTable").DefaultView

            ''' Sort by Date descending
            errDSView.Sort = "Date DESC"

        Catch e As Exception

        End Try
        Return errDSView
    End Function
    ''' <summary>
    ''' Empty because the grid is bound to the DataView itself, not to a table inside a DataSet.
    ''' </summary>
    Function dataMember() As String
        Return ""
    End Function
    ''' <summary>
    ''' The history view is sorted by the numeric Lfd-Nr, highest first.
    ''' </summary>
    Function dataSourceHist() As DataView
        Try

            '' Create a new DataView
            errDSHistView = errDSHist.Tables("errTable").DefaultView

            ''' Sort by Lfd-Nr descending
            errDSHistView.Sort = "Lfd-Nr DESC"

        Catch e As Exception

        End Try
        Return errDSHistView
    End Function
    Function dataMemberHist() As String
        Dim result As String = ""
        Try

        Catch e As Exception

        End Try
        Return result
    End Function


    ''' <summary>
    ''' Builds the twelve-column errTable. Lfd-Nr is Int32 and the other columns have the default
    ''' type String. The XML files must use these column names to fill the tables.
    ''' </summary>
    Private Sub createErrDb()
        Dim keyCols(0) As DataColumn
        Dim column As DataColumn
        Dim errDS_l As DataSet
        Dim errTbl_l As DataTable

        errDS_l = New DataSet("errDataSet")

        errTbl_l = New DataTable("errTable")
        column = New DataColumn("ID")
        keyCols(0) = column
        errTbl_l.Columns.Add(column)

        column = New DataColumn("Lfd-Nr", System.Type.GetType("System.Int32"))
        errTbl_l.Columns.Add(column)
        column = New DataColumn("Prior")
        errTbl_l.Columns.Add(column)
        column = New DataColumn("Bereich")
        errTbl_l.Columns.Add(column)
        column = New DataColumn("Meldetext")
        errTbl_l.Columns.Add(column)
        column = New DataColumn("Date")
        errTbl_l.Columns.Add(column)
        column = New DataColumn("Picture")
        errTbl_l.Columns.Add(column)
        column = New DataColumn("PLCVar")
        errTbl_l.Columns.Add(column)
        column = New DataColumn("PLCPicVar")
        errTbl_l.Columns.Add(column)
        column = New DataColumn("MDB")
        errTbl_l.Columns.Add(column)
        column = New DataColumn("German")
        errTbl_l.Columns.Add(column)
        column = New DataColumn("MultiMsg")
        errTbl_l.Columns.Add(column)

        errDS_l.Tables.Add(errTbl_l)

        errDS = errDS_l
        ' Clone copies the schema without rows. The primary key is set on the original only after
        ' cloning, so the history table has no key and can hold rows with equal IDs.
        errDSHist = errDS_l.Clone

        ' ID becomes the key of the current table, so rows in the current file with a repeated ID
        ' are not accepted there.
        errDS.Tables(errTbl_l.TableName).PrimaryKey = keyCols

        errTbl = errDS.Tables(errTbl_l.TableName)
        errTblHist = errDSHist.Tables(errTbl_l.TableName)

    End Sub
#Region "Hintergrundverarbeitung"

    ''' <summary>
    ''' Created with the form. It is disposed in FormClosing when the close is not by the user.
    ''' </summary>
    Private WithEvents work As New System.ComponentModel.BackgroundWorker


    ''' <summary>
    ''' Runs on a pool thread. The actual work is marshalled back to the UI thread inside
    ''' readErrorList, because the bound tables must not change off the UI thread.
    ''' </summary>
    Private Sub work_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles work.DoWork
        Try
            Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
            ' Assign the result of the computation
            ' to the Result property of the DoWorkEventArgs
            ' object. This will be available to the 
            ' RunWorkerCompleted eventhandler.
            e.Result = readErrorList(e.Argument, worker, e)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub work_ProgressChanged(ByVal sender As Object, _
        ByVal e As System.ComponentModel.ProgressChangedEventArgs) _
        Handles work.ProgressChanged
    End Sub

    ''' <summary>
    ''' On success the captions are refreshed. An error is shown in a message box. A cancelled run,
    ''' or a pending cancellation during shutdown, skips the refresh because the controls may
    ''' already be gone.
    ''' </summary>
    Private Sub work_RunWorkerCompleted(ByVal sender As Object, _
        ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles work.RunWorkerCompleted
        Try
            If Not (e.Error Is Nothing) Then
                MessageBox.Show(e.Error.Message)
            ElseIf e.Cancelled OrElse work.CancellationPending Then
            Else
                doWorkUpdate()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub doWorkUpdate()
        Try
            Me.updateCap()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns 0 in every path. Me.Invoke blocks the worker until readData has finished on the UI
    ''' thread, so RunWorkerCompleted sees the loaded tables.
    ''' </summary>
    Function readErrorList(ByVal Arg As Object, ByVal worker As BackgroundWorker, ByVal e As DoWorkEventArgs) As Long
        Dim result As Long = 0
        Dim refreshingRun As Boolean = False

        result = 0
        Try
            ' Cancellation is checked only before the invoke. Once readData has started it runs to
            ' the end.
            If worker.CancellationPending Then
                ' Pick up a cancellation. In this case, do 
                ' nothing except set the Cancel property of the 
                ' DoWorkEventArgs object, which already was set 
                ' by the BackgroundWorker. The RunWorkerCompleted
                ' event handler performs the next action, based on
                ' the worker Canceled property value.
                e.Cancel = True
                readErrorList = 0
                Exit Function
            Else

                ' lesen und display error's

                Me.Invoke(New MethodInvoker(AddressOf readData))


            End If

        Catch ex As Exception

        End Try

        readErrorList = result

    End Function

#End Region
    ''' <summary>
    ''' Invoked from DoWork onto the UI thread and fills the tables the grids are bound to; the captions are refreshed
    ''' afterwards in RunWorkerCompleted.
    ''' </summary>
    Private Sub readData()
        Try
            ' Reloads only when the last write time string differs from the one stored. The rows
            ' are cleared before ReadXml because ReadXml adds to the existing rows instead of
            ' replacing them.
            If System.IO.File.Exists(Me.errorFile) Then
                If lastAccessErr <> System.IO.File.GetLastWriteTime(Me.errorFile).ToString Then
                    errTbl.Rows.Clear()
                    errDS.ReadXml(Me.errorFile)
                    lastAccessErr = System.IO.File.GetLastWriteTime(Me.errorFile).ToString
                End If
            Else
                ' With no file, the stored time is reset so the file is reloaded as soon as it
                ' appears again. A single placeholder row (ID 1, Lfd-Nr 1) tells the user that no
                ' source is writing errors.
                lastAccessErr = ""
                errTbl.Rows.Clear()
                Dim r As DataRow = errTbl.NewRow
                r.Item("Meldetext") = "No Error comunication active!"
                r.Item("ID") = 1
                r.Item("Lfd-Nr") = 1
                errTbl.Rows.Add(r)
            End If
        Catch ex As Exception

        End Try
        Try
            If System.IO.File.Exists(Me.errorFileHist) Then
                ' Same change detection and reload as for the current list, using lastAccessHist.
                If lastAccessHist <> System.IO.File.GetLastWriteTime(Me.errorFileHist).ToString Then
                    errTblHist.Rows.Clear()
                    errDSHist.ReadXml(Me.errorFileHist)
                    lastAccessHist = System.IO.File.GetLastWriteTime(Me.errorFileHist).ToString
                End If
            Else
                ' Same placeholder handling as for the current list.
                lastAccessHist = ""
                errTblHist.Rows.Clear()
                Dim r As DataRow = errTblHist.NewRow
                r.Item("ID") = 1
                r.Item("Lfd-Nr") = 1
                r.Item("Meldetext") = "No Error comunication active!"
                errTblHist.Rows.Add(r)
            End If


        Catch ex As Exception

        End Try
    End Sub
End Class
