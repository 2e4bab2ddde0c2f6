''' <summary>
''' Lets the user pick an Access .mdb file, a table, a value column, one of that column's values and
''' an update column, and packs the choices into the public mdb string as
''' path#table#column#value#updatecolumn. On Load, the string stored in r("MDBWriteText") is split
''' back into the akt fields and the combo boxes are refilled from the database through DAO. Each
''' fill method clears the combos below it. Clearing a combo's Text fires its TextChanged handler,
''' so choices reset from table down to column and value. The flagInit flag stops that chain while
''' Load restores a saved selection.
''' </summary>
Public Class frmGetMDBConnect
    ''' <summary>
    ''' Result read by the caller: Load sets it to the stored text, and only OK with all five parts
    ''' filled replaces it, so Cancel or Escape return the original value.
    ''' </summary>
    Public mdb As String
    ''' <summary>
    ''' Must be set before the form loads, because Load reads its "MDBWriteText" field.
    ''' </summary>
    Public r As DataRow

    Private aktMDB As String
    Private aktTable As String
    Private aktColumn As String
    Private aktUpdateColumn As String
    Private aktLine As String

    ''' <summary>
    ''' Flag shows whether the form is being initialised; TextChanged handlers exit while it is
    ''' True.
    ''' </summary>
    Private flagInit As Boolean 'Flag zeigt an, ob gerade das Formular initialisiert wird

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            ' If any of the five parts is empty, the form just closes and mdb keeps the value from
            ' Load.
            If aktMDB <> "" And aktTable <> "" And aktColumn <> "" And aktUpdateColumn <> "" And aktLine <> "" Then
                Dim s As String
                s = aktMDB.ToUpper
                ' The prefix test is case-insensitive, and the tail keeps its original case.
                ' Example: appPath "C:\APP\" with aktMDB "C:\App\data\x.mdb" gives
                ' "~APPPATH~data\x.mdb". If no prefix matches, s stays the fully uppercased path.
                If s.StartsWith(modRuntimeControls.appPath.ToUpper) Then s = "~APPPATH~" + aktMDB.Substring(modRuntimeControls.appPath.Length)
                ' This test runs on s. After an appPath match s begins with "~APPPATH~", so a
                ' menuPath prefix is only substituted when appPath did not match.
                If s.StartsWith(modRuntimeControls.menuPath.ToUpper) Then s = "~MENUPATH~" + aktMDB.Substring(modRuntimeControls.menuPath.Length)
                ' The order is value before update column, matching the Split indexes in Load.
                mdb = s + "#" + aktTable + "#" + aktColumn + "#" + aktLine + "#" + aktUpdateColumn
            End If
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnMDB_Click(sender As Object, e As EventArgs) Handles btnMDB.Click
        Try
            getMDBConnect()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub getMDBConnect()

        Try
            Dim path As String
            Dim OpenMDB As OpenFileDialog

            OpenMDB = New OpenFileDialog
            OpenMDB.InitialDirectory = modRuntimeControls.appPath
            OpenMDB.Filter = "(*.mdb)|*.mdb"
            OpenMDB.CheckFileExists = True
            OpenMDB.ShowDialog()
            path = OpenMDB.FileName

            ' If the dialog is cancelled, FileName is empty and the current selection is kept.
            If path <> "" Then
                aktMDB = path
                fillTables()
                aktTable = ""
                aktColumn = ""
                aktLine = ""

                ' The app path is removed case-insensitively only for the label; aktMDB keeps the
                ' full path.
                path = Replace(path, modRuntimeControls.appPath, "", 1, -1, CompareMethod.Text)
                Dim mdbPath As String
                mdbPath = path
                lblMDB.Text = path
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub fillTables()
        ' Any DAO error is skipped; for example, if OpenDatabase fails, db stays Nothing and no
        ' tables are listed.
        On Error Resume Next
        On Error Resume Next

        ' Clearing all four combos also clears their Text, which after Load resets the matching
        ' akt fields through the TextChanged handlers.
        cboTable.Items.Clear()
        cboTable.Text = ""
        cboColumn.Items.Clear()
        cboColumn.Text = ""
        cboUpdateColumn.Items.Clear()
        cboUpdateColumn.Text = ""
        cboLine.Items.Clear()
        cboLine.Text = ""

        If aktMDB = "" Then Exit Sub

        Dim db As DAO.Database
        Dim newdb As New DAO.DBEngine
        Dim ix As Integer
        Dim StrTable As String

        db = newdb.OpenDatabase(aktMDB)

        If Not db Is Nothing Then

            For ix = 0 To db.TableDefs.Count - 1

                ' Tables whose Attributes have any bit of either mask set are left out of the
                ' list.
                If (Not CBool(db.TableDefs(ix).Attributes And &H80000002)) Then
                    If (Not CBool(db.TableDefs(ix).Attributes And 1)) Then
                        ' Names are listed in upper case, so a restored aktTable only matches an
                        ' item if it was saved that way.
                        StrTable = UCase(db.TableDefs(ix).Name)
                        cboTable.Items.Add(StrTable)
                    End If
                End If

            Next

            db.Close()

        End If

    End Sub

    Private Sub fillColumns()
        On Error Resume Next
        On Error Resume Next
        ' Clearing cboLine as well makes the chosen value start over whenever the table changes.
        cboColumn.Items.Clear()
        cboColumn.Text = ""
        cboLine.Items.Clear()
        cboLine.Text = ""
        If aktMDB = "" Then Exit Sub
        If aktTable = "" Then Exit Sub

        Dim rs As DAO.Recordset
        Dim field As DAO.Field
        Dim db As DAO.Database
        Dim newdb As New DAO.DBEngine

        db = newdb.OpenDatabase(aktMDB)

        If Not db Is Nothing Then

            rs = db.OpenRecordset(aktTable)

            For Each field In rs.Fields

                ' Fields whose DAO type code is in this list are not offered as columns. The same
                ' list is used in fillUpdateColumns, so both combos show the same fields.
                If Not (field.Type = 18 Or field.Type = 8 Or field.Type = 15 Or field.Type = 12 Or field.Type = 10 Or field.Type = 22 Or field.Type = 23) Then
                    cboColumn.Items.Add(field.Name)
                End If
            Next

            db.Close()

        End If

    End Sub
    Private Sub fillUpdateColumns()
        On Error Resume Next
        On Error Resume Next
        cboUpdateColumn.Items.Clear()
        cboUpdateColumn.Text = ""
        If aktMDB = "" Then Exit Sub
        If aktTable = "" Then Exit Sub

        Dim rs As DAO.Recordset
        Dim field As DAO.Field
        Dim db As DAO.Database
        Dim newdb As New DAO.DBEngine

        db = newdb.OpenDatabase(aktMDB)

        If Not db Is Nothing Then

            rs = db.OpenRecordset(aktTable)

            For Each field In rs.Fields

                If Not (field.Type = 18 Or field.Type = 8 Or field.Type = 15 Or field.Type = 12 Or field.Type = 10 Or field.Type = 22 Or field.Type = 23) Then
                    cboUpdateColumn.Items.Add(field.Name)
                End If
            Next

            db.Close()

        End If

    End Sub

    Private Sub fillLines()
        On Error Resume Next
        On Error Resume Next
        cboLine.Items.Clear()
        cboLine.Text = ""

        Dim rs As DAO.Recordset
        Dim db As DAO.Database
        Dim newdb As New DAO.DBEngine

        ' The recordset is never closed separately; db.Close ends the database it belongs to.
        db = Nothing
        If aktMDB = "" Then Exit Sub
        If aktTable = "" Then Exit Sub
        If aktColumn = "" Then Exit Sub

        db = newdb.OpenDatabase(aktMDB)
        rs = Nothing
        If Not db Is Nothing Then

            rs = db.OpenRecordset(aktTable)

            If rs Is Nothing Then
                db.Close()
                Exit Sub
            End If
            ' On an empty table, MoveFirst raises an error that is skipped, and EOF is already
            ' True, so no values are added.
            rs.MoveFirst()
            While Not rs.EOF
                Dim Value As String
                Value = ""
                ' If the field value cannot become a String, for example a Null, the error is
                ' skipped and Value stays "", so that record is left out. Repeated values are
                ' added once per record.
                Value = rs.Fields(aktColumn).Value

                If Value <> "" Then
                    cboLine.Items.Add(Value)
                End If

                rs.MoveNext()

            End While

            db.Close()
        End If


    End Sub


    Private Sub frmGetMDBConnect_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Try
            ' Escape closes without touching mdb, the same as Cancel.
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Close()

            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmGetMDBConnect_Load(sender As Object, e As EventArgs) Handles Me.Load
        aktMDB = ""
        aktTable = ""
        aktColumn = ""
        aktLine = ""
        mdb = ""
        Try
            Dim w As String
            ' The stored text must split into at least five parts on '#'; otherwise the akt fields
            ' stay empty and the combos start blank.
            w = r("MDBWriteText")

            mdb = w

            If w <> "" Then
                Dim Value() As String

                Value = w.Split("#"c)

                If Value.GetUpperBound(0) >= 4 Then
                    aktMDB = Value(0)
                    aktTable = Value(1)
                    aktColumn = Value(2)
                    aktLine = Value(3)
                    aktUpdateColumn = Value(4)
                End If

            End If
            showIt()
        Catch ex As Exception

        End Try
        ' Set before the fills: each one clears combo Text, and without the flag the handlers
        ' would copy those empty texts over the just-parsed akt fields.
        flagInit = True
        ' This undoes the prefixes added in btnOK_Click, so DAO gets a full file path.
        aktMDB = aktMDB.Replace("~APPPATH~", modRuntimeControls.appPath)
        aktMDB = aktMDB.Replace("~MENUPATH~", modRuntimeControls.menuPath)
        lblMDB.Text = aktMDB

        ' The order matters: each fill depends on akt fields from the step before, and the texts
        ' are restored only after all lists are filled.
        fillTables()
        fillColumns()
        fillLines()
        fillUpdateColumns()
        cboTable.Text = aktTable

        cboColumn.Text = aktColumn

        cboLine.Text = aktLine
        cboUpdateColumn.Text = aktUpdateColumn
        ' From here on, user edits flow through the TextChanged handlers again.
        flagInit = False

    End Sub

    Private Sub showIt()
        Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cboTable_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboTable.SelectedValueChanged
        Try

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cboTable_TextChanged(sender As Object, e As EventArgs) Handles cboTable.TextChanged
        Try
            If flagInit Then Exit Sub
            ' Refilling columns clears cboColumn and cboLine. Their handlers then reset aktColumn
            ' and aktLine and refill the value list.
            aktTable = cboTable.Text
            fillColumns()
            fillUpdateColumns()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cboColumn_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboColumn.SelectedValueChanged
        Try

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cboColumn_TextChanged(sender As Object, e As EventArgs) Handles cboColumn.TextChanged
        Try
            If flagInit Then Exit Sub
            aktColumn = cboColumn.Text
            ' This reloads the distinct-per-record values of the newly chosen column; typing a
            ' name not in the table gives an empty list.
            fillLines()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cboLine_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboLine.SelectedValueChanged
        Try

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cboLine_TextChanged(sender As Object, e As EventArgs) Handles cboLine.TextChanged
        Try
            If flagInit Then Exit Sub
            aktLine = cboLine.Text
        Catch ex As Exception

        End Try

    End Sub
    Private Sub cboUpdateColumn_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboUpdateColumn.SelectedValueChanged
        Try

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cboUpdateColumn_TextChanged(sender As Object, e As EventArgs) Handles cboUpdateColumn.TextChanged
        Try
            If flagInit Then Exit Sub
            aktUpdateColumn = cboUpdateColumn.Text
        Catch ex As Exception

        End Try

    End Sub

End Class
