' Shows every row of the [NC-ParameterNamen] table in a grid and lets the user mark rows in two
' toggle columns, ParameterName and StdPara; on OK it writes the marked rows through insPara and
' insStdPara, or copies the StdPara marks to other selections. showInsParam is the entry point: it
' stores the IDs and the command in fields, calls refreshFrm to reload the dataset and rebuild the
' grid, then shows the form and pumps events until the form is hidden. The marks live in two
' name-keyed Collections, colInsParam and colInsStdParam. selectit toggles them, setBorder reads
' them to paint cells, and ins, insStd and insParaBearb read them to pick rows. editOnOff decides
' which columns can be focused or edited, and each context-menu handler changes names, IDs or
' Bezeichnung and then calls refreshFrm again.
Imports System.Data.OleDb
Imports ProjNetMain
Friend Class frmInsParam

  ''' <summary>
  ''' Created in refreshFrm, and closed and cleared before each reload and on a user close; its
  ''' refreshFormAfterEdit event closes the form through ende.
  ''' </summary>
  Private WithEvents resF As clsFormRes
  ''' <summary>
  ''' Built from resF after the grid is bound; its refreshGridAfterEdit event reapplies editOnOff,
  ''' and its rights lookup decides column focus there.
  ''' </summary>
  Private WithEvents resG As clsGridRes

  ''' <summary>
  ''' A user close is turned into a hide, so the same instance can be shown again by showInsParam.
  ''' The grid layout is saved first, then editDone runs, then resG and resF are closed and cleared
  ''' so the next refreshFrm builds new ones. Any other close reason lets the form close and only
  ''' closes both helpers.
  ''' </summary>
  Private Sub frmInsParam_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    Try
      If e.CloseReason = CloseReason.UserClosing Then
        ' Cancelling keeps the form alive; hiding it is what ends the Me.Visible wait loop in
        ' showInsParam.
        e.Cancel = True
        Try
          If resG IsNot Nothing Then resG.Save()
        Catch ex As Exception
        End Try
        Me.Hide()
        editDone()
        Try
          If resG IsNot Nothing Then
            resG.close()
            ' Clearing the references lets the Nothing checks in refreshFrm skip these objects on
            ' the next reload.
            resG = Nothing
          End If
          If resF IsNot Nothing Then
            resF.close()
            resF = Nothing
          End If
        Catch ex As Exception
        End Try
        Exit Sub
      End If
    Catch ex As Exception
    End Try
    Try
      resG.close()
      resF.close()
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Escape hides the form only while flagLeaveMenuEsc is above zero. Ctrl+S with no Alt or Shift
  ''' acts as OK. Up on the first grid row moves focus into the visible search box, and Down or
  ''' Enter inside that box moves it back to the grid.
  ''' </summary>
  Private Sub frmInsParam_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
    Try
      If e.KeyCode = Keys.Escape Then
        If flagLeaveMenuEsc > 0 Then
          Try
            e.Handled = True
            Me.Hide()
          Catch ex1 As Exception
          End Try
        End If
      End If
      If e.KeyCode = Keys.S And e.Control = True And e.Alt = False And e.Shift = False Then
        e.Handled = True
        btnOK.PerformClick()
      End If
      If e.KeyCode = Keys.Up Then
        If grid.Row = 0 Then
          If mnuTextSuche.Visible Then
            e.Handled = True
            mnuTextSuche.Focus()
          End If
        End If
      End If
      If e.KeyCode = Keys.Down Then
        If mnuTextSuche.Visible Then
          If mnuTextSuche.Focused Then
            e.Handled = True
            grid.Focus()
          End If
        End If
      End If
      If e.KeyCode = Keys.Enter Then
        If mnuTextSuche.Visible Then
          If mnuTextSuche.Focused Then
            e.Handled = True
            grid.Focus()
          End If
        End If
      End If
    Catch ex As Exception
    End Try
  End Sub

  Private Sub frmInsParam_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try

    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Rebuilds the whole form for one parameter ID and one Bearbeitung ID. The order matters: old
  ''' helpers are closed, marks reset, the connection reopened, the table filled and extended, Sort
  ''' computed, marks filled, the view bound, and only then resF, resG and column settings applied.
  ''' Each step sits in its own Try, so a failing step is skipped and the rest still run.
  ''' </summary>
  Private Sub refreshFrm(ByVal IDParameter As Long, ByVal IDBearbeitung As Long)
    Try
      CtrlNetSlideBearb.profilLage = flagProfilLagePvc
    Catch ex As Exception
    End Try
    Try
      If resG IsNot Nothing Then
        resG.close()
        resG = Nothing
      End If
      If resF IsNot Nothing Then
        resF.close()
        resF = Nothing
      End If
    Catch ex As Exception
    End Try
    Try
      ' New empty collections drop all marks on every reload, so a rename, delete or new name from
      ' the context menu also clears the user's current selection.
      colInsParam = New Microsoft.VisualBasic.Collection()
      colInsStdParam = New Microsoft.VisualBasic.Collection()
    Catch ex As Exception
    End Try
    Try
      ' The connection is closed and reopened before reading; if Open fails, msgBoxComm reports it
      ' and the later steps still run and fail in their own Try blocks.
      If connProf.State = ConnectionState.Open Then connProf.Close()
      connProf.Open()
    Catch ex As Exception
      app.msgBoxComm(ex)
    End Try
    Try
      Dim sql As String

      Try
        sql = "SELECT * FROM [NC-ParameterNamen];"
        adapInsParam = New OleDbDataAdapter(sql, connProf)
        adapInsParam.AcceptChangesDuringUpdate = True
        ' With AcceptChangesDuringFill set, the filled rows start unchanged, so only later edits
        ' mark a row as modified.
        adapInsParam.AcceptChangesDuringFill = True
        dsInsParam = New DataSet(qInsParam)
        adapInsParam.Fill(dsInsParam, qInsParam)
      Catch ex As Exception
        app.msgBoxComm(ex)
      End Try
    Catch ex As Exception
    End Try
    Try

      Try
        ' These six columns do not exist in the table; they hold per-row input only. Sort is
        ' computed below, Wert and Zusatz feed ins, and StdPara, StdZusatz and StdWert feed insStd
        ' and insParaBearb.
        dsInsParam.Tables(qInsParam).Columns.Add("Sort", GetType(Integer))
        dsInsParam.Tables(qInsParam).Columns.Add("Wert", GetType(Double))
        dsInsParam.Tables(qInsParam).Columns.Add("Zusatz", GetType(String))
        dsInsParam.Tables(qInsParam).Columns.Add("StdPara", GetType(Integer))
        dsInsParam.Tables(qInsParam).Columns.Add("StdZusatz", GetType(String))
        dsInsParam.Tables(qInsParam).Columns.Add("StdWert", GetType(Double))
      Catch ex As Exception
      End Try

      Try
        ' colPara and colStd are the column indices that selectit, grid_MouseUp and setBorder
        ' compare against; they are read again after rebinding further down.
        colPara = grid.Columns.IndexOf("ParameterName")
        colStd = grid.Columns.IndexOf("StdPara")
      Catch ex As Exception

      End Try
      Try
        ' The offset ends as one more than the highest IDParameterName in either
        ' [NC-ParameterNamen] or [NC-StdParameter]. For example, maxima of 40 and 55 give 56.
        Dim newIDParameterName As Integer = 1
        Try
          sql = "Select MAX(IDParameterName) as newIDParameterName from [NC-ParameterNamen]"
          cTmp = New OleDbCommand(sql, connProf)
          rTmp = cTmp.ExecuteReader
          If rTmp.HasRows Then
            rTmp.Read()
            Try
              ' On an empty table MAX returns DBNull, CInt throws and the offset falls back to 1.
              newIDParameterName = CInt(rTmp("newIDParameterName")) + 1
            Catch ex As Exception
              newIDParameterName = 1
            End Try
            rTmp.Close()
          Else
            newIDParameterName = 1
          End If
          rTmp.Close()
        Catch ex As Exception

        End Try
        Try
          sql = "Select MAX(IDParameterName) as newIDParameterName from [NC-StdParameter]"
          cTmp = New OleDbCommand(sql, connProf)
          rTmp = cTmp.ExecuteReader
          If rTmp.HasRows Then
            rTmp.Read()
            Try
              ' Only raises the offset, so the larger of the two maxima wins.
              If newIDParameterName < CInt(rTmp("newIDParameterName")) + 1 Then newIDParameterName = CInt(rTmp("newIDParameterName")) + 1
            Catch ex As Exception
              ' A DBNull maximum from this second table sets the offset back to 1, whatever the
              ' first query gave.
              newIDParameterName = 1
            End Try
            rTmp.Close()
          Else
            newIDParameterName = 1
          End If
          rTmp.Close()
        Catch ex As Exception

        End Try
        Try
          Dim aTmp As DataTable = dsInsParam.Tables(qInsParam)
          For i As Integer = 0 To aTmp.Rows.Count - 1
            ' Every row gets the same offset, so ascending Sort follows IDParameterName here; with
            ' offset 56, ID 7 gets Sort 63 and ID 8 gets 64.
            aTmp.Rows(i)("Sort") = CInt(aTmp.Rows(i)("IDParameterName")) + newIDParameterName
          Next
        Catch ex As Exception
        End Try
      Catch ex As Exception
      End Try

      Try
        ' fillParam runs only for a positive parameter ID and fills colInsParam as well as the
        ' table; fillStdParam does the same for a positive Bearbeitung ID with colInsStdParam.
        If IDParameter > 0 Then
          Try
            fillParam(dsInsParam.Tables(qInsParam), IDParameter, colInsParam)
          Catch ex As Exception
          End Try
        End If
        If IDBearbeitung > 0 Then
          Try
            fillStdParam(dsInsParam.Tables(qInsParam), IDBearbeitung, colInsStdParam)
            ' In copy mode the StdPara marks just loaded are dropped, so the user starts with no
            ' marks and picks only the rows to copy.
            If flagBefehl = insParamBefehle.copyStdParam Then
              colInsStdParam.Clear()
            End If
          Catch ex As Exception
          End Try
        End If
      Catch ex As Exception
      End Try


      Try
        gridview = dsInsParam.Tables(qInsParam).DefaultView
        gridview.Sort = "Sort ASC"
        ' Reapplies the current search text as a LIKE filter. Single quotes are doubled so text
        ' such as a'b stays a valid literal, and % on both sides matches the text anywhere in the
        ' name.
        If mnuTextSuche.Text <> "" Then gridview.RowFilter = "ParameterName like '%" & Replace(mnuTextSuche.Text, "'", "''") & "%'"
        grid.DataSource = gridview
        grid.DataMember = ""
      Catch ex As Exception
      End Try
      grid.Rebind(False)
      grid.Refresh()
    Catch ex As Exception
      app.msgBoxComm(ex)
    End Try

    Try
      grid.MultiLineExtendColumns()
      grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
      grid.BackColor = Color.FloralWhite
      grid.Style.BackColor = Color.WhiteSmoke
      grid.Style.BackColor2 = Color.White
      grid.Style.Trimming = StringTrimming.EllipsisCharacter
      grid.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.Wrap
      grid.ContextMenuStrip = mnuContextStdPara
      ' resF must exist before resG, because the clsGridRes constructor receives resF.
      resF = New clsFormRes(Me, "InsParameter", "Profildaten", Nothing, Nothing, False, Nothing, "", False, 0)
      Try
        ' The Zusatz caption is set before resG is created from the grid.
        grid.Splits(0).DisplayColumns("Zusatz").DataColumn.Caption = "Zusatzbemerkung"
      Catch ex As Exception

      End Try
      resG = New clsGridRes(resF, Me, grid, "InsParameter", "Profildaten", gridHandleLangColAutom, True)

      Try

        For Each c As C1.Win.C1TrueDBGrid.C1DisplayColumn In grid.Splits(0).DisplayColumns
          c.Style.Trimming = StringTrimming.EllipsisCharacter
          c.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.Wrap
          ' FetchStyle makes the grid raise FetchCellStyle for this column's cells, which
          ' setBorder handles.
          c.FetchStyle = True
          Try
          Catch ex As Exception

          End Try
        Next
        Try
          Try
            ' Read again now that the grid is bound to the new view, so selectit and setBorder
            ' match the current column positions.
            colPara = grid.Columns.IndexOf("ParameterName")
            grid.Splits(0).DisplayColumns("ParameterName").Locked = True
            grid.Splits(0).DisplayColumns("ParameterName").Visible = True
            grid.Splits(0).DisplayColumns("ParameterName").FetchStyle = True
          Catch ex As Exception

          End Try
          Try
            grid.Splits(0).DisplayColumns("IDParameterName").Locked = True
            grid.Splits(0).DisplayColumns("IDParameterName").Visible = False
            grid.Splits(0).DisplayColumns("IDParameterName").AllowFocus = False
            grid.Splits(0).DisplayColumns("IDParameterName").FetchStyle = True
          Catch ex As Exception

          End Try
          Try
            grid.Splits(0).DisplayColumns("Bezeichnung").Locked = False
          Catch ex As Exception

          End Try
          Try
            grid.Splits(0).DisplayColumns("Dim").Locked = False
          Catch ex As Exception

          End Try
          Try
            ' Wert and Zusatz are shown only when a parameter ID was given; StdPara, StdZusatz and
            ' StdWert are shown only when a Bearbeitung ID was given.
            grid.Splits(0).DisplayColumns("Wert").Visible = (IDParameter > 0)
            grid.Splits(0).DisplayColumns("Wert").Locked = False
          Catch ex As Exception

          End Try
          Try
            grid.Splits(0).DisplayColumns("Sort").Visible = False
            grid.Splits(0).DisplayColumns("Sort").Locked = True
          Catch ex As Exception

          End Try
          Try
            grid.Splits(0).DisplayColumns("Zusatz").Visible = (IDParameter > 0)
            grid.Splits(0).DisplayColumns("Zusatz").Locked = False
          Catch ex As Exception

          End Try
          Try
            colStd = grid.Columns.IndexOf("StdPara")
            grid.Splits(0).DisplayColumns("StdPara").Visible = (IDBearbeitung > 0)
            grid.Splits(0).DisplayColumns("StdPara").Locked = True
            grid.Splits(0).DisplayColumns("StdPara").FetchStyle = True
          Catch ex As Exception

          End Try
          Try
            grid.Splits(0).DisplayColumns("StdZusatz").Visible = (IDBearbeitung > 0)
            grid.Splits(0).DisplayColumns("StdZusatz").Locked = False
          Catch ex As Exception

          End Try
          Try
            grid.Splits(0).DisplayColumns("StdWert").Visible = (IDBearbeitung > 0)
            grid.Splits(0).DisplayColumns("StdWert").Locked = False
          Catch ex As Exception

          End Try
        Catch ex As Exception

        End Try
      Catch ex As Exception

      End Try
      grid.AllowUpdate = True
      grid.AllowUpdateOnBlur = True
      ' No rows can be added or deleted in the grid; rows come only from the table, and names are
      ' added or removed through the context menu.
      grid.AllowAddNew = False
      grid.AllowColMove = False
      grid.AllowDelete = False
    Catch ex As Exception

    End Try
    Try
      lblBearb.Text = sBearb
    Catch ex As Exception

    End Try
    Try


      ' editOnOff runs last because it overrides the Locked and AllowFocus values set above.
      editOnOff()
    Catch ex As Exception

    End Try
    Try
      ' gridview.Count counts only the rows that pass the current search filter.
      grid.Caption = CStr(gridview.Count) & " " & resG.GetCaptionText("Parameter")
      grid.Focus()
    Catch ex As Exception

    End Try

  End Sub
  ''' <summary>
  ''' If the form is already visible it is hidden first, and the loop waits until it is hidden,
  ''' which also ends the wait loop of an earlier call. The arguments are then stored in fields, the
  ''' form is rebuilt and shown, and this call blocks in a DoEvents loop until OK, Cancel, Escape or
  ''' a user close hides the form.
  ''' </summary>
  Public Sub showInsParam(ByVal owner As Form, ByVal bearb As String, ByVal ncPic As String, ByVal IDParameter As Long, ByVal IDBearbeitung As Long, ByVal befehl As insParamBefehle)
    Try
      If Me.Visible Then
        Me.Visible = False
        While Me.Visible
          Application.DoEvents()
        End While
      End If
    Catch ex As Exception

    End Try
    flagBefehl = befehl
    Try
      mnuEditOnOff.Checked = flagEditOnOff
    Catch ex As Exception
    End Try
    Try
      ' sowner is set here only on the first call; later it is updated after the form is shown, so
      ' during Show it still holds the previous owner for the error text.
      If sowner Is Nothing Then
        sowner = owner
      End If
    Catch ex As Exception
    End Try
    Try
      idBearb = IDBearbeitung
      idPara = IDParameter
      sBearb = bearb
      Try
        CtrlNetSlideBearb.FileName = ncPic
      Catch ex As Exception
      End Try
      refreshFrm(IDParameter, IDBearbeitung)
    Catch ex As Exception
      app.msgBoxComm(ex)
    End Try
    Try
      grid.Focus()
    Catch ex As Exception
    End Try
    Try
      ' Show(owner) returns at once, and the loop keeps this call from returning while the form
      ' stays visible.
      Me.Show(owner)
      While Me.Visible
        System.Windows.Forms.Application.DoEvents()
      End While


    Catch ex As Exception
      app.msgBoxComm(ex, "Error Edit Param Owner :" & owner.Name & " Old:" & sowner.Name, False, False)
      ' After a failed Show the form is shown without an owner and hidden at once, so the call
      ' returns instead of staying in the wait loop.
      Me.Show(Nothing)
      Me.Hide()
    End Try
    Try
      sowner = owner
    Catch ex As Exception
    End Try
  End Sub

  Public Sub New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

  End Sub

  ''' <summary>
  ''' Hides without writing anything; the marks stay in the collections until the next refreshFrm.
  ''' </summary>
  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Try
      Me.Hide()
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' In copy mode the form is hidden first, the user picks target selections, and the StdPara marks
  ''' are copied to each of them. In the other modes insStd runs every time, ins runs only for
  ''' insParam, and then the form is hidden, which ends the wait loop in showInsParam.
  ''' </summary>
  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    Try
      If flagBefehl = insParamBefehle.copyStdParam Then
        Me.Hide()
        selectBearbForCopy()
        Try
          loadStdPara()
        Catch ex As Exception

        End Try
        Exit Sub
      End If
    Catch ex As Exception

    End Try
    Try
      insStd()
    Catch ex As Exception
    End Try
    Try
      If flagBefehl = insParamBefehle.insParam Then
        ins()
      End If
    Catch ex As Exception
    End Try
    Try
      loadStdPara()
    Catch ex As Exception
    End Try
    Try
      Me.Hide()
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Only the ParameterName marks are cleared; the StdPara marks stay. Refresh repaints the cells,
  ''' so setBorder drops the highlight.
  ''' </summary>
  Private Sub DeselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeselectAll.Click


    Try
      colInsParam.Clear()
      grid.Refresh()
    Catch ex As Exception
    End Try
    Try

    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Toggles the current row's name in the collection that belongs to the current column, keyed by
  ''' name so each name is held at most once. The ParameterName column toggles only with a positive
  ''' parameter ID, and each column only while editOnOff allows it focus. RefetchRow then repaints
  ''' the row so setBorder shows the new state.
  ''' </summary>
  Private Sub selectit()
    Try
      Dim aTmp As String
      If grid.Col = colPara Then
        If idPara > 0 Then
          aTmp = ""
          aTmp = grid(grid.Row, "ParameterName").ToString
          If aTmp <> "" Then
            If grid.Splits(0).DisplayColumns("ParameterName").AllowFocus Then
              ' Contains is checked first because adding a key that the Collection already holds
              ' throws.
              If Not colInsParam.Contains(aTmp) Then
                colInsParam.Add(aTmp, aTmp, , )

              Else
                colInsParam.Remove(aTmp)
              End If
            End If
          End If
        End If

      End If
      If grid.Col = colStd Then
        aTmp = ""
        aTmp = grid(grid.Row, "ParameterName").ToString
        If aTmp <> "" Then
          If grid.Splits(0).DisplayColumns("StdPara").AllowFocus Then
            If Not colInsStdParam.Contains(aTmp) Then
              colInsStdParam.Add(aTmp, aTmp, , )
            Else
              colInsStdParam.Remove(aTmp)
            End If
          End If
        End If
      End If
    Catch ex As Exception
    End Try
    Dim row As Integer
    Try
      row = grid.Row
      If row >= 0 Then
        grid.RefetchRow(row)
      End If
    Catch ex As Exception
    End Try
  End Sub

  Private Sub grid_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles grid.BeforeColUpdate
    Try
      ' An emptied Zusatz cell is stored as a single space, so the value written by ins is never
      ' an empty string.
      If e.Column.DataColumn.DataField = "Zusatz" Then
        If e.Column.DataColumn.Value.ToString = "" Then
          e.Column.DataColumn.Value = " "
        End If
      End If
    Catch ex As Exception
    End Try
  End Sub

  Private Sub grid_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle

    Try
      setBorder(e)
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Maps the release point to a cell; a row below zero is outside the data rows and is ignored. A
  ''' click on either toggle column moves the current row there and toggles its mark.
  ''' </summary>
  Private Sub grid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseUp
    Try
      Dim g As C1.Win.C1TrueDBGrid.C1TrueDBGrid = sender
      Dim col As Integer = g.ColContaining(e.X)
      Dim row As Integer = g.RowContaining(e.Y)
      If row >= 0 Then
        grid.Row = row
        If (col = colPara) Or (col = colStd) Then selectit()
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' For the two toggle columns, a marked cell is painted centered in tomato with a raised bevel,
  ''' and an unmarked one with an inset bevel in the split's colors. All other columns get no border
  ''' type and width 1. Marks are looked up by the row's ParameterName, so they follow a row through
  ''' sorting and filtering.
  ''' </summary>
  Public Sub setBorder(ByRef e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)
    Try

      If (e.Col = colPara) Or (e.Col = colStd) Then
        Dim f As Boolean = False
        Dim aTmp As String = ""
        If e.Col = colPara Then
          If idPara > 0 Then
            aTmp = grid(e.Row, "ParameterName").ToString
            If aTmp <> "" Then
              If colInsParam.Contains(aTmp) Then f = True
            End If
          End If
        End If
        If e.Col = colStd Then
          aTmp = grid(e.Row, "ParameterName").ToString
          If aTmp <> "" Then
            If colInsStdParam.Contains(aTmp) Then f = True
          End If
        End If
        e.CellStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
        e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
        e.CellStyle.Trimming = StringTrimming.EllipsisPath
        If f Then
          e.CellStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.RaisedBevel
          e.CellStyle.BackColor = Color.Tomato
          e.CellStyle.BackColor2 = Color.White
        Else
          e.CellStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.InsetBevel
          e.CellStyle.BackColor = grid.Splits(0).Style.BackColor
          e.CellStyle.BackColor2 = grid.Splits(0).Style.BackColor2
        End If
        Dim lBorder As Integer = 2
        e.CellStyle.Borders.Color = Color.FromArgb(-1052689)
        e.CellStyle.Borders.Left = lBorder
        e.CellStyle.Borders.Right = lBorder
        e.CellStyle.Borders.Bottom = lBorder
        e.CellStyle.Borders.Top = lBorder
        e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
      Else
        e.CellStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
        e.CellStyle.Borders.Left = 1
        e.CellStyle.Borders.Right = 1
        e.CellStyle.Borders.Bottom = 1
        e.CellStyle.Borders.Top = 1
      End If
      e.CellStyle.GradientMode = grid.Style.GradientMode
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' An empty box clears the filter and shows all rows. Marks are kept, because they are keyed by
  ''' name and not by row position.
  ''' </summary>
  Private Sub mnuTextSuche_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTextSuche.TextChanged
    Try
      Dim aFilter As String = ""
      If mnuTextSuche.Text <> "" Then
        aFilter = "ParameterName like '%" & Replace(mnuTextSuche.Text, "'", "''") & "%'"
      End If
      gridview.RowFilter = aFilter
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Holds the marked names from the ParameterName column, each used as both key and value.
  ''' </summary>
  Private colInsParam As Microsoft.VisualBasic.Collection
  ''' <summary>
  ''' Walks the table rows, not the filtered view, so marked rows hidden by the search filter are
  ''' still written. Each marked row's Wert and Zusatz are passed as text, with the stored parameter
  ''' and Bearbeitung IDs, to insPara.
  ''' </summary>
  Private Sub ins()
    Try
      Dim drParam As DataRow
      Dim aParaName As String
      Dim aWert As String
      Dim aZusatz As String
      Dim idx As Integer = 0
      Dim f As Boolean
      f = True
      For Each drParam In dsInsParam.Tables(qInsParam).Rows
        aParaName = drParam("ParameterName").ToString
        If colInsParam.Contains(aParaName) Then
          Try
            ' ToString turns a DBNull cell into an empty string; the Catch covers only a missing
            ' column.
            aZusatz = drParam("Zusatz").ToString
          Catch ex As Exception
            aZusatz = ""
          End Try
          Try
            aWert = drParam("Wert").ToString
          Catch ex As Exception
            aWert = ""
          End Try
          insPara(aParaName, idPara, idBearb, aWert, aZusatz, True)
          f = False
        End If
        idx += 1
      Next
    Catch ex As Exception
    End Try
  End Sub
  Private colInsStdParam As Microsoft.VisualBasic.Collection
  ''' <summary>
  ''' Writes each marked StdPara row through insStdPara, passing True with the first row and False
  ''' with the rest. If nothing is marked, one call with an empty name, parameter ID 0 and True is
  ''' made instead. loadStdPara then runs once.
  ''' </summary>
  Private Sub insStd()
    Try
      Dim drParam As DataRow
      Dim aParaName As String
      Dim aStdWert As Double
      Dim aStdZusatz As String
      Dim idx As Integer = 0
      Dim f As Boolean
      f = True
      For Each drParam In dsInsParam.Tables(qInsParam).Rows
        aParaName = drParam("ParameterName").ToString
        If colInsStdParam.Contains(aParaName) Then
          Try
            aStdZusatz = drParam("StdZusatz").ToString
          Catch ex As Exception
            aStdZusatz = ""
          End Try
          Try
            ' CDbl throws on DBNull, so a row without StdWert is written with 0.
            aStdWert = CDbl(drParam("StdWert"))
          Catch ex As Exception
            aStdWert = 0
          End Try
          insStdPara(aParaName, idPara, idBearb, aStdWert, aStdZusatz, f)
          f = False
        End If
        idx += 1
      Next
      If f Then insStdPara("", 0, idBearb, 0, "", f)
    Catch ex As Exception
    End Try
    Try
      loadStdPara()
    Catch ex As Exception
    End Try
  End Sub
  ''' <summary>
  ''' Returns 1 only when a new row was inserted. It returns 0 when openProf is not 0, when the name
  ''' or the ID already exists, or on an error. The name is checked first and then the ID, and the
  ''' insert runs only when both are free. Afterwards the connection is reopened and
  ''' loadParameterNamen runs.
  ''' </summary>
  Friend Function insParaName(ByVal idPara As Long, ByVal Para As String, ByVal bez As String, ByVal sDim As String) As Long
    insParaName = 0
    Dim ret As Double = 0
    Dim sRet As String = ""
    Try
      If openProf() <> 0 Then Exit Function
    Catch ex As Exception
      Exit Function
    End Try
    Try
      sql = "Select * from [NC-ParameterNamen] where ParameterName=?"
      cTmp = New OleDbCommand(sql, connProf)
      cTmp.Parameters.AddWithValue("@ParameterName", If(Para, ""))
      rTmp = cTmp.ExecuteReader
      If Not rTmp.HasRows Then
        sql = "Select * from [NC-ParameterNamen] where IDParameterName=" & CStr(idPara)
        cTmp = New OleDbCommand(sql, connProf)
        rTmp = cTmp.ExecuteReader
        If Not rTmp.HasRows Then
          ' OleDb binds ? placeholders by position, so the three AddWithValue calls below must
          ' keep the Bezeichnung, ParameterName and Dim order of the column list.
          sql = "Insert into [NC-ParameterNamen] (Bezeichnung,ParameterName,IDParameterName,Dim) Values (?,?, " & CStr(idPara) & ",? )"
          cTmp = New OleDbCommand(sql, connProf)
          cTmp.Parameters.AddWithValue("@Bezeichnung", If(bez, ""))
          cTmp.Parameters.AddWithValue("@ParameterName", If(Para, ""))
          cTmp.Parameters.AddWithValue("@Dim", If(sDim, ""))
          cTmp.ExecuteNonQuery()
          insParaName = 1
        Else
          app.msgBoxComm(app.resStr("IDParameterName ist bereits vorhanden !", "IDParameterVorhanden") & " " & CStr(idPara))
        End If
      Else
        app.msgBoxComm(app.resStr("ParameterName ist bereits vorhanden !", "ParameterVorhanden") & " " & Para)

        rTmp.Read()
        idPara = CLng(rTmp("IDParameterName"))
      End If
      rTmp.Close()
    Catch ex As Exception
      app.msgBoxComm(ex, app.resStr("Parameter nicht angelegt !", "ParameterNichtAngelegt") & " " & Para)

    End Try
    Try
      If connProf.State = ConnectionState.Open Then connProf.Close()
      connProf.Open()
    Catch ex As Exception
      app.msgBoxComm(ex)
    End Try
    Try
      loadParameterNamen()
    Catch ex As Exception

    End Try
  End Function

  ''' <summary>
  ''' Goes through Me.Close, so the FormClosing handler decides whether the form only hides or
  ''' really closes.
  ''' </summary>
  Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
    Try
      ende()
    Catch ex As Exception
    End Try
  End Sub
  Private Sub ende()
    Try
      Me.Close()
    Catch ex As Exception
    End Try
  End Sub

  Private Sub mnuEditOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditOnOff.Click
    Try
      mnuEditOnOff.Checked = Not (mnuEditOnOff.Checked)
      editOnOff()
    Catch ex As Exception
    End Try
    Try

    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' The check state is read first and written back to both menu items, so the main menu and the
  ''' popup always agree. Every column is locked first. ParameterName and StdPara stay locked,
  ''' because they are toggled by clicking, but they get focus when edit mode is on, or otherwise as
  ''' the user rights allow. IDParameterName, Sort and Bezeichnung stay locked. Any other visible
  ''' column is unlocked only when edit mode is on and the rights do not lock it.
  ''' </summary>
  Private Sub editOnOff()
    Dim fCheck As Boolean = mnuEditOnOff.Checked
    Try
      ' The edit toggle is offered only to admins.
      mnuEditOnOff.Visible = app.isAdmin
      grid.ContextMenuStrip = mnuContextStdPara
    Catch ex As Exception
    End Try
    Try

    Catch ex As Exception
    End Try
    Try

      mnuEditOnOff.Checked = fCheck
      mnuPopUpEditOnOff.Checked = fCheck
      If fCheck Then
        mnuEditOnOff.Image = getImageDef("checked")
        mnuPopUpEditOnOff.Image = getImageDef("checked")
      Else
        mnuEditOnOff.Image = getImageDef("unchecked")
        mnuPopUpEditOnOff.Image = getImageDef("unchecked")
      End If
    Catch ex As Exception
    End Try
    Try
      For Each c As C1.Win.C1TrueDBGrid.C1DisplayColumn In grid.Splits(0).DisplayColumns
        c.Locked = True
        If c.Visible = True Then
          Select Case c.DataColumn.DataField.ToUpper
            Case "PARAMETERNAME", "IDPARAMETERNAME", "SORT", "STDPARA", "BEZEICHNUNG"
              If c.DataColumn.DataField.ToUpper = "PARAMETERNAME" Or c.DataColumn.DataField.ToUpper = "STDPARA" Then
                c.Locked = True
                If Not fCheck Then
                  c.AllowFocus = Not resG.getLockedUserRights(c.DataColumn.DataField, True)
                Else
                  c.AllowFocus = True
                End If
              End If
            Case Else
              If Not resG.getLockedUserRights(c.DataColumn.DataField, True) Then
                c.Locked = Not fCheck
                If c.Locked = False Then
                  c.AllowFocus = True
                End If
              End If
          End Select
        End If
      Next
    Catch ex As Exception
    End Try

  End Sub


  ''' <summary>
  ''' Reuses one frmNewStdPara instance; when it reports ok, the new name is inserted and the form
  ''' rebuilt, which also clears all marks.
  ''' </summary>
  Private Sub mnuStdParaNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStdParaNeu.Click
    Try
      If fNewStdPara Is Nothing Then
        fNewStdPara = New frmNewStdPara
      End If
      With fNewStdPara
        .showNewStdPara(Me)
        If .ok Then
          insParaName(.idpara, .para, .bez, .sDim)
          refreshFrm(idPara, idBearb)
        End If
      End With
    Catch ex As Exception

    End Try
  End Sub

  Private Sub mnuStdParaDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStdParaDel.Click
    Dim aPara As String
    Try
      aPara = grid(grid.Row, "ParameterName").ToString
    Catch ex As Exception
      aPara = ""
    End Try
    Try
      If aPara <> "" Then
        ' Asks for confirmation first; only OK deletes the name and rebuilds the grid.
        Dim ergmsg As MsgBoxResult = MsgBox(app.resStr("Lösche Parameter aus allen Profilen") & " (" & aPara & ")", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
        If ergmsg = MsgBoxResult.Ok Then
          delParaName(aPara)
          refreshFrm(idPara, idBearb)
        End If
      End If
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Uses the current row's name and ID; an unreadable ID becomes -1, and an empty answer from the
  ''' input box changes nothing.
  ''' </summary>
  Private Sub mnuStdParaRenameName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStdParaRenameName.Click
    Dim aPara As String
    Dim aId As Integer
    Try
      aPara = grid(grid.Row, "ParameterName").ToString
    Catch ex As Exception
      aPara = ""
    End Try
    Try
      aId = CInt(grid(grid.Row, "IDParameterName"))
    Catch ex As Exception
      aId = -1
    End Try
    Try
      If aPara <> "" Then
        Dim aTmp As String = myInputBox(Me, app.resStr("Rename Parametername in allen Profilen") & " (" & aPara & "):", aPara)
        If aTmp <> "" Then
          renParaName(aId, aTmp)
          refreshFrm(idPara, idBearb)
        End If
      End If
    Catch ex As Exception

    End Try
  End Sub

  Private Sub mnuStdParaRenameID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStdParaRenameID.Click
    Dim aPara As String
    Dim aId As Integer
    Try
      aPara = grid(grid.Row, "ParameterName").ToString
    Catch ex As Exception
      aPara = ""
    End Try
    Try
      aId = CInt(grid(grid.Row, "IDParameterName"))
    Catch ex As Exception
      aId = -1
    End Try
    Try
      If aPara <> "" Then
        ' The input box starts with the current ID, and the entered text is passed to renParaId as
        ' is.
        Dim aTmp As String = myInputBox(Me, app.resStr("Rename IDParametername in allen Profilen") & " (" & CStr(aId) & "):", aId.ToString)
        If aTmp <> "" Then
          renParaId(aId, aTmp)
          refreshFrm(idPara, idBearb)
        End If
      End If
    Catch ex As Exception

    End Try
  End Sub

  Private Sub resG_refreshGridAfterEdit() Handles resG.refreshGridAfterEdit
    Try
      editOnOff()
    Catch ex As Exception
    End Try
  End Sub

  Private Sub mnuRenameBezeichnung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRenameBezeichnung.Click
    Dim aPara As String
    Dim aId As Integer
    Dim aBez As String = ""
    Try
      aBez = grid(grid.Row, "Bezeichnung").ToString
    Catch ex As Exception
      aBez = ""
    End Try
    Try
      aPara = grid(grid.Row, "ParameterName").ToString
    Catch ex As Exception
      aPara = ""
    End Try
    Try
      aId = CInt(grid(grid.Row, "IDParameterName"))
    Catch ex As Exception
      aId = -1
    End Try
    Try
      ' Runs only when the row has a Bezeichnung; an empty answer changes nothing.
      If aBez <> "" Then
        Dim aTmp As String = myInputBox(Me, app.resStr("Rename Bezeichnung in allen Profilen") & " (" & aBez & "):", aBez)
        If aTmp <> "" Then
          renParaBez(aId, aTmp)
          refreshFrm(idPara, idBearb)
        End If
      End If
    Catch ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' Toggles the same mnuEditOnOff check as the main menu; editOnOff copies the state to this popup
  ''' item.
  ''' </summary>
  Private Sub mnuPopUpEditOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpEditOnOff.Click
    Try
      mnuEditOnOff.Checked = Not (mnuEditOnOff.Checked)
      editOnOff()
    Catch ex As Exception
    End Try

  End Sub

  Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
    Try
      ende()
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' The local idBearb hides the field of the same name. Each selection chosen in fInsBearbParam
  ''' with an ID above zero receives the current StdPara marks; any error shows one generic message.
  ''' </summary>
  Private Sub selectBearbForCopy()
    Try
      Dim bez As String = ""
      Dim b As String = ""
      Dim bs As String = ""
      Dim idB As Long = 0
      Dim idBearb As Long = 0
      Dim idTmp As Long = 0
      Dim aBez As String = ""

      b = ""
      b = grid(grid.Row, "Bezeichnung").ToString
      aBez = b

      fInsBearbParam.showInsBearb(Me, bs, b, False, True, False)
      If fInsBearbParam.flagInsBearb Then
        For Each aBearb As frmInsBearb.clsBearbeitung In fInsBearbParam.colInsBearb
          idTmp = aBearb.idBearb
          If idTmp > 0 Then
            insParaBearb(idTmp)
          End If
        Next
      End If
    Catch ex As Exception
      app.msgBoxComm("Wrong Selection !")
    End Try
  End Sub

  ''' <summary>
  ''' Copies each marked StdPara row, with its StdWert and StdZusatz, to the given Bearbeitung using
  ''' parameter ID 0 and False; rows hidden by the search filter are copied too. loadStdPara runs
  ''' after each target.
  ''' </summary>
  Private Sub insParaBearb(ByVal idBearb As Long)
    Try
      Dim drParam As DataRow
      Dim aParaName As String
      Dim aStdWert As Double
      Dim aStdZusatz As String
      Dim idx As Integer = 0
      For Each drParam In dsInsParam.Tables(qInsParam).Rows
        aParaName = drParam("ParameterName").ToString
        If colInsStdParam.Contains(aParaName) Then
          Try
            aStdZusatz = drParam("StdZusatz").ToString
          Catch ex As Exception
            aStdZusatz = ""
          End Try
          Try
            aStdWert = CDbl(drParam("StdWert"))
          Catch ex As Exception
            aStdWert = 0
          End Try
          insStdPara(aParaName, 0, idBearb, aStdWert, aStdZusatz, False)
        End If
        idx += 1
      Next
    Catch ex As Exception
    End Try
    Try
      loadStdPara()
    Catch ex As Exception
    End Try
  End Sub

  Private Sub grid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grid.KeyDown
    Try
      ' Enter outside cell editing acts as OK; while a cell is being edited, the grid keeps Enter.
      If e.KeyCode = Keys.Enter Then
        If grid.EditActive = False Then
          e.Handled = True
          btnOK.PerformClick()
        End If
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' StdZusatz, StdWert and Dim are written at once through updateStdParam for the row's
  ''' IDParameterName and the stored Bearbeitung ID; Wert and Zusatz are only read later by ins. The
  ''' local idPara hides the field.
  ''' </summary>
  Private Sub grid_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
    Try
      Dim idPara As Long
      Dim aFeld As String = ""
      Dim aValue As String = ""
      If e.Column.DataColumn.DataField = "StdZusatz" Then
        idPara = CLng(grid.Columns("IDParameterName").Text)
        aFeld = "StdZusatz"
        aValue = grid.Columns("StdZusatz").Text
      End If
      If e.Column.DataColumn.DataField = "StdWert" Then
        idPara = CLng(grid.Columns("IDParameterName").Text)
        aFeld = "StdWert"
        aValue = grid.Columns("StdWert").Text
      End If
      If e.Column.DataColumn.DataField = "Dim" Then
        idPara = CLng(grid.Columns("IDParameterName").Text)
        aFeld = "Dim"
        aValue = grid.Columns("Dim").Text
      End If
      If aFeld <> "" Then
        updateStdParam(idBearb, idPara, aFeld, aValue)
      End If
    Catch ex As Exception
    End Try
  End Sub

#Region "Enumerationen"
  ''' <summary>
  ''' insOnlyStdParam lets OK run only insStd, insParam runs insStd and ins, and copyStdParam clears
  ''' the loaded StdPara marks and copies the picked ones to other selections.
  ''' </summary>
  Enum insParamBefehle
    insOnlyStdParam
    copyStdParam
    insParam
  End Enum
#End Region

#Region "private Varibalen"
  Private flagBefehl As insParamBefehle
  Private sBearb As String
  Private idBearb As Long
  Private idPara As Long
  Private gridview As DataView
  ''' <summary>
  ''' Stays -1 until refreshFrm reads the bound grid's column positions.
  ''' </summary>
  Private colPara As Integer = -1
  Private colStd As Integer = -1
  Private sowner As Form
#End Region
End Class
