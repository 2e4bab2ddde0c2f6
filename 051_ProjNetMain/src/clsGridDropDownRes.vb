' Attaches a translatable, user-configurable dropdown list to one column of a main C1TrueDBGrid
' and keeps its captions, colours, rights and layout in two XML files per resource name. The
' constructor loads the dropdown's rows, either from a DataTable that cBuild returns or from an
' OleDb query. It then reads both XML files into ds and lds, styles and sizes the dropdown from
' them, and binds it to the main grid column. Later, refresh, update and reloadRestStr reapply or
' push captions. Column resize, row resize, column move and dropdown close events feed the
' flagSaveLayout dirty flag that saveLayout checks before rewriting the layout file.
Imports C1.Win.C1TrueDBGrid
Imports System.IO

Public Class clsGridDropDownRes
	''' <summary>
	''' Main grid that hosts the dropdown control and whose column named colunmNameGrid is given the
	''' dropdown.
	''' </summary>
	Private WithEvents gridMain As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	''' <summary>
	''' Created with the instance and declared WithEvents so the resize, move and close handlers at
	''' the end of the class receive its events.
	''' </summary>
	Private WithEvents gridDropDown As C1.Win.C1TrueDBGrid.C1TrueDBDropdown = New C1.Win.C1TrueDBGrid.C1TrueDBDropdown
	''' <summary>
	''' Resource DataSet named "GridResource", with a "Columns" table keyed by DataField and a
	''' "Grid" table keyed by Name, stored in the .xgrd file.
	''' </summary>
	Dim ds As DataSet
	''' <summary>
	''' Layout DataSet named "GridLayout", with a "ColumnLayout" table of widths and ordinals and a
	''' single-row "RowLayout" table of height, stored in the .xlay file.
	''' </summary>
	Dim lds As DataSet
	Dim resName As String
	''' <summary>
	''' Dirty flag for the layout: set by the grid events and by getItem, and cleared by saveLayout
	''' after a successful write.
	''' </summary>
	Dim flagSaveLayout As Boolean
	Dim cRes As clsGridRes
	Dim table As String
	Dim sourceDs As DataSet
	Dim tab As DataTable
	Dim view As DataView
	Dim subDir As String
	Dim resFileName As String
	Dim resLayoutFileName As String
	Dim DBFileName As String
	Dim TableName As String
	Dim cNameGrid As String
	Dim cNameDropDownGrid As String
	Dim cTranslateNameDropDownGrid As String
	Dim conn As System.Data.OleDb.OleDbConnection
	Dim adap As System.Data.OleDb.OleDbDataAdapter
	''' <summary>
	''' Running width total that loadGridRes turns into the dropdown width.
	''' </summary>
	Dim gwidth As Integer
	Dim editCol As Boolean
	Dim langCol As Boolean
	''' <summary>
	''' Table supplied by cBuild; when it is Nothing the rows are loaded from the database into
	''' sourceDs instead.
	''' </summary>
	Dim dst As DataTable
	''' <summary>
	''' Set by getItem when a new column caption was filled in from the German resource, so the
	''' constructor ends with a Save.
	''' </summary>
	Dim flagSaveSettings As Boolean = False
	''' <summary>
	''' Raised by refresh after the resources have been reapplied.
	''' </summary>
	Public Event refreshDropDownGridAfterEdit()
	
	Public Overrides Function ToString() As String
		ToString = resName
	End Function

	''' <summary>
	''' The steps run in a fixed order: load the rows, build file paths, read the XML settings, then
	''' apply visibility, widths and resources, and finally bind to the main grid. Each later step
	''' reads ds and lds, which only loadSettings creates, so reordering them leaves those DataSets
	''' Nothing.
	''' </summary>
	Public Sub New(ByVal cResource As clsGridRes, ByVal frm As System.Windows.Forms.Form, ByVal grid As C1TrueDBGrid, ByVal SettingsName As String, ByVal subDirectory As String, ByVal dropDownDBFileName As String, ByVal dropDownTableName As String, ByVal colunmNameGrid As String, ByVal columnNameDropDownGrid As String, ByVal columnTranslateNameDropDownGrid As String, ByVal allowEdit As String, ByVal langColumn As String)
		
		subDir = subDirectory
		resName = SettingsName
		
		Try
			' appPath is shared state; it is filled once from the startup path and reused for
			' every resource path below.
			If appPath = "" Then
				appPath = System.Windows.Forms.Application.StartupPath
			End If
			resName = SettingsName
			gridMain = grid
			cRes = cResource
			sourceDs = Nothing
			tab = Nothing
			subDir = subDirectory
			DBFileName = dropDownDBFileName
			TableName = dropDownTableName
			cNameGrid = colunmNameGrid
			cNameDropDownGrid = columnNameDropDownGrid
			cTranslateNameDropDownGrid = columnTranslateNameDropDownGrid
			gwidth = 0
		Catch ex As Exception
			
		End Try
		Try
			' Only the exact string "1" turns these flags on; any other value leaves them False.
			If allowEdit = "1" Then
				editCol = True
			End If
			If langColumn = "1" Then
				langCol = True
			End If

		Catch ex As Exception
			
		End Try
		Try
			' Key is the database file name, "#", then the table name, for example
			' "Data.mdb#Units"; a returned table skips the database query entirely.
			dst = cBuild(DBFileName & "#" & TableName)
			If dst Is Nothing Then
				conn = New System.Data.OleDb.OleDbConnection
				conn.ConnectionString = getConnString(DBFileName)
				sourceDs = New DataSet(TableName)
				conn.Open()
				' Closing brackets in the table name are doubled so the bracketed identifier stays
				' intact, for example a]b becomes [a]]b].
				adap = New System.Data.OleDb.OleDbDataAdapter("Select * from [" & Replace(TableName, "]", "]]") & "]", conn)
				' FillSchema with SchemaType.Source runs before Fill so the loaded table also
				' carries the source's key and column constraints.
				adap.FillSchema(sourceDs, SchemaType.Source, TableName)
				adap.Fill(sourceDs, TableName)
			End If
		Catch ex As Exception
			cLog.msgBoxComm(ex, "Error loading DropDown !", True)
			Exit Sub
		Finally
			' Runs on success and failure alike; conn exists only when the database branch was
			' taken.
			If Not conn Is Nothing Then
				conn.Close()
			End If
		End Try
		
		Try
			' The dropdown has to be added to the main grid's controls before it can serve as that
			' grid's column dropdown.
			gridMain.Controls.Add(gridDropDown)
		Catch ex As Exception
		
		End Try
		
		Try
			If Not sourceDs Is Nothing Then
				gridDropDown.DataSource = sourceDs.Tables(TableName)
				gridDropDown.DataMember = ""
				gridDropDown.Rebind(False)
			End If
			' At most one of these two branches binds, because sourceDs is only filled when dst is
			' Nothing, and a failed load exits above.
			If Not dst Is Nothing Then
				gridDropDown.DataSource = dst
				gridDropDown.DataMember = ""
				gridDropDown.Rebind(False)
			End If
		Catch ex As Exception
			cLog.msgBoxComm(ex, "Error loading DropDown !", True)
			Exit Sub
		End Try
		
		resFileName = appPath & "\LangRes\Grid\"
		resLayoutFileName = appPath & "\LangRes\Grid\Layout\"
		' An empty subdirectory falls back to "SubDir", so the branch below always runs.
		If subDir = "" Then
			subDir = "SubDir"
		End If
		If subDir <> "" Then
			resFileName = resFileName & subDir & "\"
			If Not Directory.Exists(resFileName) Then
				Directory.CreateDirectory(resFileName)
			End If
			resFileName = resFileName & "DropDown\"
			If Not Directory.Exists(resFileName) Then
				Directory.CreateDirectory(resFileName)
			End If
			resLayoutFileName = resFileName & "Layout\"
			If Not Directory.Exists(resLayoutFileName) Then
				Directory.CreateDirectory(resLayoutFileName)
			End If
		End If
		' Example: with subDir "Orders" and resName "Units" the files are
		' appPath\LangRes\Grid\Orders\DropDown\Units.xgrd and ...\DropDown\Layout\Units.xlay.
		resFileName = resFileName & resName & ".xgrd"
		resLayoutFileName = resLayoutFileName & resName & ".xlay"
		Dim _type As Type		
		' The main grid's source is recognised by type name only; a DataSet, DataTable or DataView
		' sets tab, and any other source leaves tab Nothing.
		If Not grid.DataSource Is Nothing Then
			_type = grid.DataSource.GetType()
			Try
				If _type.Name = "DataSet" Then
					table = grid.DataMember
					sourceDs = grid.DataSource
					tab = sourceDs.Tables(table)
				End If
				If _type.Name = "DataTable" Then
					table = grid.DataMember
					tab = grid.DataSource
					table = tab.TableName
				End If
				
				If _type.Name = "DataView" Then
					table = grid.DataMember
					view = grid.DataSource
					tab = view.Table
					table = tab.TableName
					' Marks the first and third columns of the underlying table read-only, which
					' affects every view on that table, the main grid included.
					view.Table.Columns(0).ReadOnly = True
					view.Table.Columns(2).ReadOnly = True
				End If
			Catch ex As Exception
			End Try
		End If
		Try
			Try
				
				' Must run before the calls below because it creates ds and lds from the XML
				' files.
				loadSettings()
			Catch ex As Exception
				
			End Try
		Catch err As Exception
			cLog.msgBoxComm(err, True)
		End Try
		Try
			
		Catch err As Exception
			cLog.msgBoxComm(err, True)
		End Try
		
		Try
			' Adds a ColumnLayout row for each column before gridDefInit reads widths from that
			' table.
			getLangColumns(gridDropDown)
		Catch ex As Exception
		End Try
		
		Try
			gridDefInit(gridDropDown)
		Catch ex As Exception
		End Try
		Try
			' Resets gwidth and sums visible column widths into the final dropdown width, so any
			' width gridDefInit added is replaced here.
			loadGridRes(gridDropDown, True)
		Catch ex As Exception
			
		End Try
		Try
			cRes.addGridDropDownRes(Me, resName)
		Catch ex As Exception
			
		End Try
		Try
			If Not tab Is Nothing Then
				' The first key column of the main grid's table is made unfocusable in the
				' dropdown when the dropdown has a column of that name.
				If tab.PrimaryKey.Count > 0 Then
					Dim keyName As String = tab.PrimaryKey(0).ColumnName
					If keyName <> "" Then
						gridDropDown.DisplayColumns(keyName).AllowFocus = False
					End If
				End If
			End If
		Catch ex As Exception
			
		End Try
		Try
			' ValueMember is the dropdown column matched against the main column's value; with a
			' translate column set, the main grid shows that column's text instead of the stored
			' value.
			gridMain.Columns(colunmNameGrid).DropDown = gridDropDown
			gridDropDown.ValueMember = columnNameDropDownGrid
			If columnTranslateNameDropDownGrid <> "" Then
				gridDropDown.DisplayMember = columnTranslateNameDropDownGrid
				gridMain.Columns(colunmNameGrid).ValueItems.Translate = True
				gridDropDown.ValueTranslate = True
			End If
		Catch ex As Exception
		End Try
		Try
			' Writes the captions that getItem filled in from the German resource during this
			' constructor.
			If flagSaveSettings Then
				Save()
			End If
		Catch ex As Exception
		End Try
	End Sub
	
	
	''' <summary>
	''' saveLayout must run before the references are cleared, because it reads the dropdown's
	''' columns through grid().
	''' </summary>
	Public Sub close()
		 Try
		 	cRes.delGridDropDownRes(resName)
		Catch ex As Exception
		End Try
		Try
			saveLayout()
		Catch ex As Exception
		End Try
		Try
			ds.Clear()
			lds.Clear()
			ds = Nothing
			lds = Nothing
		Catch ex As Exception
		End Try
		Try
			tab = Nothing
			sourceDs = Nothing
			gridMain = Nothing
			gridDropDown = Nothing
			cRes = Nothing
			resName = ""
			table = ""
		Catch ex As Exception
		End Try
	End Sub
	
	''' <summary>
	''' Always returns 1; exceptions are swallowed so that the event is still raised.
	''' </summary>
	Public Function refresh() As Long
		refresh = 1
		Try
			loadGridRes(gridDropDown, False)
		Catch ex As Exception
			
		End Try
		Try
			RaiseEvent refreshDropDownGridAfterEdit()
		Catch ex As Exception
			
		End Try
	End Function
	
	''' <summary>
	''' Applies the "Columns" and "Grid" resources to the dropdown and sizes it; firstCall does not
	''' change what is done.
	''' </summary>
	Private Function loadGridRes(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBDropdown, ByVal firstCall As Boolean) As Integer
		Dim column As C1.Win.C1TrueDBGrid.C1DisplayColumn
		Dim retval As Long
		loadGridRes = 1
		gwidth = 0
		
		Try
			For Each column In grid.DisplayColumns
				retval = getItem(column)
			Next
			retval = getItem(grid)
		Catch ex As Exception
			' Any failure while applying resources falls back to a fixed 700 pixels of column
			' width.
			gwidth = 700
		End Try
		' Example: visible columns of 120 and 80 give a width of 250; after an exception the width
		' is 750.
		gridDropDown.Width = gwidth + 50
	End Function
	
	''' <summary>
	''' Applies stored column widths from lds and a fixed visual style; a failure is reported with
	''' the resource name.
	''' </summary>
	Private Function gridDefInit(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBDropdown) As Long
		Dim column As C1.Win.C1TrueDBGrid.C1DisplayColumn
		Dim first As Boolean
		gridDefInit = 1
		Dim ColumnKey As String = ""
		Try
			For Each column In grid.DisplayColumns
				first = True
				Try
					Dim width As Integer = 0
					ColumnKey = column.DataColumn.DataField
					If ColumnKey = "" Then
						ColumnKey = column.DataColumn.Caption
					End If
					' ColumnLayout is keyed by DataField, or by Caption when DataField is empty,
					' the same key that getLangColumns and saveLayout use.
					Dim drColumn As DataRow = lds.Tables("ColumnLayout").Rows.Find(ColumnKey)
					If Not drColumn Is Nothing Then
						width = CInt(drColumn.Item("Width"))
						If width > 0 Then
							column.Width = width
							gwidth = gwidth + width
							first = False
						End If
					End If
					
				Catch ex As Exception
				End Try
				' Columns without a positive stored width, including the -1 rows that
				' getLangColumns adds, are auto-sized and counted as 200.
				If first Then
					gwidth = gwidth + 200
					column.AutoSize()
				End If
			Next
			grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Blue
			grid.BorderStyle = BorderStyle.None
			grid.BackColor = MainBackColor
			Try
				
				' gradientModeGrid is a shared setting converted to the enum; if the conversion
				' throws, Vertical is used.
				grid.Style.GradientMode = CType(gradientModeGrid, GradientModeEnum)
			Catch ex As Exception
				grid.Style.GradientMode = GradientModeEnum.Vertical
			End Try
			grid.Style.Borders.BorderType = BorderTypeEnum.None
			
			grid.CaptionStyle.GradientMode = GradientModeEnum.Vertical
			grid.CaptionStyle.BackColor = Color.SteelBlue
			grid.CaptionStyle.BackColor2 = Color.SkyBlue
			grid.CaptionStyle.Borders.BorderType = BorderTypeEnum.Raised
			grid.CaptionStyle.HorizontalAlignment = AlignHorzEnum.Center
			grid.CaptionStyle.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
			grid.CaptionStyle.Wrap = TextWrapping.Normal
			
			grid.HeadingStyle.GradientMode = GradientModeEnum.Vertical
			grid.HeadingStyle.BackColor = Color.Silver
			grid.HeadingStyle.BackColor2 = Color.WhiteSmoke
			grid.HeadingStyle.Borders.BorderType = BorderTypeEnum.Raised
			grid.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Center
			grid.HeadingStyle.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
			grid.HeadingStyle.Wrap = TextWrapping.Normal
			
			' These assignments replace the SteelBlue/SkyBlue caption values set above, so the
			' caption ends up SkyBlue to WhiteSmoke.
			grid.CaptionStyle.GradientMode = GradientModeEnum.Vertical
			grid.CaptionStyle.BackColor = Color.SkyBlue
			grid.CaptionStyle.BackColor2 = Color.WhiteSmoke
			grid.CaptionStyle.Borders.BorderType = BorderTypeEnum.Raised
			grid.CaptionStyle.HorizontalAlignment = AlignHorzEnum.Center
			grid.CaptionStyle.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
			grid.CaptionStyle.Wrap = TextWrapping.Normal
		Catch ex As Exception
			cLog.msgBoxComm(ex, "GridDropDownDefInit : " & resName, True)
		End Try
	End Function
	
	''' <summary>
	''' Shows only language-neutral columns and those in the current member's language, and ensures
	''' ColumnLayout has a row per column and RowLayout has one row.
	''' </summary>
	Friend Function getLangColumns(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBDropdown) As Integer
		Dim column As C1.Win.C1TrueDBGrid.C1DisplayColumn
		getLangColumns = 1
		Dim column_Name As String
		Try
			Dim enLangID As clsConnBuilder.enumLanguageID
			Dim setVisible As Boolean
			Dim dr As DataRow
			dr = Nothing
			For Each column In grid.DisplayColumns
				column_Name = ""
				Try
					column_Name = column.DataColumn.DataField
					If column_Name = "" Then
						column_Name = column.DataColumn.Caption
					End If
					' A new column gets Width and Ordinal -1, which gridDefInit treats as "no
					' stored width".
					dr = lds.Tables("ColumnLayout").Rows.Find(column_Name)
					If dr Is Nothing Then
						dr = lds.Tables("ColumnLayout").NewRow()
						dr.Item("Column") = column_Name
						dr.Item("Width") = -1
						dr.Item("Ordinal") = -1
						lds.Tables("ColumnLayout").Rows.Add(dr)
					End If
				Catch err As Exception
				End Try
				' Columns named "index" or "Visible" are always hidden; otherwise getLangID
				' decides, and a language-specific column shows only when it matches
				' cUser.currentMember.
				If column_Name <> "index" Then
					If column_Name <> "Visible" Then
						enLangID = getLangID(column_Name)
						If enLangID = clsConnBuilder.enumLanguageID.LG_Neutral Then
							setVisible = True
						Else
							If cUser.currentMember = enLangID Then
								setVisible = True
							Else
								setVisible = False
							End If
						End If
					Else
						setVisible = False
					End If
				Else
					setVisible = False
				End If
				' Hidden columns are also locked and unfocusable, so they cannot be edited through
				' keyboard navigation.
				column.Visible = setVisible
				column.Locked = Not setVisible
				column.AllowFocus = setVisible
			Next
		Catch ex As Exception
			cLog.msgBoxComm(ex, True)
		End Try
		Try
			' Minimum row height is the font height plus 3 pixels.
			Dim FH As Integer = grid.Font.Height + 3
			Dim dr As DataRow
			If lds.Tables("RowLayout").Rows.Count = 0 Then
				dr = lds.Tables("RowLayout").NewRow
				dr.Item("Height") = FH
				lds.Tables("RowLayout").Rows.Add(dr)
			Else
				dr = lds.Tables("RowLayout").Rows(0)
			End If
			Dim i As Integer
			Try
				i = CInt(dr.Item("Height").ToString)
				' Example: with font height 13 the minimum is 16, so a stored 12 becomes 16 and a
				' stored 20 stays 20.
				If i < FH Then
					i = FH
				End If
			Catch ex As Exception
				
			End Try
			grid.RowHeight = i
		Catch ex As Exception
		End Try
		
	End Function
	
	
	''' <summary>
	''' Opens the shared editor form on this resource and then resizes that form.
	''' </summary>
	Public Sub edit()
		Try
			
			fEditGridDropDownRes.editColumn(Me)
			
			cBuild.resizeFrm(fEditGridDropDownRes)
		Catch ex As Exception
		End Try
	End Sub
	
	''' <summary>
	''' Reads ds and lds from their files, or creates and writes fresh ones, and then adds any
	''' missing tables or columns so later code can rely on the schema.
	''' </summary>
	Private Function loadSettings() As Long
		Dim dcArr(0) As DataColumn
		Dim s As String
		loadSettings = 0

		Try
				
			s = resFileName
			ds = New DataSet
			ds.DataSetName = "GridResource"
			If File.Exists(s) Then
				ds.ReadXml(s)
				 ' The schema is added after ReadXml so that files written by older layouts gain
				 ' any missing columns and primary keys.
				 addResourceTable()
			Else 
				 addResourceTable()
					ds.WriteXml(s)
			End If
		Catch ex1 As Exception
			cLog.msgBoxComm(ex1, True)
			addResourceTable()
		End Try
		Try
			s = resLayoutFileName
					
			lds = New DataSet
			lds.DataSetName = "GridLayout"
					If File.Exists(s) Then
						lds.ReadXml(s)
						addLayoutTable()
			
					Else
						addLayoutTable()
						lds.WriteXml(s)
			
					End If
		Catch ex1 As Exception
			' On a layout read failure the resource file is rewritten; saveLayout then writes
			' layout only if flagSaveLayout is set.
			saveSettings()
		End Try
		Try
			' If ColumnLayout is still absent, it is recreated, saved and reported by resource
			' name.
			If Not lds.Tables.Contains("ColumnLayout") Then
				Try
					addLayoutTable()
					saveSettings()
					
					cLog.msgBoxComm("Grid Resource :" & resName & "  Table :ColumnLayout missing!")
				Catch ex As Exception
				End Try
			End If
		Catch ex As Exception
		End Try
	End Function
	
	''' <summary>
	''' Writes the resource file and then lets saveLayout write the layout file if it is dirty; a
	''' Nothing ds skips both.
	''' </summary>
	Private Function saveSettings() As Long
		saveSettings = 0
		Try
			If ds Is Nothing Then
				Exit Function
			End If
			ds.WriteXml(resFileName)
		Catch ex1 As Exception
			cLog.msgBoxComm(ex1, True)
		End Try
		
		
		Try
			
			saveLayout()
			
		Catch exSave As Exception
		End Try
		
		
	End Function
	
	''' <summary>
	''' Only when flagSaveLayout is set does it rebuild both layout tables from the live dropdown
	''' and write them; otherwise nothing is written.
	''' </summary>
	Private Function saveLayout() As Long
		Dim s As String = resLayoutFileName
		saveLayout = 1
		Try
			If Not lds Is Nothing Then
				If flagSaveLayout Then
					Dim i As Integer = 0
					' Rows are rebuilt from scratch so the stored order follows the current
					' display order after column moves.
					lds.Tables("ColumnLayout").Rows.Clear()
					Dim dr As DataRow
					Dim column As C1.Win.C1TrueDBGrid.C1DisplayColumn
					' grid here is the grid() function, that is, the dropdown control.
					For Each column In (grid.DisplayColumns)
						dr = lds.Tables("ColumnLayout").NewRow()
						Dim columnName As String = column.DataColumn.DataField
						If columnName = "" Then
							columnName = column.DataColumn.Caption
						End If
						dr.Item("Column") = columnName
						dr.Item("Width") = column.Width
						' Ordinal is the 0-based display position; it still advances when a row is
						' skipped below.
						dr.Item("Ordinal") = i
						Try
							' A second column with the same key violates the primary key, so that
							' row is dropped and the rest are still saved.
							lds.Tables("ColumnLayout").Rows.Add(dr)
						Catch ex As Exception
							
						End Try
						i = i + 1
					Next
					lds.Tables("RowLayout").Rows.Clear()
					dr = lds.Tables("RowLayout").NewRow()
					' WriteXml writes no schema here, so on reload these values come back as
					' strings; readers therefore convert with CInt or ToString.
					dr.Item("Height") = grid.RowHeight
					Try
						lds.Tables("RowLayout").Rows.Add(dr)
					Catch ex As Exception
						
					End Try
					lds.WriteXml(s)
					flagSaveLayout = False
				End If
			End If
		Catch err As Exception
			
		End Try
	End Function
	
	''' <summary>
	''' Always returns 0, whatever saveSettings does.
	''' </summary>
	Friend Function Save() As Long
		Save = 0
		saveSettings()
	End Function
	
	Friend Function grid() As C1.Win.C1TrueDBGrid.C1TrueDBDropdown
		grid = gridDropDown
	End Function
	
	Friend Function Name() As String
		Name = resName
	End Function
	
	''' <summary>
	''' Looks up a row by primary key in ds's "Control" table; any exception, such as a missing
	''' table, yields Nothing.
	''' </summary>
	Friend Function DataRow(ByVal colName As String) As DataRow
		DataRow = Nothing
		Try
			DataRow = ds.Tables("Control").Rows.Find(colName)
		Catch ex As Exception
		End Try
	End Function
	
	Friend Function DataSource() As DataSet
		DataSource = ds
	End Function
	
	''' <summary>
	''' Names the ds table of column resources that update iterates.
	''' </summary>
	Friend Function DataMemberColumns() As String
		DataMemberColumns = "Columns"
	End Function
	
	''' <summary>
	''' Names the ds table of grid-level resources that update iterates.
	''' </summary>
	Friend Function DataMemberGrid() As String
		DataMemberGrid = "Grid"
	End Function
	
	''' <summary>
	''' Applies one column's stored resource row, creating it on first sight, and adds its width to
	''' gwidth when it stays visible.
	''' </summary>
	Friend Overridable Function getItem(ByVal col As C1.Win.C1TrueDBGrid.C1DisplayColumn) As Long
		Dim first As Boolean
		getItem = 0
		Try
			If Not col Is Nothing Then
				
				Dim drColumn As DataRow
				Dim str As String
				str = col.DataColumn.DataField
				If str = "" Then
					str = col.DataColumn.Caption
				End If
				' first is set True only when getRow had to create the row.
				drColumn = getRow("Columns", str, first)
				drColumn.Item("DataField") = str
				Dim ColumnKey As String = clsResourceKeys.columnText.Key & str
				' A new row gets its caption from the German resource for this column key, and its
				' colour and lock-rights fields are initialised empty.
				If first Then
					Try
						If drColumn.Item("Caption").ToString = "" Then
							If str <> "" Then
								res.resName = subDir
								str = res.getLanguageResStr(str, ColumnKey, "German")
								If str <> "" Then
									drColumn.Item("Caption") = str
									flagSaveSettings = True
								End If
							End If
						End If
					Catch ex As Exception
						
					End Try
					drColumn.Item("BackColor") = ""
					drColumn.Item("BackColor2") = ""
		  		   drColumn.Item("LockedUserRights") = ""
				End If
				' The stored caption is passed through res.resStr with the column key; a result of
				' a single space blanks the header.
				str = drColumn.Item("Caption").ToString
				
				drColumn.Item("KeyCaption") = ColumnKey
				If str <> "" Then
					res.resName = subDir
					str = res.resStr(str, ColumnKey)
					col.DataColumn.Caption = str
					If str = " " Then
						col.DataColumn.Caption = ""
					End If
				End If
				' Colours are stored as signed ARGB integers, for example "-65536" gives opaque
				' red; text that does not parse leaves the style unchanged.
				str = drColumn.Item("BackColor").ToString
				If str <> "" Then
					Try
						col.Style.BackColor = Color.FromArgb(Convert.ToInt32(str))
					Catch ex As Exception
					End Try
				End If
				str = drColumn.Item("BackColor2").ToString
				If str <> "" Then
					Try
						col.Style.BackColor2 = Color.FromArgb(Convert.ToInt32(str))
					Catch ex As Exception
					End Try
				End If
				' Lock state comes from the user's rights for LockedUserRights, and focus follows
				' it.
				col.Locked = Not cUser.getEnabledAccess(drColumn.Item("LockedUserRights").ToString)
				col.AllowFocus = Not col.Locked
				' Rights can only hide a column that is visible already; they never re-show one
				' that getLangColumns hid.
				If col.Visible = True Then
					col.Visible = cUser.getEnabledAccess(drColumn.Item("VisibleUserRights").ToString)
				End If
				If col.Visible Then
					gwidth = gwidth + col.Width
			    End If
				' The LanguageKey lookup is guarded because the column can be absent from ds's
				' schema.
				Try
      				str =  drColumn.Item("LanguageKey").ToString
				Catch ex As Exception
      				str = ""
				End Try
      				' An empty key is set to "1" only for columns that isLangColumn accepts and
      				' only when the main grid's table is known.
      				If str = "" Then
      					If isLangColumn(col.DataColumn.DataField) Then
      						If Not tab Is Nothing Then
								Try
      							drColumn.Item("LanguageKey") = "1"
									str = "1"
      							flagSaveLayout = True
								Catch ex As Exception
								End Try
      						End If
							
      					 End If
      				Else
      					' Stored values are normalised: "1" and "0" stay, a single space becomes
      					' "0", and anything else becomes "1".
      					Select Case str
      						Case "1"
      						Case "0"
      						Case " " 
      							drColumn.Item("LanguageKey") = "0"
      							str = "0"
      							flagSaveLayout = True
      						Case Else
      							drColumn.Item("LanguageKey") = "1"
      							str = "1"
      							flagSaveLayout = True
      					End Select
      				End If
      				' Any non-empty key, "0" included, makes the column owner-drawn, locked and
      				' unfocusable.
      				If str <> "" Then
      					col.OwnerDraw = True
      					col.Locked = True
      					col.AllowFocus = False
      				End If
      				getItem = 0
			End If
		Catch ex As Exception
		End Try
	End Function
	
	''' <summary>
	''' Same scheme at grid level: the "Grid" row keyed by the dropdown's Name holds caption,
	''' colours and enabling rights.
	''' </summary>
	Friend Overridable Function getItem(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBDropdown) As Long
		Dim first As Boolean
		getItem = 0
		Try
			If Not grid Is Nothing Then
				
				Dim drGrid As DataRow
				drGrid = getRow("Grid", grid.Name, first)
				If first Then
					drGrid.Item("Caption") = grid.Caption
					drGrid.Item("CaptionBackColor") = ""
					drGrid.Item("CaptionBackColor2") = ""
					drGrid.Item("HeadBackColor") = ""
					drGrid.Item("HeadBackColor2") = ""
					drGrid.Item("BackColor") = ""
					drGrid.Item("EnabledUserRights") = ""
				End If
				Dim str As String
				str = drGrid.Item("Caption").ToString
				' The caption key uses resName rather than the control name, so each resource name
				' has its own caption entry.
				Dim captionKey As String = clsResourceKeys.captionText.Key & resName
				
				drGrid.Item("KeyCaption") = captionKey
				If str <> "" Then
					res.resName = subDir
					str = res.resStr(str, captionKey)
					grid.Caption = str
					If str = " " Then
						grid.Caption = ""
					End If
				End If
				str = drGrid.Item("BackColor").ToString
				If str <> "" Then
					Try
						grid.BackColor = Color.FromArgb(Convert.ToInt32(str))
					Catch ex As Exception
					End Try
				End If
				str = drGrid.Item("CaptionBackColor").ToString
				If str <> "" Then
					Try
						grid.CaptionStyle.BackColor = Color.FromArgb(Convert.ToInt32(str))
					Catch ex As Exception
					End Try
				End If
				str = drGrid.Item("CaptionBackColor2").ToString
				If str <> "" Then
					Try
						grid.CaptionStyle.BackColor2 = Color.FromArgb(Convert.ToInt32(str))
					Catch ex As Exception
					End Try
				End If
				str = drGrid.Item("HeadBackColor").ToString
				If str <> "" Then
					Try
						grid.HeadingStyle.BackColor = Color.FromArgb(Convert.ToInt32(str))
					Catch ex As Exception
					End Try
				End If
				str = drGrid.Item("HeadBackColor2").ToString
				If str <> "" Then
					Try
						grid.HeadingStyle.BackColor2 = Color.FromArgb(Convert.ToInt32(str))
					Catch ex As Exception
					End Try
				End If
				' The whole dropdown is disabled when the user lacks the rights in
				' EnabledUserRights.
				grid.Enabled = cUser.getEnabledAccess(drGrid.Item("EnabledUserRights").ToString)
			End If
		Catch ex As Exception
		End Try
	End Function
	
	''' <summary>
	''' Finds a row by primary key in the named ds table, or adds one holding only the key and
	''' reports that through first; returns Nothing if the table is missing.
	''' </summary>
	Private Function getRow(ByVal typ As String, ByVal keyName As String, ByRef first As Boolean) As DataRow
		getRow = Nothing
		Try
			first = False
			Dim dr As DataRow
			dr = ds.Tables(typ).Rows.Find(keyName)
			If dr Is Nothing Then
				dr = ds.Tables(typ).NewRow()
				If typ = "Columns" Then
					dr.Item("DataField") = keyName
				End If
				If typ = "Grid" Then
					dr.Item("Name") = keyName
				End If
				ds.Tables(typ).Rows.Add(dr)
				first = True
			End If
			getRow = dr
		Catch err As Exception
			
		End Try
		
	End Function
	
	''' <summary>
	''' Pushes every non-empty Caption/KeyCaption pair from both resource tables into the language
	''' resources, then saves and reapplies them; returns 0 after a failure.
	''' </summary>
	Friend Function update() As Long
		update = 1
		Try
			Dim dsRes As DataSet = DataSource()
			Dim _key As String
			Dim _value As String
			Dim tableMember As String = DataMemberGrid()
			Dim dRow As DataRow
			For Each dRow In dsRes.Tables(tableMember).Rows
				_value = dRow.Item("Caption").ToString
				_key = dRow.Item("KeyCaption").ToString
				If _key <> "" And _value <> "" Then
					res.resName = subDir
					res.addResourceVal(_value, _key, False)
				End If
			Next
			dsRes = DataSource()
			tableMember = DataMemberColumns()
			For Each dRow In dsRes.Tables(tableMember).Rows
				_value = dRow.Item("Caption").ToString
				_key = dRow.Item("KeyCaption").ToString
				If _key <> "" And _value <> "" Then
					res.resName = subDir
					res.addResourceVal(_value, _key, False)
				End If
			Next
			' Save writes the edited ds, and refresh reapplies the captions and raises
			' refreshDropDownGridAfterEdit.
			Save()
			refresh()
		Catch err As Exception
			update = 0
			cLog.msgBoxComm(err, True)
		End Try
	End Function
	
	''' <summary>
	''' Ensures lds has ColumnLayout (Column key, Width, Ordinal) and RowLayout (Height), adding
	''' only what is missing, and returns lds.
	''' </summary>
	Private Function addLayoutTable() As DataSet
		Dim dcArr(0) As DataColumn
		Dim db As New DataSet
		 addLayoutTable = db
		
		Try
			
			Dim t_name As String = "ColumnLayout"
			Dim dt As DataTable
			Dim dc As DataColumn
			If Not lds.Tables.Contains(t_name) Then
				dt = New DataTable(t_name)
			Else
				dt = lds.Tables(t_name)
			End If
			' Columns are added to tables that were read from file too, so an older file gains the
			' missing fields without losing rows.
			If Not dt.Columns.Contains("Column") Then
				dc = New DataColumn("Column", System.Type.GetType("System.String"))
				dcArr(0) = dc
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("Width") Then
				dc = New DataColumn("Width", System.Type.GetType("System.Int32"))
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("Ordinal") Then
				dc = New DataColumn("Ordinal", System.Type.GetType("System.Int32"))
				dt.Columns.Add(dc)
			End If
			' Sets Column as primary key only when none exists, so Rows.Find works for tables read
			' from file.
			If dt.PrimaryKey.Count = 0 Then
				dc = dt.Columns("Column")
				dcArr(0) = dc
				dt.PrimaryKey = (dcArr)
			End If
			
			If Not lds.Tables.Contains(t_name) Then
				lds.Tables.Add(dt)
			End If
			t_name = "RowLayout"
			If Not lds.Tables.Contains(t_name) Then
				dt = New DataTable(t_name)
			Else
				dt = lds.Tables(t_name)
			End If
			If Not dt.Columns.Contains("Height") Then
				dc = New DataColumn("Height", System.Type.GetType("System.Int32"))
				dt.Columns.Add(dc)
			End If
			If Not lds.Tables.Contains(t_name) Then
				lds.Tables.Add(dt)
			End If
		Catch err As Exception
			cLog.msgBoxComm(err, True)
		End Try
		addLayoutTable = lds
	End Function
	
	''' <summary>
	''' Ensures ds has the "Columns" table keyed by DataField and the "Grid" table keyed by Name,
	''' adding only missing tables and columns.
	''' </summary>
	Private Function addResourceTable() As Long
		Dim dcArr(0) As DataColumn
		addResourceTable = 0
		Try
			
			Dim t_name As String = "Columns"
			Dim dt As DataTable
			Dim dc As DataColumn
			If Not ds.Tables.Contains(t_name) Then
				dt = New DataTable(t_name)
			Else
				dt = ds.Tables(t_name)
			End If
			If Not dt.Columns.Contains("DataField") Then
				dc = New DataColumn("DataField")
				' Attribute mapping writes each value as an XML attribute on the row element
				' instead of as a child element.
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("KeyCaption") Then
				dc = New DataColumn("KeyCaption")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("Caption") Then
				dc = New DataColumn("Caption")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("BackColor") Then
				dc = New DataColumn("BackColor")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("BackColor2") Then
				dc = New DataColumn("BackColor2")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("LockedUserRights") Then
				dc = New DataColumn("LockedUserRights")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("VisibleUserRights") Then
				dc = New DataColumn("VisibleUserRights")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("DropDownTable") Then
				dc = New DataColumn("DropDownTable")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("LanguageKey") Then
				dc = New DataColumn("LanguageKey")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("Property") Then
				dc = New DataColumn("Property")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			' Without this key, getRow's Rows.Find would throw and getItem would skip the column.
			If dt.PrimaryKey.Count = 0 Then
				dc = dt.Columns("DataField")
				dcArr(0) = dc
				dt.PrimaryKey = (dcArr)
			End If
			If Not ds.Tables.Contains(t_name) Then
				ds.Tables.Add(dt)
			End If
		Catch err As Exception
			
		End Try
		
		Try
			
			Dim t_name As String = "Grid"
			Dim dt As DataTable
			Dim dc As DataColumn
			If Not ds.Tables.Contains(t_name) Then
				dt = New DataTable(t_name)
			Else
				dt = ds.Tables(t_name)
			End If
			If Not dt.Columns.Contains("Name") Then
				dc = New DataColumn("Name")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("KeyCaption") Then
				dc = New DataColumn("KeyCaption")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("Caption") Then
				dc = New DataColumn("Caption")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("CaptionBackColor") Then
				dc = New DataColumn("CaptionBackColor")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("CaptionBackColor2") Then
				dc = New DataColumn("CaptionBackColor2")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("HeadBackColor") Then
				dc = New DataColumn("HeadBackColor")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("HeadBackColor2") Then
				dc = New DataColumn("HeadBackColor2")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("BackColor") Then
				dc = New DataColumn("BackColor")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			
			If Not dt.Columns.Contains("EnabledUserRights") Then
				dc = New DataColumn("EnabledUserRights")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If Not dt.Columns.Contains("Property") Then
				dc = New DataColumn("Property")
				dc.ColumnMapping = MappingType.Attribute
				dt.Columns.Add(dc)
			End If
			If dt.PrimaryKey.Count = 0 Then
				dc = dt.Columns("Name")
				dcArr(0) = dc
				dt.PrimaryKey = (dcArr)
			End If
			If Not ds.Tables.Contains(t_name) Then
				ds.Tables.Add(dt)
			End If
		Catch err As Exception
			
		End Try
		
		
	End Function
	
	''' <summary>
	''' Re-resolves every stored caption through the German resource for its key, and saves once if
	''' any caption changed.
	''' </summary>
	Friend Sub reloadRestStr()
		Try
			
			Dim dRow As DataRow
			Dim _key As String
			Dim _value As String
			Dim _str As String
			Dim first As Boolean = False
			For Each dRow In ds.Tables("Grid").Rows
				Try
					_key = dRow.Item("KeyCaption").ToString
					_value = dRow.Item("Caption").ToString
					If _value <> "" Then
						res.resName = subDir
						_str = res.getLanguageResStr(_value, _key, "German")
						' A caption is replaced only when the lookup returns something different
						' and non-empty.
						If _str <> _value Then
							If _str <> "" Then
								dRow.Item("Caption") = _str
								first = True
							End If
						End If
					End If
				Catch ex As Exception
					
				End Try
				
			Next
			
			For Each dRow In ds.Tables("Columns").Rows
				Try
					_key = dRow.Item("KeyCaption").ToString
					_value = dRow.Item("Caption").ToString
					If _value <> "" Then
						res.resName = subDir
						_str = res.getLanguageResStr(_value, _key, "German")
						If _str <> _value Then
							If _str <> "" Then
								dRow.Item("Caption") = _str
								first = True
							End If
						End If
					End If
				Catch ex As Exception
					
				End Try
				
			Next
			
			
			If first Then
				Save()
			End If
		Catch ex As Exception

		End Try
		
	End Sub
	''' <summary>
	''' Column resizes, row resizes and column moves only mark the layout dirty; writing waits for
	''' saveLayout.
	''' </summary>
	Private Sub gridDropDown_ColResize(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColResizeEventArgs) Handles gridDropDown.ColResize
		Try
			flagSaveLayout = True
		Catch ex As Exception
			
		End Try
	End Sub
	
	Private Sub gridDropDown_RowResize(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles gridDropDown.RowResize
		Try
			flagSaveLayout = True
		Catch ex As Exception
			
		End Try
	End Sub
	
	Private Sub gridDropDown_ColMove(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColMoveEventArgs) Handles gridDropDown.ColMove
		Try
			flagSaveLayout = True
		Catch ex As Exception
			
		End Try
	End Sub
	
	''' <summary>
	''' Closing the dropdown writes any pending layout changes.
	''' </summary>
	Private Sub gridDropDown_DropDownClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridDropDown.DropDownClose
		Try
			
			saveLayout()
		Catch ex As Exception
			
		End Try
	End Sub
	
End Class
