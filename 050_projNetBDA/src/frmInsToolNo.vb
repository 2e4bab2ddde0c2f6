' A dialog for adding a tool record to the ToolReady table. showWartung reads the highest existing
' ToolNo, copies Machine and Area from that row, proposes the next number and opens the form
' modally. OK or Enter then converts the typed number and calls insWartung, which adds a row only
' when no row with that ToolNo and TreatmentNo exists. A user close only hides the form, so the
' same instance is shown again; fRes is released only on other close reasons.
Imports ProjNetMain
Imports ADODB

Friend Class frmInsToolNo
    Private WithEvents fRes As clsFormRes
    Private ins As Boolean

    Private Sub frmInsToolNo_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            fRes = New clsFormRes(Me, Me.Name, "BDA", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmEditUserReasons_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Cancelling a user close and hiding keeps this instance alive for the next
            ' showWartung call; any other close reason, such as application shutdown, falls
            ' through and releases fRes.
            If e.CloseReason = CloseReason.UserClosing Then
                Me.Hide()
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            If Not fRes Is Nothing Then
                fRes.close()
                fRes = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ende()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ende()
        Try
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        On Error Resume Next
        ins = True
        Dim tNo As Long = 0
        ' Under On Error Resume Next, a non-numeric entry such as "12a" makes this assignment fail
        ' and be skipped, so tNo stays 0 and the range check below rejects it.
        tNo = txtToolNo.Text
        ' The upper bound matters because insWartung takes an Integer: for example, 3000000000 is
        ' rejected here instead of failing during that conversion.
        If tNo > 0 And tNo <= Integer.MaxValue Then
            insWartung(tNo)
            Me.Hide()
        Else
            app.msgBoxComm("ToolNo not allowed!")
        End If
    End Sub
    ''' <summary>
    ''' Callers in this form pass only toolNo, so new rows are stored with TreatmentNo -1.
    ''' </summary>
    Private Sub insWartung(ByVal toolNo As Integer, Optional ByVal treatmNo As Integer = -1)
        On Error Resume Next
        If toolNo = 0 Then Exit Sub
        Err().Clear()
        Dim strsql As String
        Dim db As New ADODB.Connection
        Dim rst As ADODB.Recordset = Nothing
        Dim datenbank As String = appPath & "\System\ProductionLog.mdb"
        If BDAConnectionString <> "" Then datenbank = BDAConnectionString

        db.ConnectionString = getConnStr(datenbank)
        db.Open()
        ' If the connection fails to open, the method leaves without showing a message.
        If Err().Number <> 0 Then Exit Sub

        rst = Nothing
        strsql = "Select * from ToolReady where (ToolNO=" & toolNo & " and TreatmentNo=" & treatmNo & ");"
        rst = New ADODB.Recordset
        rst.Open(strsql, db, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If Err().Number <> 0 Then
            app.msgBoxComm("Error generating Maitenance Messages: " & vbCrLf & Err().Description)
        Else
            ' A recordset that is both EOF and BOF has no matching row, so a new one is added. For
            ' an existing row, the duplicate message appears only when treatmNo is -1, because the
            ' other branch is empty.
            If rst.EOF And rst.BOF Then
                rst.AddNew()
                If Err().Number <> 0 Then
                    app.msgBoxComm("Add new Error: " & Err().Description)
                End If
                rst.Fields("ToolNo").Value = toolNo
                rst.Fields("TreatmentNo").Value = treatmNo
                rst.Fields("UserName").Value = app.getCurrendUserName

                rst.Fields("ShiftNo").Value = app.getCurrendShiftNr
                rst.Fields("Machine").Value = txtMachine.Text
                rst.Fields("Area").Value = txtArea.Text
                rst.Fields("ToolDescription").Value = txtDescription.Text

                ' The counter defaults to 7 when the interval box is not a positive number. Val
                ' reads the leading number, so "14 days" gives 14, while "abc" gives 0 and keeps
                ' 7.
                Dim DiffTageVorToolReady As Long = 7
                If Val(txtIntervall.Text) > 0 Then
                    DiffTageVorToolReady = CLng(Val(txtIntervall.Text))
                End If
                rst.Fields("MaxTreatmentcounter").Value = DiffTageVorToolReady
                rst.Fields("MaxTreatmenttime").Value = 0
                ' MsgDate and MsgTime are stored as text in the current culture's short formats,
                ' while DeleteDate receives the full current timestamp.
                rst.Fields("MsgDate").Value = Format(Now, "Short Date")
                rst.Fields("MsgTime").Value = Format(Now, "Short Time")
                rst.Fields("DeleteDate").Value = Now
                rst.Fields("Visible").Value = 1
                rst.Update()
                If Err().Number <> 0 Then
                    app.msgBoxComm("Update Error: " & Err().Description)
                End If
            Else
                If treatmNo > -1 Then
                Else
                    app.msgBoxComm("ToolNo : " & toolNo & " is already existing!")
                End If
            End If
        End If
        rst.Close()
        db.Close()
        If Err().Number <> 0 Then
            app.msgBoxComm("Close Error: " & Err().Description)
        End If
        db.Open()
        db.Close()
        ' Clearing Err means no error from this routine is left in the Err object when control
        ' returns to the caller.
        Err().Clear()
    End Sub

    Private Sub frmInsToolNo_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Escape Then
            e.Handled = True
            Me.Hide()
            Exit Sub
        End If
        ' Enter repeats the OK button's validation and insert, so either one saves the record and
        ' hides the form.
        If e.KeyCode = Keys.Enter Then
            On Error Resume Next
            ins = True
            Dim tNo As Long = 0
            tNo = txtToolNo.Text
            If tNo > 0 And tNo <= Integer.MaxValue Then
                insWartung(tNo)
                Me.Hide()
            Else
                app.msgBoxComm("ToolNo not allowed!")
            End If
        End If


    End Sub

    Public Sub showWartung()
        On Error Resume Next
        Err().Clear()
        Dim strsql As String
        Dim db As New ADODB.Connection
        ' This connection string comes from frmShowWartung, not from the BDAConnectionString or
        ' application-path choice that insWartung uses.
        db.ConnectionString = frmShowWartung.connString()
        db.Open()
        Dim rst As ADODB.Recordset

        Dim ToolNo As Long

        If Err().Number <> 0 Then
            Exit Sub
        End If


        rst = Nothing
        strsql = "Select MAX(ToolNo) as Tool from ToolReady;"

        rst = New ADODB.Recordset
        rst.Open(strsql, db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Err().Number <> 0 Then
            app.msgBoxComm("Error generating Maitenance Messages: " & vbCrLf & Err().Description)
        Else
            rst.MoveFirst()
            If rst.EOF And rst.BOF Then
            Else
                ' On an empty table MAX returns Null. The assignment then fails and is skipped,
                ' ToolNo stays 0, and the proposal below becomes 10000.
                ToolNo = rst.Fields("Tool").Value
                strsql = "Select * from ToolReady where ToolNo=" & ToolNo
                rst.Close()
                rst = New ADODB.Recordset
                rst.Open(strsql, db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                If Err().Number <> 0 Then
                    app.msgBoxComm("Error generating Maitenance Messages: " & vbCrLf & Err().Description)
                Else
                    rst.MoveFirst()
                    If rst.EOF And rst.BOF Then
                    Else
                        txtMachine.Text = rst.Fields("Machine").Value
                        txtArea.Text = rst.Fields("Area").Value
                        ' Only Machine and Area are taken from the last tool. The interval is
                        ' always preset to 14 and the description is cleared.
                        txtIntervall.Text = 14
                        txtDescription.Text = ""
                    End If
                End If
                ' Numbers start at 10000: a highest ToolNo of 9500 proposes 10000, while 12345
                ' proposes 12346.
                If ToolNo < 10000 Then
                    ToolNo = 10000
                Else
                    ToolNo = ToolNo + 1
                End If
                txtToolNo.Text = ToolNo
                Dim TreatmNo As Long = -1
            End If
        End If
        rst.Close()
        db.Close()

        Err().Clear()
        ' Mono's ShowDialog disables the other forms and enables them again only when the dialog closes, not when it hides (ende).
        Dim frms() As Form = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Enabled).ToArray
        Me.ShowDialog()
        For Each f As Form In frms : f.Enabled = True : Next
    End Sub

    ''' <summary>
    ''' Hiding the form when fRes signals an edit refresh also ends the ShowDialog call in
    ''' showWartung.
    ''' </summary>
    Private Sub fRes_refreshFormAfterEdit() Handles fRes.refreshFormAfterEdit

        Try
            ende()

        Catch ex As Exception

        End Try
    End Sub
End Class
