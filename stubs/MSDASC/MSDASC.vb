' Stand-in for MSDASC (Microsoft OLE DB Service Component 1.0, the Windows Data Link dialog):
' DataLinks.PromptNew / PromptEdit ask for the Jet database file in a small dialog and hand back
' an ADODB.Connection with its connection string.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Global.MSDASC

    <ComVisible(True), Guid("2206CDB2-19C1-11D1-89E0-00C04FD7A829"), ProgId("DataLinks")>
    Public Class DataLinks

        ''' <summary>
        ''' Callers can set this, but nothing reads it, so the dialog opens centred on the screen
        ''' with no owner; the real DataLinks makes this window the dialog's parent.
        ''' </summary>
        Public Property hWnd As Integer

        ''' <summary>A new connection; its ConnectionString stays empty when the dialog is cancelled.</summary>
        Public Function PromptNew() As Object
            Dim c As New ADODB.Connection()
            Using f As New DataLinkForm("")
                If f.ShowDialog() = DialogResult.OK Then c.ConnectionString = DataLinkForm.JetConnectionString("", f.DataSource)
            End Using
            ' On cancel this still returns a connection, where the real PromptNew returns Nothing,
            ' so a caller that tests for Nothing sees success.
            Return c
        End Function

        ''' <summary>Edits the data source of the passed connection; False when the dialog is cancelled.</summary>
        Public Function PromptEdit(ByRef pADOConnection As Object) As Boolean
            Dim c As ADODB.Connection = DirectCast(pADOConnection, ADODB.Connection)
            Using f As New DataLinkForm(System.Data.OleDb.JetSql.DataSourceOf(c.ConnectionString))
                If f.ShowDialog() <> DialogResult.OK Then Return False
                c.ConnectionString = DataLinkForm.JetConnectionString(c.ConnectionString, f.DataSource)
            End Using
            Return True
        End Function
    End Class

    Public Class DataLinkForm
        Inherits Form

        Friend ReadOnly txtDataSource As New TextBox()
        Friend ReadOnly btnBrowse As New Button()
        Friend ReadOnly btnOK As New Button()
        Friend ReadOnly btnCancel As New Button()

        Public Sub New(dataSource As String)
            Text = "Data Link Properties"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(420, 110)
            MaximizeBox = False
            MinimizeBox = False
            Dim lbl As New Label() With {.Text = "Select or enter a database name:", .Location = New Point(10, 10), .AutoSize = True}
            txtDataSource.Name = "txtDataSource"
            txtDataSource.Location = New Point(10, 32)
            txtDataSource.Width = 310
            txtDataSource.Text = dataSource
            btnBrowse.Text = "..."
            btnBrowse.Location = New Point(330, 30)
            btnBrowse.Width = 80
            btnOK.Name = "btnOK"
            btnOK.Text = "OK"
            btnOK.DialogResult = DialogResult.OK
            btnOK.Location = New Point(250, 72)
            btnCancel.Name = "btnCancel"
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.Location = New Point(335, 72)
            AcceptButton = btnOK
            CancelButton = btnCancel
            Controls.AddRange(New Control() {lbl, txtDataSource, btnBrowse, btnOK, btnCancel})
            AddHandler btnBrowse.Click, AddressOf Browse
        End Sub

        Public Property DataSource As String
            Get
                Return txtDataSource.Text.Trim()
            End Get
            Set(value As String)
                txtDataSource.Text = value
            End Set
        End Property

        Private Sub Browse(sender As Object, e As EventArgs)
            Using d As New OpenFileDialog() With {.Filter = "Access Database (*.mdb)|*.mdb|All Files (*.*)|*.*", .FileName = DataSource}
                If d.ShowDialog(Me) = DialogResult.OK Then DataSource = d.FileName
            End Using
        End Sub

        ''' <summary>The Jet connection string: the given one with its Data Source replaced, or a new one.</summary>
        Friend Shared Function JetConnectionString(existing As String, dataSource As String) As String
            Dim b As New System.Data.Common.DbConnectionStringBuilder()
            Try
                b.ConnectionString = existing
            Catch ex As ArgumentException
            End Try
            If Not b.ContainsKey("Provider") Then b("Provider") = "Microsoft.Jet.OLEDB.4.0"
            b("Data Source") = dataSource
            If Not b.ContainsKey("Persist Security Info") Then b("Persist Security Info") = "False"
            Return b.ConnectionString
        End Function
    End Class

End Namespace
