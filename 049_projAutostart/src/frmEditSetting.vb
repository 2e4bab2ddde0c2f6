''' <summary>
''' Grid editor for the clsMySettings object passed to the constructor, which Load binds through its
''' DataSource and DataMember. Save commits any open cell edit, writes the settings with saveToDisk,
''' calls Reorganize and closes. The PLC menu item only writes to disk and keeps the form open. Rows
''' whose setting name ends in FILE or DATEI get a file picker that stores paths relative to appPath
''' where possible.
''' </summary>
Public Class frmEditSetting
    Public c As clsMySettings
    Sub New(ByVal cSettings As clsMySettings)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        c = cSettings
    End Sub
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        Try
            Grid.Update()
            If Grid.IsCurrentCellInEditMode = True Then
                Try
                    Grid.SuspendLayout()
                    Dim aktCell As DataGridViewCell
                    aktCell = Grid.CurrentCell
                    ' Clearing and then restoring the current cell forces the grid to commit the
                    ' value still being typed, so saveToDisk sees it.
                    Grid.CurrentCell = Nothing
                    Grid.EndEdit()
                    Grid.CurrentCell = aktCell
                    Grid.ResumeLayout()
                Catch ex As Exception
                End Try
            End If
            c.saveToDisk()
            c.Reorganize()
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub frmEditSettings_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub WriteToPLCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WriteToPLCToolStripMenuItem.Click
        Try
            Call c.saveToDisk()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub frmEditSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Grid.DataSource = c.DataSource()
            Grid.DataMember = c.DataMember()
            Grid.Refresh()
            ' With adding rows disabled, the user can only change existing settings. Hiding index
            ' has its own Try so that sizing still runs if no column of that name exists.
            Grid.AllowUserToAddRows = False


            Try
                Grid.Columns("index").Visible = False
            Catch ex As Exception
            End Try
            Grid.AutoResizeColumns()
            Grid.AutoResizeRows()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Grid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid.CellClick
        Try
            ' Header clicks (row -1) throw here and are swallowed by the outer Catch.
            Dim aktText As String = Convert.ToString(Grid("Setting", e.RowIndex).Value)
            If aktText.ToUpper.EndsWith("FILE") Or aktText.ToUpper.EndsWith("DATEI") Then
                Dim ofd As New OpenFileDialog
                Dim aktValue As String = Convert.ToString(Grid("Value", e.RowIndex).Value)
                If aktValue <> "" Then
                    ' A value without a colon counts as relative to appPath, so cfg\a.ini opens in
                    ' appPath\cfg. An empty value opens appPath itself.
                    If aktValue.Contains(":") = False Then aktValue = c.appPath & "\" & aktValue
                    aktValue = System.IO.Path.GetDirectoryName(aktValue)
                Else
                    aktValue = c.appPath
                End If
                ofd.InitialDirectory = aktValue
                ofd.ShowDialog()
                ' Cancelling leaves FileName empty, so the stored value stays unchanged.
                If ofd.FileName <> "" Then
                    Dim ret As String = ofd.FileName
                    If ret.Contains(":") Then
                        ' A pick inside appPath is stored relative: with appPath C:\App,
                        ' C:\App\cfg\a.ini loses 7 characters and becomes cfg\a.ini.
                        If ret.ToUpper.StartsWith(c.appPath.ToUpper & "\") Then
                            ret = ret.Remove(0, c.appPath.Length + 1)
                        End If
                    End If
                    Grid("Value", e.RowIndex).Value = ret
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmEditSettings_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If Me.WindowState = FormWindowState.Minimized Then
                ' A minimized modal form would vanish while still blocking its owner, so it is put
                ' back to Normal.
                If Me.Modal = True Then
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
