' Loads the display settings for the DXF profile viewer control into shared fields and works out
' where profile and tool drawings are on disk. Two loaders fill the application path, the DXF
' search path, the converted-bitmap path and related options: one from values the control already
' holds, one from the project settings groups. Both fall back to folders under the application
' path when a value is missing or unusable. The path helpers then read these fields: a profile
' lookup tries a converted bitmap before the DXF search and remembers the last folder that held a
' hit. A tool lookup prefers local copies and copies a file in from the configured path when only
' that path has it. Nearly every routine swallows exceptions and falls back to an empty string, a
' default or no action.
Imports ProjNetMain
Imports System.IO

Partial Public Class ctrlProfilDXFVisu
    Inherits System.Windows.Forms.UserControl

#Region "Privte variables"

    'App/Projekt/Objekt

    'Toolzeichenkonfiguration

    'Steuerung Laden

    'DXF-Bild/Daten 

    'Toolkonfiguration (Lagerplatz)

    'Daten der Mauszeigerposition

    'Struktur und Klassen für einzelne Elemente
    ''' <summary>Klasse für visuDxf-Prozessdaten, für Rückgabe z.B. aktuelle Legende in Ausgabe bRET_Msg</summary>
    Public Class visuDxf_ProcessData
        Public BNr As Long
        Public WkzNr As Long
        Public SpzWkzNr As Long
        ''' <summary>
        ''' Drawings for this data are blue unless a caller sets another color.
        ''' </summary>
        Public WkzPicColor As System.Drawing.Color = System.Drawing.Color.Blue
        Public YPos, ZPos As Double    ' aktuelle Profiltiefe und Position gemessen an der Zeichenmitte
        Public Tiefe As Double  ' aktuelle Profiltiefe (auch wenn nur aus NC berechnet)
        Public WkzWinkel As Double
        Public WkzLaenge As Double
        ''' <summary>
        ''' ncParameter is a structure, so its arrays are Nothing until the constructor sizes them.
        ''' </summary>
        Public NcParam As ncParameter
        Public Valid As Boolean

        ''' <summary>
        ''' Sizes the NC parameter arrays to their upper bounds: 6 depths (0..5), 9 parameters
        ''' (0..8) and 6 pre-position depths. Writing to an index in these ranges then cannot fail
        ''' on a Nothing array.
        ''' </summary>
        Public Sub New()
            ReDim NcParam.Tiefe(5)
            ReDim NcParam.Param(8)
            ReDim NcParam.VorPosTiefe(5)
        End Sub
    End Class

    ''' <summary>
    ''' Zero means success and 1 means a background task was started. The 1000 range holds the
    ''' exception kinds, and 1010 marks a disabled function.
    ''' </summary>
    Public Enum visuDxf_ReturnIds
        CALL_SUCCEED = 0

        BGA_STARTED = 1

        GEN_EXCEPTION = 1000
        PIC_EXCEPTION = 1001
        MIS_EXCEPTION = 1002
        BGA_EXCEPTION = 1003
        DATA_EXCEPTION = 1004

        FUNC_NOTENABLED = 1010
    End Enum

    'Strukturen
    ''' <summary>Parameter für die Profiltiefen (maximal 6) Winkel und Verfahrweg(e) (maximal 9)</summary>
    Public Structure ncParameter
        'Parameter der Profil-Verarbeitung aus der HM-Maschine
        Public Tiefe() As Double
        ''' <summary>
        ''' Holds up to nine angle and travel values, matching the size set in the process-data
        ''' constructor.
        ''' </summary>
        Public Param() As Double
        Public VorPosOffset As Double
        Public VorPosTiefe() As Double
    End Structure

#End Region

#Region "Public variables"

    'Bezeichnungen für Lokale Meldungen
    Enum LOCAL_TEXTID As Integer
        ''' <summary>
        ''' The IDs come in ON/OFF pairs for the mirror and additional-menu switches, plus two
        ''' background styles.
        ''' </summary>
        SHOWBG_GRID = 0
        SHOWBG_CROSS = 1
        SWITCHMIRROR_ON = 2
        SWITCHMIRROR_OFF = 3
        SWITCHADDMNU_ON = 4
        SWITCHADDMNU_OFF = 5

        ''' <summary>
        ''' MAX equals the number of IDs before it (0..5), so a text table indexed by these IDs
        ''' needs MAX entries.
        ''' </summary>
        MAX = 6
    End Enum

    'PUBLIC EVENT-Funktionen

    ''' <summary>Ereignis wurde von der Visualisierung ausgelöst (z.B. bei abweichender Taste gedrückt, Profiländerung)</summary>
    Public Delegate Sub VisuDataChangedEventHandler(ByVal actualVisuData As visuDxf_ProcessData)

