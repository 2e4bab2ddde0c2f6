''' <summary>
''' Edits one dropdown definition held as a "#"-separated string. Slot 0 is a database path relative
''' to appPath, 1 a table, 2 a field, 3 a translate field, 4 and 5 are "1"/"0" flags, and 6–9 are
''' passed through. Show splits the string into the shared array v, fills the controls and opens the
''' form modally. Each control's change handler writes its slot of v, and the table and column lists
''' are reloaded from the chosen database. Only btnOK turns v back into a string in initData, so
''' closing any other way returns the input unchanged.
''' </summary>
Friend Class frmEditDropDown
    Inherits System.Windows.Forms.Form

    Public cFormRes As clsFormRes

    Private initData As String
    ''' <summary>
    ''' Shared by Show and every handler. Show must run first, since the handlers index v(0)–v(5)
    ''' without checking it.
    ''' </summary>
    Private v As String()

    ''' <summary>
    ''' Show dialog and return Result
    ''' </summary>
    Public Function Show(ByVal dropDown As String, ByVal info As String) As String
        Try
            'Init infos
            Me.lblInfo.Text = info
            Show = dropDown
            initData = dropDown
            v = initData.Split("#"c)
            ' Pads to ten slots so every index used below exists. For example, "a.mdb#T" splits
            ' into two parts with upper bound 1 and is grown to indices 0–9, the new slots being
            ' Nothing.
            If v.GetUpperBound(0) < 9 Then
                ReDim Preserve v(9)
            End If
            If v(0) <> "" Then
                ' The stored path is relative. If the file no longer exists, the table name is
                ' dropped along with the path, because it cannot be checked.
                v(0) = appPath & v(0)
                If Not System.IO.File.Exists(v(0)) Then
                    v(0) = ""
                    v(1) = ""
                End If
            End If
            ' Database, table, field and translate must be set in this order. Each earlier
            ' TextChanged handler clears the combos that follow it, so any other order would erase
            ' values just set.
            Me.txtDatabase.Text = v(0)
            Me.cboTable.Text = v(1)
            Me.cboField.Text = v(2)
            Me.cboTranslate.Text = v(3)
            Try
                ' CBool accepts "1", "0", "True" or "False". An empty, Nothing or other slot
                ' throws and leaves the box unchecked.
                Me.chkEdit.Checked = CBool(v(4))
            Catch ex1 As Exception
                Me.chkEdit.Checked = False
            End Try
            Try
                Me.chkLanguage.Checked = CBool(v(5))
            Catch ex1 As Exception
                Me.chkLanguage.Checked = False
            End Try
        Catch exp As Exception
            ' On any failure the dialog starts with ten empty slots, while initData still holds
            ' the input for the return value.
            v = Nothing
            ReDim v(9)
            Me.txtDatabase.Text = v(0)
            Me.cboTable.Text = v(1)
            Me.cboField.Text = v(2)
            Me.cboTranslate.Text = v(3)
            Try
                Me.chkEdit.Checked = CBool(v(4))
                Me.chkLanguage.Checked = CBool(v(5))
            Catch ex1 As Exception
            End Try
        End Try

        'Call form
        Me.ShowDialog()

        'Set Result
        Show = initData
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            'Cancel when database-path is not pr_dir
            Dim sDatabase As String = v(0)
            ' A database outside appPath cannot be stored relatively. The form closes without
            ' touching initData, which keeps the original value.
            If sDatabase <> "" Then
                If Not sDatabase.StartsWith(appPath) Then
                    cLog.msgBoxComm(" Only local path's allowed !", True)
                    Me.Close()
                    Exit Sub
                End If
            End If

            'Trim project_directory
            sDatabase = Replace(sDatabase, appPath, "", , , vbTextCompare)
            v(0) = sDatabase

            'Set Result
            Dim idx As Integer
            ' Finds the last non-empty slot so trailing empty fields are dropped. For example,
            ' {"db.mdb","T","F","",…} gives idx 2 and "db.mdb#T#F". If every slot is empty the
            ' loop leaves idx at -1, the array becomes empty and Join yields "".
            For idx = v.GetUpperBound(0) To 0 Step -1
                sDatabase = v(idx)
                If sDatabase <> "" Then
                    Exit For
                End If
            Next
            ReDim Preserve v(idx)
            initData = Join(v, "#")

            Me.Close()
        Catch exp As Exception
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            Me.txtDatabase.Text = ""
            Me.chkEdit.Checked = False
            Me.chkLanguage.Checked = False
            Me.cboField.Text = ""
            Me.cboTable.Text = ""
            Me.cboTranslate.Text = ""
        Catch exp As Exception
        End Try
    End Sub

    Private Sub cboTable_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTable.KeyDown
        e.Handled = True    'disable Return-Key
    End Sub

    ''' <summary>
    ''' Selecting a table resets the field and translate lists to one blank entry, then refills both
    ''' from the table's columns.
    ''' </summary>
    Private Sub cboTable_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTable.TextChanged
        Try
            Dim cbo As ComboBox = CType(sender, ComboBox)

            Me.cboField.Items.Clear()
            Me.cboField.Items.Add("")
            Me.cboField.Text = ""
            Me.cboTranslate.Items.Clear()
            Me.cboTranslate.Items.Add("")
            Me.cboTranslate.Text = ""

            Dim sT As String
            sT = cbo.Text
            Dim t As String = sT
            Dim diskPath As String = txtDatabase.Text

            If System.IO.File.Exists(diskPath) Then
                Using db As New System.Data.OleDb.OleDbConnection
                    db.ConnectionString = getConnString(diskPath)
                    Dim myDS As New System.Data.DataSet("dataentry")

                    db.Open()  'open myDB

                    Dim dataAdapter As New System.Data.OleDb.OleDbDataAdapter( _
                                    "Select * from [" & t.Replace("]", "") & "]", db)
                    ' FillSchema reads column definitions only, no rows, and names the result
                    ' table t so it can be looked up on the next line.
                    dataAdapter.FillSchema(myDS, System.Data.SchemaType.Source, t)
                    For Each column As System.Data.DataColumn In myDS.Tables(t).Columns
                        Me.cboField.Items.Add(column.ColumnName)
                        Me.cboTranslate.Items.Add(column.ColumnName)
                    Next

                    myDS.Clear()
                End Using 'close myDB again
            End If
            ' Set in both paths so a typed table name is kept even when the database cannot be
            ' opened.
            v(1) = cboTable.Text
        Catch exp As Exception
            v(1) = cboTable.Text
        End Try
    End Sub

    ''' <summary>
    ''' The chosen file path is absolute. btnOK later rejects it unless it lies under appPath.
    ''' </summary>
    Private Sub btnWahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWahl.Click
        Try
            Dim chClass As New OpenFileDialog

            chClass.InitialDirectory = appPath
            chClass.Filter = "mdb|*.mdb"

            Dim iResult As DialogResult = chClass.ShowDialog()
            If iResult = DialogResult.OK Then
                txtDatabase.Text = chClass.FileName
                v(0) = txtDatabase.Text

            End If
        Catch exp As Exception
            v(0) = txtDatabase.Text
        End Try
    End Sub

    Private Sub cboField_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboField.KeyDown
        e.Handled = True    'disable Return-Key
    End Sub

    Private Sub cboField_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboField.TextChanged
        Dim cbo As ComboBox = CType(sender, ComboBox)
        v(2) = cbo.Text
    End Sub

    Private Sub cboTranslate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTranslate.KeyDown
        e.Handled = True    'disable Return-Key
    End Sub

    Private Sub cboTranslate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTranslate.TextChanged
        Dim cbo As ComboBox = CType(sender, ComboBox)
        v(3) = cbo.Text
    End Sub

    Private Sub txtDatabase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDatabase.KeyDown
        e.Handled = True    'disable Return-Key
    End Sub

    ''' <summary>
    ''' A new database path empties the table, field and translate lists before the table names are
    ''' reloaded. An empty path loads nothing.
    ''' </summary>
    Private Sub txtDatabase_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDatabase.TextChanged
        Try
            Dim txt As TextBox = CType(sender, TextBox)
            Me.cboField.Items.Clear()
            Me.cboField.Items.Add("")
            Me.cboField.Text = ""
            Me.cboTranslate.Items.Clear()
            Me.cboTranslate.Items.Add("")
            Me.cboTranslate.Text = ""
            Me.cboTable.Items.Clear()
            Me.cboTable.Items.Add("")
            Me.cboTable.Text = ""

            Dim sT As String
            sT = txt.Text
            v(0) = sT
            Dim diskPath As String = sT
            If sT <> "" Then
                Dim db As New System.Data.OleDb.OleDbConnection
                db.ConnectionString = getConnString(diskPath)
                Dim myDS As New System.Data.DataSet("dataentry")

                db.Open()  'open myDB

                ' Table names come from the "TABLE_NAME" column of the rows GetTables returns.
                Dim dtTables As DataTable = GetTables(db)

                If dtTables IsNot Nothing Then
                    If dtTables.Rows.Count > 0 Then
                        For Each row As DataRow In dtTables.Rows
                            sT = row("TABLE_NAME").ToString
                            Me.cboTable.Items.Add(sT)
                        Next
                    End If
                End If

                db.Close() 'close myDB again
            End If
            v(0) = txtDatabase.Text
        Catch exp As Exception
            ' An open or listing failure still records the typed path.
            v(0) = txtDatabase.Text
        End Try
    End Sub

    Private Sub chkEdit_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEdit.CheckStateChanged
        Try
            Dim chk As CheckBox = CType(sender, CheckBox)
            If chk.Checked Then
                ' Flags are stored as "1"/"0", which CBool in Show reads back.
                v(4) = "1"
            Else
                v(4) = "0"
            End If
        Catch exp As Exception
        End Try
    End Sub

    Private Sub chkLanguage_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLanguage.CheckStateChanged
        Dim chk As CheckBox = CType(sender, CheckBox)
        If chk.Checked Then
            v(5) = "1"
        Else
            v(5) = "0"
        End If
    End Sub

    Private Sub frmEditDropDown_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' Releases the resource helper created in Load.
            cFormRes.close()
            cFormRes = Nothing
        Catch exp As Exception
        End Try
    End Sub

    Private Sub frmEditDropDown_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                ' Escape only hides the form, which ends ShowDialog without rewriting initData.
                Me.Hide()
            End If
        Catch exp As Exception
        End Try
    End Sub

    Private Sub frmEditDropDown_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cFormRes = New clsFormRes(Me, "EditDropDown", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch exp As Exception
        End Try
    End Sub

    Private Sub frmEditDropDown_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            If Me.WindowState = FormWindowState.Minimized Then
                ' A modal dialog that is minimized is restored at once, so it cannot vanish while
                ' still blocking its owner.
                If Me.Modal Then
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
        Catch exp As Exception
        End Try
    End Sub

    Private Sub chkBox_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLanguage.VisibleChanged, chkEdit.VisibleChanged
        Try
            Dim chk As CheckBox = CType(sender, CheckBox)
            If chk.Name = chkLanguage.Name Then
                ' Both check boxes get a transparent background whenever their visibility changes.
                chkLanguage.BackColor = Color.Transparent
            ElseIf chk.Name = chkEdit.Name Then
                chkEdit.BackColor = Color.Transparent
            End If
        Catch exp As Exception
        End Try
    End Sub

End Class
