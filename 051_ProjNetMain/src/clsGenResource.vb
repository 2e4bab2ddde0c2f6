' Scans an application folder on a background thread for .MDB databases and registers their text
' with the resource object res under the name "System". Constructing the class starts the work at
' once and passes the folder path to DoWork, which calls scanMdbResources. That method hands each
' database found to doGetRes, which opens it through OleDb and registers the file name, every
' table and column name, and the non-empty values of columns accepted by isLangColumn. The done
' event is raised when the worker finishes, whether it ends normally, is cancelled or fails. close
' cancels and disposes the worker.
Imports System.ComponentModel
Imports System.IO

Friend Class clsGenResource
    ''' <summary>
    ''' WithEvents is required so that the Handles clauses below can bind to this worker's events.
    ''' </summary>
    Private WithEvents work As New BackgroundWorker
    Public Event done()
    Public Sub New(ByVal path As String)
        Try
            work.WorkerSupportsCancellation = True
            work.WorkerReportsProgress = True
            ' The worker starts inside the constructor, so no separate start call is needed; the
            ' path becomes e.Argument in DoWork.
            work.RunWorkerAsync(path)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub close()
        Try
                ' Cancellation is only noticed between databases, so a doGetRes call that is
                ' already running finishes first.
                work.CancelAsync()
                work.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub work_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles work.DoWork
        Try
            Dim currentWorker As BackgroundWorker = CType(sender, BackgroundWorker)
            ' The path is read from e.Argument inside scanMdbResources. Exceptions are caught both
            ' here and there, so RunWorkerCompleted normally sees no error.
            e.Result = scanMdbResources(e.Argument, currentWorker, e)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub work_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles work.ProgressChanged
        Try
        Catch ex As Exception
        End Try
    End Sub
    Private Sub work_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles work.RunWorkerCompleted
        Try
            If Not (e.Error Is Nothing) Then
                MessageBox.Show(e.Error.Message)
            ElseIf e.Cancelled Then
            Else
            End If
            ' Raised after errors, cancellation and normal completion alike, so listeners get
            ' exactly one notification per worker run.
            RaiseEvent done()
        Catch ex As Exception
        End Try
    End Sub
    ' Specifies the computational work to be done asynchronously
    Public Function scanMdbResources(ByVal Arg As Object, ByVal worker As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs) As Long
        scanMdbResources = 0
        Try
            Dim n As String
            n = e.Argument.ToString
            If worker.CancellationPending Then
                ' Setting e.Cancel makes RunWorkerCompleted report Cancelled.
                e.Cancel = True
            Else
                Dim subfolders() As String
                ' Only files one level down are scanned: for root C:\App, C:\App\Data\x.mdb is
                ' read, but C:\App\x.mdb and C:\App\Data\Sub\y.mdb are not.
                subfolders = Directory.GetDirectories(n)
                Dim folder As String
                Dim file As String

                Dim files() As String
                For Each folder In subfolders
                    files = Directory.GetFiles(folder)
                    For Each file In files
                        ' UCase makes the match case-insensitive, so ".mdb" and ".Mdb" files are
                        ' read too.
                        Select Case UCase(Path.GetExtension(file))
                            Case ".MDB"
                                If worker.CancellationPending Then
                                    e.Cancel = True
                                    ' Leaving here skips the progress report, and the function
                                    ' returns its initial 0.
                                    Exit Function
                                Else
                                    doGetRes(n, file)
                                End If
                            Case Else
                        End Select
                    Next

                Next
            End If
            ' The ProgressChanged handler is empty, so this report has no visible effect; the
            ' return value stays 0 in all cases.
            worker.ReportProgress(100)
        Catch ex As Exception
        End Try
    End Function
    Public Sub doGetRes(ByVal appPath As String, ByVal file As String)
        Try
            Dim dataSet As DataSet
            Dim con As System.Data.OleDb.OleDbConnection
            Dim Da As System.Data.OleDb.OleDbDataAdapter
            Dim dt As DataTable
            Dim dr, dr1 As DataRow
            Dim dc As DataColumn

            Dim tableName As String
            Dim sQuery As String
            Dim s As String
            Dim dbPath As String

            con = New System.Data.OleDb.OleDbConnection
            con.ConnectionString = getConnString(file)

            dbPath = Replace(file, appPath, "", 1, -1, CompareMethod.Text)
            dbPath = dbPath.Remove(dbPath.Length - 4)
            s = Path.GetFileNameWithoutExtension(file)
            ' resName is set again before every resStr call below, so each key is registered under
            ' "System".
            res.resName = "System"
            res.resStr(s, clsResourceKeys.captionText)

            dataSet = New DataSet("dataentry")
            con.Open()

            dt = GetTables(con)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then

                    For Each dr In dt.Rows

                        tableName = dr("TABLE_NAME").ToString
                        ' Closing brackets in the name are doubled so the name stays quoted: a]b
                        ' becomes [a]]b].
                        sQuery = "Select * from [" & tableName.Replace("]", "]]") & "]"
                        Da = New System.Data.OleDb.OleDbDataAdapter(sQuery, con)
                        ' FillSchema runs before Fill so the table's columns are present even when
                        ' the table holds no rows.
                        Da.FillSchema(dataSet, SchemaType.Source, tableName)
                        Da.Fill(dataSet, tableName)
                        If dataSet.Tables(tableName).PrimaryKey.Count = 0 Then
                        Else
                        End If

                        res.resName = "System"
                        res.resStr(tableName, clsResourceKeys.captionSplitText)
                        For Each dc In dataSet.Tables(tableName).Columns
                            res.resName = "System"
                            res.resStr(dc.ColumnName, clsResourceKeys.columnText)
                            ' Only columns accepted by isLangColumn have their cell values
                            ' registered, and empty cells are skipped.
                            If isLangColumn(dc.ColumnName) Then
                                For Each dr1 In dataSet.Tables(tableName).Rows
                                    Dim value As String
                                    value = dr1(dc.ColumnName).ToString
                                    If value <> "" Then
                                        res.resName = "System"
                                        value = res.resStr(value, clsResourceKeys.cellText, True)
                                    End If
                                Next
                            End If
                        Next
                    Next
                End If
            End If
            ' The DataSet is local to each database, and Clear drops its rows before the
            ' connection closes.
            dataSet.Clear()
            con.Close()
        Catch ex As Exception
        End Try
    End Sub

End Class
