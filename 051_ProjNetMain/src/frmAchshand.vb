''' <summary>
''' Shows the axes held by cAchs in a read-only grid and maps function keys F1 to F12, through
''' clsFormRes, to jog, start, stop, reset and calibrate commands on the axis in the current row. A
''' press of a jog key records that axis ID in col. When a key is released, a message box is
''' confirmed with OK, Escape is pressed or the form is closed, stopAll stops every recorded axis,
''' which gives hold-to-jog behaviour. A user close only hides the form; any other close reason
''' closes cAchs and both resource helpers. Load binds and styles the grid, then creates resF and
''' resG. The fetch-style events draw the Frg pictures and lock rows according to cAchs.achsVis.
''' </summary>
Friend Class frmAchshand

  ''' <summary>
  ''' Created in the constructor, before Load runs, because Load reads its dataSource and
  ''' dataMember.
  ''' </summary>
  Private cAchs As clsAchshand
  ''' <summary>
  ''' Declared WithEvents so that the errLine, evUserFkt and refresh events of the current instance
  ''' reach the handlers below; Load replaces it each time it runs.
  ''' </summary>
  Private WithEvents resF As clsFormRes
  Private resG As clsGridRes
  ''' <summary>
  ''' IDs of axes started by jog keys, kept until stopAll stops them and clears the list; pressing
  ''' the same axis twice adds it twice, and it is then stopped twice.
  ''' </summary>
  Private col As New Collection
  ''' <summary>
  ''' Cache of Frg pictures keyed by full file path, so each file is read by Image.FromFile once and
  ''' reused on every repaint.
  ''' </summary>
  Private imgFrg As New System.Collections.Generic.Dictionary(Of String, System.Drawing.Image)

  Private Sub frmAchshand_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    Try
      ' A user close is cancelled and turned into a hide, so this instance and its cAchs stay
      ' alive; the grid layout is saved first, and a failed save still lets closeIt run.
      If e.CloseReason = CloseReason.UserClosing Then
        e.Cancel = True
        Try
          resG.Save()
        Catch ex As Exception
        End Try
        closeIt()
        Return
      End If
    Catch ex As Exception
    End Try
    ' Reached only for other close reasons, such as application shutdown, where cAchs and then the
    ' helpers are really closed.
    Try
      If Not cAchs Is Nothing Then
        cAchs.close()
        cAchs = Nothing
      End If

    Catch ex As Exception
    End Try
    Try
      resG.close()
      resF.close()
    Catch ex As Exception
    End Try
  End Sub
  Private Sub frmAchshand_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    Try
      ' Escape acts like the Ende key: it stops jogged axes and hides the form.
      If e.KeyCode = Keys.Escape Then
        e.Handled = True

        closeIt()

      End If
    Catch ex As Exception
    End Try
  End Sub

  Private Sub frmAchshand_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      ' Load can run more than once, so earlier helpers are closed before new ones are built.
      If (resG IsNot Nothing) Then
        resG.close()
        resG = Nothing
      End If
      If resF IsNot Nothing Then
        resF.close()
        resF = Nothing
      End If
      ' Binding must come before the column lookups by name below; an unknown column name throws,
      ' and the outer Catch then skips the rest of the setup, including resF and the function
      ' keys.
      grid.DataSource = cAchs.dataSource
      grid.DataMember = cAchs.dataMember
      grid.Rebind(False)
      grid.MultiLineExtendColumns()
      grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
      grid.BackColor = Color.FloralWhite
      grid.BorderStyle = BorderStyle.None

      grid.BackColor = MainBackColor

      grid.CaptionStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
      grid.CaptionStyle.BackColor = Color.DarkRed
      grid.CaptionStyle.BackColor2 = Color.Blue
      grid.CaptionStyle.ForeColor = Color.White
      grid.CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised

      grid.Splits(0).CaptionStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
      grid.Splits(0).CaptionStyle.BackColor = Color.LightBlue
      grid.Splits(0).CaptionStyle.BackColor2 = Color.WhiteSmoke
      grid.Splits(0).CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
      grid.Splits(0).CaptionStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center


      grid.Splits(0).HeadingStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
      grid.Splits(0).HeadingStyle.BackColor = Color.Cyan
      grid.Splits(0).HeadingStyle.BackColor2 = Color.White
      grid.Splits(0).HeadingStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
      grid.Splits(0).HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

      grid.Style.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
      grid.Style.BackColor = Color.WhiteSmoke
      grid.Style.BackColor2 = Color.White

      'Width
      grid.Splits(0).DisplayColumns("Achs-ID").Width = 42
      ' MinWidth equal to Width stops users from narrowing the column below these pixel sizes.
      grid.Splits(0).DisplayColumns("Achs-ID").MinWidth = 42
      grid.Splits(0).DisplayColumns("Achs-ID").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far


      grid.Splits(0).DisplayColumns("Achs-Bezeichnung").Width = 600
      grid.Splits(0).DisplayColumns("Achs-Bezeichnung").MinWidth = 600

      grid.Splits(0).DisplayColumns("Istwert").Width = 150
      grid.Splits(0).DisplayColumns("Istwert").MinWidth = 150
      grid.Splits(0).DisplayColumns("Istwert").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far

      grid.Splits(0).DisplayColumns("Sollwert").Width = 150
      grid.Splits(0).DisplayColumns("Sollwert").MinWidth = 150
      grid.Splits(0).DisplayColumns("Sollwert").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far

      grid.Splits(0).DisplayColumns("Fehler").Width = 60
      grid.Splits(0).DisplayColumns("Fehler").MinWidth = 60
      grid.Splits(0).DisplayColumns("Fehler").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far

      grid.Splits(0).DisplayColumns("Frg").Width = 60
      grid.Splits(0).DisplayColumns("Frg").MinWidth = 60
      grid.Splits(0).DisplayColumns("Frg").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
      ' FetchStyle makes the grid raise FetchCellStyle for Frg cells, where the release picture is
      ' chosen.
      grid.Splits(0).DisplayColumns("Frg").FetchStyle = True

      grid.Splits(0).DisplayColumns("Override").Width = 60
      grid.Splits(0).DisplayColumns("Override").MinWidth = 60
      grid.Splits(0).DisplayColumns("Override").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far

      grid.Splits(0).DisplayColumns("Mod-Istwert").Width = 150
      grid.Splits(0).DisplayColumns("Mod-Istwert").MinWidth = 150
      grid.Splits(0).DisplayColumns("Mod-Istwert").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far

      grid.Splits(0).DisplayColumns("Min").Width = 150
      grid.Splits(0).DisplayColumns("Min").MinWidth = 150
      grid.Splits(0).DisplayColumns("Min").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far

      grid.Splits(0).DisplayColumns("Max").Width = 150
      grid.Splits(0).DisplayColumns("Max").MinWidth = 150
      grid.Splits(0).DisplayColumns("Max").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far

      grid.RowHeight = 21

      ' resF must exist first because resG is built on it; both use the key "Achshand" in the
      ' "System" area.
      resF = New clsFormRes(Me, "Achshand", "System", Panel1, Nothing, False, Nothing, "", True, 1)
      resG = New clsGridRes(resF, Me, grid, "Achshand", "System", True, True)

      grid.Splits(0).Caption = ""
      lblSPS.Visible = False
      ' The split caption is cleared, and the grid caption text is taken from resG.
      grid.Caption = resG.GetCaptionText("Achs-Hand")

      ' Every column starts locked; grid_FetchRowStyle can unlock single rows again.
      For Each d As C1.Win.C1TrueDBGrid.C1DisplayColumn In grid.Splits(0).DisplayColumns
        d.Locked = True
      Next
      ' Without FetchRowStyles, grid_FetchRowStyle would not be raised.
      grid.FetchRowStyles = True
      grid.AllowColMove = False

      ' Every key uses function name "Achs-Hand" with a sub name that resF_evUserFkt switches on;
      ' F7, F10 and F11 are left unassigned.
      resF.setFktButtonText(Keys.F1, 0, "", getImageDef("AchsMinFast", ""), "Achs-Hand", "startAchseMinFast", True)
      resF.setFktButtonText(Keys.F2, 0, "", getImageDef("AchsMinSlow", ""), "Achs-Hand", "startAchseMinSlow", True)
      resF.setFktButtonText(Keys.F3, 0, "", getImageDef("AchsMaxSlow", ""), "Achs-Hand", "startAchseMaxSlow", True)
      resF.setFktButtonText(Keys.F4, 0, "", getImageDef("AchsMaxFast", ""), "Achs-Hand", "startAchseMaxFast", True)
      resF.setFktButtonText(Keys.F5, 0, "Sollwert", getImageDef("AchsStart", ""), "Achs-Hand", "startAchseSollw", True)
      resF.setFktButtonText(Keys.F6, 0, "", getImageDef("AchsStop", ""), "Achs-Hand", "stopAchse", True)
      resF.setFktButtonText(Keys.F8, 0, "Reset", getImageDef("AchsReset", ""), "Achs-Hand", "resetAchse", True)
      resF.setFktButtonText(Keys.F9, 0, "Eichen", getImageDef("AchsEichen", ""), "Achs-Hand", "eicheAchse", True)
      resF.setFktButtonText(Keys.F12, 0, "", getImageDef("Ende", ""), "Achs-Hand", "Ende", True)

    Catch ex As Exception
    End Try
    ' Kept in its own Try so the flag is set even when the styling above failed.
    Try
      cAchs.readBez = True
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' cAchs receives this form and must be ready before Load binds the grid.
  ''' </summary>
  Public Sub New()
    MyBase.New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    cAchs = New clsAchshand(Me)

  End Sub
  Private Sub frmAchshand_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    Try
    Catch ex As Exception
    End Try
  End Sub


  ''' <summary>
  ''' Colours are applied in their own Try, so a colour failure still lets the text update.
  ''' </summary>
  Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles resF.errLine
    Try
      lblSPS.BackColor = e.backColor
      lblSPS.ForeColor = e.foreColor
    Catch ex As Exception

    End Try
    Try
      ' With an area the label shows "area => text"; with no area an empty text hides the label,
      ' and any other text is shown alone.
      If e.bereich <> "" Then
        lblSPS.Text = e.bereich & " => " & e.meldetext
        lblSPS.Visible = True
      Else
        If e.meldetext = "" Then
          lblSPS.Visible = False
        Else
          lblSPS.Text = e.meldetext
          lblSPS.Visible = True
        End If
      End If


    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Handles both presses and releases: an OK message-box result or a released button stops all
  ''' jogged axes and returns. Releasing the Ende key also hides the form, while pressing it does
  ''' nothing.
  ''' </summary>
  Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles resF.evUserFkt
    Try
      If e.msgBoxResult = MsgBoxResult.Ok Then
        stopAll()
        Return
      End If
      If e.buttonUp Then
        stopAll()
        If e.fktName = "Achs-Hand" Then
          If e.subFktName = "Ende" Then
            closeIt()
          End If
        End If
        Return
      End If
    Catch ex As Exception

    End Try
    Try
      ' Each command reads the Achs-ID of the current row and does nothing when it is 0. The cAchs
      ' methods receive no ID, so aID only guards the call and, for the four jog commands, feeds
      ' col. An empty cell fails the Integer conversion, and the outer Catch then drops the
      ' command.
      If e.fktName = "Achs-Hand" Then

        Select Case e.subFktName
          Case "eicheAchse"
            Dim aID As Integer = 0
            aID = CType(grid(grid.Row, grid.Splits(0).DisplayColumns.IndexOf(grid.Columns("Achs-ID"))), Integer)
            If aID = 0 Then Return
            cAchs.AchsEichen()
          Case "resetAchse"
            Dim aID As Integer = 0
            aID = CType(grid(grid.Row, grid.Splits(0).DisplayColumns.IndexOf(grid.Columns("Achs-ID"))), Integer)
            If aID = 0 Then Return
            cAchs.AchsReset()
          Case "stopAchse"
            Dim aID As Integer = 0
            aID = CType(grid(grid.Row, grid.Splits(0).DisplayColumns.IndexOf(grid.Columns("Achs-ID"))), Integer)
            If aID = 0 Then Return
            cAchs.AchsStop()
          Case "startAchseSollw"
            Dim aID As Integer = 0
            aID = CType(grid(grid.Row, grid.Splits(0).DisplayColumns.IndexOf(grid.Columns("Achs-ID"))), Integer)
            If aID = 0 Then Return
            cAchs.AchsStart()
          Case "startAchseMinSlow"
            Dim aID As Integer = 0
            aID = CType(grid(grid.Row, grid.Splits(0).DisplayColumns.IndexOf(grid.Columns("Achs-ID"))), Integer)
            If aID = 0 Then Return
            ' Jog starts are recorded so that releasing the key stops the axis; start to setpoint,
            ' stop, reset and calibrate are not recorded.
            cAchs.AchsHandStartMinSlow()
            col.Add(aID)
          Case "startAchseMinFast"
            Dim aID As Integer = 0
            aID = CType(grid(grid.Row, grid.Splits(0).DisplayColumns.IndexOf(grid.Columns("Achs-ID"))), Integer)
            If aID = 0 Then Return
            cAchs.AchsHandStartMinFast()
            col.Add(aID)
          Case "startAchseMaxSlow"
            Dim aID As Integer = 0
            aID = CType(grid(grid.Row, grid.Splits(0).DisplayColumns.IndexOf(grid.Columns("Achs-ID"))), Integer)
            If aID = 0 Then Return
            cAchs.AchsHandStartMaxSlow()
            col.Add(aID)
          Case "startAchseMaxFast"
            Dim aID As Integer = 0
            aID = CType(grid(grid.Row, grid.Splits(0).DisplayColumns.IndexOf(grid.Columns("Achs-ID"))), Integer)
            If aID = 0 Then Return
            cAchs.AchsHandStartMaxFast()
            col.Add(aID)
          Case "Show"

          Case "Ende"
        End Select


      End If
    Catch ex As Exception

    End Try
  End Sub
  Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
    Try
      closeIt()
    Catch ex As Exception

    End Try
  End Sub

  Private Sub grid_FetchCellStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle
    Try
      Dim bldNo As String = ""
      Dim fInfo As String
      Dim nFrg As Integer

      ' Each time the event fires, the fetched column's width is set to the row height, 21.
      e.Column.Width = grid.RowHeight

      ' Example: a cell value of 3 gives "Freigabe3", which is first looked up as
      ' appPath\Bilder\Achshand\Freigabe3.png and otherwise in imgHand.
      If e.Column.DataColumn.DataField = "Frg" Then
        Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
        col = grid.Splits(0).DisplayColumns.Item(e.Col)
        ' Non-numeric text makes CInt throw, and the outer Catch leaves the default cell style.
        nFrg = CInt(col.DataColumn.CellText(e.Row))
        fInfo = "Freigabe" & nFrg
        e.CellStyle.ResetBackgroundImage()
        ' The "Leer" foreground picture with PictureOnly keeps the cell text from being drawn over
        ' the background picture.
        e.CellStyle.ForegroundImage = fRefresh.imgHand.Images("Leer")
        e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.PictureOnly
        e.CellStyle.BackgroundPictureDrawMode = C1.Win.C1TrueDBGrid.BackgroundPictureDrawModeEnum.Stretch
        Try
          bldNo = appPath & "\Bilder\Achshand\" & fInfo & ".png"
          If System.IO.File.Exists(bldNo) Then
            Try
              Dim img As System.Drawing.Image = Nothing
              If Not imgFrg.TryGetValue(bldNo, img) Then
                img = System.Drawing.Image.FromFile(bldNo)
                imgFrg(bldNo) = img
              End If
              e.CellStyle.BackgroundImage = img
            Catch ex As Exception
            End Try
          Else
            Try
              If fRefresh.imgHand.Images.ContainsKey(fInfo) Then
                e.CellStyle.BackgroundImage = fRefresh.imgHand.Images(fInfo)
              Else
                e.CellStyle.BackgroundImage = fRefresh.imgHand.Images("Freigabe0")
              End If
            Catch ex As Exception
            End Try
          End If
        Catch ex As Exception
        End Try
      End If


    Catch ex As Exception

    End Try
  End Sub

  Private Sub grid_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles grid.FetchRowStyle
    Dim nSichtbar As Integer

    Try
      nSichtbar = 0
      ' If achsVis throws, nSichtbar becomes 2, so the row ends up unlocked.
      nSichtbar = cAchs.achsVis(e.Row)

    Catch ex As Exception
      nSichtbar = 2
    End Try
    Try
      Select Case nSichtbar
        ' Values 0 and 1 lock the row; any other value unlocks it.
        Case 0
          e.CellStyle.Locked = True
        Case 1
          e.CellStyle.Locked = True
        Case Else
          e.CellStyle.Locked = False
      End Select
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Stops each recorded axis through the AchsStop overload that takes an ID, then clears the list
  ''' so a later release does not send the stops again. An exception inside the loop skips the
  ''' Clear, and the caller catches it.
  ''' </summary>
  Private Sub stopAll()
    If col.Count > 0 Then
      For Each id As Short In col
        cAchs.AchsStop(id)
      Next
      col.Clear()
    End If
  End Sub
  ''' <summary>
  ''' Stopping comes before hiding, and each step has its own Try, so the form still hides if a stop
  ''' throws.
  ''' </summary>
  Private Sub closeIt()
    Try
      stopAll()
    Catch ex As Exception

    End Try
    Try
      Me.Hide()
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Both refresh events set the same readBez flag that Load sets at its end.
  ''' </summary>
  Private Sub resF_refreshForm() Handles resF.refreshForm
    Try
      cAchs.readBez = True
    Catch ex As Exception
    End Try
  End Sub

  Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
    Try
      cAchs.readBez = True
    Catch ex As Exception
    End Try
  End Sub
End Class
