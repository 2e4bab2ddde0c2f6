' Holds ten pages of resource rows, each a DataGridView whose rows name one profile parameter with
' its user rights, display order, caption and background color. It moves those rows between pages,
' CSV-style settings files and an Access database. Page 0 is the master page: Read_MDBDataToGrid
' fills it from the column names of ProfilListe, setDefaultEntrys copies the mandatory
' Profilhersteller, Profilname and Bezeichnung rows from it into other pages, and its changed flag
' also gathers the flags of the other pages. Rows are matched across pages only by the parameter
' name in column 0, through findResource, ignoring case. Write_FormatGridData and
' Write_CaptionGridData create their file anew while the two column writers append, so a create
' call on a path after appends to it discards the appended blocks.
Imports System.IO
Imports System.Data.OleDb


Public Class clsResourceGrid

    ''' <summary>
    ''' Number of pages in use; every loop runs over indexes 0 to MAX_RESPAGES - 1.
    ''' </summary>
    Public Const MAX_RESPAGES As Integer = 10

    ''' <summary>
    ''' Settings for one column block written by Write_ColKopfdaten and Write_CaptionColKopfdaten;
    ''' Name forms the "col.&lt;Name&gt;" key prefix, and Backcolor is packed into one integer with
    ''' red in the low byte.
    ''' </summary>
    Public Structure ResKopfdaten
        Public Name As String
        Public UserRights As String
        Public Backcolor As Color
        Public Order As Integer
        Public Caption As String
    End Structure


    ''' <summary>
    ''' One unbound grid per page with fixed column positions, 0 name, 1 user rights, 2 order and 3
    ''' caption, which every method addresses by number; the constructor fills only the indexes
    ''' below MAX_RESPAGES.
    ''' </summary>
    Public ResDataGridView(MAX_RESPAGES) As DataGridView
    ''' <summary>
    ''' Per-page changed flags; entry 0 also means that some page changed and is rebuilt as an OR
    ''' over pages 1 to MAX_RESPAGES - 1 by ClearGrids and ClearChangedState, and raised by
    ''' CopyFromGridToGrid and DeleteRowsFromGrid.
    ''' </summary>
    Public ResDataOnPageChanged(MAX_RESPAGES) As Boolean
    ''' <summary>
    ''' Exception from the last method that returned 1; nothing resets it on success, so it is
    ''' meaningful only right after a 1.
    ''' </summary>
    Public ErrorEx As Exception

    ''' <summary>
    ''' Builds every page's grid with the same column layout and clears its changed flag.
    ''' </summary>
    Public Sub New()


        For lpc As Integer = 0 To MAX_RESPAGES - 1

            ResDataGridView(lpc) = New DataGridView

            ResDataGridView(lpc).Columns.Add("colParam", "Parameter")
            ResDataGridView(lpc).Columns.Add("colUserRights", "Freigabe")
            ResDataGridView(lpc).Columns.Add("colOder", "Reihenfolge")
            ResDataGridView(lpc).Columns.Add("colDesc", "Beschreibung")

            ResDataGridView(lpc).Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ' Column 0 is read-only because it is the key that findResource and all cross-page
            ' copying match on.
            ResDataGridView(lpc).Columns(0).ReadOnly = True
            ' Users cannot click-sort the order column; ordering goes through
            ' SortGridByNummericCol, which compares the values as numbers.
            ResDataGridView(lpc).Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            ResDataGridView(lpc).Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

            ' Without the placeholder new row, Rows.Count equals the number of data rows, which
            ' Read_CSVDataToGrid relies on when it takes Rows.Count as the index of the row it is
            ' about to add.
            ResDataGridView(lpc).AllowUserToAddRows = False
            ' Multi-selection serves the selection-based copy, clear, delete and deselect methods,
            ' which walk SelectedRows.
            ResDataGridView(lpc).MultiSelect = True

            ResDataGridView(lpc).DefaultCellStyle.SelectionBackColor = Color.GreenYellow
            ResDataGridView(lpc).DefaultCellStyle.SelectionForeColor = Color.Black


            ResDataGridView(lpc).Visible = True
            ResDataOnPageChanged(lpc) = False

        Next

    End Sub

    ''' <summary>
    ''' Merges a settings file with lines such as "col.Laenge.Order","4" into page pageNo, adding a
    ''' row for each new name and filling user rights, order, background color or caption from the
    ''' property after the second dot. Lines whose key does not start with col, and unknown
    ''' properties, are ignored. Returns 0, or 1 with ErrorEx set; rows read before a failure stay
    ''' in the grid.
    ''' </summary>
    Public Function Read_CSVDataToGrid(ByVal path As String, ByVal pageNo As Integer) As Integer

        Dim streamReader As StreamReader = Nothing
        Dim ColSplits() As String
        Dim RowSplits() As String
        Dim ColStr As String
        ' Row index of the current name, kept across lines so that consecutive lines for the same
        ' name skip the lookup.
        Dim RowIdx As Integer = -1
        Dim ColName As String
        Dim r As Integer
        Dim g As Integer
        Dim b As Integer
        Dim erg As Integer = 0

        ' An empty ColName means no name has been seen yet, which forces the first lookup.
        ColName = ""

        Try
            streamReader = New StreamReader(path)

            Do While streamReader.Peek <> -1

                ColStr = streamReader.ReadLine()

                ' Comparing with Nothing treats an empty line as equal, so blank lines are
                ' skipped.
                If ColStr <> Nothing Then
                    ' Only the text between the first and the second comma becomes the value in
                    ' ColSplits(1).
                    ColSplits = ColStr.Split(",")
                    If ColSplits.Length > 0 Then
                        RowSplits = ColSplits(0).Split(".")
                        If RowSplits.Length >= 2 Then
                            ' Quotes are stripped per segment, so "col.X.Order" yields col, X and
                            ' Order once the quote is removed from the first and the last part.
                            RowSplits(0) = Replace(RowSplits(0), Chr(34), "")
                            If RowSplits(0) = "col" Then
                                RowSplits(2) = Replace(RowSplits(2), Chr(34), "")

                                ' A lookup happens only when the name differs from the previous
                                ' line; a name already on the page reuses its row, so reading a
                                ' file twice updates rows instead of duplicating them.
                                If Len(ColName) = 0 Or RowSplits(1) <> ColName Then
                                    RowIdx = -1
                                    RowIdx = findResource(RowSplits(1), pageNo)
                                    If RowIdx < 0 Then
                                        RowIdx = ResDataGridView(pageNo).Rows.Count
                                        ResDataGridView(pageNo).Rows.Add()
                                        ResDataGridView(pageNo).Rows(RowIdx).Cells(0).Value = RowSplits(1)
                                        ' The caption starts as the name and is overwritten if a
                                        ' Caption line follows.
                                        ResDataGridView(pageNo).Rows(RowIdx).Cells(3).Value = RowSplits(1)
                                    End If
                                    ColName = RowSplits(1)
                                End If


                                Select Case RowSplits(2)

                                    Case "VisibleUserRights"
                                        ResDataGridView(pageNo).Rows(RowIdx).Cells(1).Value = Replace(ColSplits(1), Chr(34), "")

                                    Case "Order"
                                        ResDataGridView(pageNo).Rows(RowIdx).Cells(2).Value = Replace(ColSplits(1), Chr(34), "")

                                    Case "BackColor"

                                        ColSplits(1) = Replace(ColSplits(1), Chr(34), "")

                                        ' A value of 0 leaves the row's default color, matching
                                        ' Write_ColKopfdaten, which writes an empty color for
                                        ' black.
                                        If Val(ColSplits(1)) <> 0 Then

                                            ' Unpacks the integer with red in the low byte: 33023
                                            ' gives 255 from the low byte (held in b and passed as
                                            ' the red argument), 128 from the middle byte as green
                                            ' and 0 from the high byte as blue.
                                            b = Val(ColSplits(1)) And 255
                                            g = (Val(ColSplits(1)) And 65535) \ 256
                                            r = Val(ColSplits(1)) \ 65536

                                            ResDataGridView(pageNo).Rows(RowIdx).DefaultCellStyle.BackColor = Color.FromArgb(b, g, r)

                                        End If

                                    Case "Caption"
                                        ResDataGridView(pageNo).Rows(RowIdx).Cells(3).Value = Replace(ColSplits(1), Chr(34), "")

                                    Case Else

                                End Select


                            End If

                        End If

                    End If
                End If
            Loop

            ' After reading, the three mandatory rows get orders 0, 1 and 2 whatever the file
            ' said.
            setDefaultOrder(pageNo)


        Catch ex As Exception
            ErrorEx = ex
            erg = 1
        Finally
            ' Closing here also runs after an exception, so the file is released either way.
            If Not IsNothing(streamReader) Then
                streamReader.Close()
            End If

        End Try

        Return (erg)

    End Function

    ''' <summary>
    ''' Fills page 0 from the column names of table ProfilListe in the Access file at path; no row
    ''' data is read. A Profilhersteller row with order 0 comes first, then each column whose name
    ''' does not start with ID, in table order, with orders from 3 up, and setDefaultOrder then
    ''' moves Profilname and Bezeichnung to 1 and 2. The optional progress bar gets one step per
    ''' column.
    ''' </summary>
    Public Function Read_MDBDataToGrid(ByVal path As String, ByVal processbar As ProgressBar) As Integer
        Dim erg As Integer = 0
        Dim sqlConn As New OleDbConnection
        Dim sqlStatment As New OleDbCommand
        Dim Sqlreader As OleDbDataReader = Nothing
        Dim idx As Integer
        Dim rowIdx As Integer
        Dim par As Integer
        Dim parStr As String


        sqlConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & path
        sqlStatment.Connection = sqlConn

        sqlStatment.CommandText = "select * from ProfilListe"

        Try
            sqlConn.Open()

            Sqlreader = sqlStatment.ExecuteReader()

            ' rowIdx counts from 0 while Rows.Add appends, so the written cells match the added
            ' rows only when page 0 starts empty, as after ClearGrids.
            rowIdx = 0
            If Sqlreader.FieldCount > 0 Then

                If Not IsNothing(processbar) Then
                    processbar.Maximum = Sqlreader.FieldCount
                End If


                ' Add manuel Profilhersteller 
                ResDataGridView(0).Rows.Add()
                ResDataGridView(0).Rows(rowIdx).Cells(0).Value = "Profilhersteller"
                ResDataGridView(0).Rows(rowIdx).Cells(3).Value = ResDataGridView(0).Rows(rowIdx).Cells(0).Value
                ResDataGridView(0).Rows(rowIdx).Cells(2).Value = rowIdx
                rowIdx = rowIdx + 1

                ' Orders start at 3, leaving 0 to 2 for the mandatory rows; with columns IDProfil,
                ' Profilname and Laenge, page 0 gets Profilhersteller 0, Profilname 3 and Laenge
                ' 4, and then Profilname becomes 1.
                par = 3
                For idx = 0 To Sqlreader.FieldCount - 1
                    If Not IsNothing(processbar) Then
                        processbar.PerformStep()
                    End If

                    parStr = Sqlreader.GetName(idx).ToUpper
                    ' The test looks at the first two letters in upper case, so any column
                    ' beginning with Id in any case, such as IDHersteller, is left out.
                    parStr = Left(parStr, 2)

                    If parStr <> "ID" Then

                        ResDataGridView(0).Rows.Add()
                        ResDataGridView(0).Rows(rowIdx).Cells(0).Value = Sqlreader.GetName(idx)
                        ResDataGridView(0).Rows(rowIdx).Cells(2).Value = par
                        ResDataGridView(0).Rows(rowIdx).Cells(3).Value = ResDataGridView(0).Rows(rowIdx).Cells(0).Value
                        rowIdx = rowIdx + 1
                        par = par + 1
                    End If
                Next

            End If


            ' Runs only when no exception occurred, since the Catch skips it.
            setDefaultOrder(0)


        Catch ex As Exception
            ErrorEx = ex
            erg = 1
        Finally

            ' The reader is closed before its connection.
            If Not IsNothing(Sqlreader) Then
                Sqlreader.Close()
            End If
            If Not IsNothing(sqlConn) Then
                sqlConn.Close()
            End If

        End Try

        Return erg
    End Function

    ''' <summary>
    ''' Overwrites the file at path with a fixed list of grid-level settings, one quoted key and
    ''' value pair per line; nothing depends on the grid contents. Returns 0, or 1 with ErrorEx set.
    ''' </summary>
    Public Function Write_FormatGridData(ByVal path As String) As Integer

        Dim streamWriter As StreamWriter = Nothing
        Dim erg As Integer = 0

        Try
            Dim stream_File As New FileStream(path, FileMode.Create)
            streamWriter = New StreamWriter(stream_File)

            streamWriter.WriteLine("""grid.Font.Name"",""MS Sans Serif""")
            streamWriter.WriteLine("""grid.Font.Bold"",""Falsch""")
            streamWriter.WriteLine("""grid.Font.Size"",""8.25""")
            streamWriter.WriteLine("""grid.Font.Head.Size"",""8.25""")
            streamWriter.WriteLine("""grid.Font.Caption.Size"",8.25")
            streamWriter.WriteLine("""grid.Select"",""""")
            streamWriter.WriteLine("""grid.Headlines"",""1""")
            streamWriter.WriteLine("""grid.MultipleLines"",""0""")
            streamWriter.WriteLine("""grid.AllowAddNewUserRights"",""""")
            streamWriter.WriteLine("""grid.AllowDeleteUserRights"",""""")
            streamWriter.WriteLine("""grid.AllowUpdateUserRights"",""""")
            streamWriter.WriteLine("""grid.CaptionForeColor"",""""")
            streamWriter.WriteLine("""grid.CaptionBackColor"",""""")
            streamWriter.WriteLine("""grid.ForeColor"",""""")
            streamWriter.WriteLine("""grid.BackColor"",""""")
            streamWriter.WriteLine("""grid.HeadForeColor"",""""")
            streamWriter.WriteLine("""grid.HeadBackColor"",""""")
            streamWriter.WriteLine("""grid.TabAction"",0")
            streamWriter.WriteLine("""grid.WrapCellPointer"",""Falsch""")
            streamWriter.WriteLine("""grid.RowHeight"",""300""")
            streamWriter.WriteLine("""grid.RowDividerStyle"",""2""")
            streamWriter.WriteLine("""grid.RowDividerColor"",""""")
            streamWriter.WriteLine("""grid.OddRowStyleBackColor"",""""")
            streamWriter.WriteLine("""grid.OddRowStyleForeColor"",""""")
            streamWriter.WriteLine("""grid.DataView"",""4""")
            streamWriter.WriteLine("""grid.ViewColumnWidth"",""0""")
            streamWriter.WriteLine("""grid.ViewColumnCaptionWidth"",""3200""")
            streamWriter.WriteLine("""grid.CellTips"",""0""")
            streamWriter.WriteLine("""grid.ScrollTips"",""Wahr""")
            streamWriter.WriteLine("""grid.AllowColMoveUserRights"",""""")
            streamWriter.WriteLine("""grid.MultiSelect"",""1""")
            streamWriter.WriteLine("""grid.MultiselectBackColor"",""""")
            streamWriter.WriteLine("""grid.MultiselectForeColor"",""""")
            streamWriter.WriteLine("""grid.DeadAreaBackColor""," & """""")

        Catch ex As Exception
            ErrorEx = ex
            erg = 1
        Finally
            If Not IsNothing(streamWriter) Then
                streamWriter.Close()
            End If
        End Try

        Return erg

    End Function

    ''' <summary>
    ''' Overwrites the file at path with the grid caption "Seite: " followed by pageNo, plus an
    ''' empty split-column entry.
    ''' </summary>
    Public Function Write_CaptionGridData(ByVal path As String, ByVal pageNo As Integer) As Integer

        Dim streamWriter As StreamWriter = Nothing
        Dim erg As Integer = 0

        Try
            Dim stream_File As New FileStream(path, FileMode.Create)
            streamWriter = New StreamWriter(stream_File)

            streamWriter.WriteLine("""grid.Caption"",""Seite: " & CStr(pageNo) & """")
            streamWriter.WriteLine("""grid.SplitColumns"",""""")

        Catch ex As Exception
            ErrorEx = ex
            erg = 1
        Finally
            If Not IsNothing(streamWriter) Then
                streamWriter.Close()
            End If
        End Try

        Return erg

    End Function

    ''' <summary>
    ''' Appends one column's block of settings to path under keys
    ''' "col.&lt;Name&gt;.&lt;property&gt;"; Order, VisibleUserRights and the colors come from
    ''' resKopfdaten and the other values are fixed. The Order, VisibleUserRights and BackColor
    ''' lines have the form that Read_CSVDataToGrid reads back.
    ''' </summary>
    Public Function Write_ColKopfdaten(ByVal path As String, ByVal resKopfdaten As ResKopfdaten) As Integer

        Dim streamWriter As StreamWriter = Nothing
        Dim erg As Integer = 0
        Dim bgCol As Integer
        Dim colname As String

        Try
            ' Append creates the file when it is missing and otherwise writes after the existing
            ' content, so blocks for several columns accumulate over calls.
            Dim stream_File As New FileStream(path, FileMode.Append)
            streamWriter = New StreamWriter(stream_File)


            ' Packs the color with red in the low byte: red 255, green 128 and blue 0 give 255 +
            ' 128 * 256 = 33023.
            bgCol = resKopfdaten.Backcolor.R + resKopfdaten.Backcolor.G * 256 + resKopfdaten.Backcolor.B * 65536
            colname = """col." & resKopfdaten.Name

            streamWriter.WriteLine(colname & ".DropDownSel""," & """""")
            streamWriter.WriteLine(colname & ".ColConnect"", """"")
            streamWriter.WriteLine(colname & ".LockedUserRights""," & """""")
            streamWriter.WriteLine(colname & ".AllowFocusUserRights""," & """""")
            streamWriter.WriteLine(colname & ".Order""," & """" & resKopfdaten.Order & """")
            streamWriter.WriteLine(colname & ".ValueItemsPresentation"",""0""")
            streamWriter.WriteLine(colname & ".VisibleUserRights"",""" & resKopfdaten.UserRights & """")
            streamWriter.WriteLine(colname & ".Width"",""1550""")
            streamWriter.WriteLine(colname & ".HeadAlignment"",""1""")
            streamWriter.WriteLine(colname & ".Alignment"",0")
            streamWriter.WriteLine(colname & ".HeadForeColor"",""""")
            ' Black packs to 0 and is written as empty, so it reads back as the default color.
            If bgCol > 0 Then
                streamWriter.WriteLine(colname & ".HeadBackColor"",""" & bgCol & """")
                streamWriter.WriteLine(colname & ".BackColor"",""" & bgCol & """")
            Else
                streamWriter.WriteLine(colname & ".HeadBackColor"",""""")
                streamWriter.WriteLine(colname & ".BackColor"",""""")
            End If
            streamWriter.WriteLine(colname & ".ForeColor"",""""")
            streamWriter.WriteLine(colname & ".NumberFormat"",""""")
            streamWriter.WriteLine(colname & ".WrapText"",""Falsch""")
            streamWriter.WriteLine(colname & ".Merge"",""0""")
            streamWriter.WriteLine(colname & ".LanguageId"",""""")

        Catch ex As Exception
            ErrorEx = ex
            erg = 1
        Finally
            If Not IsNothing(streamWriter) Then
                streamWriter.Close()
            End If
        End Try

        Return erg

    End Function

    ''' <summary>
    ''' Appends only the caption line of one column to path, apart from the block that
    ''' Write_ColKopfdaten writes.
    ''' </summary>
    Public Function Write_CaptionColKopfdaten(ByVal path As String, ByVal resKopfdaten As ResKopfdaten) As Integer

        Dim streamWriter As StreamWriter = Nothing
        Dim erg As Integer = 0
        Dim colname As String

        Try
            Dim stream_File As New FileStream(path, FileMode.Append)
            streamWriter = New StreamWriter(stream_File)

            colname = """col." & resKopfdaten.Name

            streamWriter.WriteLine(colname & ".Caption"",""" & resKopfdaten.Caption & """")

        Catch ex As Exception
            ErrorEx = ex
            erg = 1
        Finally
            If Not IsNothing(streamWriter) Then
                streamWriter.Close()
            End If
        End Try

        Return erg

    End Function

    ''' <summary>
    ''' Deletes the file at path when present; any failure is ignored and nothing is reported.
    ''' </summary>
    Public Sub Delete_CSVFiles(ByVal path As String)
        Try
            If (System.IO.File.Exists(path)) Then
                System.IO.File.Delete(path)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores one saved query per page in the Access database at path through DAO: ProfilKopf for
    ''' page 0 and ProfilKopf1 to ProfilKopf9 for the others, each selecting the page's parameters
    ''' in row order from ProfilListe joined to HerstellerListe on IDHersteller. Pages without rows
    ''' lose their query. Returns 0, or 1 with ErrorEx set.
    ''' </summary>
    Public Function Write_MDBProfilkopfQuerys(ByVal path As String)
        Dim Database As dao.Database
        Dim DbEngine As New dao.DBEngine
        Dim sqlStr As String
        Dim profilViews As String
        Dim queryName As String
        Dim qdef As dao.QueryDef
        Dim erg As Object
        Dim idx As Integer
        Dim usersql As Boolean


        Database = Nothing
        erg = 0
        ' Collects the names of queries that already existed and were replaced, for the message at
        ' the end.
        profilViews = ""

        Try
            Database = DbEngine.Workspaces(0).OpenDatabase(path)

            ' An exception outside the inner handlers ends the loop, so later pages keep their
            ' stored queries as they were.
            For tabIdx = 0 To MAX_RESPAGES - 1

                If ResDataGridView(tabIdx).Rows.Count > 0 Then
                    sqlStr = "SELECT "

                    For idx = 0 To ResDataGridView(tabIdx).Rows.Count - 1

                        ' A name containing a space must be bracketed in the SQL; the flag applies
                        ' to this row only and is reset once used.
                        If InStr(ResDataGridView(tabIdx).Rows(idx).Cells(0).Value, " ") Then
                            usersql = True
                        End If

                        If (idx > 0) Then
                            sqlStr = sqlStr & ", "
                        End If

                        ' Profilhersteller is taken from HerstellerListe and every other parameter
                        ' from ProfilListe; rows Profilhersteller, Profilname and "Max Breite"
                        ' give HerstellerListe.Profilhersteller, ProfilListe.Profilname,
                        ' ProfilListe.[Max Breite].
                        If ResDataGridView(tabIdx).Rows(idx).Cells(0).Value.ToString.ToUpper = "PROFILHERSTELLER" Then
                            sqlStr = sqlStr & "HerstellerListe." & ResDataGridView(tabIdx).Rows(idx).Cells(0).Value
                        ElseIf usersql = True Then
                            sqlStr = sqlStr & "ProfilListe.[" & ResDataGridView(tabIdx).Rows(idx).Cells(0).Value & "]"
                            usersql = False
                        Else
                            sqlStr = sqlStr & "ProfilListe." & ResDataGridView(tabIdx).Rows(idx).Cells(0).Value
                        End If

                    Next

                    sqlStr = sqlStr & " FROM HerstellerListe INNER JOIN ProfilListe ON HerstellerListe.IDHersteller = ProfilListe.IDHersteller;"
                    queryName = "ProfilKopf"
                    If tabIdx > 0 Then
                        queryName = queryName & tabIdx
                    End If

                    Try
                        ' Creating fails when the name is already in use, which leads to the
                        ' replace path below.
                        qdef = Database.CreateQueryDef(queryName, sqlStr)
                    Catch ex As Exception
                        ' The statement is first checked in a temporary query, so the saved query
                        ' is only replaced when the new one can be created.
                        Database.CreateQueryDef("", sqlStr)
                        Database.QueryDefs.Delete(queryName)
                        qdef = Database.CreateQueryDef(queryName, sqlStr)

                        ' Only replaced queries are listed; newly created ones are not reported.
                        profilViews = profilViews & queryName & vbCrLf

                    End Try


                Else

                    queryName = "ProfilKopf"
                    If tabIdx > 0 Then
                        queryName = queryName & tabIdx
                    End If

                    Try
                        ' Deleting a query that does not exist throws, which is ignored.
                        Database.QueryDefs.Delete(queryName)

                    Catch ex As Exception

                    End Try


                End If
            Next

        Catch ex As Exception
            ErrorEx = ex
            erg = 1
        Finally

            If Not IsNothing(Database) Then
                Database.Close()
            End If

            ' The message is also shown when the method ends with an error, listing the queries
            ' replaced up to then.
            If profilViews.Length > 0 Then
                MsgBox("Write Profilkopfabfragen:" & vbCrLf & profilViews, MsgBoxStyle.OkOnly, "DB-Profildaten / Abfragen")
            End If

        End Try

        Return erg
    End Function

    ''' <summary>
    ''' Empties grid rows: pageNo 0 clears every page and every flag, while 1 to MAX_RESPAGES - 1
    ''' clears only that page and its flag; larger numbers do nothing, and page 0 cannot be cleared
    ''' alone.
    ''' </summary>
    Public Function ClearGrids(Optional ByVal pageNo As Integer = 0) As Integer

        Dim erg As Integer = 0

        Try
            If pageNo = 0 Then

                For datIdx = 0 To MAX_RESPAGES - 1
                    ResDataGridView(datIdx).Rows.Clear()
                    ResDataGridView(datIdx).Refresh()
                    ResDataOnPageChanged(datIdx) = False
                Next

            ElseIf pageNo < MAX_RESPAGES Then

                ResDataGridView(pageNo).Rows.Clear()
                ResDataGridView(pageNo).Refresh()
                ResDataOnPageChanged(pageNo) = False
                ' Flag 0 is rebuilt from pages 1 onwards only, so page 0's own change is dropped:
                ' if page 3 is still flagged, flag 0 becomes True, and if no page is, it becomes
                ' False.
                ResDataOnPageChanged(0) = False
                For datIdx = 1 To MAX_RESPAGES - 1
                    ResDataOnPageChanged(0) = ResDataOnPageChanged(0) Or ResDataOnPageChanged(datIdx)
                Next

            End If

        Catch ex As Exception
            ErrorEx = ex
            erg = 1
        End Try

        Return erg
    End Function

    ''' <summary>
    ''' Resets changed flags without touching rows, with the same page rule and rebuild of flag 0 as
    ''' ClearGrids; errors are ignored.
    ''' </summary>
    Public Sub ClearChangedState(ByVal pageNo As Integer)

        Try
            If pageNo = 0 Then

                For datIdx = 0 To MAX_RESPAGES - 1
                    ResDataOnPageChanged(datIdx) = False
                Next

            ElseIf pageNo < MAX_RESPAGES Then

                ResDataOnPageChanged(pageNo) = False
                ResDataOnPageChanged(0) = False
                For datIdx = 1 To MAX_RESPAGES - 1
                    ResDataOnPageChanged(0) = ResDataOnPageChanged(0) Or ResDataOnPageChanged(datIdx)
                Next

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Blanks user rights, order and caption of the selected rows, or of all rows when selection is
    ''' False, keeping the names in column 0; the changed flags are not touched. A blanked order
    ''' holds an empty string, which the Decimal comparison cannot convert, so sorting that page
    ''' returns 1 until the orders are filled again, for example by ResetAllOrdernumbers.
    ''' </summary>
    Public Function ClearColumns(ByVal selection As Boolean, ByVal pageNo As Integer) As Integer

        Dim erg As Integer = 0
        Dim src As DataGridView
        Dim srcIdx As Integer
        Dim i As Integer


        Try

            src = ResDataGridView(pageNo)

            If selection = True Then
                For i = 0 To src.SelectedRows().Count - 1
                    srcIdx = (src.SelectedRows(i)).Index
                    src.Rows(srcIdx).Cells(1).Value = String.Empty
                    src.Rows(srcIdx).Cells(2).Value = String.Empty
                    src.Rows(srcIdx).Cells(3).Value = String.Empty
                Next
            Else
                For i = 0 To src.Rows.Count - 1
                    src.Rows(i).Cells(1).Value = String.Empty
                    src.Rows(i).Cells(2).Value = String.Empty
                    src.Rows(i).Cells(3).Value = String.Empty
                Next
            End If

            src.Refresh()
            src = Nothing

        Catch ex As Exception
            ErrorEx = ex
            erg = 1
        End Try

        Return erg

    End Function

    ''' <summary>
    ''' Copies rows from page src to page trg by name: a name already on trg has its user rights,
    ''' order and caption overwritten, and any other name is appended as a new row. With selection
    ''' only the selected source rows are copied, otherwise all rows. If trg ends up flagged, flag 0
    ''' is raised and trg is sorted by order.
    ''' </summary>
    Public Function CopyFromGridToGrid(ByVal selection As Boolean, ByVal src As Integer, ByVal trg As Integer)
        Dim erg As Object = 0
        Dim srcRowIdx As Integer
        Dim activRowCntBeforeSetEntrys As Integer
        Dim trgRowIdx As Integer
        Dim idx As Integer


        Try

            If selection = True Then

                ' Only a change in row count marks trg as changed in this branch, so updating rows
                ' that already exist does not set the flag.
                activRowCntBeforeSetEntrys = ResDataGridView(trg).Rows.Count

                For idx = 0 To ResDataGridView(src).SelectedRows().Count - 1
                    srcRowIdx = (ResDataGridView(src).SelectedRows(idx)).Index
                    trgRowIdx = findResource(ResDataGridView(src).Rows(srcRowIdx).Cells(0).Value, trg)

                    If trgRowIdx >= 0 Then

                        ResDataGridView(trg).Rows(trgRowIdx).Cells(1).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(1).Value
                        ResDataGridView(trg).Rows(trgRowIdx).Cells(2).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(2).Value
                        ResDataGridView(trg).Rows(trgRowIdx).Cells(3).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(3).Value
                        ' This branch also copies the row color of matched rows; the full copy
                        ' below keeps the target's color on matched rows.
                        ResDataGridView(trg).Rows(trgRowIdx).DefaultCellStyle.BackColor = ResDataGridView(src).Rows(srcRowIdx).DefaultCellStyle.BackColor

                    Else
                        ResDataGridView(trg).Rows.Add()
                        trgRowIdx = ResDataGridView(trg).Rows.Count - 1

                        ResDataGridView(trg).Rows(trgRowIdx).Cells(0).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(0).Value
                        ResDataGridView(trg).Rows(trgRowIdx).Cells(1).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(1).Value
                        ResDataGridView(trg).Rows(trgRowIdx).Cells(2).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(2).Value
                        ResDataGridView(trg).Rows(trgRowIdx).Cells(3).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(3).Value
                        ResDataGridView(trg).Rows(trgRowIdx).DefaultCellStyle.BackColor = ResDataGridView(src).Rows(srcRowIdx).DefaultCellStyle.BackColor

                    End If
                Next idx

                ' After a selected copy, trg receives any mandatory row it lacks, copied from page
                ' 0, and those rows count towards the change in row count.
                setDefaultEntrys(trg)

                ResDataOnPageChanged(trg) = (ResDataGridView(trg).Rows.Count <> activRowCntBeforeSetEntrys) Or ResDataOnPageChanged(trg)

            Else
                If ResDataGridView(src).Rows.Count > 0 Then

                    For srcRowIdx = 0 To ResDataGridView(src).Rows.Count - 1
                        trgRowIdx = findResource(ResDataGridView(src).Rows(srcRowIdx).Cells(0).Value, trg)

                        If trgRowIdx >= 0 Then

                            ResDataGridView(trg).Rows(trgRowIdx).Cells(1).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(1).Value
                            ResDataGridView(trg).Rows(trgRowIdx).Cells(2).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(2).Value
                            ResDataGridView(trg).Rows(trgRowIdx).Cells(3).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(3).Value
                        Else
                            ResDataGridView(trg).Rows.Add()
                            trgRowIdx = ResDataGridView(trg).Rows.Count - 1
                            ResDataGridView(trg).Rows(trgRowIdx).Cells(0).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(0).Value
                            ResDataGridView(trg).Rows(trgRowIdx).Cells(1).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(1).Value
                            ResDataGridView(trg).Rows(trgRowIdx).Cells(2).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(2).Value
                            ResDataGridView(trg).Rows(trgRowIdx).Cells(3).Value = ResDataGridView(src).Rows(srcRowIdx).Cells(3).Value
                            ResDataGridView(trg).Rows(trgRowIdx).DefaultCellStyle.BackColor = ResDataGridView(src).Rows(srcRowIdx).DefaultCellStyle.BackColor
                        End If
                    Next srcRowIdx

                    ' A full copy from a non-empty page always marks trg as changed.
                    ResDataOnPageChanged(trg) = True

                End If
            End If


            If ResDataOnPageChanged(trg) = True Then
                ResDataOnPageChanged(0) = ResDataOnPageChanged(0) Or ResDataOnPageChanged(trg)
                ' Sorting happens whenever trg is flagged, which includes a flag left over from
                ' earlier calls.
                SortGridByNummericCol(2, trg)
                ResDataGridView(trg).Refresh()
            End If


        Catch ex As Exception
            ErrorEx = ex
            erg = 1
        End Try

        Return erg
    End Function

    ''' <summary>
    ''' Removes the selected rows, or all rows when selection is False, marks the page and flag 0
    ''' when the count changed, restores mandatory rows from page 0 on a page that still has rows,
    ''' and sorts by order.
    ''' </summary>
    Public Function DeleteRowsFromGrid(ByVal selection As Boolean, ByVal pageNo As Integer) As Integer

        Dim erg As Integer = 0
        Dim src As DataGridView
        Dim lastRowheaderCnt As Integer

        Try

            src = ResDataGridView(pageNo)
            lastRowheaderCnt = src.Rows.Count

            If selection = True Then
                ' Removes the first selected row on each pass, since SelectedRows shrinks with
                ' every removal and stored positions would shift.
                While src.SelectedRows().Count > 0
                    src.Rows.RemoveAt(src.SelectedRows(0).Index)
                End While

            Else
                src.Rows.Clear()
            End If

            src.Refresh()

            ResDataOnPageChanged(pageNo) = (lastRowheaderCnt <> src.Rows.Count) Or ResDataOnPageChanged(pageNo)
            ResDataOnPageChanged(0) = ResDataOnPageChanged(0) Or ResDataOnPageChanged(pageNo)

            ' On a page other than 0, deleted mandatory rows come back with page 0's values; on
            ' page 0 they stay removed, because the copy source is the page itself. A page emptied
            ' here stays empty.
            If src.Rows.Count > 0 Then
                setDefaultEntrys(pageNo)
            End If

            SortGridByNummericCol(2, pageNo)


            src = Nothing

        Catch ex As Exception
            ErrorEx = ex
            erg = 1
        End Try

        Return erg
    End Function

    ''' <summary>
    ''' Sets the user rights cell to 0 on every page for each name selected on page src, except the
    ''' three mandatory names, compared ignoring case. With selection False nothing happens, and no
    ''' changed flag is touched.
    ''' </summary>
    Public Function DeselectRowsInGrid(ByVal selection As Boolean, ByVal src As Integer) As Integer

        Dim erg As Integer = 0
        Dim srcRowIdx As Integer
        Dim tgtRowIdx As Integer
        Dim idx As Integer
        Dim tgtIdx As Integer

        Try

            If selection = True Then

                For idx = 0 To ResDataGridView(src).SelectedRows().Count - 1
                    srcRowIdx = (ResDataGridView(src).SelectedRows.Item(idx)).Index

                    If Not (ResDataGridView(src).Rows(srcRowIdx).Cells(0).Value.ToString.ToUpper = "PROFILHERSTELLER") And
                       Not (ResDataGridView(src).Rows(srcRowIdx).Cells(0).Value.ToString.ToUpper = "PROFILNAME") And
                       Not (ResDataGridView(src).Rows(srcRowIdx).Cells(0).Value.ToString.ToUpper = "BEZEICHNUNG") Then
                        For tgtIdx = 0 To MAX_RESPAGES - 1
                            tgtRowIdx = findResource(ResDataGridView(src).Rows(srcRowIdx).Cells(0).Value, tgtIdx)
                            If tgtRowIdx >= 0 Then
                                ResDataGridView(tgtIdx).Rows(tgtRowIdx).Cells(1).Value = 0
                            End If
                        Next
                    End If
                Next
            End If


        Catch ex As Exception
            ErrorEx = ex
            erg = 1
        End Try

        Return erg
    End Function


    ''' <summary>
    ''' Row comparer for DataGridView.Sort that orders rows by the numeric value in column 2.
    ''' </summary>
    Private Class RowComparerCol2
        Implements IComparer

        ''' <summary>
        ''' Sign applied to every result: 1 for ascending and -1 for descending; SortOrder.None
        ''' keeps 1.
        ''' </summary>
        Private sortOrderModifier As Integer = 1

        ' Stellt den Typ des Vergleichs dar, der durchgeführt werden soll.
        Public Sub New(ByVal sortOrder As SortOrder)
            If (sortOrder = SortOrder.Descending) Then
                sortOrderModifier = -1
            ElseIf (sortOrder = SortOrder.Ascending) Then
                sortOrderModifier = 1
            End If
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Dim CompareResult As Integer
            Dim DataGridViewRow1 As DataGridViewRow = DirectCast(x, DataGridViewRow)
            Dim DataGridViewRow2 As DataGridViewRow = DirectCast(y, DataGridViewRow)

            ' Cell values are converted to Decimal, so an order read from a CSV file as the text
            ' "10" sorts after "9", where a text comparison would put it first; a cell holding
            ' Nothing counts as 0, and non-numeric text throws.
            CompareResult = Decimal.Compare(
                DataGridViewRow1.Cells(2).Value,
                DataGridViewRow2.Cells(2).Value)

            Return CompareResult * sortOrderModifier

        End Function


    End Class

    ''' <summary>
    ''' Sorts page pageNo ascending by order; only colNo 2 is handled, and any other value returns 0
    ''' without sorting. A conversion failure in the comparer is caught and returned as 1.
    ''' </summary>
    Public Function SortGridByNummericCol(ByVal colNo As Integer, ByVal pageNo As Integer) As Integer

        Dim erg As Integer = 0

        Try

            With ResDataGridView(pageNo)

                If colNo = 2 Then
                    .Sort(New RowComparerCol2(SortOrder.Ascending))
                End If

            End With

        Catch ex As Exception
            ErrorEx = ex
            erg = 1
        End Try

        Return erg

    End Function

    ''' <summary>
    ''' Renumbers the order column to the current row positions, so after a sort the orders 0, 1, 2,
    ''' 7 and 9 become 0, 1, 2, 3 and 4. Errors are ignored.
    ''' </summary>
    Public Sub ResetAllOrdernumbers(ByVal pageNo As Integer)
        Dim idx As Integer
        Try
            If ResDataGridView(pageNo).Rows.Count > 0 Then
                For idx = 0 To ResDataGridView(pageNo).Rows.Count - 1
                    ResDataGridView(pageNo).Rows(idx).Cells(2).Value = idx
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Appends to page pageNo each of Profilhersteller, Profilname and Bezeichnung that it lacks,
    ''' copying all four cells and the color from page 0; names missing on page 0 are skipped. The
    ''' result is always 0, and exceptions go to the caller's handler.
    ''' </summary>
    Private Function setDefaultEntrys(ByVal pageNo As Integer)
        Dim erg As Object = 0
        Dim idx As Integer
        Dim srcIdx As Integer

        If findResource("Profilhersteller", pageNo) < 0 Then

            srcIdx = findResource("Profilhersteller", 0)

            If srcIdx >= 0 Then
                ResDataGridView(pageNo).Rows.Add()
                idx = ResDataGridView(pageNo).Rows.Count - 1
                ResDataGridView(pageNo).Rows(idx).Cells(0).Value = ResDataGridView(0).Rows(srcIdx).Cells(0).Value
                ResDataGridView(pageNo).Rows(idx).Cells(1).Value = ResDataGridView(0).Rows(srcIdx).Cells(1).Value
                ResDataGridView(pageNo).Rows(idx).Cells(2).Value = ResDataGridView(0).Rows(srcIdx).Cells(2).Value
                ResDataGridView(pageNo).Rows(idx).Cells(3).Value = ResDataGridView(0).Rows(srcIdx).Cells(3).Value
                ResDataGridView(pageNo).Rows(idx).DefaultCellStyle.BackColor = ResDataGridView(0).Rows(srcIdx).DefaultCellStyle.BackColor
            End If
        End If

        If findResource("Profilname", pageNo) < 0 Then

            srcIdx = findResource("Profilname", 0)

            If srcIdx >= 0 Then
                ResDataGridView(pageNo).Rows.Add()
                idx = ResDataGridView(pageNo).Rows.Count - 1
                ResDataGridView(pageNo).Rows(idx).Cells(0).Value = ResDataGridView(0).Rows(srcIdx).Cells(0).Value
                ResDataGridView(pageNo).Rows(idx).Cells(1).Value = ResDataGridView(0).Rows(srcIdx).Cells(1).Value
                ResDataGridView(pageNo).Rows(idx).Cells(2).Value = ResDataGridView(0).Rows(srcIdx).Cells(2).Value
                ResDataGridView(pageNo).Rows(idx).Cells(3).Value = ResDataGridView(0).Rows(srcIdx).Cells(3).Value
                ResDataGridView(pageNo).Rows(idx).DefaultCellStyle.BackColor = ResDataGridView(0).Rows(srcIdx).DefaultCellStyle.BackColor
            End If
        End If

        If findResource("Bezeichnung", pageNo) < 0 Then

            srcIdx = findResource("Bezeichnung", 0)

            If srcIdx >= 0 Then
                ResDataGridView(pageNo).Rows.Add()
                idx = ResDataGridView(pageNo).Rows.Count - 1
                ResDataGridView(pageNo).Rows(idx).Cells(0).Value = ResDataGridView(0).Rows(srcIdx).Cells(0).Value
                ResDataGridView(pageNo).Rows(idx).Cells(1).Value = ResDataGridView(0).Rows(srcIdx).Cells(1).Value
                ResDataGridView(pageNo).Rows(idx).Cells(2).Value = ResDataGridView(0).Rows(srcIdx).Cells(2).Value
                ResDataGridView(pageNo).Rows(idx).Cells(3).Value = ResDataGridView(0).Rows(srcIdx).Cells(3).Value
                ResDataGridView(pageNo).Rows(idx).DefaultCellStyle.BackColor = ResDataGridView(0).Rows(srcIdx).DefaultCellStyle.BackColor

            End If
        End If


        Return (erg)

    End Function

    ''' <summary>
    ''' Pins the orders of Profilhersteller, Profilname and Bezeichnung on page pageNo to 0, 1 and 2
    ''' so that they sort first; other rows keep their orders, which may repeat these numbers.
    ''' </summary>
    Private Function setDefaultOrder(ByVal pageNo As Integer) As Integer
        Dim erg As Integer = 0
        Dim idx As Integer
        If ResDataGridView(pageNo).Rows.Count > 0 Then

            idx = findResource("Profilhersteller", pageNo)
            If idx >= 0 Then ResDataGridView(pageNo).Rows(idx).Cells(2).Value = 0

            idx = findResource("Profilname", pageNo)
            If idx >= 0 Then ResDataGridView(pageNo).Rows(idx).Cells(2).Value = 1

            idx = findResource("Bezeichnung", pageNo)
            If idx >= 0 Then ResDataGridView(pageNo).Rows(idx).Cells(2).Value = 2

        End If
        Return erg
    End Function

    ''' <summary>
    ''' Returns the index of the first row on page pageNo whose name in column 0 equals resName
    ''' ignoring case, or -1; the loop stops at the first match.
    ''' </summary>
    Private Function findResource(ByVal resName As String, ByVal pageNo As Integer) As Integer

        Dim idx As Integer
        Dim erg As Integer = -1

        idx = 0
        While erg < 0 And idx < ResDataGridView(pageNo).Rows.Count
            If ResDataGridView(pageNo).Rows(idx).Cells(0).Value.ToString.ToUpper = resName.ToUpper Then
                erg = idx
            End If
            idx = idx + 1
        End While

        Return erg

    End Function

End Class
