' Exports C1TrueDBGrid data and a C1Chart to Excel files under appPath. ExportToExcel writes one
' grid to a fixed file. ExportToExcelSheet builds a workbook one sheet at a time: each of five
' grids is exported to a shared temporary file, that file is loaded back, and its first sheet is
' cloned into the workbook from a frmExcelExport instance. It then adds the chart as an image
' sheet and saves the result. The shared doExport flag chooses between an interactive run and a
' quiet run that ends with copyExportToNetware.
Option Strict Off
Option Explicit On
Module modExportExcel
    ''' <summary>
    ''' Zero means an interactive export, with a wait cursor and message boxes. A positive value
    ''' suppresses both and forces the network copy at the end of ExportToExcelSheet, which sets the
    ''' flag back to zero once that branch runs.
    ''' </summary>
    Friend doExport As Short = 0
    Friend Sub ExportToExcel(ByVal gridExport As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Try
            Dim filename1 As String

            ' Each call overwrites the same System\1.xls file, so only the latest grid export
            ' remains there.
            filename1 = appPath & "\System\1.xls"

            gridExport.ExportToExcel(filename1)
            app.msgBoxComm("File exported! " & filename1, True)
        Catch ex As Exception
            app.msgBoxComm(ex, "Error Export Excel File:" & appPath & "\System\1.xls")
        End Try
    End Sub

    Friend Sub copyExportToNetware(ByVal s As String, Optional ByVal overWrite As Boolean = True)
        Try
            If ExcelExportNetwarePath <> "" Then
                If overWrite = True Then

                    If System.IO.File.Exists(appPath & "\ExcelExport" & "\" & s & ".xls") = True Then
                        System.IO.File.Copy(appPath & "\ExcelExport" & "\" & s & ".xls", ExcelExportNetwarePath & "\" & s & ".xls", True)
                    End If
                Else
                    If System.IO.File.Exists(ExcelExportNetwarePath & "\" & s & ".xls") = False Then
                        If System.IO.File.Exists(appPath & "\ExcelExport" & "\" & s & ".xls") = True Then
                            System.IO.File.Copy(appPath & "\ExcelExport" & "\" & s & ".xls", ExcelExportNetwarePath & "\" & s & ".xls", True)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' If a copy fails and the network directory is gone, or checking for it throws, the
            ' path is cleared so later calls skip copying. A failure while the directory still
            ' exists keeps the path.
            Try
                If System.IO.Directory.Exists(ExcelExportNetwarePath) = False Then
                    ExcelExportNetwarePath = ""
                End If
            Catch ex2 As Exception
                ExcelExportNetwarePath = ""
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' The output workbook gets sheets in this order: Allg (named after name), then ProdStat, Meld,
    ''' Prod and PieceReady (each named after its grid Caption), then Chart. Every step has its own
    ''' Try, so a failed grid only drops its own sheet and the remaining steps still run.
    ''' </summary>
    Friend Sub ExportToExcelSheet(ByVal name As String, ByVal gAllg As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal gProdStat As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal gProd As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal gMeld As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal gPieceReady As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal c1Chart1 As C1.Win.C1Chart.C1Chart, ByVal frm As Object, Optional ByVal writeToNetware As Boolean = False)

        Dim g0 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Dim Excel1 As C1.C1Excel.C1XLBook = Nothing
        Dim Excel0 As C1.C1Excel.C1XLBook = New C1.C1Excel.C1XLBook
        Dim m1 As String
        Dim EmfImage As Image = Nothing
        Dim retDs As System.Data.DataSet

        Try
            ' The wait cursor is shown only for interactive exports; the cursor is reset to
            ' Default near the end in every case.
            If doExport = 0 Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            End If
        Catch ex As Exception
        End Try
        Try
            Dim path As String = ""
            ' The form is used for its C1XLBook component, which becomes the output workbook. The
            ' assignment of the form's grid to g0 is replaced at the first section.
            Dim frmCommon As New frmExcelExport
            ' name becomes both a file name and the first sheet's name, so slashes are changed to
            ' spaces: "A/B\C" becomes "A B C".
            name = name.Replace("/", " ")
            name = name.Replace("\", " ")
            g0 = frmCommon.grid
            Excel1 = frmCommon.Excel
            ' Clearing the workbook contents and its sheets ensures that only the sheets added
            ' below are saved.
            Excel1.Clear()
            Excel1.Sheets.Clear()
            '----- Allg --------------------------------------------------------------------------------
            Try
                g0 = gAllg
                ' bda.xls is a temporary file shared by all five grids. It is deleted first so
                ' that, if the export below fails, the Exists check in the next block finds no
                ' file and skips the sheet instead of reusing the previous grid's output.
                path = appPath & "\System\bda.xls"
                If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
                ' The data set returned by dsClone before the export is assigned back as the
                ' grid's DataSource after ExportToExcel.
                retDs = dsClone(g0, frm)
                g0.ExportToExcel(path, False)
                g0.DataSource = retDs

            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
                ' Grid export errors are reported as a data-size problem, and only in interactive
                ' mode.
                If doExport = 0 Then app.msgBoxComm(ex, "Datasize too big! Error Export Excel File (Allg):" & m1)
            End Try
            Try
                If System.IO.File.Exists(path) Then
                    Excel0 = New C1.C1Excel.C1XLBook
                    Excel0.Load(path)

                    ' Only the first sheet of the reloaded temporary workbook is cloned into
                    ' Excel1; a new C1XLBook is created to load each temporary file.
                    Dim _sheet As C1.C1Excel.XLSheet = Excel0.Sheets(0).Clone()
                    _sheet.Name = name
                    Excel1.Sheets.Add(_sheet)
                End If
            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
                If doExport = 0 Then app.msgBoxComm(ex, "Error Export Excel File (Add Allg):" & m1)
            End Try
            '----- ProdStat -----------------------------------------------------------------------------
            Try
                g0 = gProdStat
                path = appPath & "\System\bda.xls"
                If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
                retDs = dsClone(g0, frm)
                g0.ExportToExcel(path, False)
                g0.DataSource = retDs

            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
                If doExport = 0 Then app.msgBoxComm(ex, "Datasize too big! Error Export Excel File (ProdStat):" & m1)
            End Try
            Try
                If System.IO.File.Exists(path) Then
                    Excel0 = New C1.C1Excel.C1XLBook
                    Excel0.Load(path)

                    Dim _sheet As C1.C1Excel.XLSheet = Excel0.Sheets(0).Clone()
                    ' g0 still refers to gProdStat, set in the previous Try, so the sheet takes
                    ' that grid's Caption.
                    _sheet.Name = g0.Caption
                    Excel1.Sheets.Add(_sheet)
                End If
            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
                If doExport = 0 Then app.msgBoxComm(ex, "Error Export Excel File (Add ProdStat):" & m1)
            End Try
            '----- Meld -----------------------------------------------------------------------------
            Try
                g0 = gMeld
                path = appPath & "\System\bda.xls"
                If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
                retDs = dsClone(g0, frm)
                g0.ExportToExcel(path, False)
                g0.DataSource = retDs
            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
                If doExport = 0 Then app.msgBoxComm(ex, "Datasize too big! Error Export Excel File (Meld):" & m1)
            End Try
            Try
                If System.IO.File.Exists(path) Then
                    Excel0 = New C1.C1Excel.C1XLBook
                    Excel0.Load(path)

                    Dim _sheet As C1.C1Excel.XLSheet = Excel0.Sheets(0).Clone()
                    _sheet.Name = g0.Caption
                    Excel1.Sheets.Add(_sheet)
                End If
            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
                If doExport = 0 Then app.msgBoxComm(ex, "Error Export Excel File (Add Meld):" & m1)
            End Try
            '----- Prod -----------------------------------------------------------------------------
            Try
                g0 = gProd
                path = appPath & "\System\bda.xls"
                If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
                retDs = dsClone(g0, frm)
                g0.ExportToExcel(path, False)
                g0.DataSource = retDs
            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
                If doExport = 0 Then app.msgBoxComm(ex, "Datasize too big! Error Export Excel File (Prod):" & m1)
            End Try
            Try
                If System.IO.File.Exists(path) Then
                    Excel0 = New C1.C1Excel.C1XLBook
                    Excel0.Load(path)

                    Dim _sheet As C1.C1Excel.XLSheet = Excel0.Sheets(0).Clone()
                    _sheet.Name = g0.Caption
                    Excel1.Sheets.Add(_sheet)
                End If
            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
                If doExport = 0 Then app.msgBoxComm(ex, "Error Export Excel File (Add Prod):" & m1)
            End Try
            '----- PieceReady -----------------------------------------------------------------------------
            Try
                g0 = gPieceReady
                path = appPath & "\System\bda.xls"
                If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
                retDs = dsClone(g0, frm)
                g0.ExportToExcel(path, False)
                g0.DataSource = retDs
            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
                If doExport = 0 Then app.msgBoxComm(ex, "Datasize too big! Error Export Excel File (PieceReady):" & m1)
            End Try
            Try
                If System.IO.File.Exists(path) Then
                    Excel0 = New C1.C1Excel.C1XLBook
                    Excel0.Load(path)

                    Dim _sheet As C1.C1Excel.XLSheet = Excel0.Sheets(0).Clone()
                    _sheet.Name = g0.Caption
                    Excel1.Sheets.Add(_sheet)
                End If
            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
                If doExport = 0 Then app.msgBoxComm(ex, "Error Export Excel File (Add PieceReady):" & m1)
            End Try
            '----- chart -------------------------------------------------------------------------------
            Try
                ' The chart goes through the same delete-then-write pattern, using an EMF file
                ' instead of the temporary workbook.
                path = appPath & "\System\chart.emf"
                If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
                c1Chart1.SaveImage(path, System.Drawing.Imaging.ImageFormat.Emf)

            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & "Chart.emf"
                If doExport = 0 Then app.msgBoxComm(ex, "Error Export Chart :" & m1)
            End Try
            Try
                If System.IO.File.Exists(path) Then
                    ' The new, empty book only provides a blank first sheet to clone for the
                    ' chart.
                    Excel0 = New C1.C1Excel.C1XLBook
                    ' Cloning inside Using releases the file handle after loading, while EmfImage
                    ' stays alive until after the save; it is disposed near the end of the method.
                    Using srcImage As Image = Image.FromFile(path)
                        EmfImage = srcImage.Clone()
                    End Using
                    Dim _sheet As C1.C1Excel.XLSheet = Excel0.Sheets(0).Clone()
                    _sheet.Name = "Chart"
                    ' The chart image is placed in cell A1 (row 0, column 0) of the Chart sheet.
                    _sheet(0, 0).Value = EmfImage
                    Excel1.Sheets.Add(_sheet)
                End If
            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
                If doExport = 0 Then app.msgBoxComm(ex, "Error Export Excel File (Add Chart):" & m1)
            End Try
            '----- ---------------------------------------------------------------------------------------
            Try
                path = appPath & "\ExcelExport"
                ' Save needs the ExcelExport folder to exist, so it is created here when it is
                ' missing.
                If System.IO.Directory.Exists(path) = False Then MkDir(path)
            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
                If doExport = 0 Then app.msgBoxComm(ex, "Error Export Excel File (MkDir):" & m1)
            End Try
            Try
                path = appPath & "\ExcelExport" & "\" & name & ".xls"
                ' Any earlier export with the same name is deleted before saving, and the success
                ' message appears only in interactive mode.
                If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
                Excel1.Save(path)
                If doExport = 0 Then app.msgBoxComm("File exported! " & path, True)
            Catch ex As Exception
                m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
                If doExport = 0 Then app.msgBoxComm(ex, "Error Export Excel File (Save):" & m1)
            End Try
        Catch ex As Exception
            ' This catches failures outside the per-step blocks, such as creating frmExcelExport.
            m1 = appPath & "\ExcelExport" & "\" & name & ".xls"
            If doExport = 0 Then app.msgBoxComm(ex, "Error Export Excel File:" & m1)
        End Try

        Try
            ' Excel1 is the form's workbook component, and it is disposed once the save has been
            ' attempted.
            If Excel1 IsNot Nothing Then Excel1.Dispose()
        Catch ex As Exception
        End Try
        Try
            If EmfImage IsNot Nothing Then EmfImage.Dispose()
        Catch ex As Exception
        End Try
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
        End Try
        Try
            ' The copy runs with overwrite on when the run is quiet or writeToNetware is set.
            ' doExport is reset only in this branch or if the copy throws, so an interactive call
            ' with writeToNetware False leaves it unchanged.
            If doExport > 0 Or writeToNetware = True Then
                copyExportToNetware(name)
                doExport = 0

            End If
        Catch ex As Exception
            doExport = 0
        End Try
    End Sub
End Module
