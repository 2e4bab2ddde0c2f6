' Draws the cells of the two production grids, keeps the list of machines, and fills the filter
' combo boxes from the productionLog table. Each machine maps a name to a ProductionLog .mdb path
' or a connection string, and a cycle time. These are kept in dicMachine, dicIndex (a position
' into zyklusTaktMachine) and aktMachine, and are saved in the text file MachineKonfig under
' appPath. Any change goes through writeMachine and then readMachine, which rebuilds the
' dictionaries from the file and then the machine menu. Changing a filter combo sets flagRefresh
' to 1 only when it is 0, while switching or deleting a machine sets it to 2.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Collections.Generic
Imports System.Linq
Imports System.Data.OleDb
Imports projStyleIcons

Partial Friend Class frmBDAStart
    Inherits System.Windows.Forms.Form



    '16.09.08 Funktion um die einzelnen Zellen zu bearbeiten und die Anzeige zu formatieren:
    Private Sub gProdStat_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gProdStat.OwnerDrawCell
        ' Any exception, for example Convert.ToInt32 failing on a non-numeric text, is swallowed
        ' before e.Handled is set, so the cell is left without this custom drawing.
        Try

            Dim myBrush As Brush
            Dim colCD As C1.Win.C1TrueDBGrid.C1DisplayColumn

            ' The display column is taken from split 0, and CellText returns the column's text for
            ' e.Row rather than the raw value.
            colCD = Me.gProdStat.Splits(0).DisplayColumns(e.Col)
            'Zahl oder Text : 
            Dim text As String = colCD.DataColumn.CellText(e.Row)
            Dim numb As Integer = 0
            'chk ob int:
            If e.Column.DataColumn.DataType.Name <> "String" Then
                numb = Convert.ToInt32(text)
                text = modBDA.formatDuration(Convert.ToInt32(text))
            End If
            'hintergrund rot, wenn negativ
            If numb < 0 Then
                myBrush = New SolidBrush(Color.Red)
                e.Graphics.FillRectangle(myBrush, e.CellRect)
                myBrush.Dispose()
            Else
                myBrush = _
                    New System.Drawing.SolidBrush(e.Style.BackColor)
                e.Graphics.FillRectangle(myBrush, e.CellRect)
                myBrush.Dispose()
            End If
            'draw the contents of the cell
            Dim fontDraw As Font
            ' Values of 900 or more are drawn in bold red, except in the AutomaticDuration column.
            ' For example, 900 in AutomaticDuration stays regular, 900 in another numeric column
            ' is bold red, and 899 is regular everywhere.
            If numb >= 900 Then
                If e.Column.DataColumn.DataField = "AutomaticDuration" Then
                    myBrush = New SolidBrush(e.Style.ForeColor)
                    fontDraw = New Font(colCD.Style.Font, FontStyle.Regular)
                Else
                    myBrush = New SolidBrush(Color.Red)
                    fontDraw = New Font(colCD.Style.Font, FontStyle.Bold)
                End If
            Else
                myBrush = _
                    New System.Drawing.SolidBrush(e.Style.ForeColor)
                fontDraw = New Font(colCD.Style.Font, FontStyle.Regular)
            End If
            ' The brush and font are created on every call, so both are disposed right after
            ' drawing.
            e.Graphics.DrawString(text, _
                fontDraw, myBrush, CType(e.CellRect, System.Drawing.RectangleF))
            myBrush.Dispose()
            fontDraw.Dispose()

            ' Setting Handled tells the grid that this cell has already been painted.
            e.Handled = True
        Catch ex As Exception

        End Try


    End Sub

    '16.09.08 Funktion um die einzelnen Zellen zu bearbeiten und die Anzeige zu formatieren:
    Private Sub gProd_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gProd.OwnerDrawCell
        Try

            Dim myBrush As Brush
            Dim colCD As C1.Win.C1TrueDBGrid.C1DisplayColumn

            ' Same steps as gProdStat_OwnerDrawCell, but without the 900 threshold: only negative
            ' values are marked, by the red background.
            colCD = Me.gProd.Splits(0).DisplayColumns(e.Col)
            'Zahl oder Text : 
            Dim text As String = colCD.DataColumn.CellText(e.Row)
            Dim numb As Integer = 0
            'chk ob int:
            If e.Column.DataColumn.DataType.Name <> "String" Then
                numb = Convert.ToInt32(text)
                text = modBDA.formatDuration(Convert.ToInt32(text))
            End If
            'hintergrund rot, wenn negativ
            If numb < 0 Then
                myBrush = New SolidBrush(Color.Red)
                e.Graphics.FillRectangle(myBrush, e.CellRect)
                myBrush.Dispose()
            Else
                myBrush = _
                    New System.Drawing.SolidBrush(e.Style.BackColor)
                e.Graphics.FillRectangle(myBrush, e.CellRect)
                myBrush.Dispose()
            End If
            'draw the contents of the cell


            myBrush = _
                New System.Drawing.SolidBrush(e.Style.ForeColor)
            ' The column's own font is used directly, so no font object is created here and none
            ' needs disposing.
            e.Graphics.DrawString(text, _
                colCD.Style.Font, myBrush, CType(e.CellRect _
                , System.Drawing.RectangleF))
            myBrush.Dispose()

            e.Handled = True
        Catch ex As Exception

        End Try


    End Sub

    Private Sub insNewMachineFile()
        ' Errors skip to the next statement. A cancelled dialog leaves FileName empty, which fails
        ' the PRODUCTIONLOG check and exits.
        On Error Resume Next
        Dim strPath As String
        Dim dlg As OpenFileDialog
        dlg = New OpenFileDialog
        dlg.Filter = "ProductionLog.mdb|ProductionLog*.mdb"
        dlg.InitialDirectory = appPath
        dlg.ShowDialog()

        strPath = ""
        strPath = dlg.FileName

        ' The dialog filter does not stop a typed name, so the file name must itself start with
        ' PRODUCTIONLOG and end in .MDB. Both checks ignore case through UCase.
        strPath = UCase(IO.Path.GetFileName(strPath))
        If Not strPath.StartsWith("PRODUCTIONLOG") Then
            Exit Sub
        End If

        strPath = UCase(System.IO.Path.GetExtension(strPath))
        If strPath <> ".MDB" Then
            Exit Sub
        End If

        ' strPath was reused for the name and the extension checks, so the full selected path is
        ' read again before it is stored.
        strPath = ""
        strPath = dlg.FileName


        'also bitte geben Sie den Maschinenname an
        Dim mname As String = ""
        mname = InputBox(app.resStr("Please give then machine name"), app.resStr("Insert new machine"))
        If mname = "" Then Exit Sub
        ' A machine name that is already present is rejected, so dicMachine.Add cannot fail on a
        ' duplicate key.
        If dicMachine.Keys.Contains(mname) Then
            MsgBox(app.resStr("Machine allready inserted! Please delete first!") & "  " & mname, MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        dicMachine.Add(mname, strPath)

        ' The new machine's position is Count - 1, the same numbering readMachine gives by line
        ' order. It is used to index zyklusTaktMachine.
        dicIndex.Add(mname, dicMachine.Count - 1)
        aktMachine = mname

        ' The new machine is saved as current and the file is read back, so the dictionaries, the
        ' indexes and the menu are all rebuilt from the saved state.
        Call writeMachine()
        Call readMachine()

    End Sub

    ''' <summary>
    ''' Same registration as insNewMachineFile, but the stored value is the connection string from
    ''' getDBConnString. An empty result means the user gave none, and nothing is added.
    ''' </summary>
    Private Sub insNewMachineConn()
        On Error Resume Next
        Dim strPath As String
        Dim dlg As OpenFileDialog
        dlg = New OpenFileDialog

        strPath = ""
        strPath = getDBConnString(strPath)
        If strPath = "" Then
            Exit Sub
        End If


        'also bitte geben Sie den Maschinenname an
        Dim mname As String = ""
        mname = InputBox(app.resStr("Please give then machine name"), app.resStr("Insert new machine"))
        If mname = "" Then Exit Sub
        If dicMachine.Keys.Contains(mname) Then
            MsgBox(app.resStr("Machine allready inserted! Please delete first!") & "  " & mname, MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        dicMachine.Add(mname, strPath)

        dicIndex.Add(mname, dicMachine.Count - 1)
        aktMachine = mname

        Call writeMachine()
        Call readMachine()

    End Sub

    ''' <summary>
    ''' Only dicMachine loses the entry. writeMachine still finds the remaining machines' cycle
    ''' times through the old dicIndex positions.
    ''' </summary>
    Private Sub DelMachine()
        On Error Resume Next
        If Not dicMachine.Keys.Contains(aktMachine) Then Exit Sub
        dicMachine.Remove(aktMachine)
        Call writeMachine()
        ' writeMachine has already saved the deleted name as the first line. Clearing aktMachine
        ' makes readMachine choose again: that saved name is no longer a known machine, so the
        ' first machine in the file becomes current.
        aktMachine = ""
        Call readMachine()
    End Sub

    Public Sub getMachineMenu()
        On Error Resume Next


        Dim msg As String = app.resStr("Please give then machine name")
        msg = app.resStr("Insert new machine")
        msg = app.resStr("Machine allready inserted! Please delete first!")
        msg = app.resStr("Please give the piece circle time (sec)")


        ' The menu is rebuilt from scratch. Each item shows the machine name, keeps its path or
        ' connection string in Tag, is named "INS#" plus the name, and is checked if it is the
        ' current machine.
        mnuMachine.DropDownItems.Clear()


        Dim tMenu As ToolStripMenuItem
        If dicMachine.Count > 0 Then
            For Each kvp As KeyValuePair(Of String, String) In dicMachine
                tMenu = mnuMachine.DropDownItems.Add(kvp.Key)
                tMenu.Tag = kvp.Value
                tMenu.Name = "INS#" & kvp.Key
                app.WriteStyleIconInfoToCtrlTag(tMenu, StyleIcons.DefIconNames.RefreshData, -1)
                ' Every rebuilt item gets its own click handler. The old items are removed by
                ' Clear, so handlers are not added twice to one item.
                AddHandler tMenu.Click, AddressOf Me.Machine_Click
                If kvp.Key = aktMachine Then
                    tMenu.Checked = True
                End If
            Next
        End If

    End Sub
    Public Sub writeMachine()
        On Error Resume Next


        Dim strPath As String
        ' File format: an optional first line with the current machine name, then one line per
        ' machine as name#path#cycle, for example "M1#C:\data\ProductionLog.mdb#10".
        strPath = appPath & "\" & "MachineKonfig"

        ' Err is cleared so that the message box below reports only errors from the lookups and
        ' the write that follow.
        Err.Clear()
        Dim dic As KeyValuePair(Of String, String)

        Dim zyklus As Integer
        Dim str As String = ""
        ' With no machines the file is overwritten with an empty text, which readMachine then
        ' turns into empty dictionaries.
        If dicMachine.Count > 0 Then
            If aktMachine <> "" Then str = aktMachine & vbCrLf
            For Each dic In dicMachine
                ' The cycle time is found through the machine's position in dicIndex, then in
                ' zyklusTaktMachine.
                zyklus = dicIndex.Item(dic.Key)
                zyklus = zyklusTaktMachine(zyklus)


                str = str & dic.Key & "#" & dic.Value & "#" & zyklus & vbCrLf
            Next
        End If


        Call File.WriteAllText(strPath, str)
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.SystemModal)

    End Sub

    Public Sub readMachine()
        On Error Resume Next


        On Error Resume Next

        Dim strPath As String
        Dim liste() As String
        Dim strLine() As String
        Dim zyklus As Integer
        Dim aktMachineParam As String = ""

        strPath = appPath & "\" & "MachineKonfig"

        ' Both dictionaries are emptied first, so the file alone decides which machines exist and
        ' what their positions are.
        dicMachine.Clear()
        dicIndex.Clear()

        Err.Clear()
        liste = IO.File.ReadAllLines(strPath)

        Dim index As Integer = 0
        ' Lines with at least two "#" fields become machines numbered 0, 1, 2 in file order. Other
        ' lines add no machine and do not advance index.
        For Each strPath In liste
            strLine = Split(strPath, "#")
            If strLine.GetUpperBound(0) >= 1 Then
                dicMachine.Add(strLine(0), strLine(1))
                dicIndex.Add(strLine(0), index)

                If strLine.GetUpperBound(0) >= 2 Then
                    ' Val returns 0 for a missing or non-numeric cycle, and 0 leaves the existing
                    ' zyklusTaktMachine entry unchanged. Other values below 5 are raised to 5, for
                    ' example "3" or "-2" both become 5.
                    zyklus = Val(strLine(2))
                    If zyklus <> 0 Then
                        If zyklus < 5 Then zyklus = 5
                        zyklusTaktMachine(index) = zyklus
                    End If
                End If

                index = index + 1

            Else
                'die aktuelle Machine koennte als Parameter ueberschrieben werden:
                If index = 0 Then
                    If strLine(0) <> "" Then
                        aktMachineParam = strLine(0)
                    End If
                End If
            End If
        Next
        ' An already set aktMachine is kept. Otherwise the first machine is used, unless the
        ' leading line names a machine that exists.
        If aktMachine = "" Then
            If dicMachine.Count > 0 Then
                aktMachine = dicMachine.Keys(0)

                '2344:  Befehl aus der ersten BDA ueber VB Param:
                If aktMachineParam <> "" Then
                    If dicMachine.Keys.Contains(aktMachineParam) Then
                        aktMachine = aktMachineParam
                    End If
                End If
            End If
        End If


        '2344: Aufruf erst, wenn alle geladen:
        Call getMachineMenu()
    End Sub
    Private Sub Machine_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try



            Dim mach As String = ""
            Dim key As String = ""


            ' sender.text is resolved late-bound, which Option Strict Off allows. The menu item's
            ' text is the machine name.
            mach = sender.text

            If dicMachine.Keys.Contains(mach) = False Then Exit Sub

            If mach = "" Then Exit Sub

            ' The file is saved only when the machine really changes, so the next readMachine
            ' keeps the new choice.
            If mach <> aktMachine Then

                aktMachine = mach
                Call writeMachine()

            End If
            ' The menu is rebuilt even for the same machine, so the check mark always follows
            ' aktMachine.
            getMachineMenu()

            ' Level 2 is set whether or not the machine changed. It is higher than the 1 used by
            ' the filter combos, which never overwrite it.
            flagRefresh = 2

        Catch ex As Exception

        End Try


    End Sub

    Private Sub DeleteCurrentMachineToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteCurrentMachine.Click
        Try


            ' DelMachine always works on the current machine, not on a chosen menu entry.
            Call DelMachine()

            flagRefresh = 2
        Catch ex As Exception

        End Try


    End Sub


    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            Call closeMe()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The list is refilled each time it drops down, from the distinct UserName values in
    ''' productionLog, using the shared connection and opening it if needed.
    ''' </summary>
    Private Sub cboBediener_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBediener.DropDown
        Try


            Dim liste As DataSet
            Dim adapter As OleDb.OleDbDataAdapter
            Dim strSQL As String
            Dim strItem As String

            liste = New DataSet
            Dim s As List(Of String) = New List(Of String)()

            If conn.State <> ConnectionState.Open Then conn.Open()

            Me.cboBediener.Items.Clear()
            ' A blank first entry lets the selection be cleared.
            s.Add("")

            strSQL = "Select UserName from productionLog Group By UserName "
            adapter = New OleDb.OleDbDataAdapter(strSQL, conn)
            adapter.Fill(liste, "UserName")
            For Each row As Object In liste.Tables("UserName").Rows
                Try
                    ' A DBNull value becomes "" through ToString and is skipped.
                    strItem = row("UserName").ToString
                    If strItem <> "" Then
                        s.Add(strItem)
                    End If
                Catch ex As Exception

                End Try
            Next
            Me.cboBediener.Items.AddRange(s.ToArray)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cboBediener_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBediener.SelectedIndexChanged
        Try


            ' The static sOld ignores repeated events with unchanged text. Only a 0 is raised to
            ' 1, so a pending 2 is kept.
            Static sOld As String = ""
            If cboBediener.Text = sOld Then Exit Sub
            sOld = cboBediener.Text

            If flagRefresh = 0 Then flagRefresh = 1

        Catch ex As Exception

        End Try


    End Sub
    Private Sub cboSchicht_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSchicht.DropDown
        Try

            Dim liste As DataSet
            Dim adapter As OleDb.OleDbDataAdapter
            Dim strSQL As String
            Dim strItem As String

            liste = New DataSet
            Dim s As List(Of String) = New List(Of String)()

            If conn.State <> ConnectionState.Open Then conn.Open()

            Me.cboSchicht.Items.Clear()
            s.Add("")

            strSQL = "Select ShiftNo from productionLog Group By ShiftNo "
            adapter = New OleDb.OleDbDataAdapter(strSQL, conn)
            adapter.Fill(liste, "ShiftNo")
            For Each row As Object In liste.Tables("ShiftNo").Rows
                Try
                    strItem = row("ShiftNo").ToString
                    If strItem <> "" Then
                        ' colShift is keyed by the shift value itself, and Contains prevents a
                        ' duplicate key error. It is not cleared here, so entries build up across
                        ' dropdowns.
                        If Not colShift.Contains(strItem) Then colShift.Add(strItem, strItem)
                    End If
                Catch ex As Exception

                End Try
            Next
            'add all SchichtNamen from Calendar:
            For Each sz As clsSchichtzeit In colSchichtAddDay
                ' Shift numbers that appear only in the calendar (colSchichtAddDay) are added as
                ' well.
                If Not colShift.Contains(sz.shiftNr) Then colShift.Add(sz.shiftNr, sz.shiftNr)
            Next


            For Each str As String In colShift
                Try
                    ' Shifts found in the calendar also show their times, for example "2
                    ' 06:00-14:00". Others show the plain number.
                    If colSchichtAddDay.Contains(str) Then
                        Dim sz As clsSchichtzeit = CType(colSchichtAddDay.Item(str), clsSchichtzeit)
                        str = str & "    " & sz.anfangsUhrzeit.ToShortTimeString & "-" & sz.endeUhrzeit.ToShortTimeString
                    End If
                Catch ex As Exception

                End Try


                s.Add(str)
            Next


            Me.cboSchicht.Items.AddRange(s.ToArray)
        Catch ex As Exception

        End Try


    End Sub

    Private Sub cboSchicht_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSchicht.SelectedIndexChanged
        Try

            Static sOld As String = ""
            If cboSchicht.Text = sOld Then Exit Sub
            sOld = cboSchicht.Text


            If flagRefresh = 0 Then flagRefresh = 1


        Catch ex As Exception

        End Try


    End Sub
    Private Sub cboMachine_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMachine.DropDown
        Try


            Dim liste As DataSet
            Dim adapter As OleDb.OleDbDataAdapter
            Dim strSQL As String
            Dim strItem As String

            liste = New DataSet
            Dim s As List(Of String) = New List(Of String)()

            If conn.State <> ConnectionState.Open Then conn.Open()

            Me.cboMachine.Items.Clear()
            s.Add("")

            strSQL = "Select Machine from productionLog Group By Machine "
            adapter = New OleDb.OleDbDataAdapter(strSQL, conn)
            adapter.Fill(liste, "Machine")
            For Each row As Object In liste.Tables("Machine").Rows
                ' Filled like the operator list, from the distinct Machine values in
                ' productionLog.
                strItem = row("Machine").ToString
                If strItem <> "" Then
                    Try
                        strItem = row("Machine").ToString
                        If strItem <> "" Then
                            s.Add(strItem)
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next
            Me.cboMachine.Items.AddRange(s.ToArray)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cboMachine_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMachine.SelectedIndexChanged
        Try

            Static sOld As String = ""
            If cboMachine.Text = sOld Then Exit Sub
            sOld = cboMachine.Text

            If flagRefresh = 0 Then flagRefresh = 1

        Catch ex As Exception

        End Try


    End Sub
    Private Sub cboArea_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboArea.DropDown
        Try

            Dim liste As DataSet
            Dim adapter As OleDb.OleDbDataAdapter
            Dim strSQL As String
            Dim strItem As String

            liste = New DataSet
            Dim s As List(Of String) = New List(Of String)()

            If conn.State <> ConnectionState.Open Then conn.Open()

            Me.cboArea.Items.Clear()
            s.Add("")

            strSQL = "Select Area from productionLog Group By Area "
            adapter = New OleDb.OleDbDataAdapter(strSQL, conn)
            adapter.Fill(liste, "Area")
            For Each row As Object In liste.Tables("Area").Rows
                Try
                    ' Assigning a DBNull straight to a String throws; the inner Try skips that
                    ' row.
                    strItem = row("Area")
                    If strItem <> "" Then
                        s.Add(strItem)
                    End If
                Catch ex As Exception

                End Try
            Next
            Me.cboArea.Items.AddRange(s.ToArray)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cboArea_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboArea.SelectedIndexChanged
        Try


            Static sOld As String = ""
            If cboArea.Text = sOld Then Exit Sub
            sOld = cboArea.Text


            If flagRefresh = 0 Then flagRefresh = 1

        Catch ex As Exception

        End Try


    End Sub

    Private Sub WocheToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWoche.Click

        Try

            ' The summary form is shown for a weekly period, together with dicWoche.
            Dim ws As frmBDASum = fBDASum
            ws.Show(frmBDASum.enumZeitSpanne.woche, dicWoche)


        Catch ex As Exception

        End Try

    End Sub

End Class