#End Region

#Region "private Funktionen"

    ''' <summary>Lese notwendige Daten zur Visualisierung aus Controls (DB/Settings Dateien) ein</summary>
    Private Sub getSettingsFromControlProperties(Optional ByVal ladeZwingend As Boolean = False)

        'Lokale Variable
        Dim sTemp As String


        ' Nothing happens unless ladeZwingend is True. Any exception from the steps below is
        ' swallowed by the outer handler.
        Try
            If ladeZwingend Then
                ' An empty application path falls back to the folder of the running executable.
                If sApplPath.Length = 0 Then sApplPath = My.Application.Info.DirectoryPath
                ' The trailing backslash is removed because every later path is built as sApplPath
                ' & "\...".
                If sApplPath.EndsWith("\") Then sApplPath = sApplPath.Substring(0, sApplPath.Length - 1)

                ' Errors from the project-name lookup are ignored. The Finally block still trims
                ' the name and uses the computer name when it ends up blank.
                Try
                    sMachineProjectCode = getProjectName(sApplPath, PC_FIXFILEKENNUNG)
                Catch
                Finally
                    sMachineProjectCode = sMachineProjectCode.Trim
                    If sMachineProjectCode.Length = 0 Then sMachineProjectCode = My.Computer.Name
                End Try

                ' A connection string that is already set is kept; only an empty one is derived
                ' from the Profil database file under the application path.
                If sDBConnectionString.Length = 0 Then sDBConnectionString = getDBConnectString(sApplPath & "\Profil\Profildatenbank.mdb")

                Try
                    ' A configured DXF path is kept, with a trailing backslash, only if the folder
                    ' exists. A missing folder, an empty setting or any exception selects
                    ' Bilder\Profile\ under the application path.
                    If sDxfPath.Length > 0 Then
                        If Not sDxfPath.EndsWith("\") Then sDxfPath &= "\"

                        Dim directoryInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(sDxfPath)
                        If Not directoryInfo.Exists Then

                            sDxfPath = sApplPath & "\Bilder\Profile\"
                        End If
                    Else

                        sDxfPath = sApplPath & "\Bilder\Profile\"
                    End If
                Catch
                    sDxfPath = sApplPath & "\Bilder\Profile\"
                End Try

                Try
                    ' The converted-bitmap folder is always Bilder\Profile\ under the application
                    ' path and is created on demand. If it cannot be created the path becomes
                    ' empty, which turns off the bitmap lookup in getConvertedDxf.
                    sCvDxfPath = sApplPath & "\Bilder\Profile\"
                    If Not Directory.Exists(sCvDxfPath) Then
                        Try
                            Directory.CreateDirectory(sCvDxfPath)
                        Catch ex As Exception
                            sCvDxfPath = ""
                        End Try
                    End If
                Catch
                    sCvDxfPath = ""
                End Try

                ' Schreiben der Toolliste
                getToolDataFromAllModules(False)
            End If

        Catch
        End Try

    End Sub

    Private Sub getSettingsFromProjectSettingsFile(Optional ByVal ladeZwingend As Boolean = False)

        'Lokale Variable
        Dim sTemp As String
        Dim cntRowsIn As Integer


        Try
            ' The condition reduces to ladeZwingend OrElse Not bSettingsLoaded OrElse
            ' iConfigDataSelection = 0. Example: not forced, already loaded, selection 2 means the
            ' call is skipped. With selection 0 the settings are re-read on every call.
            If Not (Not ladeZwingend AndAlso bSettingsLoaded) OrElse iConfigDataSelection = 0 Then

                ' Lesen settings from project file
                cAppSettings = cAppData.getSettings("ProjectSettings")
                cPrfSettings = cAppData.getSettings("Profildaten~Allgemein")

                ' Here the application path comes from cAppData instead of the executable folder,
                ' and it is then stripped of its trailing backslash as in the other loader.
                sApplPath = cAppData.appPath

                'Abfrage, ob letztes "\" des Pfades angehängt ist (gegebenfalls abtrennen)
                If sApplPath.EndsWith("\") Then sApplPath = sApplPath.Substring(0, sApplPath.Length - 1)

                Try
                    ' The computer-name fallback applies only when getProjectName returns
                    ' normally. If it throws, the Finally block just trims whatever value was
                    ' already there.
                    sMachineProjectCode = getProjectName(sApplPath, PC_FIXFILEKENNUNG)
                    If sMachineProjectCode.Length = 0 Then sMachineProjectCode = My.Computer.Name
                Catch
                Finally
                    sMachineProjectCode = sMachineProjectCode.Trim
                End Try

                Try
                    ' If reading the setting fails, the previous connection string is trimmed and
                    ' kept. A blank result still falls back to the Profil database file.
                    sDBConnectionString = cAppSettings.item("ProfildatenDBConnectionString")
                Catch ex As Exception
                Finally
                    sDBConnectionString = sDBConnectionString.Trim
                    If sDBConnectionString.Length = 0 Then sDBConnectionString = getDBConnectString(sApplPath & "\Profil\Profildatenbank.mdb")
                End Try

                Try
                    ' Unlike the control-property loader, this path is not checked for existence.
                    ' Only an empty value or a read error selects the default folder.
                    sDxfPath = cPrfSettings.item("DxfProfilFilePath")
                    If sDxfPath.Length > 0 Then
                        If Not sDxfPath.EndsWith("\") Then sDxfPath &= "\"
                    Else
                        sDxfPath = sApplPath & "\Bilder\Profile\"
                    End If

                Catch
                    sDxfPath = sApplPath & "\Bilder\Profile\"
                End Try

                Try
                    ' A missing or unreadable ProfilBildAnzeige gives 0. The value 2 makes
                    ' getConvertedDxf look for each bitmap in a subfolder named after the profile.
                    If Not cPrfSettings.exist("ProfilBildAnzeige") Then
                        iCvTrgCode = 0
                    Else
                        iCvTrgCode = cPrfSettings.item("ProfilBildAnzeige")
                    End If
                Catch ex As Exception
                    iCvTrgCode = 0
                End Try

                Try
                    ' An empty result here means bitmap conversion lookups are skipped later.
                    sCvDxfPath = sApplPath & "\Bilder\Profile"
                    If Not Directory.Exists(sCvDxfPath) Then
                        Try
                            Directory.CreateDirectory(sCvDxfPath)
                        Catch ex As Exception
                            sCvDxfPath = ""
                        End Try
                    End If
                    ' The folder is checked without the trailing separator, and the separator is
                    ' appended afterwards to a non-empty path.
                    If sCvDxfPath.Length > 0 AndAlso Not sCvDxfPath.EndsWith("\") Then sCvDxfPath &= "\"

                Catch
                    sCvDxfPath = ""
                End Try

                Try
                    ' Any failure to read the editor setting selects configuration "0", so
                    ' setConfigData always runs and tool data is always rebuilt.
                    setConfigData(cPrfSettings.item("DxfProfilEditor"))

                Catch
                    setConfigData("0")
                End Try

                Try
                    ' The error-notification mode defaults to "MSG" when the setting cannot be
                    ' read.
                    sErrFunction = cPrfSettings.item("DxfProfilFehlerhinweis")

                Catch
                    sErrFunction = "MSG"
                End Try

                Try
                    ' The offset string is put in front of every tool file name. With prefix "X"
                    ' and tool "12", getToolPicPath looks for "X12.dxf".
                    sToolCharacter = cPrfSettings.item("DxfProzessOffset")

                Catch
                    sToolCharacter = ""
                End Try

                Try
                    ' ProfilLagePvc 5 switches mirroring on and any other number switches it off.
                    ' A missing or non-numeric value forces it off through Toggle_VisuMirror(1,
                    ' False).
                    setVisuMirror(CInt(cPrfSettings.item("ProfilLagePvc")))

                Catch ex As Exception
                    Call Toggle_VisuMirror(1, False)
                End Try
                ' The mirror picture counter is refreshed on both paths, so after a successful
                ' setVisuMirror it is set twice.
                setCntToggleMirrorPic(Toggle_VisuMirror(2, False))

                Try
                    'Maus-Positionsdaten
                    mousePoint.ZeroOffset.X = 4 : mousePoint.ZeroOffset.Y = 4

                    ' The format is "X;Y": "6;3" gives 6 and 3, "6" gives 6 and 4, ";3" gives 4
                    ' and 3. For "6;a" the X of 6 is already stored when CInt fails, so Y stays 4.
                    ' Split always returns at least one element.
                    Dim collMousePos() As String = cPrfSettings.item("DxfMousePointCorrection").Split(";"c)

                    If collMousePos.Count > 0 Then
                        If collMousePos(0).Length > 0 Then mousePoint.ZeroOffset.X = CInt(collMousePos(0))
                        If collMousePos.GetUpperBound(0) >= 1 AndAlso collMousePos(1).Length > 0 Then mousePoint.ZeroOffset.Y = CInt(collMousePos(1))
                    End If
                Catch
                End Try

                'Profilnamen auf Zeichenmerkmal überprüfen - Bsp.: KI-OC04-B65
                'Mit Bindestrich muss Merkmal angeben: Ziffern gleich Profiltiefe(n), mit Buchstaben(n) z.B.  C, T  = Tiefe-Keyword: Profil wurde aus der Tiefe konstruiert
                Try
                    ' Any non-empty value sets the flag. An empty value leaves the previous state;
                    ' only a read error resets it to False.
                    If cPrfSettings.item("DxfDisableNCRegisterID").Length <> 0 Then bDisableNCRegisterID = True

                Catch
                    bDisableNCRegisterID = False
                End Try

                'Modifikationszeitpunkt für Zuordnung speichern
                If Not cPrfSettings Is Nothing Then lSettingsLastWrite = (New FileInfo(sApplPath & "\System\Profildaten~Allgemein.xse")).LastWriteTime.Ticks


                ' The loaded flag is True only when both settings groups exist, which feeds the
                ' skip test at the start of this method.
                bSettingsLoaded = If(cPrfSettings Is Nothing OrElse cAppSettings Is Nothing, False, True)
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub setConfigData(ByVal settingsData As String)

        'Lokale Variablen
        Dim newSelection As Boolean

        ' An unparsable setting is treated as 0.
        Try
            Dim newSelectionData As Integer = 0
            Try : newSelectionData = CInt(settingsData) : Catch : newSelectionData = 0 : End Try

            'neue Konfiguration?
            newSelection = (iConfigDataSelection <> newSelectionData) And Not bFirstStart

            iConfigDataSelection = newSelectionData

            ' Tool data is reloaded on every call. The flag only tells the loader whether the
            ' configuration changed.
            getToolDataFromAllModules(newSelection)

        Catch ex As Exception
        End Try

    End Sub

    Private Sub setVisuMirror(ByVal newValue As Integer)

        Try

            ' Only 5 selects mirrored display; every other value, including 0, selects normal
            ' display.
            Select Case newValue
                Case 5
                    'PVC==ds
                    Toggle_VisuMirror(1, True)

                Case Else
                    'PVC=sd
                    Toggle_VisuMirror(1, False)
            End Select

            ' The toggle is queried with mode 2 and its result passed on, so the picture counter
            ' follows the new state.
            setCntToggleMirrorPic(Toggle_VisuMirror(2, False))

        Catch ex As Exception
        End Try

    End Sub

    Private Sub refreshVisuPicture(Optional ByVal resetVisu As Boolean = False)

        Try
            ' The box is cleared before the redraw so that no drawing from the previous view
            ' remains. A fresh MouseInfoPoint is passed in.
            VisuPics_Clear(picVisuDxf, funcImages.RESET_VISUBOX)
            Show_ProfilAndTool(picVisuDxf, profilPic.dxfData.RefData, actVisual, resetVisu, New MouseInfoPoint)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' dxf is passed ByRef so that the filename stored here stays in the caller's variable. It is
    ''' set before the extents are computed from the loaded data.
    ''' </summary>
    Private Sub setMinMaxForVisu(ByRef dxf As dxfLoaded, ByVal fName As String)

        Try

            'Lese Profildaten und ermittele Koordinaten ein
            dxf.filename = fName
            getMinMaxForVisu(dxf.dxfData, fName, dxf.dxfData.ImportModus)

        Catch ex As Exception
        End Try

    End Sub

    Private Sub createProfilPicture(ByRef dxf As dxfLoaded, ByVal fName As String, ByVal actVisuData As visualingData)

        Try
            ' Only data imported as DXF is painted, with the coordinate and parameter labels
            ' cleared first. Any other import mode clears the tool view.
            If dxf.dxfData.ImportModus = importModi.DXF Then
                lblKoordinaten.Text = ""
                lblParameterVal.Text = ""
                Paint_ProfilDXF(picVisuDxf, dxf.dxfData, actVisuData, sCvDxfPath, "")
            Else
                'Dateifehler 
                VisuPics_Clear(picVisuDxf, funcImages.RESET_WKZVISU)
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Entferne Werkzeug aus Bild
    ''' </summary>
    Private Sub RemoveMarkingFromPicture(ByVal marking As String)

        'Lokale Variabeln
        Dim i As Integer

        ' markPic keeps a spare empty slot at its upper bound, so the used entries are
        ' 0..UBound-1. An upper bound of 0 means the list is empty and nothing is done.
        Try
            marking = Trim(marking)

            If Not (markPic.GetUpperBound(0) = 0 OrElse marking.Length = 0) Then

                marking = Trim(marking)

                'Neue Menge aufbauen
                Dim j As Integer = 0
                ' Kept entries are copied in order, and the array grows by one after each copy to
                ' keep the spare slot. Example: A, B, C plus spare (UBound 3) with marking "B"
                ' gives A, C plus spare (UBound 2). Every entry with that filename is removed.
                Dim collNew(j) As dxfLoaded

                For i = 0 To markPic.GetUpperBound(0) - 1

                    If Not markPic(i).filename = marking Then
                        collNew(j) = markPic(i)
                        j += 1
                        ReDim Preserve collNew(j)
                    End If
                Next i

                ReDim markPic(j)
                markPic = collNew
                collNew = Nothing

                VisuPics_Clear(picVisuDxf, 18)
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Function getFullProfilPicPath(ByVal profilName As String) As String

        'Lokale Variable
        Dim fName As String = ""

        ' A converted bitmap wins. Only if none is usable is the DXF search run, and the result is
        ' "" when both fail.
        fName = getConvertedDxf(profilName)

        If fName.Length = 0 Then fName = getProfilPicPath(profilName, "dxf")

        Return fName
    End Function

    ''' <summary>pruefe Existenz einer Umwandlung in StandardAnzeige (sCvDxfPath), Zusatztoleranz an sDxfPath-Pfad</summary>
    Private Function getConvertedDxf(ByVal profil As String) As String

        Dim fName As String = ""

        Try

            ' An empty conversion folder turns this lookup off and returns "".
            If sCvDxfPath.Length > 0 Then

                ' Code 2 puts each bitmap in a folder named after the profile; any other code puts
                ' it straight in the conversion folder, e.g. profile P1 gives P1.bmp there.
                If iCvTrgCode = 2 Then
                    'Benutzung unterverzeichnis
                    fName = sCvDxfPath & "\" & profil & "\" & profil & ".bmp"
                Else
                    fName = sCvDxfPath & profil & ".bmp"
                End If

                If Not File.Exists(fName) Then
                    fName = ""

                Else
                    'Überprüfung ob das Original neuer als die umgewandelte Datei ist
                    Dim fNameSrc As String = getProfilPicPath(profil, "dxf")

                    If fNameSrc.Length > 0 Then
                        Dim CvFileInfo As FileInfo = New FileInfo(fName)
                        Dim SrcFileInfo As FileInfo = New FileInfo(fNameSrc)

                        ' The timestamps are tested for any difference, not only for a newer
                        ' source. If the bitmap and DXF times differ at all, the DXF path is
                        ' returned. If no DXF source is found, the bitmap is kept.
                        If Not CvFileInfo.LastWriteTime.Ticks = SrcFileInfo.LastWriteTime.Ticks Then
                            'Originaldatei neuer als Anzeigedatei, Datei derzeit aktualisieren
                            fName = fNameSrc

                        End If
                    End If
                End If
            End If

        Catch
            fName = ""

        End Try

        getConvertedDxf = fName
    End Function

    Private Function getProfilPicPath(ByVal profil As String, Optional ByVal extension As String = "dxf") As String

        'Lokale Variable
        Dim fName As String = ""

        'Suche aktuellen Pfad
        Try
            ' actDxfPath caches the folder of the last hit, so repeated lookups try it first and
            ' jump straight to the end on success.
            If actDxfPath.Length > 0 Then
                fName = actDxfPath & profil & "." & extension

                If Not File.Exists(fName) Then
                    fName = ""
                Else
                    GoTo finishMe
                End If
            End If
        Catch
            fName = ""
        End Try


        'Suche in weitere pfaden, Rückgabewert: neuer Pfad oder ""
        Try
            ' After a miss in the cached folder the cache is cleared, then the configured path,
            ' its Profile subfolder and a per-profile folder are tried in that order. The integer
            ' Length is used as a Boolean, so any non-zero length counts as set.
            actDxfPath = ""

            If sDxfPath.Length Then

                actDxfPath = sDxfPath

                'Suchpfad1
                fName = actDxfPath & profil & "." & extension

                If Not File.Exists(fName) Then

                    'Suchpfad2
                    actDxfPath &= "Profile\"
                    fName = actDxfPath & profil & "." & extension

                    If Not File.Exists(fName) Then

                        'Suchpfad3
                        actDxfPath = ""
                        ' A per-profile folder is not cached because it is only valid for this one
                        ' profile. Example: P1 found only in the Profile subfolder caches that
                        ' subfolder, and a later P2 is looked for there first.
                        fName = sDxfPath & "Profile\" & profil & "\" & profil & "." & extension

                        If Not File.Exists(fName) Then
                            fName = ""
                        End If
                    End If
                End If
            End If
        Catch
            fName = ""
        End Try

        'Suche in Applikation zusammengesetzten Pfad 
        Try
            ' Reached only when nothing was found above. The application folders are tried in this
            ' order: per-profile folder under Bilder\Profile, Bilder\Profile, Bilder, then the
            ' application root. Each step except the first leaves its folder cached.
            If fName.Length = 0 Then

                actDxfPath = ""
                If sApplPath.Length > 0 Then

                    'Anwendungspfad + Konstanten
                    fName = sApplPath & "\Bilder\Profile\" & profil & "\" & profil & "." & extension

                    If Not File.Exists(fName) Then

                        'Anwendungspfad + Konstanten1
                        actDxfPath = sApplPath & "\Bilder\Profile\"
                        fName = actDxfPath & profil & "." & extension

                        If Not File.Exists(fName) Then

                            'Anwendungspfad + Konstanten2
                            actDxfPath = sApplPath & "\Bilder\"
                            fName = actDxfPath & profil & "." & extension

                            If Not File.Exists(fName) Then

                                'Anwendungspfad + Konstanten3
                                actDxfPath = sApplPath & "\"
                                fName = actDxfPath & profil & "." & extension

                                If Not File.Exists(fName) Then
                                    fName = ""
                                    actDxfPath = ""
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch
            fName = ""
        End Try

finishMe:
        getProfilPicPath = fName
    End Function

    Private Function getToolPicPath(ByVal tool As String, Optional ByVal picFolder As String = CFG_TOOLPATH) As String

        'Lokale Variable
        Dim fName As String = ""


        ' The name is trimmed so stray spaces do not end up in the file name.
        tool = Trim(tool)

        'Suche in Applikation zusammengesetzten Pfad
        Try
            If fName.Length = 0 Then
                If sApplPath.Length Then
                    ' Local folders come first: Bilder\Profile\<folder>, then Bilder\<folder>,
                    ' both under the application path, with the offset prefix before the tool
                    ' name.
                    fName = sApplPath & "\Bilder\Profile\" & picFolder & "\" & sToolCharacter & tool & ".dxf"

                    If Not File.Exists(fName) Then
                        fName = sApplPath & "\Bilder\" & picFolder & "\" & sToolCharacter & tool & ".dxf"
                        If Not File.Exists(fName) Then fName = ""

                    End If
                End If
            End If
        Catch
            fName = ""
        End Try

        'Suche in uebergebene Pfad
        Try
            If fName.Length = 0 Then

                ' The configured DXF path is used only when no local copy exists. A hit there is
                ' copied into the local Bilder\Profile folder, so the next lookup finds it in the
                ' first local location.
                fName = sDxfPath & picFolder & "\" & sToolCharacter & tool & ".dxf"

                If Not File.Exists(fName) Then
                    fName = ""

                Else
                    'Datei aus Serverpfad aufs lokaleSystem, für die Zukunft, kopieren
                    copyDxfToLokal(sDxfPath, tool, picFolder)

                End If
            End If
        Catch
            fName = ""
        End Try

        getToolPicPath = fName
    End Function

    ''' <summary>kopiere die aktuelle Toolname-Datei in die lokalen Struktur (HDD) damit in Zukunft 
    ''' für diese Anzeige nicht mehr auf einen langsamen Netzwerkwerk-Link zugereift werden muss
    ''' </summary>
    ''' <param name="tool"></param>
    Private Sub copyDxfToLokal(ByVal srcPath As String, ByVal tool As String, ByVal picFolder As String)


        Dim srcFile As String
        Dim trgFile As String
        Dim tmpDir As String


        ' The relative part is built once so the source and target differ only in their root
        ' folder.
        Try
            tmpDir = picFolder & "\" & sToolCharacter & tool & ".dxf"
            srcFile = srcPath & tmpDir
            trgFile = sApplPath & "\Bilder\Profile\" & tmpDir
            ' File.Copy without overwrite throws if the target already exists or its folder is
            ' missing. Both cases are swallowed, so an existing local copy is never replaced.
            File.Copy(srcFile, trgFile)
        Catch
            'Fehler tritt auf wenn Dateien aus irgend einem Grund doch versagen
            '(Speicherplatz voll, Datenträger gesperrt ...)
        End Try

    End Sub

    Private Sub copyAllDxfToolToLokal()

        Try
            ' Nothing is copied without a configured DXF path. The keys of the two tool
            ' dictionaries are the tool names, and each set goes to its own subfolder.
            If sDxfPath.Length > 0 Then

                If dicToolConfig.Count > 0 Then
                    For Each sTmp As String In dicToolConfig.Keys
                        copyDxfToLokal(sDxfPath, sTmp, CFG_TOOLPATH)
                    Next
                End If

                If dicSpezConfig.Count > 0 Then
                    For Each sTmp As String In dicSpezConfig.Keys
                        copyDxfToLokal(sDxfPath, sTmp, CFG_SPZTOOLPATH)
                    Next
                End If
            End If
        Catch
        End Try

    End Sub

    Private Function getAllProfilNameFromDir(ByVal srcPath As String, ByRef profile() As String, ByVal srcExtension As String) As Boolean

        'Lokale Variable
        Dim retValue As Boolean = False


        Try
            ' The array is reset to one empty slot first, so a caller gets that shape when the
            ' folder is missing or has no matching files.
            ReDim profile(0)

            Dim dirInfo As New DirectoryInfo(srcPath)
            ' A missing folder makes GetFiles throw. The handler swallows it and the result is
            ' False.
            Dim fileInfos As FileInfo() = dirInfo.GetFiles("*." & srcExtension)

            If fileInfos.Count > 0 Then

                ' The size is one more than the file count, leaving a spare empty slot at the end.
                ' Example: three files fill indices 0..2 with file names including the extension,
                ' and index 3 stays Nothing.
                ReDim profile(fileInfos.Count)

                Dim cntProfiles As Integer = 0
                For Each tmpFileInfo As FileInfo In fileInfos
                    profile(cntProfiles) = tmpFileInfo.Name
                    cntProfiles += 1
                Next

                retValue = True
            End If

        Catch
        End Try

        ' True only when at least one file with the extension was found.
        getAllProfilNameFromDir = retValue
    End Function

#End Region

End Class
