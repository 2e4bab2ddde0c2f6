' Keeps a grid's column setup in step with stored resource tables. saveLayout runs only while
' flagSaveLayout is set and lds exists. It copies the display columns of split 0 and one
' row-height record into the ColumnLayout and RowLayout tables, writes lds as XML to
' resLayoutFileName, then clears the flag. getItem goes the other way: it reads one column's row
' from the "Columns" table and applies caption, colour, drop-down, editor, rights, language
' handling, wrap, trimming and number format to a C1DisplayColumn. Where it corrects stored values
' it sets flagSaveSettings or flagSaveLayout, so a later save can persist them.
Option Strict Off
Option Explicit On

Imports C1.Win.C1TrueDBGrid
Imports System.Windows.Forms
Imports System.Data
Imports System.Runtime.InteropServices
Partial Public Class clsGridRes

	''' <summary>
	''' The result is set to 1 before any work and is never changed, and every exception is
	''' swallowed, so callers get 1 whether or not the file was written.
	''' </summary>
	Private Function saveLayout() As Long
		'------------------------------------------------
		' saves grid control layout to file
		'------------------------------------------------
		Dim pos As Integer
		Dim row As DataRow
		Dim rowH As DataRow
		Dim dc As C1DisplayColumn
		Dim colName As String
		Dim heigth As Integer
		
		Dim fileName As String = resLayoutFileName
		saveLayout = 1
		Try
			
			' Nothing is written unless lds exists and flagSaveLayout is set, so a save with no
			' pending layout change leaves the file untouched.
			If Not lds Is Nothing Then
				If flagSaveLayout Then
					pos = 0
					
					If Not lds.Tables.Contains("ColumnLayout") Then
						Try
							addLayoutTable()
                            modLogdatei.cLog.msgBoxComm("Grid Resource :" & resName & "  Table :" & "ColumnLayout" & " missing!")
						Catch ex As Exception
							
						End Try
					End If
					' The rows are cleared first so each save replaces the stored layout instead
					' of appending to it.
					lds.Tables("ColumnLayout").Rows.Clear()
					' Ordinal follows display order in split 0 only. For example, the third
					' displayed column gets Ordinal 2.
					For Each dc In gridMain.Splits(0).DisplayColumns
						row = lds.Tables("ColumnLayout").NewRow
						
						' Unbound columns have no DataField and fall back to the caption. getItem
						' uses the same rule, so both look up the same column name.
						colName = dc.DataColumn.DataField
						If colName = "" Then
							colName = dc.DataColumn.Caption
						End If
						row.Item("Column") = colName
						row.Item("Width") = dc.Width
						row.Item("Height") = dc.Height
						row.Item("Ordinal") = pos
						' A row that fails to add is skipped, but pos still advances, so later
						' columns keep their display position and a gap is left in the ordinals.
						Try
							lds.Tables("ColumnLayout").Rows.Add(row)
						Catch ex As Exception
							
						End Try
						pos = pos + 1
					Next dc
					
					' Like ColumnLayout, a missing RowLayout is reported and then created.
					If Not lds.Tables.Contains("RowLayout") Then
						Try
                            modLogdatei.cLog.msgBoxComm("Grid Resource :" & resName & "  Table :" & "RowLayout" & " missing!")
						Catch ex As Exception
							
						End Try
						' This call sits outside any inner Try, unlike the one for ColumnLayout.
						' If it throws, control jumps to the outer Catch and the XML is not
						' written.
						addLayoutTable()
					End If
					lds.Tables("RowLayout").Rows.Clear()
					' One row holds the row height and the two view widths.
					rowH = lds.Tables("RowLayout").NewRow
					Try
						heigth = 20
						' In the inverted view the height is taken from display column 0. If that
						' column's DataField starts with "Bezeichnung", column 1 is used instead.
						' Any error, such as too few columns, falls back to 20.
						If (gridMain.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Inverted) Then
							Try
								heigth = gridMain.Splits(0).DisplayColumns(0).Height
								If gridMain.Splits(0).DisplayColumns(0).DataColumn.DataField.StartsWith("Bezeichnung") Then
									heigth = gridMain.Splits(0).DisplayColumns(1).Height
								End If
								' The height is capped at 200, so a stored 250 becomes 200. The
								' normal-view branch below applies the same cap to RowHeight.
								If heigth > 200 Then heigth = 200
								rowH.Item("Height") = heigth
							Catch ex As Exception
								heigth = 20
								rowH.Item("Height") = heigth
							End Try
						Else
							heigth = gridMain.RowHeight
							If (heigth > 200) Then heigth = 200
							rowH.Item("Height") = heigth
						End If
					Catch ex As Exception
						
					End Try
					' These two assignments are outside the inner Try. A failure here skips
					' WriteXml and leaves flagSaveLayout set for another attempt.
					rowH.Item("ViewCaptionWidth") = gridMain.ViewCaptionWidth
					rowH.Item("ViewColumnWidth") = gridMain.ViewColumnWidth
					
					Try
						lds.Tables("RowLayout").Rows.Add(rowH)
					Catch ex As Exception
						
					End Try
					' WriteXml writes every table in lds, not only the two layout tables.
					lds.WriteXml(fileName)
					
					' The flag is cleared only after a successful write, so a failed save is
					' retried on the next call.
					flagSaveLayout = False
				End If
			End If
		Catch ex As Exception
			
		End Try
	End Function

	''' <summary>
	''' Save returns 0 whatever saveSettings does.
	''' </summary>
	Public Function Save() As Long
		Dim b As Long = 0
		saveSettings()
		Save = b
	End Function

    Friend Function grid() As C1TrueDBGrid
        Return gridMain
    End Function

    Friend Function Name() As String
        Return resName
    End Function

    ''' <summary>
    ''' Looks up the row by primary key in the "Control" table of ds. It returns Nothing if the
    ''' table is missing, the key is not found, or Find throws.
    ''' </summary>
    Friend Function DataRow(ByVal colName As String) As DataRow
        Dim tb As DataTable
        DataRow = Nothing
        Try
            tb = ds.Tables("Control")
            DataRow = tb.Rows.Find(colName)
        Catch ex As Exception

        End Try
    End Function

    Friend Function DataSource() As DataSet
        DataSource = ds
    End Function

    ''' <summary>
    ''' Constant member name used for binding the column settings table.
    ''' </summary>
    Friend Function DataMemberColumns() As String
        DataMemberColumns = "Columns"
    End Function

    Friend Function DataMemberGrid() As String
        DataMemberGrid = "Grid"
    End Function
    Friend Function formResource() As clsFormRes
        formResource = cRes
    End Function
    ''' <summary>
    ''' getItem always returns 0. Every step of the column setup is wrapped so that a bad stored
    ''' value skips only that step, except the outer Catch, which abandons the rest.
    ''' </summary>
    Overridable Friend Function getItem(ByVal col As C1DisplayColumn) As Long
        ' Init column properties

        getItem = 0

        Try

            Dim drow As DataRow
            Dim resAdded As Boolean
            Dim propStr As String
            Dim backColStr As String = ""

            Dim dropDown As String
            Dim cp As clsControlProperty
            If col Is Nothing Then Exit Function
            Dim colName As String = col.DataColumn.DataField
            If colName = "" Then colName = col.DataColumn.Caption
            ' resAdded is tested below as the sign that the row has just been created for this
            ' column.
            drow = getRow("Columns", colName, resAdded)
            drow("DataField") = colName
            Dim keystr As String = clsResourceKeys.columnText.Key & colName

            ' A new row gets its German caption from the language resources. It also gets empty
            ' strings in the fields that later checks compare with "", so those checks do not meet
            ' DBNull-derived surprises.
            If resAdded Then
                Try
                    If (drow("Caption").ToString = "") Then
                        If colName <> "" Then
                            res.resName = subDir
                            propStr = res.getLanguageResStr(colName, keystr, "German")
                            If propStr <> "" Then
                                drow("Caption") = propStr
                                flagSaveSettings = True
                            End If
                        End If
                    End If
                Catch exc As Exception

                End Try
                drow("BackColor") = ""
                drow("BackColor2") = ""
                drow("LockedUserRights") = ""
                drow("TabStops") = ""
                drow("AlignColumn") = ""
            End If
            drow("KeyCaption") = keystr
            cp = New clsControlProperty(drow("Property").ToString, "GridCaption")
            propStr = drow("Caption").ToString

            ' An empty stored caption falls back to the column name before translation. A caption
            ' of a single space is the way to store a deliberately blank header.
            If propStr = "" Then propStr = colName
            If propStr <> "" Then
                res.resName = subDir
                propStr = res.resStr(propStr, keystr)

                col.DataColumn.Caption = propStr
                If propStr = " " Then col.DataColumn.Caption = ""

            End If

            propStr = drow("BackColor").ToString
            If propStr <> "" Then
                Try
                    ' BackColor is stored as a signed ARGB integer. For example, "-1" gives
                    ' FromArgb(&HFFFFFFFF), which is opaque white. Both colours get the same
                    ' value, so there is no gradient.
                    col.Style.BackColor = System.Drawing.Color.FromArgb(Convert.ToInt32(propStr))
                    col.Style.BackColor2 = System.Drawing.Color.FromArgb(Convert.ToInt32(propStr))
                Catch ex As Exception
                End Try

            End If

            Try
                dropDown = drow("DropDownTable").ToString
            Catch ex As Exception
                dropDown = ""
            End Try

            If dropDown <> "" Then
                Try
                    ' Any drop-down already registered for this column is closed and removed
                    ' first, so calling getItem again does not leave a stale one keyed by the same
                    ' name.
                    If colClsDG.Contains(colName) Then
                        clsdg = colClsDG.Item(colName)
                        colClsDG.Remove(colName)
                        If Not clsdg Is Nothing Then
                            clsdg.close()
                            clsdg = Nothing
                        End If
                    End If
                    Dim strlist() As String = dropDown.Split("#"c)
                    ' The field list is padded to ten entries. Missing fields become Nothing,
                    ' which VB compares equal to "", so a short string fails the three-field check
                    ' instead of throwing.
                    ReDim Preserve strlist(9)
                    If strlist(0) <> "" And strlist(1) <> "" And strlist(2) <> "" Then
                        Dim tabName As String
                        tabName = strlist(0)
                        ' Drops the first character and the last four, then turns backslashes and
                        ' slashes into '#'. For example "\Sub\Tab.xml" (length 12) gives Substring(1, 7) =
                        ' "Sub\Tab", then "Sub#Tab#" & strlist(1). Fewer than five characters
                        ' throws, and the catch leaves the column without a drop-down.
                        tabName = tabName.Substring(1, tabName.Length - 5)
                        tabName = tabName.Replace("\", "#").Replace("/", "#")
                        tabName = tabName & "#" & strlist(1)
                        clsdg = Nothing
                        ' strlist(0) is a path relative to appPath. The new drop-down is
                        ' registered in colClsDG under the column name.
                        clsdg = New clsGridDropDownRes(Me, Me.frmMain, gridMain, tabName,
                                "DropDown", appPath & strlist(0),
                                strlist(1), colName, strlist(2), strlist(3), strlist(4), strlist(5))
                        If Not clsdg Is Nothing Then
                            colClsDG.Add(clsdg, colName)
                        End If
                    End If
                Catch ex As Exception

                End Try
            Else
                ' With no DropDownTable value, any drop-down left from an earlier setup is closed
                ' and dropped.
                If colClsDG.Contains(colName) Then
                    clsdg = colClsDG.Item(colName)
                    colClsDG.Remove(colName)
                    If Not clsdg Is Nothing Then
                        clsdg.close()
                        clsdg = Nothing
                    End If
                End If
            End If

            Try
                ' A stored TabStops string switches the column to owner draw with a myCellEditor.
                ' An existing editor is reused and updated. If the existing editor is of another
                ' type, the cast throws and this step is skipped.
                If TabStopOnOff Then
                    propStr = drow("TabStops").ToString
                    If propStr <> "" Then
                        Dim tb As New clsTabStop(propStr)
                        col.OwnerDraw = True
                        If col.DataColumn.Editor Is Nothing Then
                            Dim ct As New myCellEditor(gridMain.ContextMenuStrip, col.Style, tb, Me)
                            col.DataColumn.Editor = ct
                        Else
                            Dim ct As myCellEditor = col.DataColumn.Editor
                            ct.clsTabstops = tb
                            ct.GridRes = Me
                            ct.gStyle = col.Style
                        End If
                    End If

                End If
            Catch ex As Exception

            End Try
            Try
                ' backColStr holds the AlignColumn value, read as a number with Val. It stays
                ' non-empty when an explicit alignment is stored, and the language code below uses
                ' that to leave the alignment alone.
                backColStr = drow("AlignColumn").ToString
                If backColStr <> "" Then
                    Dim al As AlignHorzEnum = Val(backColStr)
                    col.Style.HorizontalAlignment = al
                End If
            Catch ex As Exception

            End Try
            Try
                If (TabStopOnOff) Then
                    If col.DataColumn.Editor Is Nothing Then
                        ' When tab stops are enabled, every column gets an editor, even one
                        ' without TabStops, but only in touch mode or when the grid has a context
                        ' menu.
                        If flagOnlyTouch Or gridMain.ContextMenuStrip IsNot Nothing Then
                            col.DataColumn.Editor = New myCellEditor(gridMain.ContextMenuStrip, col.Style, Nothing, Me)
                        End If
                    Else
                        Dim ct As myCellEditor = col.DataColumn.Editor
                        ct.GridRes = Me
                        ct.gStyle = col.Style
                    End If
                End If
            Catch ex As Exception

            End Try

            col.Locked = Not cUser.getEnabledAccess(drow("LockedUserRights").ToString)
            ' Locked columns also refuse focus, so keyboard navigation skips them.
            col.AllowFocus = Not col.Locked

            propStr = drow("VisibleUserRights").ToString
            If propStr <> "" Then
                col.Visible = cUser.getVisibleAccess(propStr)
            Else
                ' With no stored visibility rights, a column whose name maps to a language other
                ' than neutral or German is hidden. Its rights are stored as "4096", so later runs
                ' go through the rights check instead.
                If Not flagSysRes Then
                    Try
                        Dim li As clsConnBuilder.enumLanguageID = getLangID(colName)
                        If li <> clsConnBuilder.enumLanguageID.LG_Neutral AndAlso li <> clsConnBuilder.enumLanguageID.LG_German Then

                            drow("VisibleUserRights") = "4096"
                            flagSaveSettings = True
                            col.Visible = False
                        End If
                    Catch ex As Exception

                    End Try
                End If

            End If

            ' LanguageKey is normalised to "0" or "1". "Beschreibung" is always "0". Empty becomes
            ' "1" only for language columns, " " becomes "0", and any other value becomes "1". For
            ' example, "x" is rewritten as "1" and flagSaveLayout is set.
            If Not handleLangColExtern Then
                Try
                    If colName <> "Beschreibung" Then
                        propStr = drow("LanguageKey").ToString
                    Else
                        propStr = "0"
                    End If
                Catch ex As Exception
                    propStr = ""
                End Try

                If propStr = "" Then
                    If isLangColumn(colName) Then
                        Try
                            drow("LanguageKey") = "1"
                            propStr = "1"
                            flagSaveLayout = True
                        Catch ex As Exception
                        End Try
                    End If
                Else

                    Select Case propStr
                        Case "1"
                        Case "0"
                        Case " "
                            drow("LanguageKey") = "0"
                            propStr = "0"
                            flagSaveLayout = True
                        Case Else
                            drow("LanguageKey") = "1"
                            propStr = "1"
                            flagSaveLayout = True
                    End Select

                End If

                If propStr = "1" Then
                    ' A language column is drawn by the owner and made read-only when the UI
                    ' language is not German or German cells are translated. colLangCol is checked
                    ' first because adding a duplicate key would throw.
                    If (aktLanguageStr <> "German") Or translateGermanCells > 0 Then
                        col.OwnerDraw = True
                        col.Locked = True
                        col.AllowFocus = False
                        If Not colLangCol.Contains(colName) Then
                            colLangCol.Add(colName, colName)
                        End If

                    End If
                    ' Language columns default to near alignment unless AlignColumn set one.
                    If backColStr = "" Then
                        col.Style.HorizontalAlignment = AlignHorzEnum.Near
                    End If

                End If
            Else
                If isLangColumn(colName) Then
                    If backColStr = "" Then
                        col.Style.HorizontalAlignment = AlignHorzEnum.Near
                    End If

                End If
            End If

            ' Only administrators may resize columns.
            col.AllowSizing = cUser.isAdmin()
            ' A negative textWrap or stringTrim means no stored value, and the grid-wide defaults
            ' apply instead.
            If (cp.textWrap >= 0) Then
                Try
                    col.Style.Wrap = cp.textWrap
                Catch

                End Try
            Else
                If flagWrapTextCellOnOff Then
                    col.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.VerticalRowFit
                Else
                    col.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.NoWrap
                End If
            End If

            If cp.stringTrim >= 0 Then
                Try
                    col.Style.Trimming = cp.stringTrim
                Catch
                End Try
            Else
                col.Style.Trimming = StringTrimming.EllipsisCharacter
            End If


            ' Select Case True takes the first matching type. Each type accepts only its own
            ' format codes: 1–4 for dates, 5–7 for integers, 8–10 for Double or Single. A DateTime
            ' column with displFormat 6 keeps "d", and other types are left untouched.
            Select Case True
                Case col.DataColumn.DataType Is GetType(System.DateTime)
                    col.DataColumn.NumberFormat = "d"
                    If cp.displFormat > 0 Then
                        Select Case cp.displFormat
                            Case 1
                                col.DataColumn.NumberFormat = "g"
                            Case 2, 3, 4
                                col.DataColumn.NumberFormat = cp.PropDisplFmt(cp.displFormat).ToString
                        End Select
                    End If
                Case col.DataColumn.DataType Is GetType(Int32), col.DataColumn.DataType Is GetType(Int16), col.DataColumn.DataType Is GetType(Integer)
                    col.DataColumn.NumberFormat = ""
                    If cp.displFormat > 0 Then
                        Select Case cp.displFormat
                            Case 5, 6, 7
                                col.DataColumn.NumberFormat = cp.PropDisplFmt(cp.displFormat).ToString
                        End Select
                    End If
                Case col.DataColumn.DataType Is GetType(Double), col.DataColumn.DataType Is GetType(Single)
                    col.DataColumn.NumberFormat = ""
                    If cp.displFormat > 0 Then
                        Select Case cp.displFormat
                            Case 8, 9, 10
                                col.DataColumn.NumberFormat = cp.PropDisplFmt(cp.displFormat).ToString
                        End Select
                    End If

            End Select

        Catch ex As Exception
        End Try
    End Function

End Class
