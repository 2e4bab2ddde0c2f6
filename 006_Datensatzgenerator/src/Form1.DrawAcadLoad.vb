' Draws the profile geometry from GrafikElementeDataSet onto panDraw and handles the main form's
' start-up, closing and data-entry events for bars (Stabdaten), parts (Teiledaten) and their steel
' rows (Stahldaten) in DataSet1. On each paint, every Profil row with a non-negative colour index
' gets its own pen. The pen's dash pattern comes from a Linien row, found either directly or
' through a Layer row, and the pen is passed to _Draw with the row's coordinates. Drawing is
' scaled to fit the panel using the profile height and width typed into txtInfoHöhe and
' txtInfoBreite. Adding a part needs a current bar and writes a part row followed by a steel row
' keyed to it.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nothing is drawn until _ZeichnenProfil is True. Any exception in the loop ends the paint
    ''' silently, keeping only the rows drawn so far; a height or width text that CSng cannot read
    ''' is one such case.
    ''' </summary>
    Private Sub Draw_ACAD(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panDraw.Paint
        Try
            If _ZeichnenProfil = False Then Exit Sub
            ' e.Graphics returns the same Graphics object on every access, so the quality settings
            ' made through d also apply to the g used for each row. Setting d to Nothing only
            ' drops the local reference.
            Dim d As Graphics = e.Graphics()
            d.SmoothingMode = SmoothingMode.HighSpeed
            d.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
            d.PixelOffsetMode = PixelOffsetMode.HighSpeed
            d.InterpolationMode = InterpolationMode.Low 'Low für schnell
            d.CompositingQuality = CompositingQuality.HighSpeed
            d = Nothing
            ' Scale and origin are recomputed and the transform is reset for every row, so each
            ' row starts from the same coordinate system whatever the previous row left behind.
            For Each L As GrafikElementeDataSet.ProfilRow In GrafikElementeDataSet.Profil
                Dim g As Graphics = e.Graphics()
                Dim fProfilHeight As Single
                Dim fProfilWidth As Single
                ' A height or width of exactly "0" falls back to 100, which avoids a division by
                ' zero below. Any other text is converted with CSng in the current culture.
                If txtInfoHöhe.Text = "0" Then
                    fProfilHeight = 100
                Else
                    fProfilHeight = CSng(txtInfoHöhe.Text)
                End If
                If txtInfoBreite.Text = "0" Then
                    fProfilWidth = 100
                Else
                    fProfilWidth = CSng(txtInfoBreite.Text)
                End If
                Dim fMasstab As Single
                ' Each axis gets the scale that would make the profile fill 80% of the panel, and
                ' the smaller one is used so both dimensions fit. Example: a 400 x 300 panel and a
                ' profile 50 wide and 100 high give fW = 400/50*0.8 = 6.4 and fH = 300/100*0.8 =
                ' 2.4, so fMasstab is 2.4.
                Dim fH As Single = CSng((panDraw.Height / fProfilHeight) * 0.8)
                Dim fW As Single = CSng((panDraw.Width / fProfilWidth) * 0.8)
                If fH > fW Then fMasstab = fW Else fMasstab = fH
                With g
                    .ResetTransform()
                    .PageUnit = GraphicsUnit.Pixel
                    .PageScale = fMasstab 'Größe + Positionierung in der Mitte
                    ' The vertical offset simplifies to fProfilHeight / 0.95 in world units, e.g.
                    ' 105.26 for a height of 100. Because _Draw negates every y value, profile y
                    ' values from 0 to 100 land between 5.26 and 105.26 units below the top. x is
                    ' shifted 10 units to the right.
                    .TranslateTransform(10, panDraw.Size.Height / CSng(panDraw.Height / fProfilHeight * 0.95))
                End With
                ' Rows with a negative colour index are skipped entirely and get no pen.
                If L._62 < 0 Then
                Else
                    ' Channels 0, 1 and 2 of row L._62 in _ACADColour become red, green and blue.
                    ' The width 0.1 is in world units, so the page scale multiplies it just like
                    ' the geometry.
                    Dim p As Pen = New Pen(Color.FromArgb(_ACADColour(L._62, 0), _ACADColour(L._62, 1), _ACADColour(L._62, 2)), 0.1)
                    ' With an empty L._6, the line type is looked up through the Layer row whose
                    ' _2 and _Objekt match the element. Otherwise L._6 selects the Linien row
                    ' directly in the Else branch.
                    If L._6 = String.Empty Then 'ByBlock
                        For Each G4 As GrafikElementeDataSet.LayerRow In GrafikElementeDataSet.Layer
                            'Vergleich statt nach Handle, nach Layervergleichen da in TS immer der POINTER zum originalen Layer steht
                            If L._8 = G4._2 And L._Objekt = G4._Objekt Then
                                ' Every matching Linien row overwrites DashPattern, so when
                                ' several match, the last one in table order decides the pen's
                                ' pattern.
                                For Each G3 As GrafikElementeDataSet.LinienRow In GrafikElementeDataSet.Linien
                                    If G3._2 = G4._6 And G3._Objekt = G4._Objekt Then
                                        If G3._LineRaster <> String.Empty Then
                                            Dim LineRaster() As String = Split(G3._LineRaster, ";")
                                            Dim LineRaster_length As Integer
                                            LineRaster_length = LineRaster.Count - 1
                                            For lrl As Integer = 0 To LineRaster_length
                                                ' DashPattern does not accept zero-length entries,
                                                ' so zeros become a short dash of 0.5, written in
                                                ' the current culture that CSng reads it back in.
                                                If LineRaster(lrl) = "0" Then LineRaster(lrl) = CStr(0.5)
                                            Next
                                            ' Only 2 to 7 entries produce a pattern; a single
                                            ' entry, or more than seven, leaves the pen solid.
                                            ' Example: the raster "5;0;2" becomes 5, 0.5, 2, i.e.
                                            ' dash 5, gap 0.5, dash 2.
                                            Select Case LineRaster.Count
                                                Case 0
                                                Case 1
                                                Case 2
                                                    p.DashPattern = {CSng(LineRaster(0)), CSng(LineRaster(1))}
                                                Case 3
                                                    p.DashPattern = {CSng(LineRaster(0)), CSng(LineRaster(1)), CSng(LineRaster(2))}
                                                Case 4
                                                    p.DashPattern = {CSng(LineRaster(0)), CSng(LineRaster(1)), CSng(LineRaster(2)), CSng(LineRaster(3))}
                                                Case 5
                                                    p.DashPattern = {CSng(LineRaster(0)), CSng(LineRaster(1)), CSng(LineRaster(2)), CSng(LineRaster(3)), CSng(LineRaster(4))}
                                                Case 6
                                                    p.DashPattern = {CSng(LineRaster(0)), CSng(LineRaster(1)), CSng(LineRaster(2)), CSng(LineRaster(3)), CSng(LineRaster(4)), CSng(LineRaster(5))}
                                                Case 7
                                                    p.DashPattern = {CSng(LineRaster(0)), CSng(LineRaster(1)), CSng(LineRaster(2)), CSng(LineRaster(3)), CSng(LineRaster(4)), CSng(LineRaster(5)), CSng(LineRaster(6))}
                                            End Select
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    Else
                        ' Handles the raster the same way as the layer branch, including the
                        ' zero-to-0.5 replacement, but matches on L._6 and the element's _Objekt.
                        ' Again the last matching row wins.
                        For Each L1 As GrafikElementeDataSet.LinienRow In GrafikElementeDataSet.Linien
                            If L1._2 = L._6 And L1._Objekt = L._Objekt Then 'Code = Layername
                                If L1._LineRaster <> String.Empty Then
                                    Dim LineRaster() As String = Split(L1._LineRaster, ";")
                                    Dim LineRaster_length As Integer
                                    LineRaster_length = LineRaster.Count - 1
                                    For lrl As Integer = 0 To LineRaster_length
                                        If LineRaster(lrl) = "0" Then LineRaster(lrl) = CStr(0.5)
                                    Next
                                    Select Case LineRaster.Count
                                        Case 0
                                        Case 1
                                        Case 2
                                            p.DashPattern = {CSng(LineRaster(0)), CSng(LineRaster(1))}
                                        Case 3
                                            p.DashPattern = {CSng(LineRaster(0)), CSng(LineRaster(1)), CSng(LineRaster(2))}
                                        Case 4
                                            p.DashPattern = {CSng(LineRaster(0)), CSng(LineRaster(1)), CSng(LineRaster(2)), CSng(LineRaster(3))}
                                        Case 5
                                            p.DashPattern = {CSng(LineRaster(0)), CSng(LineRaster(1)), CSng(LineRaster(2)), CSng(LineRaster(3)), CSng(LineRaster(4))}
                                        Case 6
                                            p.DashPattern = {CSng(LineRaster(0)), CSng(LineRaster(1)), CSng(LineRaster(2)), CSng(LineRaster(3)), CSng(LineRaster(4)), CSng(LineRaster(5))}
                                        Case 7
                                            p.DashPattern = {CSng(LineRaster(0)), CSng(LineRaster(1)), CSng(LineRaster(2)), CSng(LineRaster(3)), CSng(LineRaster(4)), CSng(LineRaster(5)), CSng(LineRaster(6))}
                                    End Select
                                End If
                            End If
                        Next
                    End If
                    ' A failure while drawing one element is swallowed here so the remaining rows
                    ' are still drawn. The pen is then disposed, since a new one is created for
                    ' every row.
                    Try
                        _Draw(g, L.ElementTyp, L._10, L._11, L._20, L._21, L._40, L._50, L._51, p)
                    Catch ex As Exception
                    End Try
                    p.Dispose()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws one element with y negated, so that upward values in the data point up on screen. An
    ''' unknown ElementTyp draws nothing, and any exception is swallowed.
    ''' </summary>
    Private Sub _Draw(ByRef g As Graphics, ElementTyp As String, _10 As Single, _11 As Single, _20 As Single, _21 As Single, _40 As Single, _50 As Single, _51 As Single, Pen_Line As System.Drawing.Pen)
        Try
            Dim Winkellänge As Single = 0
            Select Case ElementTyp
                Case "Line"
                    ' Lines use (_10, _20) as the start point and (_11, _21) as the end point.
                    g.DrawLine(Pen_Line, _10, -_20, _11, -_21)
                Case "Circle"
                    ' The sweep runs counter-clockwise from _50 to _51 in degrees, wrapping over
                    ' 0. Example: _50 = 350 and _51 = 10 give 360 - 350 + 10 = 20; _50 = 30 and
                    ' _51 = 120 give 90; the pair 360 and 0 gives a full 360.
                    If _51 = 0 And _50 = 360 Then : Winkellänge = 360
                    ElseIf _51 < _50 Then : Winkellänge = 360 - _50 + _51
                    Else : Winkellänge = _51 - _50
                    End If
                    ' The square around the centre (_10, -_20) has side _40, so _40 serves as the
                    ' diameter. GDI+ measures angles clockwise, which on the flipped y axis
                    ' mirrors the data's counter-clockwise angles. The arc therefore starts at 360
                    ' - _51 and sweeps clockwise to 360 - _50. Example: _51 = 120 starts at 240,
                    ' and 90 degrees later reaches 330, which is 360 - 30 for _50 = 30.
                    g.DrawArc(Pen_Line, _10 - _40 / 2, -_20 - _40 / 2, _40, _40, 360 - _51, Winkellänge)
                Case "Arc"
                    If _51 = 0 And _50 = 360 Then : Winkellänge = 360
                    ElseIf _51 < _50 Then : Winkellänge = 360 - _50 + _51
                    Else : Winkellänge = _51 - _50
                    End If
                    ' Arc rows use the same sweep and rectangle as Circle rows.
                    g.DrawArc(Pen_Line, _10 - _40 / 2, -_20 - _40 / 2, _40, _40, 360 - _51, Winkellänge)
                Case "Ellipse"
                    g.DrawEllipse(Pen_Line, _10, -_20, _11, -_21)
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws the same elements as _Draw, mirrored across the vertical axis by negating every x
    ''' value as well as y.
    ''' </summary>
    Private Sub _DrawMirrow(ByRef g As Graphics, ElementTyp As String, _10 As Single, _11 As Single, _20 As Single, _21 As Single, _40 As Single, _50 As Single, _51 As Single, Pen_Line As System.Drawing.Pen)
        Try
            Dim Winkellänge As Single = 0
            Select Case ElementTyp
                Case "Line"
                    g.DrawLine(Pen_Line, -_10, -_20, -_11, -_21)
                Case "Circle"
                    If _51 = 0 And _50 = 360 Then : Winkellänge = 360
                    ElseIf _51 < _50 Then : Winkellänge = 360 - _50 + _51
                    Else : Winkellänge = _51 - _50
                    End If
                    ' Negating both x and y turns a data angle a into a + 180, so the arc starts
                    ' at _50 + 180 and sweeps the same length as in _Draw. Example: _50 = 30 and
                    ' _51 = 120 start at 210 and sweep 90.
                    g.DrawArc(Pen_Line, -_10 - _40 / 2, -_20 - _40 / 2, _40, _40, _50 + 180, Winkellänge)
                Case "Arc"
                    If _51 = 0 And _50 = 360 Then : Winkellänge = 360
                    ElseIf _51 < _50 Then : Winkellänge = 360 - _50 + _51
                    Else : Winkellänge = _51 - _50
                    End If
                    g.DrawArc(Pen_Line, -_10 - _40 / 2, -_20 - _40 / 2, _40, _40, _50 + 180, Winkellänge)
                Case "Ellipse"
                    g.DrawEllipse(Pen_Line, -_10, -_20, -_11, -_21)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the option defaults and the two raw lengths offered (6500 and 6000), and configures the
    ''' binding sources. It then loads the stored settings and runs Winkel_ID_Change before styling
    ''' the grids.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _CopyValid = True
        Me.SetStyle(ControlStyles.StandardDoubleClick, True)
        Me.SetStyle(ControlStyles.StandardClick, True)
        optBabposKeine.Checked = True
        chkAnfangEndeKoppeln.Checked = True
        lstrohlänge.Items.Add("6500")
        lstrohlänge.Items.Add("6000")
        Me.Text = Current_DataSet
        ' Bars are listed by StabOrder, the value cmdprofilhinzufügen assigns as the current
        ' maximum plus 1.
        StabdatenBindingSource.Sort = "StabOrder ASC"
        ' Mono ends the designer's initialisation of a binding source before that of its parent and
        ' then drops the relation given as its DataMember, so it is set again here. (The operations'
        ' relation below the parts can only be set while parts are listed, so under Mono that grid
        ' keeps showing the parts.)
        TeiledatenBindingSource.DataMember = "FK_Stabdaten_Teiledaten"
        ' Mono's BindingSource cannot sort the related part list while no bar is loaded (it finds no
        ' TeilOrder column), so there the parts keep their insertion order.
        Try
            ' An ArgumentException here is the Mono case described above; any other exception
            ' still propagates.
            TeiledatenBindingSource.Sort = "TeilOrder ASC"
        Catch ex As ArgumentException
        End Try
        lstStahl.SelectedIndex = 0
        SpeichernLaden.Settings_laden()
        Winkel_ID_Change(True)
        dgvStabdaten.DefaultCellStyle.ForeColor = Color.Black
        dgvStabdaten.DefaultCellStyle.SelectionForeColor = Color.Black
        dgvBearbeitungen.DefaultCellStyle.ForeColor = Color.Black
        dgvBearbeitungen.DefaultCellStyle.SelectionForeColor = Color.Black
        dgvTeiledaten.DefaultCellStyle.ForeColor = Color.Black
        dgvTeiledaten.DefaultCellStyle.SelectionForeColor = Color.Black

        ' Sets double buffering with all painting in WM_PAINT for the form itself, which reduces
        ' flicker when it repaints.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)

        Dim s As Settings
        s = New Settings
        s._ACADColourLesen()


    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Settings are written before the question and again afterwards. Yes saves the data and keeps
    ''' the form open if SetSpeichern returns False. No closes without saving. Cancel keeps the form
    ''' open and returns before the second write.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Settings_schreiben()
        Dim dialRES As DialogResult
        dialRES = MessageBox.Show("Möchten Sie die Daten speichern?", "Ende", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2)
        If dialRES = Windows.Forms.DialogResult.Yes Then
            Dim isSpeichernOK As Boolean = SetSpeichern()
            If isSpeichernOK = False Then e.Cancel = True
        ElseIf dialRES = Windows.Forms.DialogResult.Cancel Then : e.Cancel = True : Exit Sub
        End If
        Settings_schreiben()
    End Sub

    Private Sub SetSpeichernUnterMenuItem_Click(sender As Object, e As EventArgs) Handles SetSpeichernUnterMenuItem.Click
        SetSpeichern()
    End Sub

    Private Sub SetLadenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetLadenToolStripMenuItem.Click
        SetLaden()
    End Sub

    Private Sub SetLeeren_Click_1(sender As Object, e As EventArgs) Handles SetLeeren.Click
        ' Removes all rows from every table in DataSet1 without asking, including bars, parts and
        ' steel rows.
        DataSet1.Clear()
    End Sub

    Private Sub ButtonStahl_Click(sender As Object, e As EventArgs) Handles cmbStahl.Click
        Dim mStahl As Form2
        If mStahl Is Nothing OrElse mStahl.IsDisposed Then mStahl = New Form2
        If Not Form2_show Then
            mStahl.Show()
            Form2_show = True
        End If

    End Sub

    Private Sub KonfigurationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KonfigurationToolStripMenuItem.Click
        Konfiguration.ShowDialog()
    End Sub

    ''' <summary>
    ''' Handles the start cut, then copies its index to the end-cut list. That raises lstAbGehrung's
    ''' SelectedIndexChanged and so also runs OffCut_Changed. An index the end-cut list cannot take
    ''' is ignored.
    ''' </summary>
    Private Sub lstAnGehrung_changed(sender As Object, e As EventArgs) Handles lstAnGehrung.SelectedIndexChanged
        OnCut_Changed()
        Try
            lstAbGehrung.SelectedIndex = lstAnGehrung.SelectedIndex
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lstAbGehrung_changed(sender As Object, e As EventArgs) Handles lstAbGehrung.SelectedIndexChanged
        OffCut_Changed()
    End Sub

    ''' <summary>
    ''' Each of these four handlers parses its text box on every change with CDbl in the current
    ''' culture. Empty or unreadable text is ignored, so the field keeps its last valid value.
    ''' </summary>
    Sub Kapp_AN() Handles txtkappan.TextChanged
        Try
            KappAn = CDbl(txtkappan.Text)
        Catch ex As Exception

        End Try
    End Sub

    Sub Kapp_AB() Handles txtkappab.TextChanged
        Try
            KappAb = CDbl(txtkappab.Text)
        Catch ex As Exception

        End Try
    End Sub

    Sub AnSchnittWinkel() Handles txtZwischenwinkelAn.TextChanged
        Try
            AnWinkel = CDbl(txtZwischenwinkelAn.Text)

        Catch ex As Exception

        End Try
    End Sub

    Sub AbSchnittWinkel() Handles txtZwischenwinkelAb.TextChanged
        Try
            AbWinkel = CDbl(txtZwischenwinkelAb.Text)

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Adds a bar with the chosen profile name, using the selected raw length, which must be
    ''' numeric, as both Rohlaenge and Restlaenge. An empty profile name adds nothing.
    ''' </summary>
    Private Sub cmdprofilhinzufügen_Click(sender As Object, e As EventArgs) Handles cmdstabhinzufügen.Click
        If lststabeinfügen.Text = "" Then Exit Sub
        Dim dr As DataSet1.StabdatenRow
        dr = DataSet1.Stabdaten.NewStabdatenRow
        dr.Profilname = lststabeinfügen.Text
        dr.Rohlaenge = CDbl(lstrohlänge.Text)
        dr.Restlaenge = CDbl(lstrohlänge.Text)
        If DataSet1.Stabdaten.Count = 0 Then
            dr.StabOrder = 1
        Else
            'sonderabfrage, wegen wenn Textbox leer
            Dim MaxStabOrder As Integer
            Dim _MaxID_success As Boolean = False
            Try
                ' Compute yields DBNull when no StabOrder is positive, which either fails to parse
                ' or throws; in both cases the new bar falls back to order 1. Otherwise the bar
                ' gets the maximum plus 1, e.g. 6 when the existing orders are 1, 2 and 5.
                _MaxID_success = Integer.TryParse(DataSet1.Stabdaten.Compute("MAX(StabOrder)", "StabOrder > 0"), MaxStabOrder)
            Catch ex As Exception
            End Try
            If _MaxID_success Then
                dr.StabOrder = CInt(DataSet1.Stabdaten.Compute("MAX(StabOrder)", "StabOrder > 0")) + 1
            Else
                dr.StabOrder = 1
            End If
        End If
        DataSet1.Stabdaten.Rows.Add(dr)
        ' Selects the new bar in the grid.
        StabdatenBindingSource.MoveLast()
    End Sub

    Private Sub cmdteilhinzufuegen_Click(sender As Object, e As EventArgs) Handles cmdteilhinzufuegen.Click

        ' No part is added while the length is "0" or no bar cell is selected. The part goes to
        ' the bar that is current in StabdatenBindingSource.
        If txtteilelaenge.Text = "0" Or dgvStabdaten.SelectedCells.Count = 0 Then Exit Sub
        Dim MessBoxResult As DialogResult
        ' The warning appears only for the first steel selection, with automatic steel calculation
        ' and a height of "0". Answering No cancels the part.
        If txtInfoHöhe.Text = "0" And lstStahl.SelectedIndex = 0 And optStahlAutoCalc.Checked = True Then
            MessBoxResult = MessageBox.Show("ACHTUNG! Keine Profilhöhe angegeben." & vbNewLine & "Ja - Berechnung mit Profilhöhe ""0"" ." & vbNewLine & "Nein - Teil wird nicht angelegt.", "ACHTUNG!", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If MessBoxResult = Windows.Forms.DialogResult.No Then Exit Sub
        End If
        Dim dr As DataSet1.TeiledatenRow
        dr = DataSet1.Teiledaten.NewTeiledatenRow
        Dim drstab As DataSet1.StabdatenRow = CType(CType(StabdatenBindingSource.Current, DataRowView).Row, DataSet1.StabdatenRow)
        dr.StabID = drstab.StabID
        dr.Laenge = CDbl(txtteilelaenge.Text)
        If offcutid = 0 Then
            dr.OnCutID = 0
        Else
            dr.OnCutID = oncutid
        End If
        If oncutid = 0 Then
            dr.OffCutID = 0
        Else
            dr.OffCutID = offcutid
        End If
        Select Case offcutid
            Case 3, 4, 5
                dr.AnGehrung = 0
            Case Else
                dr.AnGehrung = AnWinkel
        End Select
        Select Case oncutid
            Case 3, 4, 5
                dr.AbGehrung = 0
            Case Else
                dr.AbGehrung = AbWinkel
        End Select
        dr.KappHoeheAnschnitt = KappAn
        dr.KappHoeheAbschnitt = KappAb
        If DataSet1.Teiledaten.Count = 0 Then
            dr.TeilOrder = 1
        Else
            Dim MaxTeileOrder As Integer
            Dim _MaxID_success As Boolean = False
            Try
                ' TeilOrder is the maximum over all parts of all bars plus 1, not per bar. For
                ' example, with parts ordered 1–3 on one bar and 4 on another, the next part on
                ' either bar gets 5.
                _MaxID_success = Integer.TryParse(DataSet1.Teiledaten.Compute("MAX(TeilOrder)", "TeilOrder > 0"), MaxTeileOrder)
            Catch ex As Exception
            End Try
            If _MaxID_success Then
                dr.TeilOrder = CInt(DataSet1.Teiledaten.Compute("MAX(TeilOrder)", "TeilOrder > 0")) + 1
            Else
                dr.TeilOrder = 1
            End If
        End If

        '###########Stahlberechnungen########
        Dim _calcStahl As clsCalcStahl
        _calcStahl = New clsCalcStahl

        ' Stahlberechnung receives the selected steel index, the part length and the steel,
        ' correction, height and overlap text fields, each converted with CDbl, plus the
        ' auto-calculation flag.
        _calcStahl.Stahlberechnung(lstStahl.SelectedIndex, CDbl(txtteilelaenge.Text), CDbl(txtStahllaenge.Text), CDbl(txtStahleinschubtiefe.Text), CDbl(txtKorrTiefe.Text), CDbl(txtInfoHöhe.Text), CDbl(txtInfoUeberschlag.Text), optStahlAutoCalc.Checked)
        ' The part row is added after the steel conversions above, so if one of them throws, no
        ' part is left without a Stahldaten row.
        DataSet1.Teiledaten.Rows.Add(dr)
        Dim drStahl As DataSet1.StahldatenRow
        drStahl = DataSet1.Stahldaten.NewStahldatenRow
        ' The last Teiledaten row is the part just added, so its TeilID links the steel row. The
        ' steel values are taken from VarStahlanwahl, VarStahlNr, VarStahllaenge and
        ' VarStahleinschubtiefe as they stand after the calculation.
        drStahl.TeilID = DataSet1.Teiledaten(DataSet1.Teiledaten.Count - 1).TeilID
        drStahl.Stahlanwahl = VarStahlanwahl
        drStahl.StahlNr = VarStahlNr
        drStahl.Stahllaenge = VarStahllaenge
        drStahl.Stahleinschubtiefe = VarStahleinschubtiefe
        drStahl.StabID = drstab.StabID
        DataSet1.Stahldaten.Rows.Add(drStahl)
        '####################################
        TeiledatenBindingSource.MoveLast()
        ' Selects the new part, then calls RestlaengeBerechnen once the part and its steel row
        ' both exist.
        RestlaengeBerechnen()
    End Sub

End Class
