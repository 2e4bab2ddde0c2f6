Imports OfficeOpenXml
Imports System.IO

Public Class XLS
    
    ''' <summary>
    ''' Splits a value like "A/5" at the slash, with _diff fixed at 0. Position 0 gives "A5",
    ''' position 1 gives "A", and any other position gives "5".
    ''' </summary>
    Private Function _CurrentRow(ByVal _Row As String, Optional ByVal _Pos As Integer = 0) As String
        Dim _diff As Integer = 0
        Dim Apl() As String = _Row.Split("/"c)

        Select Case _Pos
            Case 0
                Return Apl(0) & CInt(Apl(1)) + _diff
            Case 1
                Return Apl(0)
            Case Else
                Return CInt(Apl(1)) + _diff
        End Select
        
    End Function

    ''' <summary>
    ''' The target path defaults to the desktop and the data set's name, but the save dialog always
    ''' replaces it. Cancelling the dialog ends the export.
    ''' </summary>
    Public Sub CreateExcelWorksheet(ByVal _OutFile As String)
        Dim DesktopDir As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Dim Pfad As String = DesktopDir & "\" & Path.GetFileNameWithoutExtension(Current_DataSet) & ".xlsx"
        Dim m_SaveDialog As New SaveFileDialog
        m_SaveDialog.FileName = System.IO.Path.GetFileNameWithoutExtension(Current_DataSet)
        m_SaveDialog.InitialDirectory = DesktopDir
        m_SaveDialog.Filter = "xlsx|*.xlsx"

        If m_SaveDialog.ShowDialog = DialogResult.OK Then
            Pfad = m_SaveDialog.FileName
        Else
            Exit Sub
        End If

        Dim _buffer As Byte() = System.IO.File.ReadAllBytes(Application.StartupPath & "\Data\Template.xlsx")

        ' An existing file has to be deleted so the package below starts from an empty workbook.
        ' If the file can't be deleted, for example because it is still open, the export stops.
        If My.Computer.FileSystem.FileExists(Pfad) = True Then
            Dim res As DialogResult = MessageBox.Show("Datei schon vorhanden. Löschen?", "Löschen", MessageBoxButtons.YesNo)

            If res = Windows.Forms.DialogResult.Yes Then
                Try
                    My.Computer.FileSystem.DeleteFile(Pfad)
                Catch ex As Exception
                    MessageBox.Show("Datei ist noch geöffnet!")
                    Exit Sub
                End Try
            Else
                MessageBox.Show("Datei wurde nicht gelöscht!")
                Exit Sub
            End If
        End If

        Dim _stream As New MemoryStream(_buffer)
        Dim _excel As ExcelPackage = New ExcelPackage(_stream)

        Dim ws_template As ExcelWorksheet = _excel.Workbook.Worksheets("ToDo")

        Dim datenQueelle As FileInfo = New FileInfo(Pfad)

        Using _ExcelFile As ExcelPackage = New ExcelPackage(datenQueelle)

            Dim ws_new As ExcelWorksheet = _ExcelFile.Workbook.Worksheets.Add("ToDo", ws_template)

            ' Starts at 1 so the first record goes to sheet row 2, below the template's first row.
            Dim CountRows As Int16 = 1
            'Infos schreiben
            For Each row As DataSet1.ToDoRow In Form1.DataSet1.ToDo
                ' Deleted rows are skipped because their field values can no longer be read.
                If row.RowState = DataRowState.Deleted Then Continue For
                ws_new.InsertRow(CountRows + 1, 1)
                ws_new.Cells("A" & 1 + CountRows).Value = row.NotizID
                ' Each field has its own Try block, so a value that can't be read, such as a null
                ' field in the typed row, leaves only that cell empty.
                Try
                    ws_new.Cells("B" & 1 + CountRows).Value = row.Kategorie
                Catch ex As Exception

                End Try
                Try
                    ws_new.Cells("C" & 1 + CountRows).Value = row.NotizText
                Catch ex As Exception

                End Try
                Try
                    ws_new.Cells("D" & 1 + CountRows).Value = row.Zuständigkeit
                Catch ex As Exception

                End Try
                Try
                    ws_new.Cells("E" & 1 + CountRows).Value = row.TimeAdd
                Catch ex As Exception

                End Try
                Try
                    ws_new.Cells("F" & 1 + CountRows).Value = row.TimeReady
                Catch ex As Exception

                End Try
                Try
                    ws_new.Cells("G" & 1 + CountRows).Value = row.Erledigt
                Catch ex As Exception

                End Try
                CountRows += 1
            Next

            _ExcelFile.Save()
        End Using
        _excel.Dispose()
        _stream.Dispose()

        ' Opens the saved file with the program that Windows associates with .xlsx.
        System.Diagnostics.Process.Start(Pfad)
    End Sub

    Public Function _ReadXML(ByVal _File As String) As DataTable
        Dim _AplList As New List(Of String)
        Dim _buffer As Byte() = System.IO.File.ReadAllBytes(_File)
        Dim _stream As New MemoryStream(_buffer)
        Dim _excel As ExcelPackage = New ExcelPackage(_stream)
        ' Collects the text of every non-empty cell on every sheet into _AplList.
        For Each ws As OfficeOpenXml.ExcelWorksheet In _excel.Workbook.Worksheets
            If Not IsNothing(ws.Dimension) Then
                For r = ws.Dimension.Start.Row To ws.Dimension.End.Row
                    For j = ws.Dimension.Start.Column To ws.Dimension.End.Column
                        If Not IsDBNull(ws.Cells(r, j).Value) And Not IsNothing(ws.Cells(r, j).Value) Then
                            _AplList.Add(ws.Cells(r, j).Value.ToString)
                        End If
                    Next
                Next
            End If
        Next

        Dim dt As New DataTable()
        Dim ws2 As OfficeOpenXml.ExcelWorksheet = _excel.Workbook.Worksheets(1) 'Get first sheet
        Dim Columns As New List(Of String)
        Dim i As Integer = 1
        ' Adds one column per used column of the first row, named "Column 1", "Column 2" and so
        ' on.
        For Each cell As OfficeOpenXml.ExcelRangeBase In ws2.Cells(1, 1, 1, ws2.Dimension.End.Column)
            Dim columnName As String = "Column " & i
            i += 1
            Columns.Add(columnName)
            dt.Columns.Add(columnName)
        Next

        ' Starts at row 1, so the sheet's first row becomes an ordinary data row.
        For k = 1 To ws2.Dimension.End.Row
            Dim row As OfficeOpenXml.ExcelRange = ws2.Cells(k, 1, k, ws2.Dimension.End.Column)
            Dim datarow As DataRow = dt.NewRow()
            Dim j As Integer = 0
            For Each cell As OfficeOpenXml.ExcelRangeBase In row
                ' Uses the sheet column to choose the table column, so column C (3) goes to index
                ' 2. Text is the cell's formatted display value.
                datarow(cell.Start.Column - 1) = cell.Text
                j += 1
            Next
            dt.Rows.Add(datarow)
        Next

        _excel.Dispose()
        _stream.Dispose()
        Return dt
    End Function
End Class
