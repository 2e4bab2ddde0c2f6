' Edits a settings object in a grid bound to its DataSource and DataMember, so cell edits go
' straight into that data. Saving first commits any open cell edit, then calls saveToDisk and
' Reorganize and closes the form. Every way of closing ends in exitEdit through FormClosed.
' Clicking a row whose first-column text ends in FILE or DATEI opens a file picker and stores the
' chosen path, relative to appPath when it lies beneath it.
Imports System.ComponentModel

Public Class frmEditSetting
    Public c As clsMySettings

    Public Sub New(cSettings As clsMySettings)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        c = cSettings
    End Sub


    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        Try
            Grid.Update()
            ' Moving the current cell away and back forces the cell being typed in to commit its
            ' value to the bound data before saving; layout is suspended so the hop is not drawn.
            If Grid.IsCurrentCellInEditMode Then
                Try
                    Grid.SuspendLayout()
                    Dim aktCell As DataGridViewCell = Grid.CurrentCell
                    Grid.CurrentCell = Nothing
                    Grid.EndEdit()
                    Grid.CurrentCell = aktCell
                    Grid.ResumeLayout()
                Catch ex As Exception

                End Try
            End If
            ' Reorganize runs only after saveToDisk succeeds; if either throws, the message is
            ' shown and the form stays open.
            c.saveToDisk()
            c.Reorganize()
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub frmEditSettings_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub WriteToPLCToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WriteToPLCToolStripMenuItem.Click
        Try
            ' This item only saves to disk; it neither reorganizes nor closes the form.
            c.saveToDisk()

        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub frmEditSettings_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Grid.DataSource = c.DataSource
            Grid.DataMember = c.DataMember
            Grid.Refresh()
            Grid.AllowUserToAddRows = False
            Try
                ' A grid without an index column throws here, which is ignored so loading
                ' continues.
                Grid.Columns("index").Visible = False
            Catch ex As Exception

            End Try
            Try
                Grid.Columns(Grid.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Catch ex As Exception

            End Try
            Grid.AutoResizeColumns()
            Grid.AutoResizeRows()
            Try
                Grid.Columns(Grid.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Grid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles Grid.CellClick

        Try
            Dim aktText As String = Convert.ToString(Grid(0, e.RowIndex).Value)

            ' The match ignores case, so "LogFile" and "Zieldatei" both open the picker, which
            ' then edits whichever column was clicked.
            If aktText.ToUpper.EndsWith("FILE") Or aktText.ToUpper.EndsWith("DATEI") Then
                Using ofd As New OpenFileDialog()
                Dim aktValue As String = Convert.ToString(Grid(e.ColumnIndex, e.RowIndex).Value)
                If aktValue <> "" Then
                    ' A value without a colon counts as relative to appPath, so "data\a.xml"
                    ' starts the dialog in appPath\data.
                    If Not aktValue.Contains(":") Then aktValue = c.appPath + "\" + aktValue
                    aktValue = IO.Path.GetDirectoryName(aktValue)
                Else
                    aktValue = c.appPath
                End If
                ofd.InitialDirectory = aktValue
                ofd.ShowDialog()
                ' Cancelling leaves FileName empty, so the cell keeps its old value.
                If ofd.FileName <> "" Then
                    Dim neu As String = ofd.FileName
                    If neu.Contains(":") Then
                        ' With appPath C:\App, a pick of C:\App\x\b.xml is stored as x\b.xml,
                        ' while paths elsewhere stay absolute.
                        If neu.ToUpper.StartsWith(c.appPath.ToUpper + "\") Then neu = neu.Remove(0, c.appPath.Length + 1)
                    End If
                    Grid(e.ColumnIndex, e.RowIndex).Value = neu
                End If
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmEditSettings_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            If Me.WindowState = FormWindowState.Minimized Then
                ' A modal dialog is not left minimized; it is restored to Normal.
                If Me.Modal Then Me.WindowState = FormWindowState.Normal
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmEditSetting_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Runs after Escape, Exit and Save alike; errors from exitEdit are ignored.
            c.exitEdit()
        Catch ex As Exception

        End Try

    End Sub
End Class
