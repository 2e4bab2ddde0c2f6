' Displays DXF profiles and shows and highlights tool-processing parameters for a user control.
' Layout methods position the side data group, the parameter panel and the picture box, and call
' showAddFields_PosRel and refreshVisuPicture whenever sizes change. The NC parameter names are
' read from the database into dicNCParameter and feed the parameter display. showToolParameter
' turns the selected parameter of actBearbData into an "ActMark" marking and a value label.
' writeFeedbackData copies actBearbData into visuActualProcessData and raises VisuDataChanged.
' State passes between the methods through the shared fields actBearbData, actVisual, actLoading,
' mousePoint and flagRefreshRuns.
Option Strict Off
Option Explicit On

Imports System.IO
Imports ProjFIpMain.My
Imports System.Data.OleDb
Imports ProjNetMain.clsFip
Imports ProjFIpMain.projFIpMain
Imports ProjProfilDXFVisu.modDxf
Imports ProjProfilDXFVisu.modGlobal

Partial Public Class ctrlProfilDXFVisu
    Inherits UserControl

    ''' <summary>
    ''' Loads only the NC parameter names the display uses: VORPOSOFFSET, WKZWINKEL, any name
    ''' containing TIEFE (which includes VORPOSTIEFE names), and names containing PARAM of at most
    ''' six characters. For example, "PARAM3" is kept but "PARAM10" is dropped. Names are compared
    ''' in upper case, but each is stored as read, keyed by IDParameterName.
    ''' </summary>
    Private Sub getNcParamterNamen()
        Try

            Dim cn As New OleDbConnection
            Dim dCmd As New OleDbCommand
            Dim sqlStr As String
            Dim dReader As OleDbDataReader = Nothing

            ' The inner Try/Finally closes the reader and disposes the connection even when the
            ' query throws, and the outer Catch then leaves the dictionary empty.
            Try
            cn.ConnectionString = sDBConnectionString
            cn.Open()
            dCmd.Connection = cn

            sqlStr = "SELECT [NC-ParameterNamen].IDParameterName, " & _
            "[NC-ParameterNamen].ParameterName " & _
            "FROM [NC-ParameterNamen];"
            dCmd.CommandText = sqlStr

            ' Cleared before reading, so each load replaces earlier entries. A duplicate ID makes
            ' Add throw, and the Catch then ends loading and clears the entries read so far.
            dicNCParameter.Clear()

            dReader = dCmd.ExecuteReader
            If dReader.HasRows Then

                Dim sName As String
                With dReader
                    While .Read

                        ' Upper-casing is used only for matching. For example, a row "Tiefe2"
                        ' matches Contains("TIEFE") and is stored as "Tiefe2".
                        sName = dReader("ParameterName").ToString.ToUpper

                        Select Case sName
                        Case "VORPOSOFFSET", "WKZWINKEL"
                            dicNCParameter.Add(CType(dReader("IDParameterName"), Integer), CType(dReader("ParameterName"), String))
                        Case Else
                            If sName.Contains("TIEFE") Then

                                dicNCParameter.Add(CType(dReader("IDParameterName"), Integer), CType(dReader("ParameterName"), String))

                            ElseIf sName.Contains("PARAM") Then

                                If sName.Length <= 6 Then
                                    dicNCParameter.Add(CType(dReader("IDParameterName"), Integer), CType(dReader("ParameterName"), String))
                                End If

                            End If
                        End Select

                    End While

                    .Close()
                End With

            End If
            cn.Close()
            Finally
                If dReader IsNot Nothing Then dReader.Close()
                cn.Dispose()
            End Try

        Catch ex As Exception 'this is allowed
            dicNCParameter.Clear()

        End Try

    End Sub

    ''' <summary>
    ''' Resolves a parameter entry to its stored name, or returns "" when the entry is unknown. A
    ''' numeric entry such as "12" is treated as an IDParameterName and returns the name stored
    ''' under ID 12. Any other entry is returned unchanged only when it exactly equals a stored
    ''' name. The match is case-sensitive, so "tiefe" does not match a stored "Tiefe".
    ''' </summary>
    Private Function getNcParametername(ByVal entry As String) As String
        Dim result As String = ""
        Try

            ' The names load lazily on first use. If that load fails or yields no matching rows,
            ' the dictionary stays empty, every later call tries the database again, and each
            ' returns "".
            If dicNCParameter.Count = 0 Then
                getNcParamterNamen()
            End If

            If dicNCParameter.Count > 0 Then
                Try
                    If IsNumeric(entry) Then
                        If dicNCParameter.ContainsKey(CInt(entry)) Then
                            result = dicNCParameter.Item(CInt(entry))
                        End If
                    Else
                        If dicNCParameter.ContainsValue(entry) Then
                            result = entry
                        End If
                    End If

                Catch ex As Exception 'this is allowed

                End Try

            End If

        Catch ex As Exception 'this is allowed

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Lays out the control for a client size of w by h. The group, labels, panels, picture box and
    ''' mouse-position label are all placed from the padding and margin of grpAddData and
    ''' pnlVisuDxf. resetVisu is passed on to refreshVisuPicture.
    ''' </summary>
    Private Sub resizeControl(ByVal w As Long, ByVal h As Long, Optional ByVal resetVisu As Boolean = False)
        Try

            ' flagRefreshRuns is a reentrancy guard. Setting control sizes can raise resize events
            ' that call back in here, and while a layout is running those calls are ignored.
            If Not flagRefreshRuns Then
                flagRefreshRuns = True

                ' A local copy is used, so a control that is too small hides the data group for
                ' this layout only without switching off the user's setting in bShowAddDatafields.
                Dim showAddDatafields As Boolean = bShowAddDatafields

                If showAddDatafields Then
                    ' Below 160 pixels high or 335 pixels wide there is no room for the side
                    ' group. For example, w = 300 hides it even when h is large.
                    If h < 160 Or w < 335 Then
                        showAddDatafields = False
                    End If
                End If

                If showAddDatafields Then

                    ' The group is a fixed 135 pixels wide plus its left and right padding and
                    ' sits against the right edge. For example, with Padding.Left = 3 and w = 600,
                    ' Width is 141 and Left is 459.
                    grpAddData.Width = 135 + 2 * grpAddData.Padding.Left
                    grpAddData.Left = CInt(w - grpAddData.Width)
                    grpAddData.Height = CInt(h - grpAddData.Padding.Top)

                    lblKoordinaten.Top = 4 * grpAddData.Padding.Top
                    lblKoordinaten.Left = grpAddData.Padding.Left
                    lblKoordinaten.Width = grpAddData.Width - 2 * grpAddData.Padding.Left

                    ' This must run before the widths below are set, because it sets
                    ' pnlData.Width, from which cmbParameter and the labels take their widths.
                    showAddFields_PosRel()

                    cmbParameter.Width = pnlData.Width - 2 * cmbParameter.Left
                    lblParameterVal.Width = cmbParameter.Width
                    lblProfil.Width = cmbParameter.Width
                    lblBNrData.Width = cmbParameter.Width

                    ' The key panel is shown at the bottom of the group only when the space under
                    ' pnlData is larger than the panel's height plus one padding. Otherwise it is
                    ' hidden.
                    If (h - (pnlData.Top + pnlData.Height + grpAddData.Padding.Top)) > (pnlKeys.Height + grpAddData.Padding.Top) Then
                        pnlKeys.Top = grpAddData.Height - pnlKeys.Height - grpAddData.Padding.Top
                        pnlKeys.Left = grpAddData.Padding.Left
                        pnlKeys.Width = grpAddData.Width - 2 * grpAddData.Padding.Left
                        pnlKeys.Visible = True

                    Else
                        pnlKeys.Visible = False

                    End If

                End If

                pnlVisuDxf.Top = grpAddData.Margin.Top
                pnlVisuDxf.Left = grpAddData.Margin.Left
                pnlVisuDxf.Height = h - grpAddData.Margin.Top * 2
                pnlVisuDxf.BorderStyle = BorderStyle.FixedSingle
                pnlVisuDxf.BackColor = Color.AntiqueWhite

                If showAddDatafields Then

                    ' The DXF panel fills whatever the group leaves, minus a margin on each side.
                    ' For example, w = 600, group width 141 and Margin.Left = 3 give 453.
                    pnlVisuDxf.Width = w - grpAddData.Width - 2 * grpAddData.Margin.Left
                    grpAddData.Visible = True

                Else

                    pnlVisuDxf.Width = w - 2 * grpAddData.Margin.Left
                    grpAddData.Visible = False

                End If

                ' The picture box is inset by pnlVisuDxf.Padding.Top on the left, right and
                ' bottom, and by three times that value at the top.
                picVisuDxf.Left = pnlVisuDxf.Padding.Top
                picVisuDxf.Top = pnlVisuDxf.Padding.Top * 3
                picVisuDxf.Width = pnlVisuDxf.Width - 2 * pnlVisuDxf.Padding.Top
                picVisuDxf.Height = pnlVisuDxf.Height - 4 * pnlVisuDxf.Padding.Top

                ' Under Option Strict Off a non-zero length counts as True, so the picture is
                ' redrawn only when a profile file name is set.
                If Len(profilPic.filename) Then
                    refreshVisuPicture(resetVisu)
                End If

                ' The mouse-position label is shown only when the data group is hidden. When the
                ' group is shown, the coordinates appear in its own labels instead.
                lblMousePos.Visible = Not showAddDatafields

                If lblMousePos.Visible Then
                    lblMousePos.Left = w - (lblMousePos.Width + 10)
                    lblMousePos.Top = h - (lblMousePos.Height + 8)
                    lblMousePos.BackColor = Color.White
                    lblMousePos.BringToFront()
                End If

                flagRefreshRuns = False

            End If

        Catch ex As Exception 'this is allowed
            ' The guard is also cleared on failure, so a single exception does not block every
            ' later layout.
            flagRefreshRuns = False

        End Try

    End Sub

    ''' <summary>
    ''' Converts a screen point such as MousePosition into client coordinates of the control, then
    ''' shifts it by mousePoint.ZeroOffset so that the offset point becomes (0,0). Point is a
    ''' structure, so if the conversion throws, the result keeps its default of (0,0) or only the X
    ''' already set.
    ''' </summary>
    Private Function getMousePointOnVisu(ByVal p As Point) As Point
        Dim mP As Point = Nothing
        Try

            mP.X = Me.PointToClient(p).X - mousePoint.ZeroOffset.X
            mP.Y = Me.PointToClient(p).Y - mousePoint.ZeroOffset.Y

        Catch ex As Exception ' this is allowed

        End Try

        Return mP

    End Function

    ''' <summary>
    ''' Stacks pnlData directly under lblKoordinaten. While a base point for relative measurement is
    ''' set (BasePosRelInMM.Ok), lblAddKoordinaten is inserted between them and pnlData moves down
    ''' by that label's height.
    ''' </summary>
    Private Sub showAddFields_PosRel()
        Try

            If mousePoint.BasePosRelInMM.Ok Then
                lblAddKoordinaten.Top = lblKoordinaten.Top + lblKoordinaten.Height
                lblAddKoordinaten.Left = lblKoordinaten.Left
                lblAddKoordinaten.Width = lblKoordinaten.Width

                pnlData.Top = lblKoordinaten.Top + lblKoordinaten.Height + lblAddKoordinaten.Height
                pnlData.Left = grpAddData.Padding.Left
                pnlData.Width = lblKoordinaten.Width
                lblAddKoordinaten.Visible = True

            Else
                lblAddKoordinaten.Visible = False

                pnlData.Top = lblKoordinaten.Top + lblKoordinaten.Height
                pnlData.Left = grpAddData.Padding.Left
                pnlData.Width = lblKoordinaten.Width
            End If

        Catch ex As Exception 'this is allowed

        End Try

    End Sub

    Private Sub setCntAnwahlPics()
        Try
            ' The grid flag of the current visual decides which text the background toggle item
            ' shows.
            Call setCntToggleBackgroundPic(actVisual.bShowGrid)

        Catch ex As Exception 'this is allowed

        End Try
    End Sub

    ''' <summary>
    ''' The menu item text names the action a click would take, not the current state. With the grid
    ''' shown it offers the cross background, and otherwise it offers the grid.
    ''' </summary>
    Private Sub setCntToggleBackgroundPic(ByVal withGrid As Boolean)
        Try

            If withGrid Then

                cMnuToggleGrid.Text = cAppData.resStr(Local_Text(LOCAL_TEXTID.SHOWBG_CROSS))

            Else

                cMnuToggleGrid.Text = cAppData.resStr(Local_Text(LOCAL_TEXTID.SHOWBG_GRID))

            End If

        Catch ex As Exception 'this is allowed

        End Try
    End Sub

    ''' <summary>
    ''' As with the grid toggle, the text offers the opposite of isOn: "off" while the extra data
    ''' fields are on.
    ''' </summary>
    Private Sub setCntToggleAddMenuPic(ByVal isOn As Boolean)
        Try

            If isOn Then
                cMnuToggleAddData.Text = cAppData.resStr(Local_Text(LOCAL_TEXTID.SWITCHADDMNU_OFF))
            Else
                cMnuToggleAddData.Text = cAppData.resStr(Local_Text(LOCAL_TEXTID.SWITCHADDMNU_ON))
            End If

        Catch ex As Exception 'this is allowed

        End Try
    End Sub

    ''' <summary>
    ''' Shows the mirror-off text while mirroring is on and the mirror-on text while it is off.
    ''' </summary>
    Private Sub setCntToggleMirrorPic(ByVal isOn As Boolean)
        Try

            If isOn Then
                cMnuToggleView.Text = cAppData.resStr(Local_Text(LOCAL_TEXTID.SWITCHMIRROR_OFF))
            Else
                cMnuToggleView.Text = cAppData.resStr(Local_Text(LOCAL_TEXTID.SWITCHMIRROR_ON))
            End If

        Catch ex As Exception 'this is allowed
        End Try
    End Sub

    ''' <summary>
    ''' Resets the panning shift to (0,0), the zoom to 0 and the zoom step to 0.1 in the reference
    ''' data of the loaded DXF.
    ''' </summary>
    Private Sub clearDxfRefZoomData()
        Try
            With profilPic.dxfData
                .RefData.actDotShift.OnVisuInPixel.X = 0
                .RefData.actDotShift.OnVisuInPixel.Y = 0
                .RefData.actZoom = 0.0
                .RefData.actZoomStep = 0.1
            End With
        Catch ex As Exception 'this is allowed
        End Try
    End Sub

    ''' <summary>
    ''' Starts a relative measurement at the current mouse position, which is read from
    ''' MousePosition. If a base point already exists the call does nothing, so the first click
    ''' fixes the origin until positionsMessungEnd runs.
    ''' </summary>
    Private Sub positionsMessungStart(ByVal p As mousePointInPic)
        Try
            If Not mousePoint.BasePosRelInMM.Ok Then
                ' The metric coordinates of the mouse point on the visual become the origin. Ok is
                ' set afterwards, so the Ok state is fixed by this line and not by what the
                ' conversion returned.
                mousePoint.BasePosRelInMM = Get_MetricCoordinates(getMousePointOnVisu(MousePosition))
                mousePoint.BasePosRelInMM.Ok = True
                ' The base point is drawn as a marking named "BPoint". positionsMessungEnd removes
                ' it by the same name, so the two names must stay identical.
                Call addMarkingData("BPoint", CSng(mousePoint.BasePosRelInMM.X), CSng(mousePoint.BasePosRelInMM.Y), 0, 0, 6, Nothing, Nothing, "")
                ' The label layout and then the parameter marking are refreshed, so the extra
                ' coordinate line appears at once.
                Call showAddFields_PosRel()
                Call showParameterDataDisplay()
            End If

        Catch ex As Exception 'this is allowed
        End Try
    End Sub

    ''' <summary>
    ''' Ends the relative measurement only if one is active. It removes the "BPoint" marking and
    ''' restores the layout without the extra coordinate label.
    ''' </summary>
    Private Sub positionsMessungEnd()
        Try
            If mousePoint.BasePosRelInMM.Ok Then
                mousePoint.BasePosRelInMM.Ok = False
                Call RemoveMarkingFromPicture("BPoint")
                Call showAddFields_PosRel()
                Call showParameterDataDisplay()
            End If

        Catch ex As Exception 'this is allowed
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the current parameter marking, but only while the background state is
    ''' tiPrepareForDisplay and the combo box has a selection.
    ''' </summary>
    Private Sub showParameterDataDisplay()
        Try
            If actVisual.BackgroundState = ProcessStates.tiPrepareForDisplay Then

                With cmbParameter

                    If .Items.Count Then
                        If .SelectedIndex >= 0 Then

                            ' Index 0 is the blank entry added by resetParameterDataDisplay, and
                            ' it means "tool without a parameter", so an empty name is passed.
                            If .SelectedIndex = 0 Then
                                Call showToolParameter("")
                            Else
                                Call showToolParameter(.SelectedItem.ToString)
                            End If
                        End If
                    End If

                End With
            End If


        Catch ex As Exception 'this is allowed
        End Try
    End Sub

    ''' <summary>
    ''' Leaves the parameter combo box with one blank item at index 0, which
    ''' showParameterDataDisplay and showToolParameter treat as "no parameter selected".
    ''' </summary>
    Private Sub resetParameterDataDisplay()
        Try
            lblParameterVal.Text = ""
            cmbParameter.Items.Clear()
            cmbParameter.Items.Add("")
            cmbParameter.Text = ""

        Catch ex As Exception 'this is allowed
        End Try

    End Sub

    ''' <summary>
    ''' Clears the current processing data. The extra data fields are switched off and their menu
    ''' text updated, actBearbData is replaced by an empty processingData, and listeners are sent
    ''' the cleared data marked invalid through writeFeedbackData(False).
    ''' </summary>
    Private Sub resetActualProcessData()
        Try
            If bShowAddDatafields Then
                bShowAddDatafields = False
                Call setCntToggleAddMenuPic(bShowAddDatafields)
            End If

            visuActualProcessData.Valid = False
            actBearbData = New processingData
            Call resetParameterDataDisplay()
            Call writeFeedbackData(False)
        Catch ex As Exception 'this is allowed
        End Try

    End Sub

    ''' <summary>
    ''' Collects every profile name from Profilliste plus one entry for each tool and special
    ''' configuration, and passes them all in one call to modDxf.ConvertDxfProfil. That call reads
    ''' from sDxfPath and writes to sCvDxfPath with the given extension and picture size. The result
    ''' is 1 when the conversion reports success. It is 0 when the target folder does not exist or
    ''' the conversion returns False. Otherwise it is one of the visuDxf_ReturnIds error codes.
    ''' </summary>
    Private Function copyAllDxfsToLokal(Optional ByVal cpyExtension As String = "DXF", _
                                        Optional ByVal cnvPicWidth As Integer = CNV_PICWIDTH, _
                                        Optional ByVal cnvPicHeight As Integer = CNV_PICHEIGHT) As Integer

        Dim errState As Integer = 0

        Try

            Dim cn As New OleDbConnection
            Dim dCmd As New OleDbCommand
            Dim sqlStr As String
            Dim sName() As String = Nothing
            Dim iCount As Integer = 0

            ' Starting with one empty slot means sName is never Nothing. iCount, not the array
            ' length, tells whether any names were found.
            ReDim sName(0)

            ' The settings are reloaded first, because the checks below read iConfigDataSelection,
            ' sDxfPath and sCvDxfPath.
            Call getDisplayDataSettings(True)

            ' The checks are ordered: a disabled function comes first, then a missing source or
            ' target path, and then a conversion already running (BGA_EXCEPTION).
            If iConfigDataSelection = 0 Then
                errState = visuDxf_ReturnIds.FUNC_NOTENABLED
            ElseIf sDxfPath.Trim.Length <= 0 Then
                errState = visuDxf_ReturnIds.MIS_EXCEPTION
            ElseIf sCvDxfPath.Trim.Length <= 0 Then
                errState = visuDxf_ReturnIds.MIS_EXCEPTION

            ElseIf Not modDxf.ConvertDxfProfil_Runs Then

                Dim dReader As OleDbDataReader = Nothing
                Try
                cn.ConnectionString = sDBConnectionString
                cn.Open()
                dCmd.Connection = cn

                sqlStr = "Select " & _
                "Profilname " & _
                "From Profilliste"
                dCmd.CommandText = sqlStr

                dReader = dCmd.ExecuteReader

                If dReader.HasRows Then
                    With dReader
                        While .Read
                            ' The array grows by one slot per row, so after n rows it holds
                            ' exactly n names at indexes 0 to n-1.
                            ReDim Preserve sName(iCount)
                            sName(iCount) = CType(dReader("Profilname"), String)
                            iCount = iCount + 1
                        End While
                        .Close()
                    End With
                End If
                cn.Close()
                Finally
                    If dReader IsNot Nothing Then dReader.Close()
                    cn.Dispose()
                End Try

                Dim k As String = ""

                If dicToolConfig.Count > 0 Then
                    'kopiere alle wkz-config
                    For Each k In dicToolConfig.Keys
                        ' Configuration entries go in the same array as profile names, marked with
                        ' a "#CPY#" prefix and a subfolder.
                        ReDim Preserve sName(iCount)
                        sName(iCount) = "#CPY#WkzBearb\" & k
                        iCount = iCount + 1
                        ' Under Option Strict Off a non-zero key counts as True. For key "123"
                        ' this adds both "#CPY#WkzBearb\123" and "#CPY#WkzBearb\12". A key of "0"
                        ' adds only the first entry. A non-numeric key makes Convert.ToInt32
                        ' throw, and the outer Catch returns GEN_EXCEPTION.
                        If Convert.ToInt32(k) Then
                            ReDim Preserve sName(iCount)
                            sName(iCount) = "#CPY#WkzBearb\" & Convert.ToInt32(k) \ 10
                            iCount = iCount + 1
                        End If
                    Next
                End If
                If dicSpezConfig.Count > 0 Then
                    'kopiere alle spez-config
                    For Each k In dicSpezConfig.Keys
                        ReDim Preserve sName(iCount)
                        sName(iCount) = "#CPY#SpzBearb\" & k
                        iCount = iCount + 1

                    Next
                End If

                If Not sName Is Nothing Then
                    ' When there are no profile rows and no configuration keys, iCount is still 0
                    ' and the result is MIS_EXCEPTION.
                    If iCount > 0 Then
                        If Directory.Exists(sCvDxfPath) Then

                            ' converts all zipped dxf's at sDxfPath to sCvDxfPath
                            If modDxf.ConvertDxfProfil(sDxfPath, _
                                                        sName, _
                                                        sCvDxfPath, _
                                                        cpyExtension, _
                                                        cnvPicWidth, _
                                                        cnvPicHeight, _
                                                        False, False) Then
                                errState = 1
                            End If
                        End If


                    Else

                        errState = visuDxf_ReturnIds.MIS_EXCEPTION
                    End If
                Else
                    errState = visuDxf_ReturnIds.MIS_EXCEPTION
                End If
            Else
                errState = visuDxf_ReturnIds.BGA_EXCEPTION
            End If


        Catch ex As Exception
            ' Any exception, including a database failure, is reported as GEN_EXCEPTION instead of
            ' being passed to the caller.
            errState = visuDxf_ReturnIds.GEN_EXCEPTION
        End Try

        Return errState

    End Function

    ''' <summary>
    ''' Reloads the display settings and the tool data from all modules. It then queues a reload of
    ''' the current profile when a profile name is set, BNr or WkzNr is non-zero, and the visual is
    ''' ready for display.
    ''' </summary>
    Private Sub scanConfiguration()
        Try

            Call getDisplayDataSettings(False)
            Call getToolDataFromAllModules(True)

            If Not actBearbData Is Nothing Then

                With actBearbData
                    If Not IsNothing(.Profilname) Then
                        If .Profilname.Length > 0 Then

                            ' On numbers, Or is bitwise, so the test is True when either BNr or
                            ' WkzNr is non-zero.
                            If .BNr Or .WkzNr Then
                                If Not actVisual Is Nothing Then
                                    If actVisual.BackgroundState = ProcessStates.tiPrepareForDisplay Then
                                        ' The reload is requested by placing a clone of actVisual
                                        ' in actLoading with state tiLoadProfil. actVisual itself
                                        ' is not changed here.
                                        actLoading = CType(actVisual.Clone, visualingData)
                                        actLoading.BackgroundState = ProcessStates.tiLoadProfil

                                    End If
                                End If
                            End If
                        End If
                    End If
                End With

            End If
        Catch ex As Exception 'this is allowed
        End Try
    End Sub

    ''' <summary>
    ''' Regenerates the picture of the current profile from its DXF. It clears the displayed
    ''' profile, deletes the converted .bmp and imports the DXF again. On success it queues a clone
    ''' of actVisual as tiReady in actLoading.
    ''' </summary>
    Private Sub rewriteConvertedProfilDxf()
        Try
            If sCvDxfPath.Length Then
                If actVisual.PrfName.Length Then

                    Try

                        Call VisuPics_Clear(picVisuDxf, funcImages.DISPOSE_PROFIL)

                        profilPic.dxfData.ImportModus = importModi.DXF

                        Try
                            ' The path is built by plain concatenation, so sCvDxfPath must already
                            ' end with a directory separator. A failed delete, for example when no
                            ' bitmap exists yet, is ignored so that the import still runs.
                            My.Computer.FileSystem.DeleteFile(sCvDxfPath & actVisual.PrfName & ".bmp", FileIO.UIOption.OnlyErrorDialogs, _
                                                  FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)

                        Catch ex As Exception

                        End Try

                        If ImportDxfProfil(getProfilPicPath(actVisual.PrfName, "dxf")) Then
                            actLoading = CType(actVisual.Clone, visualingData)
                            actLoading.BackgroundState = ProcessStates.tiReady
                        End If

                    Catch ex As Exception
                        ' Errors from clearing, deleting or importing are shown to the user here.
                        ' Only errors outside this block are swallowed silently.
                        MsgBox(ex.Message)
                    End Try

                End If

            End If
        Catch ex As Exception 'this is allowed
        End Try
    End Sub

    ''' <summary>
    ''' Reports errState according to the sErrFunction setting. In mode "1", "TXT" or "MSG" it shows
    ''' a text for GEN, MIS or PIC errors, with addText inserted. Other error codes show nothing in
    ''' those modes. For example, BGA_EXCEPTION in "TXT" mode shows nothing.
    ''' </summary>
    Private Sub showErrorMsg(errState As Integer, addText As String)
        Try

            If sErrFunction.Length > 0 Then
                If sErrFunction.Length <= 3 Then
                    Select Case sErrFunction

                        Case "1", "TXT", "MSG"
                            Select Case errState
                                Case visuDxf_ReturnIds.GEN_EXCEPTION
                                    Call ShowOnlyText("Data generate: " & addText & " !", False)
                                Case visuDxf_ReturnIds.MIS_EXCEPTION
                                    Call ShowOnlyText("Missing DXF: " & addText & " !", False)
                                Case visuDxf_ReturnIds.PIC_EXCEPTION
                                    Call ShowOnlyText("Error DXF: " & addText & " !", False)
                            End Select
                        ' Any other setting of at most three characters resets the picture box
                        ' instead of showing text. A setting longer than three characters does
                        ' nothing.
                        Case Else
                            Call VisuPics_Clear(picVisuDxf, funcImages.RESET_VISUBOX)
                    End Select
                End If
            Else
                ' An empty setting also resets the picture box.
                Call VisuPics_Clear(picVisuDxf, funcImages.RESET_VISUBOX)
            End If
        Catch ex As Exception 'this is allowed
        End Try

    End Sub

    ''' <summary>
    ''' Draws the "ActMark" marking for one parameter of actBearbData and shows its value in
    ''' lblParameterVal, then calls ShowMarkings. The previous "ActMark" is removed first, so only
    ''' one parameter marking exists at a time. An empty name draws the tool outline instead.
    ''' </summary>
    Private Sub showToolParameter(ByVal pName As String)
        Try

            RemoveMarkingFromPicture("ActMark")
            With actBearbData
                If pName.Length = 0 Then
                    lblParameterVal.Text = ""
                    Call addToolDxfData(.Wkz.ToString, .yPos, .zPos, .Tiefe, .WkzWinkel, .picColor, "")
                    ' With the extra data fields on, a ready visual is moved to
                    ' tiPrepareForAddPathDisplay.
                    If bShowAddDatafields Then
                        If actVisual.BackgroundState = ProcessStates.tiPrepareForDisplay Then
                            actVisual.BackgroundState = ProcessStates.tiPrepareForAddPathDisplay
                        End If

                    End If
                Else
                    Dim p As String = pName.ToLower
                    ' "vorpostiefe" must be tested before "tiefe" because it contains that word.
                    ' The bare 11-character name "VorPosTiefe" shows the negated VorPosOffset.
                    If p.Contains("vorpostiefe") Then

                        If pName.Length = 11 Then
                            Call addMarkingData("ActMark", CSng(.yPos), CSng(.zPos), CSng(-.NcParam.VorPosOffset), _
                                                .WkzWinkel, 1, .Wkz.ToString, Color.MediumTurquoise, "#" & pName)
                            lblParameterVal.Text = -.NcParam.VorPosOffset & "mm"

                        Else
                            ' The last character selects the array index. For example,
                            ' "VorPosTiefe3" gives Val("3") = 3 and draws -VorPosTiefe(3). Indexes
                            ' above 5 draw nothing, and a non-digit last character gives 0.
                            Dim pNr As Integer = CInt(Val(pName.Substring(pName.Length - 1)))
                            If Not pNr > 5 Then
                                Call addMarkingData("ActMark", CSng(.yPos), CSng(.zPos), -.NcParam.VorPosTiefe(pNr), _
                                                    .WkzWinkel, 1, .Wkz.ToString, Color.MediumTurquoise, "#" & pName)
                                lblParameterVal.Text = "" & -.NcParam.VorPosTiefe(pNr) & "mm"
                            End If
                        End If

                    ElseIf p.Contains("tiefe") Then
                        ' The bare name "Tiefe" (5 characters) uses the tool depth. "Tiefe2" uses
                        ' NcParam.Tiefe(2), up to index 5.
                        If pName.Length = 5 Then

                            Call addMarkingData("ActMark", CSng(.yPos), CSng(.zPos), CSng(.Tiefe), _
                                                .WkzWinkel, 1, .Wkz.ToString, Color.Lime, "#" & pName)
                            lblParameterVal.Text = "" & .Tiefe & "mm"

                        Else
                            Dim pNr As Integer = CInt(Val(pName.Substring(pName.Length - 1)))
                            If Not pNr > 5 Then

                                Call addMarkingData("ActMark", CSng(.yPos), CSng(.zPos), CSng(.NcParam.Tiefe(pNr)), _
                                                    .WkzWinkel, 1, .Wkz.ToString, Color.Lime, "#" & pName)

                                lblParameterVal.Text = "" & .NcParam.Tiefe(pNr) & "mm"
                            End If
                        End If

                    ElseIf p.Contains("param") Then
                        ' "Param7" gives index 7. Param indexes up to 8 are drawn, and the bare
                        ' name "Param" draws nothing.
                        If pName.Length > 5 Then
                            Dim pNr As Integer = CInt(Val(pName.Substring(pName.Length - 1)))
                            If Not pNr > 8 Then


                                Call addMarkingData("ActMark", CSng(.yPos), CSng(.zPos), CSng(.NcParam.Param(pNr)), _
                                                    .WkzWinkel, 1, .Wkz.ToString, Color.Lime, "#" & pName)

                                lblParameterVal.Text = "" & .NcParam.Param(pNr) & "mm"

                            End If
                        End If

                    Else
                        'normale Lage-param

                        Select Case p
                            ' The position and angle cases pass the actual depth and a
                            ' ProcessingParameterTypes value as the marking type, where the depth
                            ' cases pass type 1. The labels show the raw value with "mm" or "°".
                            Case "ypos"

                                Call addMarkingData("ActMark", CSng(.yPos), CSng(.zPos), CSng(.Tiefe), _
                                .WkzWinkel, ProcessingParameterTypes.tiYPos, .Wkz.ToString, Color.Lime, "#" & pName)
                                lblParameterVal.Text = "" & .yPos & "mm"

                            Case "zpos"
                                Call addMarkingData("ActMark", CSng(.yPos), CSng(.zPos), CSng(.Tiefe), _
                                .WkzWinkel, ProcessingParameterTypes.tiZPos, .Wkz.ToString, Color.Lime, "#" & pName)
                                lblParameterVal.Text = "" & .zPos & "mm"

                            Case "vorposoffset"

                                ' The offset is drawn and shown negated, the same as the bare
                                ' "VorPosTiefe" name above.
                                Call addMarkingData("ActMark", CSng(.yPos), CSng(.zPos), -CSng(.NcParam.VorPosOffset), _
                                .WkzWinkel, 1, .Wkz.ToString, Color.MediumTurquoise, "#" & pName)

                                lblParameterVal.Text = -.NcParam.VorPosOffset & "mm"

                            Case "wkzwinkel"

                                Call addMarkingData("ActMark", CSng(.yPos), CSng(.zPos), CSng(.Tiefe), _
                                .WkzWinkel, ProcessingParameterTypes.tiWkzWinkel, .Wkz.ToString, Color.Lime, "#" & pName)

                                lblParameterVal.Text = "" & .WkzWinkel & "°"

                        End Select
                    End If
                End If
                ShowMarkings()

            End With

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the external flag in actBearbData differs from bearbDataFromExtern. When
    ''' both are external, it also returns True if any tool number, depth, position, offset or array
    ''' element differs from actVisual.ExtParamData. The comparison checks fields in order and stops
    ''' at the first difference.
    ''' </summary>
    Private Function checkDataChangeFromExtern(ByVal bearbDataFromExtern As Boolean)
        ' The result is declared as an Object holding a Boolean, and it stays False when the data
        ' is internal on both sides or an exception occurs.
        Dim changed As Object = False
        Try
            With actBearbData

                If Not .bFromExtern = bearbDataFromExtern Then
                    changed = True
                ElseIf bearbDataFromExtern Then
                    'change if state is external

                    If Not .WkzNr = actVisual.ExtParamData.Wkz Then
                        changed = True
                    ElseIf Not .Tiefe = actVisual.ExtParamData.Tiefe Then
                        changed = True
                    ElseIf Not .yPos = actVisual.ExtParamData.yPos Then
                        changed = True
                    ElseIf Not .zPos = actVisual.ExtParamData.zPos Then
                        changed = True
                    ElseIf Not .NcParam.VorPosOffset = actVisual.ExtParamData.NcParam.VorPosOffset Then
                        changed = True
                    Else

                        Dim i As Integer
                        ' The arrays are compared from index 1, and index 0 is not checked. Exit
                        ' Try leaves all loops at the first mismatch with changed already True.
                        For i = 1 To .NcParam.Tiefe.Length - 1
                            If Not .NcParam.Tiefe(i) = actVisual.ExtParamData.NcParam.Tiefe(i) Then
                                changed = True
                                Exit Try
                            End If
                        Next
                        For i = 1 To .NcParam.Param.Length - 1
                            If Not .NcParam.Param(i) = actVisual.ExtParamData.NcParam.Param(i) Then
                                changed = True
                                Exit Try
                            End If
                        Next
                        For i = 1 To .NcParam.VorPosTiefe.Length - 1
                            If Not .NcParam.VorPosTiefe(i) = actVisual.ExtParamData.NcParam.VorPosTiefe(i) Then
                                changed = True
                                Exit Try
                            End If
                        Next
                    End If

                End If
            End With

        Catch ex As Exception 'this is allowed
        End Try
        Return changed

    End Function

    ''' <summary>
    ''' Publishes actBearbData to listeners. Every field is copied into visuActualProcessData while
    ''' Valid is False, Valid is set to setValid only after the copy, and then VisuDataChanged is
    ''' raised. The profile and BNr/Wkz labels update after the event.
    ''' </summary>
    Private Sub writeFeedbackData(Optional ByVal setValid As Boolean = True)
        Try
            Dim act As processingData = actBearbData
            visuActualProcessData.Valid = False
            visuActualProcessData.WkzNr = act.WkzNr
            visuActualProcessData.BNr = act.BNr
            visuActualProcessData.YPos = act.yPos
            visuActualProcessData.ZPos = act.zPos
            visuActualProcessData.Tiefe = act.Tiefe
            visuActualProcessData.SpzWkzNr = act.Wkz
            visuActualProcessData.WkzWinkel = act.WkzWinkel
            visuActualProcessData.WkzLaenge = act.WkzLaenge
            visuActualProcessData.NcParam.Tiefe = act.NcParam.Tiefe
            visuActualProcessData.NcParam.Param = act.NcParam.Param
            visuActualProcessData.NcParam.VorPosTiefe = act.NcParam.VorPosTiefe
            visuActualProcessData.NcParam.VorPosOffset = act.NcParam.VorPosOffset
            visuActualProcessData.Valid = setValid
            RaiseEvent VisuDataChanged(visuActualProcessData)
            lblProfil.Text = act.Profilname
            ' For example, BNr 4 and WkzNr 12 display as "BNr: 4" and "Wkz: 12" on two lines.
            lblBNrData.Text = "BNr: " & act.BNr & vbNewLine & _
                              "Wkz: " & act.WkzNr

            act = Nothing
        Catch ex As Exception 'this is allowed
        End Try
    End Sub

End Class
