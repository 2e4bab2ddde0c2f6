' Lists job files from a source folder in a grid so they can be copied or released into a
' destination folder. showIt or the Load handler sets the folders and the extension, then calls
' refreshIt. refreshIt fills a table with one row per file, binds the grid to its view and starts
' a timer that fills in each file's last write time a few rows per tick. The copy and release
' buttons, double-click and function keys pass the stored file path of each chosen row to
' freigabe, which rewrites the job XML into the destination and then removes the row from the
' view. Window position and the DeleteJob switch are kept in the exe's appSettings.
Imports System.IO
Imports System.Data
Imports System.Xml
Public Class frmListDir
    ''' <summary>
    ''' Rebuilt on every refreshIt call, so rows and views from an earlier listing are dropped
    ''' rather than merged.
    ''' </summary>
    Dim ds As New DataSet
    Dim dsv As DataView
    ''' <summary>
    ''' The "Dir" table behind the grid; the timer and the filter handler read its row count, and it
    ''' stays Nothing until refreshIt has run once.
    ''' </summary>
    Dim t As DataTable = Nothing
    Dim maximized As Boolean = False

    ''' <summary>
    ''' Set by a caller after showIt: a release then copies the job without the Release flag.
    ''' </summary>
    Public flagLoadOnly As Boolean = False
    ''' <summary>
    ''' Always kept in the form ".ext" because refreshIt builds the search pattern as "*" plus this
    ''' value.
    ''' </summary>
    Dim sExtension As String = ".xml"

    ''' <summary>
    ''' Lists the jobs of source (empty keeps the current folder) with the given extension (empty
    ''' gives .xml) for copying or releasing to destination (empty keeps the current folder).
    ''' </summary>
    Public Sub showIt(ByVal source As String, ByVal extension As String, ByVal destination As String)
        Try
            ' Reset on every call, so a caller that wants load-only behaviour must set the flag
            ' again after each showIt.
            flagLoadOnly = False
            If source <> "" Then modListDir.sDir = source
            If destination <> "" Then modListDir.dDir = destination
            If extension = "" Then
                sExtension = ".xml"
            Else
                ' Leading asterisks and dots are stripped before one dot is added back, so
                ' "*.txt", ".txt" and "txt" all become ".txt".
                sExtension = "." & extension.TrimStart("*"c, "."c)
            End If
            ' Registers this form in the shared fListDir reference before listing, so other code
            ' reaches the instance that is now showing.
            fListDir = Me
            refreshIt()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub refreshIt()
        Try
            Dim files() As String
            ' Search is not recursive; an unreadable or missing sDir throws here, and the outer
            ' Catch shows the exception text and skips the grid rebuild.
            files = Directory.GetFiles(modListDir.sDir, "*" & sExtension)

            MnuInfoText.Text = "Source: " + modListDir.sDir + vbNewLine + "Dest: " + modListDir.dDir

            ds = New DataSet
            t = ds.Tables.Add("Dir")
            Dim c As DataRow

            ' Create Columns
            Dim col As DataColumn = New DataColumn
            col.ColumnName = "ID"
            col.DataType = GetType(Integer)
            t.Columns.Add(col)
            col = New DataColumn
            col.ColumnName = "Job"
            col.DataType = GetType(String)
            t.Columns.Add(col)
            col = New DataColumn
            col.ColumnName = "Datei"
            col.DataType = GetType(String)
            t.Columns.Add(col)
            col = New DataColumn
            col.ColumnName = "Date"
            col.DataType = GetType(Date)
            t.Columns.Add(col)


            ' Datenstzae erzeugen
            Dim iRow As Integer = 0
            For Each strFilePath As String In files

                c = t.NewRow
                c("ID") = iRow + 1
                c("Job") = System.IO.Path.GetFileNameWithoutExtension(strFilePath)
                c("Datei") = strFilePath
                ' Placeholder only; tmrRefresh_Tick later replaces it with the file's last write
                ' time.
                c("Date") = Now
                t.Rows.Add(c)
                iRow = iRow + 1
            Next


            dsv = t.DefaultView

            ' The grid is bound to the DataView, not the table, so grid row indexes match DataView
            ' indexes; the delete handlers rely on this when they call dsv(index).Delete().
            grid.DataSource() = dsv

            ' The full path stays in the bound data but is hidden; every action reads it back from
            ' this column.
            grid.Columns("Datei").Visible = False


            grid.AllowUserToOrderColumns = True
            grid.AllowUserToDeleteRows = False
            grid.AllowUserToAddRows = False
            ' Cells are read-only to the user, so the only changes to rows come from the timer and
            ' the delete handlers.
            grid.EditMode = DataGridViewEditMode.EditProgrammatically

            Try
                grid.Columns("ID").MinimumWidth = 60
                grid.Columns("Job").MinimumWidth = 200
                grid.Columns("Date").MinimumWidth = 160
            Catch ex As Exception

            End Try

            ' Sizing comes after the minimum widths, so a column can grow past its minimum but
            ' never shrink below it.
            grid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)

            Me.Text = t.Rows.Count & "  Jobs"

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        ' Runs even when listing failed, so the form is still shown and the timer still starts
        ' over whatever rows exist.
        Try
            Me.Show()
            grid.Focus()
        Catch ex As Exception

        End Try
        tmrRefresh.Enabled = True
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Each step has its own Try, so a failure in one still lets the later ones run.
            loadFrmSize()
        Catch ex As Exception

        End Try
        Try
            ' The result is not used here; the call creates the DeleteJob key with "0" if the
            ' config lacks it.
            getDelSetting()
        Catch ex As Exception

        End Try

        Try
            fListDir = Me
        Catch ex As Exception

        End Try
        Try
            refreshIt()
        Catch ex As Exception

        End Try


    End Sub

    Private Sub nmuFilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilter.TextChanged
        Try
            ' An empty filter text removes the filter, so all rows show again.
            If mnuFilter.Text = "" Then
                dsv.RowFilter = ""

            Else
                ' Single quotes are doubled so a quote in the filter text stays part of the
                ' pattern; for "A'1" the filter becomes Job Like '%A''1%'.
                dsv.RowFilter = "Job  Like '%" & mnuFilter.Text.Replace("'", "''") & "%'"
            End If
        Catch
            ' A text the DataView rejects as a filter expression clears the box, which raises
            ' TextChanged again with an empty text and so drops the filter.
            mnuFilter.Text = ""
        End Try
        Try
            ' While the timer is on, the dates are not all filled in, and the title says "Jobs!"
            ' instead of "Jobs listed!".
            If tmrRefresh.Enabled Then
                Me.Text = t.Rows.Count & "  Jobs!    "
            Else
                Me.Text = t.Rows.Count & "  Jobs listed!    "
            End If
            If mnuFilter.Text <> "" Then
                ' The DataView count reflects the active RowFilter, so with 40 rows of which 3
                ' match, the title ends with "3 filtered!".
                Me.Text = Me.Text & dsv.Count & " filtered!"
            End If
        Catch
        End Try


    End Sub

    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        Try
            Static i As Integer = 0
            Dim rowsLeft As Int16 = 10
            Dim dateiname As String = ""

            ' Resumes at the row the previous tick reached, because the Static counter keeps its
            ' value between ticks. Each tick updates at most 11 rows (rowsLeft counts down from 10
            ' to 0) and then leaves through Exit Try, so the window stays responsive on long
            ' lists.
            Do While i < t.Rows.Count
                Dim c As DataRow
                c = t.Rows(i)
                dateiname = c.Item("Datei")
                ' The Date that GetLastWriteTime returns is converted to text here and converted
                ' again when stored in the Date column.
                dateiname = File.GetLastWriteTime(dateiname)

                c.Item("Date") = dateiname
                i = i + 1
                If rowsLeft <= 0 Then Exit Try
                rowsLeft -= 1
            Loop


            ' After the last row the counter goes back to 0 and the timer stops, so the next
            ' refreshIt starts the date pass from the first row.
            i = 0
            tmrRefresh.Enabled = False
            Me.Text = t.Rows.Count & "  Jobs listed"
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rewrites one job file into dDir and sets the requested attribute flags to 1; with no flags
    ''' the job is copied unchanged apart from how DataSet.WriteXml writes it.
    ''' </summary>
    Private Sub freigabe(ByVal sFilename As String, Optional ByVal bWriteOpti As Boolean = False, Optional ByVal bWriteRelease As Boolean = False, Optional ByVal bWriteConverter As Boolean = False)
        Dim dName As String = ""
        Try
            ' The destination file in dDir, joined with the platform's separator: on Linux a relative dDir
            ' (/D=PROD) joined with "\" is written by WriteXml but not found by File.Exists and File.Move.
            dName = System.IO.Path.Combine(dDir, System.IO.Path.GetFileName(sFilename))
        Catch ex As Exception

        End Try
        Try
            Dim ds As DataSet
            ds = New DataSet()
            Dim settings As New XmlReaderSettings()
            ' The job XML is read with DTD processing prohibited and no resolver, so external
            ' entities and DTDs are not loaded.
            settings.DtdProcessing = DtdProcessing.Prohibit
            settings.XmlResolver = Nothing
            Using reader As XmlReader = XmlReader.Create(sFilename, settings)
                ds.ReadXml(reader)
            End Using

            For Each c As DataTable In ds.Tables


                ' Table names are compared in upper case, so "OptiData" and "optidaten" both
                ' match.
                Select Case c.TableName.ToUpper
                    Case "OPTIDATA", "OPTIDATEN"
                        If bWriteOpti Then
                            If Not c.Columns.Contains("Optimize") Then
                                Dim col As DataColumn = New DataColumn("Optimize")
                                ' Attribute mapping writes each flag as an XML attribute of the
                                ' row element rather than as a child element.
                                col.ColumnMapping = MappingType.Attribute
                                c.Columns.Add(col)
                            End If
                            For Each contrato As DataRow In c.Rows
                                contrato.Item("Optimize") = 1
                            Next
                        End If

                        If bWriteRelease Then
                            If Not c.Columns.Contains("Release") Then
                                Dim col As DataColumn = New DataColumn("Release")
                                col.ColumnMapping = MappingType.Attribute
                                c.Columns.Add(col)
                            End If
                            For Each contrato As DataRow In c.Rows
                                contrato.Item("Release") = 1
                            Next
                        End If

                        If bWriteConverter Then
                            If Not c.Columns.Contains("ConverterOnOff") Then
                                Dim col As DataColumn = New DataColumn("ConverterOnOff")
                                col.ColumnMapping = MappingType.Attribute
                                c.Columns.Add(col)
                            End If
                            For Each contrato As DataRow In c.Rows
                                contrato.Item("ConverterOnOff") = 1
                            Next
                        End If
                        ' Leaves after the first matching table, so at most one table in the file
                        ' gets the flags.
                        Exit For

                End Select


            Next
            ' The new content goes to a .tmp file first, so an existing destination file stays as
            ' it was if reading or writing throws.
            ds.WriteXml(dName + ".tmp")
            ds.Dispose()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            If System.IO.File.Exists(dName) Then
                ' File.Move does not overwrite, so an existing destination has to be deleted
                ' before the rename.
                System.IO.File.Delete(dName)
            End If
            ' If the earlier block failed, no .tmp file exists, this throws and the message box
            ' shows it; the source is then not deleted.
            System.IO.File.Move(dName + ".tmp", dName)
            ' The source is removed only after the rename has succeeded, and only when DeleteJob
            ' converts to True.
            If getDelSetting() Then
                System.IO.File.Delete(sFilename)        ' lösche die Quelldatei
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try


    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grid_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grid.CellDoubleClick
        Try
            ' Reads the hidden path from the clicked row; a header double-click gives row index -1
            ' and the exception is swallowed.
            Dim sDatei As String = grid.Item("Datei", e.RowIndex).Value
            ' A double-click releases the job unless flagLoadOnly is set, in which case it only
            ' copies, just like btnFreigabe.
            freigabe(sDatei, False, Not flagLoadOnly)
            dsv(e.RowIndex).Delete()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnEnde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnde.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnFreigabe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFreigabe.Click
        Dim Count As Short = 0
        Dim sDatei As String = ""
        Try
            ' Without a full-row selection the current row is released; otherwise every selected
            ' row is.
            If grid.SelectedRows.Count = 0 Then
                sDatei = grid.CurrentRow.Cells("Datei").Value
                freigabe(sDatei, False, Not flagLoadOnly)
                dsv(grid.CurrentRow.Index).Delete()
            Else
                Dim a As Integer
                ' Each pass handles the first selected row and deletes its view row, which takes
                ' it out of the grid and its selection, so the loop ends when none are left.
                While grid.SelectedRows.Count <> 0
                    a = grid.SelectedRows.Item(0).Index
                    sDatei = grid.Item("Datei", a).Value
                    freigabe(sDatei, False, Not flagLoadOnly)
                    dsv(a).Delete()
                End While
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Dim Count As Short = 0
        Dim sDatei As String = ""
        Try
            ' Same row walk as btnFreigabe_Click, but freigabe gets no flags, so each job is
            ' copied without Optimize, Release or ConverterOnOff being added.
            If grid.SelectedRows.Count = 0 Then
                sDatei = grid.CurrentRow.Cells("Datei").Value
                freigabe(sDatei)
                dsv(grid.CurrentRow.Index).Delete()
            Else
                Dim a As Integer
                While grid.SelectedRows.Count <> 0
                    a = grid.SelectedRows.Item(0).Index
                    sDatei = grid.Item("Datei", a).Value
                    freigabe(sDatei)
                    dsv(a).Delete()
                End While
            End If
        Catch ex As Exception

        End Try

    End Sub
    

    Private Sub frmListDir_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            ' F1 copies and F2 releases by clicking the buttons, so the keys follow the same paths
            ' as the mouse.
            If e.KeyCode = Keys.F1 Then
                btnCopy.PerformClick()
            End If
            If e.KeyCode = Keys.F2 Then
                btnFreigabe.PerformClick()
            End If

            If e.KeyCode = Keys.F12 Then
                btnEnde.PerformClick()
            End If

            If e.KeyCode = Keys.Escape Then
                btnEnde.PerformClick()
            End If

            If e.KeyCode = Keys.F5 Then
                selectIt()
            End If

            If e.KeyCode = Keys.F6 Then
                mnuFilter.Text = ""
                mnuFilter.Focus()
            End If
            If e.KeyCode = Keys.Down Then
                If mnuFilter.Focused Then
                    grid.Focus()
                End If
            End If
            ' Up on the first grid row moves focus back to the filter box; Down in the filter box
            ' goes to the grid.
            If e.KeyCode = Keys.Up Then
                If grid.Focused Then
                    If grid.CurrentRow.Index = 0 Then

                        mnuFilter.Focus()

                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Toggles focus between the filter box and the grid; F5 and btnSelect both use it.
    ''' </summary>
    Public Sub selectIt()
        Try
            If mnuFilter.Focused Then
                grid.Focus()
            Else
                mnuFilter.Focus()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnDelFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelFilter.Click
        Try
            mnuFilter.Text = ""

            mnuFilter.Focus()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSelect_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSelect.MouseUp
        Try
            selectIt()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            refreshIt()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            refreshIt()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub loadFrmSize()
        Try
            ' Missing keys are written with "0", and "0" means the designer's value is kept for
            ' that dimension.
            Dim Value As String = "0"
            Dim appsetting As System.Configuration.KeyValueConfigurationElement = Nothing

            Dim cfa As System.Configuration.Configuration
            cfa = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)

            appsetting = Nothing

            'target setting from appconfig file
            appsetting = cfa.AppSettings.Settings("Height")
            If appsetting Is Nothing Then
                cfa.AppSettings.Settings.Add("Height", Value)
                cfa.Save()

            Else
                If appsetting.Value <> "0" Then
                    ' Val reads the leading number, so a value such as "600px" gives 600 and a
                    ' non-numeric value gives 0.
                    Me.Height = Val(appsetting.Value)

                End If
            End If

            appsetting = Nothing

            'target setting from appconfig file
            appsetting = cfa.AppSettings.Settings("Top")
            If appsetting Is Nothing Then
                cfa.AppSettings.Settings.Add("Top", Value)
                cfa.Save()
            Else
                If appsetting.Value <> "0" Then
                    Me.Top = Val(appsetting.Value)

                End If
            End If

            appsetting = Nothing

            'target setting from appconfig file
            appsetting = cfa.AppSettings.Settings("Left")
            If appsetting Is Nothing Then
                cfa.AppSettings.Settings.Add("Left", Value)
                cfa.Save()
            Else
                If appsetting.Value <> "0" Then
                    Me.Left = Val(appsetting.Value)

                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmListDir_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            saveFrmSize()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the window's Height, Top and Left to the app config, where loadFrmSize reads them at
    ''' the next start. A maximized or minimized window keeps the last saved values.
    ''' </summary>
    Private Sub saveFrmSize()
        Try
            ' Only a normal window is saved, so a maximized or minimized size never overwrites the
            ' last normal bounds.
            If Me.WindowState <> FormWindowState.Normal Then Exit Sub

            Dim cfa As System.Configuration.Configuration
            cfa = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)

            ' Remove and then Add replaces the value whether or not the key existed before.
            cfa.AppSettings.Settings.Remove("Height")
            cfa.AppSettings.Settings.Add("Height", Me.Height.ToString)
            cfa.AppSettings.Settings.Remove("Top")
            cfa.AppSettings.Settings.Add("Top", Me.Top.ToString)
            cfa.AppSettings.Settings.Remove("Left")
            cfa.AppSettings.Settings.Add("Left", Me.Left.ToString)
            cfa.Save()

        Catch ex As Exception

        End Try
    End Sub

    Private Function getDelSetting() As Boolean
        getDelSetting = False
        Try
            Dim Value As String = "0"
            Dim appsetting As System.Configuration.KeyValueConfigurationElement = Nothing

            Dim cfa As System.Configuration.Configuration
            cfa = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)

            appsetting = Nothing

            'target setting from appconfig file
            appsetting = cfa.AppSettings.Settings("DeleteJob")
            ' A config with no DeleteJob entry gets one set to "0" and the function returns False,
            ' so by default source files are kept.
            If appsetting Is Nothing Then
                cfa.AppSettings.Settings.Add("DeleteJob", Value)
                cfa.Save()

            Else
                If appsetting.Value <> "0" Then
                    ' The text is converted to Boolean: "1" or "True" gives True, and a value that
                    ' cannot be converted throws and is returned as False by the Catch.
                    getDelSetting = appsetting.Value


                End If
            End If
            

        Catch ex As Exception
            getDelSetting = False
        End Try
    End Function
End Class
