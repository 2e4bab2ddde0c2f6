Imports System.Data.OleDb


Partial Public Class ctrlProfilDXFVisu
    Inherits System.Windows.Forms.UserControl


    '[w]: Object-Variable


    '[w]: Interne Modul-Variable 

    '_______________________________________________________________________


    ''' <summary>
    ''' Funktion reicht die Anfrage weiter an den eigentlich konvertierungs Methode weitet
    ''' </summary>
    ''' <param name="cpyTrgPath">kompl. Pfadangabe, in welchen Ordner die Konvertierung geschrieben werden sollen</param>
    ''' <param name="profile">Profilname[n], zu welchen die DXF Data konvertiert werden sollen</param>
    ''' <returns>0=fehlerhaft ausgeführt, 1=erfolgreich ausgeführt, 1002=Fehler mit Profilen, 1010=Visuquelle nicht initialisiert</returns>
    Public Function CopyAndConvert(ByVal cpySrcPath As String, ByVal cpyTrgPath As String, ByVal profile As String(), _
                                   Optional ByVal cpyExtension As String = "DXF", Optional ByVal cnvPicWidth As Integer = CNV_PICWIDTH, _
                                   Optional ByVal cnvPicHeight As Integer = CNV_PICHEIGHT) As Integer
        ' Stays 0 when the target folder does not exist or ConvertDxfProfil returns False. 1003
        ' means a conversion is already running, and any exception gives 1000.
        Dim running As Integer = 0                                  'interner Rückgabewert der Funktion, zunächst alles als fehlerhaft ausgeführt angenommen

        Try

            getDisplayDataSettings()                                'Daten von ini-Datei Lesen

            ' A zero selection means the display settings were not loaded, so nothing is converted
            ' and 1010 is returned.
            If iConfigDataSelection <> 0 Then
                                                                    'Sicherstellen, dass Quelle und Ziel Pfadangaben dem kompletten Pfadstring übergeben wurde
                If cpySrcPath.Trim.Length > 0 Then                      '...Rohdaten darzustellender Profile
                    ' A non-empty argument wins. Otherwise the path read by getDisplayDataSettings
                    ' is used.
                    cpySrcPath = cpySrcPath.Trim
                Else
                    cpySrcPath = sDxfPath.Trim
                End If

                If cpyTrgPath.Trim.Length > 0 Then                      '...Ausdruck Konvertierung
                    cpyTrgPath = cpyTrgPath.Trim
                Else
                    cpyTrgPath = sCvDxfPath
                End If

                                                                    'Sicherstellen, dass alle Daten zur Verfügung stehen
                If cpySrcPath.Trim.Length > 0 AndAlso cpyTrgPath.Trim.Length > 0 Then
                                                                    'Daten vorhanden, dürfen nur bearbeitet werden, falls kein anderer run läuft
                    If Not ConvertDxfProfil_Runs Then
                                                                    'alles hergerichtet und startklar
                        If Not profile Is Nothing AndAlso profile.GetLength(0) > 0 Then

                            ' The trailing backslash is added only after the emptiness check, so
                            ' the converter can append file names directly to both folders.
                            If Not cpySrcPath.EndsWith("\") Then cpySrcPath &= "\"
                            If Not cpyTrgPath.EndsWith("\") Then cpyTrgPath &= "\"

                                                                'Sicherstellen, dass der Ziel-Pfad existiert
                            If IO.Directory.Exists(cpyTrgPath) Then

                                                                'Konvertierung nach EndOfProcess_Event übergeben .............
                                If ConvertDxfProfil(cpySrcPath, profile, cpyTrgPath, cpyExtension, cnvPicWidth, cnvPicHeight, False, False) Then
                                    running = 1
                                End If
                            End If
                        Else
                            running = 1002
                        End If
                    Else
                        running = 1003
                    End If
                Else
                    running = 1002
                End If
            Else
                running = 1010
            End If

        Catch
            running = 1000
        End Try

        Return running
    End Function


    ''' <summary>
    ''' Funktion startet den konvertierungsprozess. Hierbei werden alle Profile, die kein SvgDxf-File gefiunden werden, konvertiert.
    ''' Hierbei wird jedoch nich das Original Dxf File, sondern automatisch das EntifyDxf-File, bzw. das im ExternProzess erneut angepasste ModifiedEntifyDxf-File herangezogen 
    ''' </summary>
    ''' <param name="cpyExtension">Dateityp, in welchen die Daten konvertiert werden sollen(DXF, SVG)</param>
    ''' <returns>0=fehlerhaft ausgeführt, 1=erfolgreich ausgeführt, 1002=Fehler mit Profilen, 1010=Visuquelle nicht initialisiert</returns>
    Public Function CopyAndConvert(Optional ByVal cpyExtension As String = "DXF", Optional ByVal cnvPicWidth As Integer = CNV_PICWIDTH, _
                                   Optional ByVal cnvPicHeight As Integer = CNV_PICHEIGHT) As Integer

        Dim running As Integer = 0                                  'interner Rückgabewert der Funktion, zunächst alles als fehlerhaft ausgeführt angenommen

        Dim dbDxfConnection As New OleDbConnection
        Dim dbDxfCommand As New OleDbCommand

        Try
            Dim actReader As OleDbDataReader
            Dim profils As String() = Nothing, cntr As Integer = 0

            ' The array starts with one element. The read loop fills index 0 first and then grows
            ' the array by one slot per row.
            ReDim profils(0)

            ' Unlike the other overloads, this one passes True when it reloads the settings.
            getDisplayDataSettings(True)                            'Daten von ini-Datei Lesen

            If iConfigDataSelection <> 0 Then
                If sDxfPath.Trim.Length > 0 AndAlso sCvDxfPath.Trim.Length > 0 Then
                    If Not ConvertDxfProfil_Runs() Then
                        ' The profile list comes from the Profilliste table of the database named
                        ' in the connection string.
                        dbDxfConnection.ConnectionString = sDBConnectionString      'Verbindung mit Mux-Access File herstellen
                        dbDxfConnection.Open()
                        dbDxfCommand.Connection = dbDxfConnection                   'Initialisierung von Verbindgung etc. für Readerfunktion

                        dbDxfCommand.CommandText = "Select Profilname From Profilliste" 'Objekt initialisieren
                        actReader = dbDxfCommand.ExecuteReader
                        If actReader.HasRows Then
                            While actReader.Read
                                ' ReDim Preserve copies the whole array on each row. That is
                                ' acceptable only while the profile list stays short.
                                ReDim Preserve profils(cntr)
                                profils(cntr) = CStr(actReader("Profilname"))
                                cntr += 1
                            End While

                            actReader.Close()
                        End If

                        ' The connection is closed before the conversion starts, so the database
                        ' is not held open while the converter runs.
                        dbDxfConnection.Close()

                        If Not profils Is Nothing AndAlso cntr > 0 Then
                            ' This overload uses the stored paths as they are, with no trimming
                            ' and no trailing backslash added.
                            If IO.Directory.Exists(sCvDxfPath) Then
                                If ConvertDxfProfil(sDxfPath, profils, sCvDxfPath, cpyExtension, cnvPicWidth, cnvPicHeight, False, False) Then
                                    'alles job tuffer, konvertierung nach EndOfProcess_Event übergeben .............
                                    running = 1
                                End If
                            End If
                        Else
                            running = 1002
                        End If
                    Else
                        running = 1003
                    End If
                Else
                    running = 1002
                End If
            Else
                running = 1010
            End If

        Catch
            running = 1000
        Finally
            dbDxfCommand.Dispose()
            dbDxfConnection.Dispose()
        End Try

        Return running
    End Function


    ''' <summary>
    ''' Funktion nutzt Übergabeparameter, um von dort aus zu konvertieren
    ''' </summary>
    ''' <param name="profile">Profilname[n], zu welchen die DXF Data konvertiert werden sollen</param>
    ''' <returns>0=fehlerhaft ausgeführt, 1=erfolgreich ausgeführt, 1002=Fehler mit Profilen, 1010=Visuquelle nicht initialisiert</returns>
    Public Function CopyAndConvert(ByVal profile As String(), Optional ByVal cpyExtension As String = "DXF", _
                                                          Optional ByVal cnvPicWidth As Integer = CNV_PICWIDTH, _
                                                          Optional ByVal cnvPicHeight As Integer = CNV_PICHEIGHT) As Integer
        Dim running As Integer = 0                                  'interner Rückgabewert der Funktion, zunächst alles als fehlerhaft ausgeführt angenommen

        Try
            getDisplayDataSettings()                                'Daten von ini-Datei Lesen

            ' With no configuration selected, this overload has no else branch and returns 0, not
            ' 1010.
            If iConfigDataSelection <> 0 Then
                                                                    'Daten vorhanden, dürfen nur bearbeitet werden, falls kein anderer run läuft
                If Not ConvertDxfProfil_Runs() Then
                                                                    'alles hergerichtet und startklar
                    If Not profile Is Nothing AndAlso profile.GetLength(0) > 0 Then
                        ' This uses the stored source and target folders, so the result depends on
                        ' the last getDisplayDataSettings call.
                        If IO.Directory.Exists(sCvDxfPath) Then
                            If ConvertDxfProfil(sDxfPath, profile, sCvDxfPath, cpyExtension, cnvPicWidth, cnvPicHeight, False, False) Then
                                'alles job tuffer, konvertierung nach EndOfProcess_Event übergeben .............
                                running = 1
                            End If
                        End If
                    Else
                        running = 1002
                    End If
                Else
                    running = 1003
                End If
            End If

        Catch
            running = 1000
        End Try

        Return running
    End Function


    ''' <summary>
    ''' Funktion prüft, ob aktuell der Konvertierungsprozess läuft(true) oder eingestellt/fertig gestellt ist (false)
    ''' </summary>
    Public Function CopyAndConvertRuns() As Boolean
        Return ConvertDxfProfil_Runs()
    End Function


    ''' <summary>
    ''' Funktion beeinflusst den laufenden Konvertierungsprozess (Finale Anhalten des Compiler/Converter-Prozesses)
    ''' </summary>
    Public Sub CopyAndConvertCancel()
        ConvertDxfProfil_Cancel()
    End Sub


    ''' <summary>
    ''' Funktion abfragen des Spiegelstatus bzw. setzen (true/false)
    ''' </summary>
    ''' <returns>aktueller Status des Mirror-Wertes</returns>
    Public Function StateMirror(Optional ByVal setVal As Object = Nothing) As Boolean
        ' The state is read before any change, so when setVal is given the caller receives the
        ' previous mirror state.
        Dim retVal As Boolean = Toggle_VisuMirror(2, False)

        Try

            If Not setVal Is Nothing Then
                'setzen
                setCntToggleMirrorPic(Toggle_VisuMirror(1, Convert.ToBoolean(setVal)))
                ' The mirror change is only shown after the control is redrawn.
                Refresh()

                'siehe auch direkten Funktionsbefehl in "cntItem_ToggleView_Click"
            End If

        Catch
        End Try
        Return retVal
    End Function


    ''' <summary>
    ''' Funktion abfragen des BackgroundGrid-Status bzw. setzen (true/false)
    ''' </summary>
    ''' <param name="setVal">wenn angegeben oder nicht null => soll der Status entsprehcnd gesetzt werden</param>
    ''' <returns>aktueller Status des ShowGridStatus-Wertes</returns>
    Public Function StateBackgroundGrid(Optional ByVal setVal As Object = Nothing) As Boolean
        ' This is captured before the change, so a set call returns the old grid state.
        Dim retVal As Boolean = actVisual.bShowGrid

        Try
            If Not setVal Is Nothing Then
                ' When no profile is shown, the set request is silently ignored and the old state
                ' is returned.
                If actVisual.PrfName.Length > 0 Then
                    'setzen
                    actVisual.bShowGrid = Convert.ToBoolean(setVal)
                    Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, False, Nothing)
                    setCntToggleBackgroundPic(actVisual.bShowGrid)

                    'siehe auch direkten Funktionsbefehl in "cntItem_ToggleGrid_Click"
                End If
            End If

        Catch
        End Try
        Return retVal
    End Function


    ''' <summary>
    ''' Funktion lößt die Lade der Daten aus Config, Datenbank aus
    ''' </summary>
    Public Sub LoadSettingsForVisu()
        getDisplayDataSettings(True)
    End Sub


    '_______________________________________________________________________________________
    Private Sub ToggleGridView()
        Try
            With actVisual
                If .PrfName.Length > 0 Then

                    'neuen Status des Visu_Background-Grid speichern, falls das Profil noch einmal neu geladen werden müsste
                    .bShowGrid = Not .bShowGrid
                    ' The timer replaces actVisual with a clone of actLoading. The flag is copied
                    ' there too so that a later clone keeps the chosen grid state.
                    actLoading.bShowGrid = .bShowGrid
                    Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, False, Nothing)

                    setCntToggleBackgroundPic(.bShowGrid)

                    'siehe auch direkten Funktionsbefehl
                End If
            End With

        Catch
        End Try
    End Sub


    Private Sub ToggleSafetyAreaView()
        Try
            With actVisual
                If .PrfName.Length > 0 Then

                    .bShowSafetyArea = Not .bShowSafetyArea
                    ' The flag is kept in actLoading for the same reason as the grid flag, so a
                    ' later reload does not drop it.
                    actLoading.bShowSafetyArea = .bShowSafetyArea
                    Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, False, Nothing)

                    setCntToggleBackgroundPic(.bShowGrid)
                End If
            End With

        Catch
        End Try
    End Sub


    Private Sub MirrorProfil()
        Try
            ' Mode 0 is the toggle call. It is the same call used by the context menu entry.
            setCntToggleMirrorPic(Toggle_VisuMirror(0, False))
            Refresh()

        Catch
        End Try
    End Sub


    'Bewegt das Profil so, dass der MouseKlick Ort in die Mitte der Visu bewegt wird 
    Private Sub CenterProfilToPoint(ByVal p As Point)
        Try
            mousePoint.OnVisuInPixel = getMousePointOnVisu(p)           ' Function checkt selbst, ob der Punkt innerhalb der Visu liegt
            ' This is the offset of the clicked point from the picture centre. With a width of 400
            ' and a click at X 300, dX is 100.
            mousePoint.dX = mousePoint.OnVisuInPixel.X - picVisuDxf.Width / 2
            mousePoint.dY = mousePoint.OnVisuInPixel.Y - picVisuDxf.Height / 2

            'Zoom auf + = 2 um dann die Position zur Mitte zu verschieben + zoomen
            ZoomView(2)

            'Cursor-Koordinaten auf vecotor Shift anpassen,-> Zoom ausgleichen
            System.Windows.Forms.Cursor.Position = New Point(CInt(p.X - mousePoint.dX), CInt(p.Y - mousePoint.dY))

        Catch
        End Try
    End Sub


    'übergebene Positionen 1=Startposition Profile-Center, 2=aktuelle Bewegung Mouse-Pointer 
    'daraus wird dann "Vector-Shift" erzeugt 
    ''' <summary>
    ''' Funktion verschiebt das Profil anhand von Mouseklick, und Verlagerung in angestrebtem Point (Mouse) 
    ''' </summary>
    ''' <param name="srcPoint">aktueller Point Pixel auf Visu-Bereich</param>
    ''' <param name="srcPointMM">mm Wert von Pixelbasiertem Wert</param>
    Private Sub MoveProfilToDeltaPoint(ByVal srcPoint As Point, ByVal srcPointMM As PointMillimeter)
        Try
            ' The millimetre position under the cursor is taken with the current zoom, before any
            ' shift is applied.
            Dim tmpMMAtMovePosi As PointMillimeter = Get_MetricCoordinates(srcPoint)

            'Differenz zwischen Start und Move-Punkt berechnen
            mousePoint.dX = MillimetersToPixels(srcPointMM.X - tmpMMAtMovePosi.X, 192.0F)
            ' Unlike X, the Y difference is negated before it is used as a pixel shift.
            mousePoint.dY = (-MillimetersToPixels(srcPointMM.Y - tmpMMAtMovePosi.Y, 192.0F))

            'zB: Profil zentrieren => aktuellen Point auch als OnVisuInPixel speichern
            mousePoint.OnVisuInPixel = srcPoint

            '-----------------------------------------------------------------
            'Align new MD-Position and store at RefDataArea
            profilPic.dxfData.RefData.actDotShift = mousePoint

            Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, False, Nothing)
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Funktion zum zoomen des Profils
    ''' </summary>
    ''' <param name="zoomDir">Zoomrichtung bzw. Zoommodus</param>
    Private Sub ZoomView(ByVal zoomDir As Integer)
        Try
            ' Without a loaded file every zoom request is ignored, including the reset.
            If Not profilPic.filename Is Nothing AndAlso profilPic.filename.Length > 0 Then
                Select Case zoomDir
                    Case 1  'Reinzoomen
                        ' The zoom is kept roughly between -0.95 and 0.95. For example, 0.85 steps
                        ' to 0.90, and then no further steps are allowed.
                        If profilPic.dxfData.RefData.actZoom < 0.9 Then
                            profilPic.dxfData.RefData.actZoom += 0.05
                        End If
                        Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, False, Nothing)

                    Case -1 'Rauszoomen
                        If profilPic.dxfData.RefData.actZoom > -0.9 Then
                            profilPic.dxfData.RefData.actZoom -= 0.05
                        End If
                        Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, False, Nothing)

                    ' Cases 2 and 3 do not change actZoom. They only apply the offset stored in
                    ' mousePoint and redraw.
                    Case Is = 2 'zoom + = position einrücken in Mitte der Visu in PlusRichtung
                        'zoommen & gleichzeitig das alte Profil an die übergebene Position zentrieren 
                        profilPic.dxfData.RefData.actDotShift = mousePoint
                        Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, False, Nothing)

                    Case 3 'zoom - = position einrücken in Mitte der Visu in MinusRichtung
                        'zoommen & gleichzeitig das alte Profil an die übergebene Position zentrieren
                        profilPic.dxfData.RefData.actDotShift = mousePoint
                        Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, False, Nothing)

                    Case Is = 10    'aus Mouse Wheel zoom + = zoom & realign new Focus Pos
                        ' The cursor position and its millimetre value are taken before the zoom
                        ' changes, so the same drawing point can be moved back under the cursor
                        ' afterwards.
                        Dim tmpMousePoint As Point = getMousePointOnVisu(Control.MousePosition)             'store tmp Mouse Point
                        Dim tmpMMAtMouseWheelPos As PointMillimeter = Get_MetricCoordinates(tmpMousePoint)  'tmp shift in Mousezeiger richtung

                        If profilPic.dxfData.RefData.actZoom < 0.9 Then
                            profilPic.dxfData.RefData.actZoom += 0.05
                        End If
                        Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, False, Nothing)

                        'zoommen & gleichzeitig das alte Profil an die übergebene Position zentrieren
                        MoveProfilToDeltaPoint(tmpMousePoint, tmpMMAtMouseWheelPos)

                    Case Is = -10   'aus Mouse Wheel zoom - = zoom & realign new Focus Pos
                        Dim tmpMousePoint As Point = getMousePointOnVisu(Control.MousePosition)             'store tmp Mouse Point
                        Dim tmpMMAtMouseWheelPos As PointMillimeter = Get_MetricCoordinates(tmpMousePoint)  'tmp shift in Mousezeiger richtung

                        If profilPic.dxfData.RefData.actZoom > -0.9 Then
                            profilPic.dxfData.RefData.actZoom -= 0.05
                        End If
                        Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, False, Nothing)

                        'zoommen & gleichzeitig das alte Profil an die übergebene Position zentrieren
                        MoveProfilToDeltaPoint(tmpMousePoint, tmpMMAtMouseWheelPos)

                    ' Any other value, including 0, resets the zoom and shift and resizes the
                    ' drawing to the client area.
                    Case Else 'Zoom Startpositon, Vector-Shift = 0/0
                        clearDxfRefZoomData()
                        resizeControl(CLng(Me.ClientSize.Width), CLng(Me.ClientSize.Height), True)
                End Select

                'ist in jedem falle nach dem Neu zen-/zoomen die Verschiebung des Dxf-Profiles gleich Null - d.h., wo vorher war ist der Mittelpunkt der Profil-Pic
                profilPic.dxfData.RefData.actDotShift.dX = 0
                profilPic.dxfData.RefData.actDotShift.dY = 0
            End If

        Catch
        End Try
    End Sub


    '_______________________________________________________________________________________
    Private Sub cntItem_ToggleAddData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToggleAddData.Click
        Try
            ' This branch only switches the additional data fields off. The else branch toggles
            ' them and resets the view to the start zoom.
            If (profilPic.filename Is Nothing OrElse profilPic.filename.Length > 0) AndAlso bShowAddDatafields Then
                bShowAddDatafields = False
                setCntToggleAddMenuPic(bShowAddDatafields)
                Refresh()
            Else
                If bShowAddDatafields AndAlso cmbParameter.Text.Length > 0 Then
                    bShowAddDatafields = Not bShowAddDatafields
                    ' Clearing the text raises TextChanged, so showParameterDataDisplay runs with
                    ' the flag already switched.
                    cmbParameter.Text = ""
                Else
                    bShowAddDatafields = Not bShowAddDatafields
                End If
                setCntToggleAddMenuPic(bShowAddDatafields)
                ZoomView(0)
            End If

        Catch
        End Try
    End Sub


    Private Sub cntItem_ToggleGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToggleGrid.Click
        ToggleGridView()
    End Sub


    Private Sub cMnuToggleSafetyArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToggleSafetyArea.Click
        ToggleSafetyAreaView()
    End Sub


    Private Sub cntItem_ToggleView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToggleView.Click
        MirrorProfil()
    End Sub


    Private Sub cntItem_Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuRefresh.Click
        Refresh()
    End Sub


    Private Sub cntItem_ConvertDxf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuConvertDxf.Click
        rewriteConvertedProfilDxf()
    End Sub


    Private Sub cntItem_ScanConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuScanConfig.Click
        scanConfiguration()
    End Sub


    Private Sub cntItem_ScanSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuScanSettings.Click
        getDisplayDataSettings(True)
        getNcParamterNamen()
    End Sub


    Private Sub cntItem_ScanProfilDxfs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuScanAllDxfs.Click
        ' The check mark marks a running batch conversion. The refresh timer clears it once
        ' ConvertDxfProfil_Runs reports False.
        If copyAllDxfsToLokal("DXF", 500, 500) = 1 Then
            cMnuScanAllDxfs.Checked = True
        End If
    End Sub


    Private Sub cntItem_ZoomPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoom2.Click, cMnuZoomPlus.Click
        ZoomView(1)
    End Sub


    Private Sub cntItem_ZoomMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoom1.Click, cMnuZoomMinus.Click
        ZoomView(-1)
    End Sub


    Private Sub cntItem_ZoomStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoom0.Click, cMnuZoomStart.Click
        ZoomView(0)
    End Sub


    Private Sub cMnuCenterToMouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuCenterToMouse.Click
        ' The menu location is in screen coordinates, the same space as the Control.MousePosition
        ' values that getMousePointOnVisu receives elsewhere.
        CenterProfilToPoint(cntMnuProfilVisuDxf.Location)
    End Sub


    Private Sub ctrlProfilDXFVisu_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picVisuDxf.MouseEnter
        ' The control takes focus on entry because Windows Forms sends mouse wheel events to the
        ' focused control.
        Focus()
        If Not bShowAddDatafields Then lblMousePos.Visible = True
    End Sub


    Private Sub ctrlProfilDXFVisu_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            If Control.ModifierKeys = Keys.Control Then
                ' With Ctrl held down, the step is a quarter of the normal step. Four fine notches
                ' equal one plain notch of 0.1.
                profilPic.dxfData.RefData.actZoomStep = 0.025F
            Else
                profilPic.dxfData.RefData.actZoomStep = 0.1F
            End If

            ' The wheel only sets a flag, and the move timer applies the zoom. Several notches
            ' that arrive before one tick count as a single step.
            If e.Delta > 0 Then
                mousePoint.bZoomPlusVisuArea = True
            Else
                mousePoint.bZoomMinusVisuArea = True
            End If
            ' The timer handles a pending move first, then zoom in, then zoom out, then the mouse
            ' info. If both zoom flags are set, zoom in wins.
            tmrMoveOnVisuArea.Enabled = True

        Catch
        End Try
    End Sub


    Private Sub picVisuDxf_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picVisuDxf.MouseDown
        ' This sets the drag start point. Every later move delta is measured from here until a
        ' move is queued.
        If (e.Button = System.Windows.Forms.MouseButtons.Left) Then
            'Default initial at Drag&Drop
            mousePoint.OnVisuInPixel = getMousePointOnVisu(Control.MousePosition)
        End If
    End Sub


    Private Sub picVisuDxf_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picVisuDxf.MouseMove
        Try
            With mousePoint

                .tmpOnVisuPixel = getMousePointOnVisu(Control.MousePosition)

                If (e.Button = System.Windows.Forms.MouseButtons.Left) Then
                    ' Left Mouse Button pressed, store Move InfoPoint
                    If Not .bMoveVisuArea Then
                        'die linke Maustaste wird gedrückt, Move wird im Handler vorbereitet AndAlso Point was moved between Keydown and mouse_up got new info Points and Values
                        If .tmpOnVisuPixel.X >= 0 AndAlso .tmpOnVisuPixel.X <= picVisuDxf.Width AndAlso .tmpOnVisuPixel.Y >= 0 AndAlso .tmpOnVisuPixel.Y <= picVisuDxf.Height Then


                            'Compare both Points and calc the rel. Shift of the Visu-Area
                            'Save the new Base Point of Visu-Area at Mouseclick=Down
                            .dX = .OnVisuInPixel.X - .tmpOnVisuPixel.X
                            ' The delta is old minus new, measured in pixels of the picture area.
                            .dY = .OnVisuInPixel.Y - .tmpOnVisuPixel.Y

                            .OnVisuInPixel = .tmpOnVisuPixel
                            .bMoveVisuArea = True

                            If Not tmrMoveOnVisuArea.Enabled Then tmrMoveOnVisuArea.Enabled = True
                        End If
                    End If
                Else
                    .bMoveVisuArea = False
                    ' The live distance text is shown only while a measurement base is set and the
                    ' additional data fields are hidden.
                    .bShowMouseInfo = Not bShowAddDatafields AndAlso .BasePosRelInMM.Ok
                    ' Any move without the left button sets the timer from this flag, so it also
                    ' stops the timer while no measurement base is set.
                    tmrMoveOnVisuArea.Enabled = .bShowMouseInfo

                    'Refresh Mouse Coordinates
                    .tmpOnVisuInMM = Get_MetricCoordinates(.tmpOnVisuPixel)
                    ' The drawing X axis is shown as Y and the drawing Y axis as Z.
                    lblMousePos.Text = "Y= " & Format(.tmpOnVisuInMM.X, "0.0") & " / Z= " & Format(.tmpOnVisuInMM.Y, "0.0")

                    If bShowAddDatafields Then
                        lblKoordinaten.Text = "Y= " & Format(.tmpOnVisuInMM.X, "0.0") & "  /  Z= " & Format(.tmpOnVisuInMM.Y, "0.0")
                        If .BasePosRelInMM.Ok Then
                            lblAddKoordinaten.Text = "Rel.Pos.:" & vbNewLine
                            ' DY and DZ are the distances from the base point set by the first
                            ' double click.
                            lblAddKoordinaten.Text = lblAddKoordinaten.Text & "Y=" & Format(.BasePosRelInMM.X, "0.0") & " / DY= " & Format(.tmpOnVisuInMM.X - .BasePosRelInMM.X, "0.0") & vbNewLine
                            lblAddKoordinaten.Text = lblAddKoordinaten.Text & "Z=" & Format(.BasePosRelInMM.Y, "0.0") & " / DZ= " & Format(.tmpOnVisuInMM.Y - .BasePosRelInMM.Y, "0.0")
                        End If
                    End If
                End If
            End With

        Catch
        End Try
    End Sub


    Private Sub picVisuDxf_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picVisuDxf.MouseDoubleClick
        If (e.Button = System.Windows.Forms.MouseButtons.Left) Then
            ' Double clicks alternate: the first sets the measurement base, and the next one ends
            ' the measurement.
            If Not mousePoint.BasePosRelInMM.Ok Then
                positionsMessungStart(mousePoint)                                               'für messungen 
            Else
                positionsMessungEnd()
            End If
        End If
    End Sub


    Private Sub picVisuDxf_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picVisuDxf.MouseLeave
        'Satellite: Try OK
        Try
            If bShowAddDatafields Then lblKoordinaten.Text = ""
            ' Pending moves and zooms are dropped when the cursor leaves, so the timer does not
            ' act on stale flags.
            mousePoint.bMoveVisuArea = False
            mousePoint.bZoomPlusVisuArea = False
            mousePoint.bZoomMinusVisuArea = False
            lblMousePos.Visible = False
        Catch
        End Try
    End Sub


    Private Sub cmbParameter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbParameter.TextChanged
        showParameterDataDisplay()
    End Sub


    '[r]: Timergesteuerte RefreshFunktion
    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        '========================================================================
        'Satelliten: Try OK
        'Kümmert sich um die periodische Kontrolle ob eine Neuzeichnung ausgelößt
        'wurde. Konkret schaut der Timer periodesch, ob werte im Objekt 'Loading'
        'verändert(also in Auftrag gegeben) wurden. Diese Aufträge werden hier
        'werden dann hier ind as Objekt "Visual" kopiert und somit das störungs-
        'freie zeichnen der Visu gewährleistet.
        '========================================================================
        Try
            '[1]: Prüfen ob Timer aktuell noch ausgeführt wird (Timer ist auto-repeat)
            If Not flagTimerEventCalled Then

                '#############################################################################
                '[3]: Entscheidungsweg nach aktuellem Status der Visu
                '#############################################################################
                Select Case actVisual.BackgroundState

                    ' State 0 is idle. New requests are only taken from actLoading here, and the
                    ' stages 50 to 54 run one per tick.
                    Case Is = 0         'keine drunter liegenden Methoden-Anweisungen laufen --> neue Daten validieren
                        '#############################################################################
                        '[4]: Prüfen, was im Objekt'actLoading'liegt

                        '[r]: Profil anwählen oder wechseln
                        If actLoading.BackgroundState = 10 Then

                            '[r]: Welches Profil soll angezeigt werden?
                            If actVisual.PrfName <> actLoading.PrfName Then

                                '[r]: hier beim NewProfil

                                '[r]: kompl. Pfad zum Profil Bild-Datei finden
                                Dim profilPfad As String = getFullProfilPicPath(actLoading.PrfName)

                                ' An empty path means no picture file was found for the profile
                                ' name.
                                If profilPfad.Length <> 0 Then
                                    '[a]: Profilname und kompl. Profil-Bild Pfad gefunden

                                    '[r]: Datei laden...
                                    '---------------------------------------------------------
                                    If ImportDxfProfil(profilPfad) Then

                                        '[r]: Visu-Werte für Profil übergeben
                                        visuActualProcessData.Valid = False
                                        ' The request is copied before actLoading is replaced
                                        ' further down, so the pipeline keeps working on this
                                        ' request.
                                        actVisual = CType(actLoading.Clone(), visualingData)
                                        ' The interval of 1 makes the following stages run at the
                                        ' fastest timer rate until the drawing is finished.
                                        actVisual.BackgroundState = 50

                                        '[r]: interner Timer-Intervall auf schnellste Ausführung setzen
                                        tmrRefresh.Interval = 1

                                    Else
                                        'Datei wurde nicht geladen. Dann auch die Visuauswahl zurücksetzen.
                                        actVisual = New visualingData()

                                        showErrorMsg(visuDxf_ReturnIds.PIC_EXCEPTION, actLoading.PrfName)
                                    End If

                                    ' This is set even after a failed load, so the next profile
                                    ' that loads successfully is first drawn at home size.
                                    actVisual.bViewInHomeSize = True

                                Else
                                    '[a]: Profilname nicht gefunden

                                    'Visu-Auswahl zurücksetzen.
                                    actVisual = New visualingData()

                                    showErrorMsg(visuDxf_ReturnIds.MIS_EXCEPTION, actLoading.PrfName)
                                End If

                            Else

                                '[r]: hier beim Profil Update
                                visuActualProcessData.Valid = False

                                'dxf-data daten löschen
                                VisuPics_Clear(picVisuDxf, funcImages.RESET_WKZVISU)

                                ' With BNr 0 the tool stages 52 and 53 are skipped, and the
                                ' profile is only redrawn.
                                If actLoading.BNr = 0 Then

                                    '[r]: aktuelle Anwahldaten als aktuelle Visu-Daten übernehmen
                                    actVisual = CType(actLoading.Clone(), visualingData)

                                    '[r]: Visu_ActualProcessData (PositionsWerte) etc. zurücksetzen
                                    resetActualProcessData()

                                    Refresh()

                                    actVisual.BackgroundState = 0
                                Else

                                    ' A changed BNr resets the zoom and shift and reloads the tool
                                    ' data from state 52.
                                    If Not (actLoading.BNr = actVisual.BNr) Then
                                        'Die Bemaßungs-Nummer wurde gewechselt.

                                        '[r]: Dann Profil alles übernehmen
                                        actVisual = CType(actLoading.Clone(), visualingData)

                                        actVisual.bViewInHomeSize = True

                                        clearDxfRefZoomData()

                                    Else

                                        '[r]: hier nur bei Profil GLEICH (keine bemaßungsänderung)
                                        'Prüfen ob Profil in der AusgangsSize dargestellt werden soll.
                                        If actVisual.bViewInHomeSize Then
                                            actVisual = CType(actLoading.Clone(), visualingData)

                                            actVisual.bViewInHomeSize = True
                                        Else
                                            'Alle Daten übernehmen.
                                            actVisual = CType(actLoading.Clone(), visualingData)
                                        End If

                                    End If

                                    ' The same profile is not imported again. Only the tool data
                                    ' is reloaded.
                                    tmrRefresh.Interval = 1

                                    actVisual.BackgroundState = 52

                                End If
                            End If

                            '#######################################################################
                            'Reset Loading information after reading the values
                            'it could be ocur, before all process are done, the user change theire selected item
                            actLoading = New visualingData()

                        Else

                            ' A state 50 request imports the current file again and keeps the
                            ' present zoom, because home size is switched off.
                            If actLoading.BackgroundState = 50 Then

                                actVisual.bViewInHomeSize = False

                                tmrRefresh.Interval = 1

                                actVisual.BackgroundState = 50      'DXF-Data-Convert

                                actLoading = New visualingData()

                            End If

                        End If


                    Case Is = 50    '#################################################################################
                        'Import abwarten

                        If Not ImportDxfProfil_Runs(profilPic.dxfData) Then
                            ' Only ImportResult IMPORT_OK continues to the picture stage. Any other result
                            ' returns to idle without drawing.
                            If profilPic.dxfData.ImportResult = DxfImportData.importState.IMPORT_OK Then
                                If actVisual.BNr = 0 Then
                                    resetActualProcessData()
                                End If

                                setMinMaxForVisu(profilPic, actVisual.PrfName)
                                'create ProfilDxfPic or ToolDxfPic
                                actVisual.BackgroundState = 51

                            Else
                                actVisual.BackgroundState = 0
                            End If

                        Else

                            'Prüfen, ob ein Abrbruch erfolgen Soll
                            If actLoading.BackgroundState = 10 Then
                                'Exit Import
                                ImportDxfProfil_Cancel()

                                actVisual.BackgroundState = 0
                            End If

                        End If

                    Case Is = 51    '#################################################################################
                        'create ProfilDxfPic or ToolDxfPic

                        If actLoading.BackgroundState = 10 Then
                            'Abbruch, neue Anfrage liegt vor
                            actVisual.BackgroundState = 0

                        Else

                            'Erstellen und Laden der PictureDat-Bild-Structure
                            createProfilPicture(profilPic, actVisual.PrfName, actVisual)

                            If actVisual.BNr = 0 Then
                                ' When there is no tool stage, the timer slows down to 100 as soon
                                ' as the picture is built.
                                tmrRefresh.Interval = 100

                                actVisual.BackgroundState = 0
                            Else
                                '======= Laden der ToolDxf-Datei ===============>
                                actVisual.BackgroundState = 52      'DXF-Data-To-Tool-Convert
                            End If
                        End If


                    Case Is = 52    '#################################################################################
                        'Load Tool Dxf File in StringList/ Dictionary

                        If actLoading.BackgroundState = 10 Then
                            actVisual.BackgroundState = 0
                        Else
                            'Diese Funktion ließt die NcToolDxf File aus, filtert diese und speichert die Daten in einem Dictionary
                            If loadToolDxfData(profilPic.filename, actVisual.BNr, actVisual.WkzColor, "", actVisual.bParamFromExtern) = 0 Then
                                actVisual.BackgroundState = 53

                            Else
                                actVisual.BackgroundState = 0
                            End If
                        End If


                    Case Is = 53    '#################################################################################
                        'preparation for visu Tool and Parameter

                        If actLoading.BackgroundState = 10 Then
                            'Exit
                            actVisual.BackgroundState = 0

                        Else
                            'Überarbeiten der ToolDxf-Datei DataDictionary (Postprocessing)
                            createToolMarkingData(profilPic.filename)

                            'Anzeigetext des aufgerufenen Parameters anzeigen
                            If actVisual.ParameterName.Length > 0 Then
                                showToolParameter(actVisual.ParameterName)
                            End If

                            actVisual.BackgroundState = 54

                        End If

                    Case Is = 54
                        '#############################################################################
                        'Zeichnen der VisuArea
                        If actLoading.BackgroundState = 0 Then

                            'Zeichnen des Profiles/ der Visu
                            Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, actVisual.bViewInHomeSize, Nothing)

                            actVisual.bViewInHomeSize = False

                            'freischalten der Anwahl Buttons
                            setCntAnwahlPics()

                            ' After a full draw the idle polling rate is 50, not the 100 used
                            ' after a profile-only load.
                            tmrRefresh.Interval = 50

                        End If
                        'Prozess abgeschlossen
                        actVisual.BackgroundState = 0


                    Case Is = 100   '#################################################################################
                        'Redraw
                        Refresh()

                        'Prozess abgeschlossen
                        actVisual.BackgroundState = 0

                End Select


                ' The check mark of the batch conversion menu entry is cleared here once the
                ' conversion has ended.
                If cMnuScanAllDxfs.Checked Then
                    If Not ConvertDxfProfil_Runs Then
                        cMnuScanAllDxfs.Checked = False
                    End If
                End If

                '#############################################################################
                'Zurücksetzen des Timer-CallFlag
                flagTimerEventCalled = False
            End If


        Catch ex As Exception
            ' After any error the pipeline returns to idle, so the next request can still run. The
            ' timer interval is left as it was.
            flagTimerEventCalled = False
            actVisual.BackgroundState = 0
            showErrorMsg(visuDxf_ReturnIds.GEN_EXCEPTION, "")
        End Try
    End Sub

    'Bewegt das Dxf-Profil Display, used by Mouse wenn Button down und Move vollzogen wird
    Private Sub tmrMoveOnVisuArea_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrMoveOnVisuArea.Tick
        Dim tmpMouseTextInfo As MouseInfoPoint
        Try
            With mousePoint

                If .bMoveVisuArea Then

                    .bMoveVisuArea = False
                    'Update the Layout with the new MD-Position at RefDataArea
                    profilPic.dxfData.RefData.actDotShift = mousePoint
                    Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, False, Nothing)

                    'Null aufsetzen, sonst wird mit jedem Tick-Intervall weiter verschoben
                    profilPic.dxfData.RefData.actDotShift.dX = 0
                    profilPic.dxfData.RefData.actDotShift.dY = 0

                ElseIf .bZoomPlusVisuArea Then

                    .bZoomPlusVisuArea = False
                    If profilPic.dxfData.RefData.actZoom < 0.9 Then
                        ' The wheel step is used here, so with a step of 0.1 the zoom can reach
                        ' just under 1.0 and fall just above -1.0.
                        profilPic.dxfData.RefData.actZoom += profilPic.dxfData.RefData.actZoomStep
                    End If
                    ' The cursor position is passed along so the zoom keeps the point under the
                    ' cursor in place.
                    Zoom_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, getMousePointOnVisu(Control.MousePosition), actVisual, False, Nothing)
                ElseIf .bZoomMinusVisuArea Then
                    .bZoomMinusVisuArea = False
                    If profilPic.dxfData.RefData.actZoom > -0.9 Then
                        profilPic.dxfData.RefData.actZoom -= profilPic.dxfData.RefData.actZoomStep
                    End If
                    Zoom_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, getMousePointOnVisu(Control.MousePosition), actVisual, False, Nothing)
                ElseIf .bShowMouseInfo Then

                    tmpMouseTextInfo.MousePoint = getMousePointOnVisu(Control.MousePosition)
                    'new or changed Base set to View
                    Dim tmpMousePointInMM As PointMillimeter = Get_MetricCoordinates(tmpMouseTextInfo.MousePoint)
                    tmpMouseTextInfo.InfoText = "DY= " & Format(tmpMousePointInMM.X - .BasePosRelInMM.X, "0.0") & vbNewLine & "DZ= " & Format(tmpMousePointInMM.Y - .BasePosRelInMM.Y, "0.0")

                    Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, False, tmpMouseTextInfo)
                    ' The distance text is drawn once per mouse move and not repeated on every
                    ' tick.
                    .bShowMouseInfo = False
                End If
            End With

        Catch
            Return
        End Try
    End Sub

    'Abrufen der Richtungspfeil Tasten
    Private Function rollKeyPressed() As Boolean
        '========================================================================
        'Satelliten:Try OK
        'Über die Funktion wird geprüft, ob die Roll-Button niedergedrückt wurden.
        '========================================================================
        Dim retValue As Boolean = False

        Try
            ' The value -32767 is 0x8001 read as a Short. It requires the key to be down now and
            ' also pressed since the last query, so a key merely held down does not match.
            If GetAsyncKeyState(Keys.Down) = -32767 Then
                retValue = True
            ElseIf GetAsyncKeyState(Keys.Up) = -32767 Then
                retValue = True
            End If

        Catch
        End Try

        Return retValue
    End Function


    Private Function getDBConnectString(ByRef dbPathWithFileName As String) As String
        ' The Jet 4.0 OLE DB provider loads only in 32-bit processes. A path that contains a
        ' semicolon would break this connection string.
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbPathWithFileName & ";Persist Security Info=False"
    End Function
End Class
