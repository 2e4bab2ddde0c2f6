' Shows Windows event-log entries in a read-only grid that can be filtered by level, area text,
' message and detail. RefreshGrid builds a fresh DataSet table and fills it, either from
' cLog.eventLogger's entries filtered by source (kind 0) or from the machine's whole Application
' log (kind 1). It then binds a DataView sorted in descending order and styles the grid. addRow
' splits each entry's message into User, Area, Msg and Detail tag contents and builds the
' EntryType text that also feeds the area combo box. initRowfilter turns the menu checks and text
' boxes into a RowFilter string, kept in rowFilter so each rebuild reapplies it, and the three
' level checks are persisted through a settings object shared by all instances.
Option Strict Off
Option Explicit On 
Imports System.Diagnostics
Imports System.Security.Principal ' WindowsIdentity
Imports System.Windows.Forms
Imports System.Drawing
Imports C1.Win.C1TrueDBGrid

Friend Class frmLogdatei

	''' <summary>
	''' Created only on the first RefreshGrid and reused afterwards; its refreshFormAfterEdit event
	''' closes this form.
	''' </summary>
	Public WithEvents cFormRes As clsFormRes
	''' <summary>
	''' Recreated on every RefreshGrid because the grid is rebound to a new DataView; released when
	''' the form closes.
	''' </summary>
	Public cGridRes As clsGridRes
	''' <summary>
	''' Last filter string built by initRowfilter, held apart from the view because the DataView is
	''' replaced on each refresh and lDataView is still Nothing when the constructor first builds
	''' the filter.
	''' </summary>
	Private rowFilter As String
	''' <summary>
	''' Filter settings shared by all instances of the form.
	''' </summary>
	Private Shared logSettings As clsMySettings
	Private lastKind As Integer
	''' <summary>
	''' Set when Escape aborts the history read, so the same keypress reaching KeyDown is absorbed
	''' once instead of closing the form.
	''' </summary>
	Private ignoreEscape As Boolean
	''' <summary>
	''' Replaced on every addConnTable call, so a refresh drops all previously read rows.
	''' </summary>
	Dim lDataSet As DataSet
	Private lDataView As DataView

	''' <summary>
	''' Builds the single LogDateiTable inside a new DataSet. Nr and LogType are UInt32 so the sort
	''' and the LogType&lt;&gt; filters compare numbers, while the columns created without a type
	''' hold strings. On failure the error is shown and the table is still returned, possibly
	''' without columns.
	''' </summary>
	Private Function addConnTable() As DataTable
		Dim dt As New DataTable
		Dim dc As DataColumn

		Try
			lDataSet = New DataSet
			dt = New DataTable("LogDateiTable")

			dc = New DataColumn("Nr", GetType(System.UInt32))
			dt.Columns.Add(dc)

			dc = New DataColumn("LogType", GetType(System.UInt32))
			dt.Columns.Add(dc)

			dc = New DataColumn("EntryType")
			dt.Columns.Add(dc)

			dc = New DataColumn("Time")
			dt.Columns.Add(dc)

			dc = New DataColumn("MachineName")
			dt.Columns.Add(dc)

			dc = New DataColumn("User")
			dt.Columns.Add(dc)

			dc = New DataColumn("Source")
			dt.Columns.Add(dc)

			dc = New DataColumn("Message")
			dt.Columns.Add(dc)

			dc = New DataColumn("Detail")
			dt.Columns.Add(dc)

			lDataSet.Tables.Add(dt)

			addConnTable = dt

		Catch ex As Exception
			cLog.msgBoxComm(ex, True)
		End Try

		Return dt
	End Function

	''' <summary>
	''' Releases the form and grid helpers; errors are swallowed so closing is never blocked.
	''' </summary>
	Private Sub frmLogdatei_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		Try

			cFormRes.close()
			cFormRes = Nothing
			cGridRes.close()
			cGridRes = Nothing
		Catch ex As Exception
		End Try

	End Sub

	Private Sub frmLogdatei_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Try
			' Every statement after Then belongs to the single-line If, so only Escape is marked
			' handled; a pending ignoreEscape absorbs one Escape, otherwise the form closes.
			If e.KeyCode = Keys.Escape Then e.Handled = True : If ignoreEscape Then ignoreEscape = False Else Me.Close()
		Catch ex As Exception
		End Try
	End Sub

	Private Sub frmLogdatei_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		ignoreEscape = False
		Try
			' Opens on the current application log (kind 0); the filter state was already prepared
			' in the constructor.
			Call RefreshGrid(0)
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' kind 0 reads the current log and any other value reads the full Application log. The grid
	''' helper is closed first because the grid is rebound to a new DataView, while the form helper
	''' survives refreshes.
	''' </summary>
	Private Sub RefreshGrid(ByVal kind As Integer)
		Dim dt As DataTable
		Dim aCol As C1DisplayColumn

		Try
			lastKind = kind
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			If Not cGridRes Is Nothing Then
				cGridRes.close()
				cGridRes = Nothing
			End If

			dt = addConnTable()
			If kind = 0 Then
				getEventCurrent(dt)
			Else
				GetEventHistory(dt)
			End If

			mnuFilterError.Enabled = True
			mnuFilterHinweis.Enabled = True

			' Sorting by Nr descending puts the last-read entry on top, and the stored rowFilter
			' is reapplied to the new view.
			lDataView = lDataSet.Tables("LogDateiTable").DefaultView
			lDataView.Sort = "Nr Desc"
			lDataView.RowFilter = rowFilter

			gridLogdatei.DataSource = lDataView
			gridLogdatei.DataMember = ""
			gridLogdatei.Rebind(False)

			For Each aCol In gridLogdatei.Splits(0).DisplayColumns
				' Diese Spalte nicht veraenderbar
				aCol.Locked = True
				' Spaltenbreiten
				aCol.AutoSize()
			Next

			' Example: a 7-point font gives 7 * 3.5 = 24.5, which Convert.ToInt16 rounds to the
			' even value 24 pixels of row height.
			gridLogdatei.Font = New Font(gridLogdatei.Font.FontFamily, 7)
			gridLogdatei.RowHeight = Convert.ToInt16(gridLogdatei.Font.Size * 3.5)

		Catch ex As Exception
			cLog.msgBoxComm(ex, True)
		End Try
		Me.Cursor = System.Windows.Forms.Cursors.Default

		Try
			If cFormRes Is Nothing Then
				cFormRes = New clsFormRes(Me, "Logdatei", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
			End If
			' The empty Then branch means a grid helper is only created when none exists, which
			' after the reset at the start of this method is normally every time.
			If Not cGridRes Is Nothing Then
			Else
				cGridRes = New clsGridRes(cFormRes, Me, gridLogdatei, "Logdatei", "SystemRes", False, False)
			End If
		Catch ex As Exception
		End Try

		Try
			' Hide not necessary columns
			gridLogdatei.Splits(0).DisplayColumns("MachineName").Visible = False
			' Source is hidden in both modes, since addRow already folds its text into the
			' EntryType column.
			If kind = 0 Then ' current Log Entrys
				gridLogdatei.Splits(0).DisplayColumns("Source").Visible = False
			Else ' History Log
				gridLogdatei.Splits(0).DisplayColumns("Source").Visible = False
			End If
			gridLogdatei.Splits(0).DisplayColumns("LogType").Visible = False

			' Owner draw makes gridLogdatei_OwnerDrawCell paint this column through DrawCell, with
			' an icon and multi-line text.
			gridLogdatei.Splits(0).DisplayColumns("EntryType").OwnerDraw = True

			gridLogdatei.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
			gridLogdatei.BorderStyle = System.Windows.Forms.BorderStyle.None
			gridLogdatei.Style.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Flat

			' Captions
			gridLogdatei.CaptionStyle.BackColor = Color.FloralWhite
			gridLogdatei.CaptionStyle.ForeColor = Color.Black
			' The caption height leaves 6 pixels around the caption font.
			gridLogdatei.CaptionHeight = gridLogdatei.CaptionStyle.Font.Height + 6

			' Headings
			gridLogdatei.HeadingStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
			gridLogdatei.HeadingStyle.BackColor = modPublic.MainBackColor
			gridLogdatei.HeadingStyle.ForeColor = Color.DarkRed
			gridLogdatei.HeadingStyle.Font = New Font(gridLogdatei.HeadingStyle.Font, FontStyle.Bold)
			' Needed so gridLogdatei_FetchRowStyle runs and colours each row by its LogType.
			gridLogdatei.FetchRowStyles = True
			gridLogdatei.ExtendRightColumn = True

			If kind = 0 Then
				' The window title is the application title with every "proj" removed, followed by
				' the log mode.
				Me.Text = " Logdatei :" & Replace(My.Application.Info.Title.ToString, "proj", "") & " (ApplicationLog)"
			Else
				Me.Text = " Logdatei :" & Replace(My.Application.Info.Title.ToString, "proj", "") & " (HistoryLog)"
			End If

			' The menu colours match the row colours that FetchRowStyle uses for the same levels.
			mnuFilterError.BackColor = Color.Red
			mnuFilterHinweis.BackColor = Color.LightBlue
			mnuFilterWarning.BackColor = Color.LightSalmon


		Catch ex As Exception
		End Try

		' Read-Only
		Try
			For Each aCol In gridLogdatei.Splits(0).DisplayColumns
				' Diese Spalte nicht veraenderbar
				aCol.Locked = True
			Next
		Catch ex As Exception
		End Try

		Try
			' Reapplies the filter and recomputes the caption count now that the DataView exists.
			Call initRowfilter()
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Fills one row from an event entry. For each tag pair the start index is moved past the
	''' opening tag, and the length is the closing tag position minus that start. Example:
	''' "&lt;User&gt;abc&lt;/User&gt;" gives idx 0+6=6 and a closing tag at 9, so the length is 3
	''' and sUser is "abc".
	''' </summary>
	Private Sub addRow(ByVal r As DataRow, ByVal row As Long, ByVal s As EventLogEntry)
		Dim sUser As String = ""
		Dim sArea As String = ""
		Dim sMessage As String = ""
		Dim sDetail As String = ""
		Dim idx As Integer
		Dim index As Integer
		Dim sText As String = ""
		Dim entryTypeName As String = ""
		Dim enumName As Boolean = False

		Try
			sMessage = s.Message
			' An empty message skips parsing, leaving Message empty and User, Area and Detail
			' empty too.
			If s.Message.Length > 0 Then
				' Info User extrahieren
				idx = s.Message.IndexOf("<User>")
				If Not idx < 0 Then
					idx = idx + 6
					index = s.Message.IndexOf("</User>")
					If (index > idx) Then
						index = index - idx
						sUser = s.Message.Substring(idx, index)
					End If
				End If

				' Info Bereich extrahieren
				idx = s.Message.IndexOf("<Area>")
				If Not idx < 0 Then
					idx = idx + 6
					index = s.Message.IndexOf("</Area>")
					If (index > idx) Then
						index = index - idx
						sArea = s.Message.Substring(idx, index)
					End If
					' A leading "proj" is stripped from the area, e.g. "projXyz" becomes "Xyz".
					If sArea.StartsWith("proj") Then
						sArea = sArea.Substring(4)
					End If
				End If

				' Info Message extrahieren
				idx = s.Message.IndexOf("<Msg>")
				If Not idx < 0 Then
					idx = idx + 5
					index = s.Message.IndexOf("</Msg>")
					If (index > idx) Then
						index = index - idx
						sMessage = s.Message.Substring(idx, index)
					Else
						' A <Msg> without a closing tag after it leaves only a placeholder
						' pointing to the Detail column.
						sMessage = "See Detail!"
					End If
				Else
					' Without a <Msg> tag, the text after the 7-character "</User>" becomes the
					' message; if "</User>" is absent or at position 0, the whole message is kept.
					index = s.Message.IndexOf("</User>")
					If (index > 0) Then
						sMessage = s.Message.Substring(index + 7)
					End If
				End If

				' Info Detail extrahieren
				idx = s.Message.IndexOf("<Detail>")
				If Not idx < 0 Then
					idx = idx + 8
					index = s.Message.IndexOf("</Detail>")
					If (index > idx) Then
						index = index - idx
						sDetail = s.Message.Substring(idx, index)
					End If
				End If
			End If
			' Nr.
			r("Nr") = row
			If s.Source.StartsWith("proj") Then
				r("Source") = s.Source.Substring(4)
			Else
				r("Source") = s.Source
			End If
			r("Time") = s.TimeGenerated
			r("User") = sUser
			r("MachineName") = s.MachineName
			r("Message") = sMessage.Trim
			r("Detail") = sDetail.Trim

			Try
				' InstanceId is looked up in clsConnBuilder.enumLogEntry; when no member matches
				' or the lookup fails, the Replace call or GetName throws, and the catch marks the
				' name as not from the enum.
				entryTypeName = System.Enum.GetName(GetType(clsConnBuilder.enumLogEntry), s.InstanceId).Replace("Log", "")
				enumName = True
			Catch ex As Exception
				entryTypeName = ""
				enumName = False
			End Try

			' Builds the " / "-separated EntryType text. With no area it is the enum name plus
			' Source; with an area it is the enum name plus the area, plus Source when Source
			' differs from the area. DrawCell later splits this text on " / " into lines.
			Try
				If sArea = "" Then
					If entryTypeName <> "" Then
						entryTypeName = entryTypeName & " / " & r("Source").ToString
					Else
						entryTypeName = r("Source").ToString
					End If
				Else
					entryTypeName = entryTypeName & " / " & sArea
					If r("Source").ToString <> sArea Then
						entryTypeName = entryTypeName & " / " & r("Source").ToString
					End If
				End If
			Catch ex As Exception
			End Try
			Try
				' Apostrophes are removed so the text can be matched by the quoted EntryType='...'
				' filter built in initRowfilter.
				entryTypeName = entryTypeName.Replace("'", "")
				r("EntryType") = entryTypeName
				' Each distinct EntryType is added to the combo once. Enum-based names go to index
				' 1, right after the blank first item from initEntryType, and all others are
				' appended.
				If Not mnuBereichComboBox.Items.Contains(entryTypeName) Then
					If enumName Then
						mnuBereichComboBox.Items.Insert(1, entryTypeName)
					Else
						mnuBereichComboBox.Items.Add(entryTypeName)
					End If
				End If
			Catch ex As Exception
			End Try

			' The EntryType enum is stored as its number in the UInt32 LogType column, which row
			' colouring, icons and level filters read.
			r("LogType") = s.EntryType
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Resets the area combo to a single empty item before a new read, so the list only holds types
	''' of the entries about to be added.
	''' </summary>
	Private Sub initEntryType()
		Try
			ignoreEscape = False
			mnuBereichComboBox.Items.Clear()
			mnuBereichComboBox.Items.Add("")
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Keeps only entries whose source equals the application title or contains one of the listed
	''' markers, ignoring case by upper-casing both sides. Each entry is read in its own Try, so an
	''' entry that fails is skipped without ending the loop.
	''' </summary>
	Private Sub getEventCurrent(ByVal t As DataTable)
		Dim ev As System.Diagnostics.EventLogEntry
		Dim evColl As System.Diagnostics.EventLogEntryCollection
		Dim r As DataRow
		Dim i As Integer
		Dim nrow As Long
		Dim sSource As String

		Dim sEvent As String = My.Application.Info.Title.ToUpper
		Dim Progress As New clsProgress(Me)
		Try
			InitEntryType()
		Catch ex As Exception
		End Try
		' Fill from current Log
		Try
			evColl = cLog.eventLogger.Entries


			' Nur die hoechsten Eintraege hinzufuegen, wenn es ueber 2000 sind
			i = cLog.currentLogCount
			If (i > evColl.Count) Then
				i = evColl.Count
				If (i > 2000) Then
					i = i - 2000
				Else
					i = 0
				End If
			End If
			nrow = 1
			' "For i = i" keeps the start index just computed.
			For i = i To evColl.Count - 1
				Try
					ev = evColl(i)
					sSource = ev.Source.ToUpper

					If sSource <> "" Then
						If sSource = sEvent Then
							r = t.NewRow()
							addRow(r, nrow, ev)
							t.Rows.Add(r)
							nrow = nrow + 1
							Progress.Text = "Read Msg= " & nrow & " from " & evColl.Count
						Else
							If sSource.Contains("TWINCAT") Or sSource.Contains("SERVER") Or sSource.Contains("PROJ") Or sSource.Contains("VBRUNTIME") Then
								r = t.NewRow()
								addRow(r, nrow, ev)
								t.Rows.Add(r)
								nrow = nrow + 1
								Progress.Text = "Read Msg= " & nrow & " from " & evColl.Count
							End If
						End If
					End If
				Catch ex As Exception
				End Try
			Next
		Catch ex As Exception
			cLog.msgBoxComm(ex, True)
		End Try

		Try
			' The progress window is closed even after a read error, since that error was caught
			' above.
			Progress.close()
			Progress = Nothing
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Adds every entry with a non-empty source from the whole Application log of the machine
	''' cLog.eventLogger points to; both source branches add the row the same way. The EventLog
	''' object is disposed in Finally.
	''' </summary>
	Private Sub GetEventHistory(ByVal t As DataTable)
		Dim r As DataRow
		Dim nrow As Long
		Dim mLogWatcher As EventLog = Nothing
		Dim sSource As String

		Dim sEvent As String = My.Application.Info.Title.ToUpper
		Dim Progress As New clsProgress(Me)

		Try
			InitEntryType()
		Catch ex As Exception
		End Try

		Try
			mLogWatcher = New EventLog("Application", cLog.eventLogger.MachineName)
			nrow = 1

			For Each myserv As System.Diagnostics.EventLogEntry In mLogWatcher.Entries

				sSource = myserv.Source.ToUpper

				If sSource <> "" Then
					If sSource = sEvent Then
						r = t.NewRow()
						addRow(r, nrow, myserv)
						t.Rows.Add(r)
						nrow = nrow + 1
						Progress.Text = "Read Msg= " & nrow & " from " & mLogWatcher.Entries.Count & " (ESC)"
					Else
						r = t.NewRow()
						addRow(r, nrow, myserv)
						t.Rows.Add(r)
						nrow = nrow + 1
						Progress.Text = "Read Msg= " & nrow & " from " & mLogWatcher.Entries.Count & " (ESC)"
					End If
				End If

				Try
					' Polls Escape on each entry so a long read can be aborted with the rows read
					' so far kept. ignoreEscape then stops the same keypress from closing the form
					' in frmLogdatei_KeyDown.
					If GetAsyncKeyState(Keys.Escape) = -32767 Then
						ignoreEscape = True
						Exit For
					End If
				Catch ex As Exception
				End Try
			Next
		Catch ex As Exception
			cLog.msgBoxComm(ex, True)
		Finally
			If Not mLogWatcher Is Nothing Then mLogWatcher.Dispose()
		End Try

		Try
			Progress.close()
			Progress = Nothing
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' getFilter runs right after InitializeComponent because it sets the check states of menu
	''' items created there; Load then fills the grid.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		Call InitializeComponent()

		'Add any initialization after the InitializeComponent() call.
		Call getFilter()
	End Sub

	Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
		Try
			ende()
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ende()
		Try
			Me.Close()
		Catch ex As Exception
		End Try
	End Sub

	Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
		Try
			RefreshGrid(0)
		Catch ex As Exception
		End Try
	End Sub

	'#########################################################################################
	Private Sub gridLogdatei_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles gridLogdatei.FetchRowStyle
		Dim lEventType As Long

		Try
			' The row colour follows the row's numeric LogType, and unlisted types keep the
			' default colour. BackColor2 white plus the grid's gradient mode gives the gradient
			' that DrawCell also paints.
			lEventType = CLng(gridLogdatei(e.Row, "LogType"))
			e.CellStyle.BackColor2 = Color.White
			Select Case lEventType
				Case EventLogEntryType.Error
					e.CellStyle.BackColor = Color.Red
				Case EventLogEntryType.Warning
					e.CellStyle.BackColor = Color.LightSalmon
				Case EventLogEntryType.Information
					e.CellStyle.BackColor = Color.LightBlue
				Case EventLogEntryType.SuccessAudit 'Audit erfolg
					e.CellStyle.BackColor = Color.LightGreen
				Case EventLogEntryType.FailureAudit 'Audit Misserfolg
					e.CellStyle.BackColor = Color.DarkRed
			End Select
			e.CellStyle.GradientMode = gridLogdatei.Style.GradientMode
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Paints an EntryType cell in three steps. It fills a vertical gradient from the style's
	''' BackColor to BackColor2, then draws an icon chosen by LogType from fRefresh.imgCtrl. Finally
	''' it draws the EntryType text below the icon, with each " / " turned into a line break.
	''' </summary>
	Private Sub DrawCell(ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs)
		Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
		Dim lBrush As Brush

		Dim Image As System.Drawing.Image = Nothing

		Try
			grid = gridLogdatei
			If grid Is Nothing Then Exit Sub

			Dim r As RectangleF = New RectangleF(e.CellRect.X, e.CellRect.Y, e.CellRect.Width, e.CellRect.Height)

			'' fill background with gradient
			lBrush = New Drawing2D.LinearGradientBrush(r, e.Style.BackColor, e.Style.BackColor2, Drawing2D.LinearGradientMode.Vertical)
			e.Graphics.FillRectangle(lBrush, r)
			lBrush.Dispose()

			Dim iWert As Integer
			Try
				Image = Nothing
				iWert = grid(e.Row, "LogType")
				Select Case iWert
					Case EventLogEntryType.Error
						Image = fRefresh.imgCtrl.Images(("Error"))
					Case EventLogEntryType.Information
						Image = fRefresh.imgCtrl.Images(("Info"))
					Case EventLogEntryType.Warning
						Image = fRefresh.imgCtrl.Images(("Warn"))
					Case EventLogEntryType.FailureAudit
						Image = fRefresh.imgCtrl.Images(("NOK"))
					Case EventLogEntryType.SuccessAudit
						Image = fRefresh.imgCtrl.Images(("OK"))
					Case Else
						' Types not listed fall back to the "Help" image.
						Image = fRefresh.imgCtrl.Images(("Help"))
				End Select

				If Not Image Is Nothing Then
					' draw the image at the top left of the cell
					e.Graphics.DrawImage(Image, r.X, r.Y)
				End If
			Catch ex As Exception
			End Try

			Try
				Dim s As String = ""

				Try
					s = grid.Item(e.Row, "EntryType").ToString()
					s = s.Replace(" / ", ControlChars.CrLf)
				Catch ex As Exception
					s = ""
				End Try

				' create brush with the proper color
				lBrush = New SolidBrush(e.Style.ForeColor)

				If Not Image Is Nothing Then
					' translate foreground rectangle (below the image)
					r.Y += Image.Height
				End If

				' setup format object to accomodate style
				Dim format As StringFormat

				' horizontal alignment. default = alignGeneral.
				format = New StringFormat
				' General alignment is drawn the same as Near.
				Select Case e.Style.HorizontalAlignment
					Case AlignHorzEnum.Center
						format.Alignment = StringAlignment.Center
					Case AlignHorzEnum.Far
						format.Alignment = StringAlignment.Far
					Case AlignHorzEnum.Near
						format.Alignment = StringAlignment.Near
					Case AlignHorzEnum.General
						format.Alignment = StringAlignment.Near
				End Select

				' trimming (must now be done via format flags)
				format.Trimming = e.Style.Trimming

				' wrapping (must now be done via format flags)
				If e.Style.Wrap = TextWrapping.NoWrap Then
					format.FormatFlags = format.FormatFlags Or StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
				End If

				e.Graphics.DrawString(s, e.Column.Style.Font, lBrush, r, format)
				lBrush.Dispose()

			Catch ex As Exception
			End Try

			If Not Image Is Nothing Then Image.Dispose()

			' remember to set Handled to True, or else GridLines will overwrite drawing
			' and we won't see the bars...
			e.Handled = True
		Catch ex As Exception
		End Try
	End Sub
	Private Sub gridLogdatei_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gridLogdatei.OwnerDrawCell
		Try
			' Only the EntryType column is painted by DrawCell; other cells keep the grid's
			' default painting.
			If e.Column.DataColumn.DataField = "EntryType" Then
				Try
					Call drawCell(e)
					e.Handled = True
				Catch ex As Exception
				End Try
			End If

		Catch ex As Exception
		End Try
	End Sub

	'#########################################################################################
	Private Sub mnuHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHistory.Click
		Try
			' kind 1 switches to the full history, while Refresh returns to the current log.
			Call RefreshGrid(1)
		Catch ex As Exception
		End Try
	End Sub
	'########################################### Filter
	Private Sub getFilter()
		Try
			' The first instance creates the shared settings and takes the level checks from add
			' with "1" as default value; later instances read the stored values.
			If logSettings Is Nothing Then
				logSettings = New clsMySettings("LogdateiFilter")
				mnuFilterHinweis.Checked = logSettings.add("FilterHinweis", "1")
				mnuFilterWarning.Checked = logSettings.add("FilterWarning", "1")
				mnuFilterError.Checked = logSettings.add("FilterError", "1")
			Else
				mnuFilterHinweis.Checked = logSettings.Item("FilterHinweis")
				mnuFilterWarning.Checked = logSettings.Item("FilterWarning")
				mnuFilterError.Checked = logSettings.Item("FilterError")
			End If
		Catch ex As Exception
		End Try
		Try
			' Builds the initial filter string; lDataView is still Nothing here, so only rowFilter
			' is set.
			Call initRowfilter()
		Catch ex As Exception
		End Try
	End Sub

	'#########################################################################################
	Private Sub initRowfilter()
		' Joins the filter parts with "and". Each unchecked level adds an exclusion; for example,
		' Error and Warning unchecked give ((LogType<>1) and (LogType<>2)). Combo text starting
		' with "=" matches EntryType exactly, and other text matches as a substring via Like
		' '%...%'. Single quotes in user text are doubled so they stay inside the literal.
		Try
			Dim sFilter As String = ""
			Dim sFilterLoglevel As String = ""

			' Filterstring fuer LogLevel errstellen
			If Not mnuFilterError.Checked Then
				sFilterLoglevel = "(LogType<>" & EventLogEntryType.Error & ")"
			End If
			If Not mnuFilterHinweis.Checked Then
				If Not sFilterLoglevel = "" Then
					sFilterLoglevel = sFilterLoglevel & " and (LogType<>" & EventLogEntryType.Information & ")"
				Else
					sFilterLoglevel = "(LogType<>" & EventLogEntryType.Information & ")"
				End If
			End If
			If Not mnuFilterWarning.Checked Then
				If Not sFilterLoglevel = "" Then
					sFilterLoglevel = sFilterLoglevel & " and (LogType<>" & EventLogEntryType.Warning & ")"
				Else
					sFilterLoglevel = "(LogType<>" & EventLogEntryType.Warning & ")"
				End If
			End If
			If Not sFilterLoglevel = "" Then
				sFilterLoglevel = "(" & sFilterLoglevel & ")"
			End If
			sFilter = sFilterLoglevel

			' Filterstring fuer Bereichstring hinzufuegen
			If Not mnuBereichComboBox.Text = "" Then
				If mnuBereichComboBox.Text.StartsWith("=") Then
					If Not sFilter = "" Then
						sFilter = sFilter & " and (EntryType='" & mnuBereichComboBox.Text.Substring(1).Replace("'", "''") & "')"
					Else
						sFilter = "EntryType='" & mnuBereichComboBox.Text.Substring(1).Replace("'", "''") & "'"
					End If
				Else
					If Not sFilter = "" Then
						sFilter = sFilter & " and (EntryType Like '%" & mnuBereichComboBox.Text.Replace("'", "''") & "%')"
					Else
						sFilter = "EntryType Like '%" & mnuBereichComboBox.Text.Replace("'", "''") & "%'"
					End If
				End If
			End If

			' Filterstring fuer Details hinzufuegen
			If Not mnuDetailFilterTextBox.Text = "" Then
				If Not sFilter = "" Then
					sFilter = sFilter & " and (Detail Like '%" & mnuDetailFilterTextBox.Text.Replace("'", "''") & "%')"
				Else
					sFilter = "Detail Like '%" & mnuDetailFilterTextBox.Text.Replace("'", "''") & "%'"
				End If
			End If

			' Filterstring fuer Meldungen hinzufuegen
			If Not mnuMessageFilterTextBox.Text = "" Then
				If Not sFilter = "" Then
					sFilter = sFilter & " and Message Like '%" & mnuMessageFilterTextBox.Text.Replace("'", "''") & "%'"
				Else
					sFilter = "Message Like '%" & mnuMessageFilterTextBox.Text.Replace("'", "''") & "%'"
				End If
			End If

			' RowFilter zuweisen
			rowFilter = sFilter
			' The view is only refiltered when the string actually changed.
			If Not lDataView Is Nothing Then
				If Not rowFilter = lDataView.RowFilter Then
					lDataView.RowFilter = rowFilter
				End If
			End If

		Catch ex As Exception
			Try
				' A filter string the DataView rejects is reported and then cleared, so the grid
				' shows all rows again.
				Call cBuild.msgBoxComm(ex, "Filter Error: " & rowFilter)

				rowFilter = ""
				If Not lDataView Is Nothing Then
					lDataView.RowFilter = ""
				End If
			Catch ex_ As Exception
			End Try
		End Try
		Try
			' The caption shows the visible row count after filtering plus the current combo text;
			' it fails silently while lDataView or cGridRes is still Nothing.
			gridLogdatei.Caption = lDataView.Count & " " & cGridRes.GetCaptionText("Entry's") & " " & mnuBereichComboBox.Text

		Catch ex As Exception
		End Try
	End Sub

	Private Sub mnuFilterError_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilterError.CheckedChanged
		Try

			Call initRowfilter()
		Catch ex As Exception
		End Try
	End Sub

	Private Sub mnuFilterHinweis_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilterHinweis.CheckedChanged
		Try
			Call initRowfilter()
		Catch ex As Exception
		End Try
	End Sub

	Private Sub mnuFilterWarning_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilterWarning.CheckedChanged
		Try
			Call initRowfilter()
		Catch ex As Exception
		End Try
	End Sub

	Private Sub mnuFilterError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilterError.Click
		Try
			' Toggling Checked raises CheckedChanged, which rebuilds the filter, and the new state
			' is then stored in the shared settings.
			mnuFilterError.Checked = Not mnuFilterError.Checked
			logSettings.Item("FilterError") = mnuFilterError.Checked
		Catch ex As Exception
		End Try
	End Sub

	Private Sub mnuFilterHinweis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilterHinweis.Click
		Try
			mnuFilterHinweis.Checked = Not mnuFilterHinweis.Checked
			logSettings.Item("FilterHinweis") = mnuFilterHinweis.Checked
		Catch ex As Exception
		End Try
	End Sub

	Private Sub mnuFilterWarning_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilterWarning.Click
		Try
			mnuFilterWarning.Checked = Not mnuFilterWarning.Checked
			logSettings.Item("FilterWarning") = mnuFilterWarning.Checked
		Catch ex As Exception
		End Try
	End Sub

	Private Sub frmLogdatei_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		Try
			' A modal form is not left minimized but is restored to normal size.
			If Me.WindowState = FormWindowState.Minimized Then
				If Me.Modal Then
					Me.WindowState = FormWindowState.Normal
				End If
			End If
		Catch ex As Exception
		End Try
	End Sub

	Private Sub mnuMessageFilterTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMessageFilterTextBox.TextChanged
		Try
			Call initRowfilter()
		Catch ex As Exception
		End Try
	End Sub

	Private Sub mnuDetailFilterTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDetailFilterTextBox.TextChanged
		Try
			Call initRowfilter()
		Catch ex As Exception
		End Try
	End Sub

	Private Sub mnuExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExport.Click
		Try
			gridLogdatei.ExportTo()
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' The form helper's edit event closes this form rather than reloading it.
	''' </summary>
	Private Sub cFormRes_refreshFormAfterEdit() Handles cFormRes.refreshFormAfterEdit
		Try
			ende()
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Each keystroke in the combo or the text boxes rebuilds the filter immediately.
	''' </summary>
	Private Sub mnuBereichComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBereichComboBox.TextChanged
		Try
			Call initRowfilter()
		Catch ex As Exception
		End Try
	End Sub

End Class
