Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports System.Math

Module modDxf

    ''' <summary>
    ''' Layer table shared by every import. GetLayerData fills it from the TABLES section, either
    ''' rebuilding it or, with addLayer, appending to it. GetColorData reads it to colour entities
    ''' that carry no colour of their own.
    ''' </summary>
    Dim PicLayer() As Layer
    ''' <summary>
    ''' One layer entry. The numeric suffixes are the DXF group codes the values come from: 6 for
    ''' the linetype name and 62 for the colour index, which GetLayerData copies from the line after
    ''' each code.
    ''' </summary>
    Structure Layer
        Dim Name As String
        Dim Linestyle_6 As String
        Dim Thickness_39 As Long
        Dim Color_62 As Long
    End Structure
    ''' <summary>
    ''' Decimal separator of the current culture. ImportDXF refreshes it and RoundVal reads it.
    ''' Before the first import it is Nothing, so RoundVal parses without replacing dots.
    ''' </summary>
    Dim decimalChar As String
    Private Structure PicRefData
        Dim xBound As MinMaxVal
        Dim yBound As MinMaxVal
        Dim X_mm As Single
        Dim Y_mm As Single
        Dim baseScaling As Single
        Dim recX0 As Integer
        Dim recY0 As Integer
        Dim recWidth As Integer
        Dim recHeight As Integer
        Dim visuWidth As Integer
        Dim visuHeight As Integer
        Dim Ok As Boolean
    End Structure
    ''' <summary>
    ''' Named group of entities from the BLOCKS section. Paint_Dxf draws each block's entities at
    ''' their own coordinates, after the top-level entities.
    ''' </summary>
    Structure Block
        Dim Name As String
        Dim Entities As Geometrie()
    End Structure
    ''' <summary>
    ''' After AnalyseEntitiess the Data array is positional, and its layout depends on Type. LINE
    ''' holds x1, y1, x2, y2. ARC holds centre x, y, radius, and start and end angle in degrees.
    ''' CIRCLE holds centre and radius. ELLIPSE holds centre, major-axis end point and the values of
    ''' codes 40, 41 and 42. TEXT holds insertion point, height, rotation and the string.
    ''' Linestyle_6 is a number that showDXFGeometrie casts to a DashStyle.
    ''' </summary>
    Structure Geometrie
        Dim Type As String
        Dim Color_62 As Long
        Dim Thickness_39 As Long
        Dim Layer_8 As String
        Dim Linestyle_6 As Integer
        Dim Data As Variable()
    End Structure
    ''' <summary>
    ''' During parsing, Key is the DXF group code and Value the raw text of the following line.
    ''' SetGeoDataKey later overwrites Key with the array position, so lookups by group code through
    ''' cVal only work on raw records.
    ''' </summary>
    Structure Variable
        Dim Key As Integer
        Dim Value As Object
    End Structure
    Structure MinMaxVal
        Dim Min As Double
        Dim Max As Double
    End Structure
    ''' <summary>
    ''' setMinMax sets Ok to True once at least one point has been taken into the minimum or
    ''' maximum.
    ''' </summary>
    Structure PointMillimeter
        Dim X As Double
        Dim Y As Double
        Dim Ok As Boolean
    End Structure
    Structure RECT
        Dim X1 As Double
        Dim Y1 As Double
        Dim X2 As Double
        Dim Y2 As Double
    End Structure
    Structure cadpoint
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
    End Structure
    Dim bmpProfil As Bitmap
    Dim bmpCnvProfil As Bitmap
    Dim bmpTool As Bitmap
    Dim drawPen As Pen
    ''' <summary>
    ''' One imported drawing. At the end of an import, ImportResult receives the importState value.
    ''' CreateTimeTicks receives the DXF file's last-write time, which saveConvertedDxf stamps on
    ''' the converted file.
    ''' </summary>
    Structure dxfData
        Dim ProfilName As String
        Dim ImportModus As Integer
        Dim ImportResult As Integer
        Dim CreateTimeTicks As Long
        Dim Block As Block()
        Dim Entities As Geometrie()
        Dim RefData As DXFRefData
    End Structure
    ''' <summary>
    ''' View and tool reference for a drawing. Bounds are in millimetres, and MinFrame adds a margin
    ''' on every side when the view is fitted. actZoom feeds the scaling (1 - actZoom) /
    ''' HomeScaling, so 0 shows the fitted view and values toward 1 enlarge it. actDotShift is a pan
    ''' in picture-box pixels, and bNullPunktObenLinks puts the origin at the top-left corner.
    ''' refX_mm/refY_mm, ToolDistance and ToolAngle (degrees) place markers and the merged tool, and
    ''' Paint_MarkingPoint writes the DotPoint and DotEnd results.
    ''' </summary>
    Structure DXFRefData
        Dim xBound As MinMaxVal
        Dim yBound As MinMaxVal
        Dim MinFrame As Double
        Dim refX_mm As Single
        Dim refY_mm As Single
        Dim actZoom As Single
        Dim actZoomStep As Single
        Dim actDotShift As mousePointInPic
        Dim bNullPunktObenLinks As Boolean
        Dim ToolDistance As Single
        Dim StartValue As Single
        Dim ToolAngle As Single
        Dim DotPointX As Single
        Dim DotPointY As Single
        Dim DotEndX As Single
        Dim DotEndY As Single
        Dim Ok As Boolean
    End Structure
    ''' <summary>
    ''' Batch job for the convert worker. A Name entry may start with a five-character prefix that
    ''' convertWorker_DoWork strips. ReadIndex is the next entry to process; ConvertDxfProfil resets
    ''' it to 0.
    ''' </summary>
    Structure convertInputData
        Dim Name() As String
        Dim srcDxfPath As String
        Dim trgDxfPath As String
        Dim srcExtension As String
        Dim trgSize As System.Drawing.Size
        Dim trgWithPicSize As Boolean
        Dim trgWithProfillage As Boolean
        Dim ReadIndex As Integer
    End Structure
    Structure MouseInfoPoint
        Dim MousePoint As Point
        Dim InfoText As String
    End Structure
    '##################################
    ''' <summary>
    ''' Class to import DXF-File-Data 
    ''' </summary>
    Class DxfImportData
        ''' <summary>
        ''' Image property tag ids: 305 is the software tag and &amp;H9286 the user-comment tag.
        ''' saveConvertedDxf writes both (as &amp;H131 and &amp;H9286), and importBitmapProfilPic
        ''' reads them back to recognise a converted profile bitmap.
        ''' </summary>
        Enum bmpPropID
            PropertyTagSoftwareUsed = 305
            PropertyTagExifUserComment = &H9286         ' 37510
        End Enum
        ''' <summary>
        ''' Life cycle of a job. A start function sets IS_STARTED. The DoWork handler sets IS_ACTIVE
        ''' and then IMPORT_OK or IMPORT_ERROR. The Completed handler sets IMPORT_CANCELED or
        ''' IMPORT_ERROR when the worker reports a cancel or an exception. The convert worker ends
        ''' in NOT_ACTIVE instead of IMPORT_OK.
        ''' </summary>
        Enum importState
            NOT_ACTIVE = 0
            IS_STARTED = 1
            IS_ACTIVE = 2
            IMPORT_OK = 3
            IMPORT_CANCELED = 4
            IMPORT_ERROR = 5
        End Enum
        ''' <summary>
        ''' Each array gets one empty element, so GetUpperBound(0) returns 0 instead of failing on
        ''' Nothing when the record is painted or scanned before any data arrives.
        ''' </summary>
        Sub New()
            ReDim DxfData.Block(0)
            ReDim DxfData.Entities(0)
        End Sub
        Public filePath As String
        Public DxfData As dxfData
        ''' <summary>
        ''' Selects the reader in importWorker_DoWork. importBitmapProfilPic may change it to CVDXF
        ''' or BITMAP, depending on what it finds in the file.
        ''' </summary>
        Public ImportModus As Integer
        ''' <summary>
        ''' The start function sets it True right after RunWorkerAsync, and only the Completed
        ''' handler sets it back to False. The polling functions read it to know when DxfData and
        ''' State are final.
        ''' </summary>
        Public Runs As Boolean
        Public State As Integer
        Friend convState As Integer
    End Class
    ''' <summary>
    ''' Mapping between the picture box and the base bitmaps, all of which are BaseBmpSize pixels at
    ''' 192 dpi. srcRectangle is the part of the base bitmap shown and trgRectangle the picture-box
    ''' size. ActualScaling is base pixels per box pixel, so srcRectangle is trgRectangle times
    ''' ActualScaling. HomeScaling is box millimetres per drawing millimetre in the fitted view, and
    ''' VisuScaling is box pixels per drawing millimetre. PointZero_PX and PointZero_MM locate the
    ''' drawing origin in the base bitmap.
    ''' </summary>
    Private Structure VisuRefData
        Dim BaseBmpSize As Size
        Dim BaseBmpDpi As Single
        Dim HomeScaling As Double
        Dim VisuScaling As Single
        Dim ActualScaling As Double
        Dim ActualZoom As Single
        Dim srcRectangle As Rectangle
        Dim trgRectangle As Rectangle
        Dim PointZero_MM As PointMillimeter
        Dim PointZero_PX As Point
        Dim MirrorIsOn As Boolean
        Dim InfoText As String
        Dim InfoMaus As MouseInfoPoint
        Dim Ok As Boolean
    End Structure
    ''' <summary>
    ''' Single view state shared by painting, mouse conversion and the grid. The convert worker
    ''' works on a copy of it, so the interactive view is not rescaled.
    ''' </summary>
    Private visuData As VisuRefData
    Private Const PI = 3.1415926535897931F
    ''' <summary>
    ''' Start values for the bounding search: the minimum begins at +9E99 and the maximum at -9E99,
    ''' so the first point replaces both.
    ''' </summary>
    Private Const INFINITY = 9.0E+99
    ''' <summary>
    ''' Margin in millimetres added on each side of the drawing bounds when the view is fitted.
    ''' </summary>
    Private Const VISU_PICFRAME As Double = 15
    ''' <summary>
    ''' In millimetres, because entities are drawn with the page unit set to millimetres.
    ''' </summary>
    Private Const PENWIDTH_DEFAULT As Single = 0.35F

    ''' <summary>
    ''' The interactive import and the batch conversion each have their own job record and
    ''' BackgroundWorker. Both workers are created on first use and released in VisuPics_Dispose.
    ''' </summary>
    Dim importDxfData As DxfImportData
    Dim convertDxfData As DxfImportData
    Dim convertDxfProfile As convertInputData
    Dim importDxfWorker As BackgroundWorker = Nothing
    Dim convertDxfWorker As BackgroundWorker = Nothing
    ''' <summary>
    ''' MergeToolDXF passes this to showDXFGeometrie. When True the tool is drawn without rotation;
    ''' when False, the default, it is rotated by the given angle.
    ''' </summary>
    Public NoRotateMergePic As Boolean
    ' Rufe diese Funktion auf um die Profilgeometrie in eine eigene Task zu verlagern
    ' -> besserer Bedienkomfort 
    ' Das Ergebnis wird in der Task "ConvertWorker_Completed()" abgefragt ...
    ' 12.09.2015 
    Public Function ConvertDxfProfil(ByVal pathDxf As String, ByVal sProfile() As String, ByVal cvPath As String, ByVal srcExt As String, _
                                     ByVal picWidth As Integer, ByVal picHeight As Integer, _
                                     Optional ByVal usePicSize As Boolean = False, Optional ByVal useProfillage As Boolean = False) As Boolean
        ' Starts the batch conversion in the background and returns True if it started. An empty
        ' list, an empty target path or a busy worker returns False, as does a start that throws.
        Dim bRetVal As Boolean = False
        Try
            ' The worker and its handlers are created only on the first call and reused for later
            ' batches.
            If convertDxfWorker Is Nothing Then
                convertDxfWorker = New BackgroundWorker
                AddHandler convertDxfWorker.DoWork, AddressOf convertWorker_DoWork
                AddHandler convertDxfWorker.RunWorkerCompleted, AddressOf convertWorker_Completed
                convertDxfWorker.WorkerSupportsCancellation = True
            End If
            ' A null profile list throws here and the catch returns False. A batch that is already
            ' running is never replaced.
            If Not convertDxfWorker.IsBusy AndAlso sProfile.Length > 0 AndAlso cvPath.Length > 0 Then
                convertDxfProfile.Name = sProfile
                convertDxfProfile.srcDxfPath = pathDxf
                convertDxfProfile.trgDxfPath = cvPath
                convertDxfProfile.srcExtension = srcExt
                convertDxfProfile.trgSize.Width = picWidth
                convertDxfProfile.trgSize.Height = picHeight
                convertDxfProfile.trgWithPicSize = usePicSize
                convertDxfProfile.trgWithProfillage = useProfillage
                convertDxfProfile.ReadIndex = 0
                ' Each batch gets a new job record, so State and Runs of an earlier batch cannot
                ' leak into this one.
                convertDxfData = Nothing
                convertDxfData = New DxfImportData
                convertDxfData.State = DxfImportData.importState.IS_STARTED
                convertDxfWorker.RunWorkerAsync()
                ' Runs is raised only after the start succeeded. If RunWorkerAsync throws, the job
                ' keeps Runs False and the function returns False.
                convertDxfData.Runs = True
                bRetVal = True
            End If
        Catch
        End Try
        Return bRetVal
    End Function
    ''' <summary>
    ''' Returns False before any batch was started. Afterwards it reports the latest batch, which
    ''' stays True until convertWorker_Completed runs.
    ''' </summary>
    Public Function ConvertDxfProfil_Runs() As Boolean
        If convertDxfWorker Is Nothing Then Return False
        Return convertDxfData.Runs
    End Function
    Public Sub ConvertDxfProfil_Cancel()
        If convertDxfWorker Is Nothing Then Exit Sub
        ' Only asks the worker to stop. convertWorker_DoWork checks the request before each
        ' profile, so the current file is finished first.
        If convertDxfData.Runs Then convertDxfWorker.CancelAsync()
    End Sub
    ''' <summary>
    ''' Starts an asynchronous read of one file into a fresh DxfImportData and returns True if the
    ''' worker started; the result is fetched later through ImportDxfProfil_Runs. An empty path or a
    ''' busy worker returns False.
    ''' </summary>
    Public Function ImportDxfProfil(ByVal filePathDXF As String) As Boolean
        Dim bRetVal As Boolean = False
        Try
            importWorker_Init()
            If Not importDxfWorker.IsBusy AndAlso filePathDXF.Length > 0 Then
                importDxfData = Nothing
                importDxfData = New DxfImportData
                importDxfData.filePath = filePathDXF
                ' A path containing ".bmp" in any letter case, such as "D:\Prof\A.BMP", switches
                ' to CVDXF mode and is read as a bitmap. Otherwise ImportModus keeps its initial
                ' 0.
                If filePathDXF.ToLower.Contains(".bmp") Then importDxfData.ImportModus = importModi.CVDXF
                importDxfData.State = DxfImportData.importState.IS_STARTED
                importDxfWorker.RunWorkerAsync()
                importDxfData.Runs = True
                bRetVal = True
            End If
        Catch
        End Try
        Return bRetVal
    End Function
    ''' <summary>
    ''' Same start sequence as ImportDxfProfil, but always in BITMAP mode. importBitmapProfilPic
    ''' still switches to CVDXF when the file carries the converted-profile marker.
    ''' </summary>
    Public Function ImportDxfProfil_Bitmap(ByVal filePathbitmap As String) As Boolean
        Dim bRetVal As Boolean = False
        Try
            importWorker_Init()
            If Not importDxfWorker.IsBusy AndAlso filePathbitmap.Length > 0 Then
                importDxfData = Nothing
                importDxfData = New DxfImportData
                importDxfData.filePath = filePathbitmap
                importDxfData.ImportModus = importModi.BITMAP
                importDxfData.State = DxfImportData.importState.IS_STARTED
                importDxfWorker.RunWorkerAsync()
                importDxfData.Runs = True
                bRetVal = True
            End If
        Catch
        End Try
        Return bRetVal
    End Function
    ''' <summary>
    ''' Returns True while the import runs and leaves dxf untouched. Once Runs is False it copies
    ''' the imported drawing into dxf, together with the final mode and state, so the caller checks
    ''' ImportResult for IMPORT_OK.
    ''' </summary>
    Public Function ImportDxfProfil_Runs(ByRef dxf As dxfData) As Boolean
        ImportDxfProfil_Runs = importDxfData.Runs
        If importDxfWorker Is Nothing Then Exit Function
        If importDxfData.Runs = False Then
            dxf = importDxfData.DxfData
            dxf.ImportModus = importDxfData.ImportModus
            dxf.ImportResult = importDxfData.State
        End If
    End Function
    Public Sub ImportDxfProfil_Cancel()
        If importDxfWorker Is Nothing Then Exit Sub
        If importDxfData.Runs Then importDxfWorker.CancelAsync()
    End Sub
    ' 1) starte den Background-Worker um eine DXF-Datei einzulesen 
    ' 2) rufe in einem Timer in regelmäßigen abständen folgenden Befehl auf ...
    ' 3) wenn ImportDxf_Runs = False und ImportResult = DxfImportData.importState.IMPORT_OK dann wurde 'dxfImported' gefüllt
    Public Function ImportDXF(ByVal filePathDXF As String, ByRef dxfImported As dxfData, Optional ByVal addLayer As Boolean = False) As Boolean
        Dim sLayer() As String = Nothing
        Dim srTr As System.IO.StreamReader = Nothing
        Dim bbEnd As Boolean
        Dim iNb As Integer
        ImportDXF = False
        Try
            ' Refreshed on each import because RoundVal uses it while AnalyseEntitiess converts
            ' angles.
            decimalChar = GetSystemDecimalChar()
            ' The caller's previous blocks and entities are discarded; each array restarts with
            ' one empty element.
            ReDim dxfImported.Block(0)
            ReDim dxfImported.Entities(0)
            srTr = New System.IO.StreamReader(filePathDXF)
            If CheckFileformat(srTr) <> 0 Then
                If FindCommand(srTr, "HEADER") Then
                    ' For example "AC1015" and "AC1009" both contain "AC10" and are accepted.
                    If GetHeaderData(srTr) Then
                        If FindCommand(srTr, "TABLES") Then
                            If GetSectionData(srTr, "LAYER", "ENDTAB", "ENDSEC", sLayer) Then
                                ' With addLayer False the table is rebuilt from index 0; with True
                                ' the new layers are appended after the existing ones.
                                GetLayerData(sLayer, PicLayer, addLayer)
                            End If
                        End If
                        If FindCommand(srTr, "BLOCKS") Then
                            iNb = dxfImported.Block.GetUpperBound(0)
                            ' Each pass reads one BLOCK ... ENDBLK span. An accepted block fills
                            ' slot iNb and a new empty slot is appended. A rejected block leaves
                            ' its slot to be reused by the next block.
                            While Not bbEnd
                                If GetSectionData(srTr, "BLOCK", "ENDBLK", "ENDSEC", sLayer) Then
                                    If GetBlockData(sLayer, dxfImported.Block(iNb)) Then
                                        iNb = iNb + 1
                                        ReDim Preserve dxfImported.Block(iNb)
                                        ReDim Preserve dxfImported.Block(iNb).Entities(0)
                                    End If
                                Else
                                    ' GetSectionData returns False when ENDSEC comes before
                                    ' another BLOCK or the file ends, which ends the loop.
                                    bbEnd = True
                                End If
                            End While
                            ' Drops the trailing empty slot. With no accepted block iNb is 0 and
                            ' Block becomes an empty array, whose upper bound of -1 makes the
                            ' painting loops skip it.
                            ReDim Preserve dxfImported.Block(iNb - 1)
                            bbEnd = False
                        Else
                            FindCommand(srTr, "ENDSEC")
                        End If
                        ' End marker and section end are both ENDSEC, so every line of the
                        ' ENTITIES section is collected.
                        GetSectionData(srTr, "ENTITIES", "ENDSEC", "ENDSEC", sLayer)
                        GetDXFInstructions(sLayer, dxfImported.Entities)
                        ' Stored so saveConvertedDxf can give the converted file the same
                        ' last-write time as its DXF.
                        dxfImported.CreateTimeTicks = (New System.IO.FileInfo(filePathDXF)).LastWriteTime.Ticks
                        ImportDXF = True
                    End If
                End If
            End If
        Catch exc As Exception
        Finally
            ' The reader is released on every path, including a rejected header or a parse
            ' exception.
            If srTr IsNot Nothing Then
                srTr.Dispose()
                srTr.Close()
            End If
        End Try
    End Function
#Region "DXF Visualisierung"
    ''' <summary>
    ''' Must run before any painting. It sizes the base bitmaps for a 500 x 500 mm area at 192 dpi,
    ''' puts the drawing origin in their centre and creates the import worker.
    ''' </summary>
    Public Sub VisuPics_Init(ByVal picB As System.Windows.Forms.PictureBox)
        Try
            ' zunächst einmal muss der "visuData.baseScaling" gesetzt werden
            ' als Grundlage dient eine Profilgröße von 500 x 500 mm
            createBitmap(bmpProfil, 10, 10)
            ' The temporary 10 x 10 bitmap exists only to get a Graphics with the 192 dpi that
            ' createBitmap sets. At that resolution 500 mm gives 500 / 25.4 * 192 = 3779.5,
            ' rounded to 3780 pixels.
            Using g As Graphics = Graphics.FromImage(bmpProfil)
                With visuData
                    .BaseBmpSize.Width = Convert.ToInt32(modDxf.MillimetersToPixels(500, g.DpiX))
                    .BaseBmpSize.Height = .BaseBmpSize.Width
                    ' suche einen allgemeinen Punkt im Koordinatenursprung
                    visuData.PointZero_MM.X = 250
                    visuData.PointZero_MM.Y = 250
                    ' The origin sits at 250 mm, the centre, which is pixel 3780 / 2 = 1890 in
                    ' both directions. Paint_Dxf shifts its drawing by PointZero_MM to match,
                    ' covering about -250 to +250 mm on each axis.
                    visuData.PointZero_PX.X = .BaseBmpSize.Width / 2
                    visuData.PointZero_PX.Y = .BaseBmpSize.Width / 2    ' BewusstWidth - weil generell nur der ?Durchmesser relevant ist?
                End With
                g.Dispose()
            End Using
            With visuData
                ' die BasicBitmap wird nur einmal erzeugt und dient ausschließlich der Dimensionierung von visuData.basisScaling
                ' der eigentliche DXF-Profilplot wird mit "visuData.baseScaling" in bbmpPrfl gezeichnet.
                createBitmap(bmpProfil, .BaseBmpSize.Width, .BaseBmpSize.Height)
                clearBitmap(bmpProfil, Color.Transparent)
                createBitmap(bmpTool, .BaseBmpSize.Width, .BaseBmpSize.Height)
                clearBitmap(bmpTool, Color.Transparent)
                With picB
                    ' picB.Image is an Image property, so this picks the Image overload, which
                    ' does not change the resolution. VB writes the new bitmap back into the
                    ' property after the call.
                    createBitmap(.Image, 10, 10)
                    clearBitmap(picB.Image, Color.Transparent)
                End With
                createBitmap(bmpCnvProfil, .BaseBmpSize.Width, .BaseBmpSize.Height)
                clearBitmap(bmpCnvProfil, Color.Transparent)
            End With
            importWorker_Init()
        Catch exc As Exception
            MsgBox(exc.Message & " - VisuPic_Init -1")
        End Try
    End Sub
    ''' <summary>
    ''' clearFunc is a set of funcImages bit flags, and each And test handles one target. The
    ''' default RESET_ALLPICS selects the combination of targets that flag contains.
    ''' </summary>
    Public Sub VisuPics_Clear(Optional ByVal picB As System.Windows.Forms.PictureBox = Nothing, Optional ByVal clearFunc As Integer = funcImages.RESET_ALLPICS)
        Try
            If clearFunc And funcImages.RESET_PROFIL Then clearBitmap(bmpProfil, Color.Transparent)
            If clearFunc And funcImages.RESET_WKZ Then clearBitmap(bmpTool, Color.Transparent)
            If picB IsNot Nothing Then
                If clearFunc And funcImages.RESET_VISUBOX Then
                    clearBitmap(picB.Image, Color.Transparent)
                    picB.Invalidate()
                End If
            End If
            If clearFunc And funcImages.RESET_VISUDATA Then
                visuData.InfoText = ""
            End If
            If clearFunc And funcImages.RESET_CNVBMP Then clearBitmap(bmpCnvProfil, Color.Transparent)
            If clearFunc And funcImages.DISPOSE_PROFIL Then
                ' Unlike the other flags, this replaces bmpProfil with a new transparent bitmap of
                ' base size instead of clearing the existing one.
                createBitmap(bmpProfil, visuData.BaseBmpSize.Width, visuData.BaseBmpSize.Height)
            End If
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Alle Bitmaps deinitialisieren, wenn nicht mehr benötigt (&Speicherplatz freizugeben) ...
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub VisuPics_Dispose()
        Try
            disposeBitmap(bmpProfil)
            disposeBitmap(bmpTool)
            disposeBitmap(bmpCnvProfil)
            If importDxfWorker IsNot Nothing Then
                ' A running worker only receives a cancel request. Its handlers are detached and
                ' it is disposed at once, without waiting for DoWork to return.
                If importDxfWorker.IsBusy Then importDxfWorker.CancelAsync()
                RemoveHandler importDxfWorker.DoWork, AddressOf importWorker_DoWork
                RemoveHandler importDxfWorker.RunWorkerCompleted, AddressOf importWorker_Completed
                importDxfWorker.Dispose()
                importDxfWorker = Nothing
            End If
            If convertDxfWorker IsNot Nothing Then
                If convertDxfWorker.IsBusy Then convertDxfWorker.CancelAsync()
                RemoveHandler convertDxfWorker.DoWork, AddressOf convertWorker_DoWork
                RemoveHandler convertDxfWorker.RunWorkerCompleted, AddressOf convertWorker_Completed
                convertDxfWorker.Dispose()
                convertDxfWorker = Nothing
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Full redraw of a profile. It clears all pictures, draws the entities into bmpProfil, forces
    ''' a refit of the view to dxf.RefData and shows it. When cvPath is given it also saves the
    ''' visible part as a marked BMP (target "DXF").
    ''' </summary>
    Public Sub Paint_ProfilDXF(ByVal picB As System.Windows.Forms.PictureBox, ByRef dxf As dxfData, ByVal actVisuData As visualingData,
                               Optional ByVal cvPath As String = "", Optional ByVal Layer As String = "")
        Try
            VisuPics_Clear(picB)
            Paint_Dxf(dxf, bmpProfil, Layer)
            ' With Ok False, scalPicToVisuData takes its full recompute path and fits the new
            ' drawing into the picture box.
            visuData.Ok = False
            Show_ProfilAndTool(picB, dxf.RefData, actVisuData, True)
            saveConvertedDxf(dxf, bmpProfil, visuData, cvPath, "DXF", False, False)
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws in millimetres with the origin moved to PointZero_MM, so drawing coordinates map
    ''' around the bitmap centre, and the showDXF helpers negate Y. A line end at (100, 40) mm lands
    ''' at page (350, 210) mm, about pixel (2646, 1587) of the 3780-pixel base bitmap.
    ''' </summary>
    Public Sub Paint_Dxf(ByVal dxfToPaint As dxfData, ByVal paintOn As Bitmap, Optional ByVal Layer As String = "")
        Dim i As Integer
        Dim j As Integer
        Dim Col As Color
        Try
            If paintOn IsNot Nothing Then
                Using g As Graphics = Graphics.FromImage(paintOn)
                    With g
                        .SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed
                        .TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                        .PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighSpeed
                        .InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Low
                        .CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed
                        .PageUnit = GraphicsUnit.Millimeter
                        .TranslateTransform(visuData.PointZero_MM.X, visuData.PointZero_MM.Y)
                    End With
                    ' Top-level entities are drawn first, then each block's entities, so blocks
                    ' paint over them. The Layer argument limits both to one layer; an empty
                    ' string draws all layers.
                    For i = 0 To dxfToPaint.Entities.GetUpperBound(0)
                        showDXFGeometrie(g, _
                                         dxfToPaint.Entities, i, _
                                         0, 0, 0, 0, _
                                         Layer)
                    Next i
                    For j = 0 To dxfToPaint.Block.GetUpperBound(0)
                        If dxfToPaint.Block(j).Entities IsNot Nothing Then
                            ' Black block entities are drawn green with alpha 255 - 2j, which
                            ' starts again at 255 from block 128 on.
                            Col = Color.FromArgb(255 - (2 * j) Mod 256, Color.Green)
                            For i = 0 To dxfToPaint.Block(j).Entities.GetUpperBound(0)
                                showDXFGeometrie(g, dxfToPaint.Block(j).Entities, i, 0, 0, 0, 0, Layer, Col)
                            Next i
                        End If
                    Next j
                End Using
            End If
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the box image with a new blank bitmap of the box size and writes the text centred
    ''' horizontally, with its top at half the height. For example, a 120 px wide text in a 400 px
    ''' box starts 140 px from the left.
    ''' </summary>
    Public Sub Show_OnlyText(ByVal picB As System.Windows.Forms.PictureBox, ByVal text As String, Optional ByVal size As Single = 16,
                             Optional ByVal color As Color = Nothing)
        Dim f As Font
        Dim sz As SizeF
        Try
            f = New Font("Arial", size)
            sz = New SizeF
            ' An omitted colour arrives as the empty Color and is turned into black.
            If color = Nothing Then color = Color.Black
            picB.Image = New Bitmap(picB.Width, picB.Height)
            Using g As Graphics = Graphics.FromImage(picB.Image)
                sz = g.MeasureString(text, f, picB.Width)
            End Using
            showDXFText(picB.Image, text, (picB.Width - sz.Width) / 2, picB.Height / 2, 0, size, color)
            picB.Invalidate()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Same placement as Show_OnlyText, but draws onto the current box image and does not
    ''' invalidate the box, so the caller must refresh it. A box without an image fails silently.
    ''' </summary>
    Public Sub Show_Text(ByVal picB As System.Windows.Forms.PictureBox, ByVal text As String, Optional ByVal size As Single = 16, Optional ByVal color As Color = Nothing)
        Dim f As Font
        Dim sz As SizeF
        Try
            f = New Font("Arial", size)
            sz = New SizeF
            If color = Nothing Then color = Color.Black
            Using g As Graphics = Graphics.FromImage(picB.Image)
                sz = g.MeasureString(text, f, picB.Width)
            End Using
            showDXFText(picB.Image, text, (picB.Width - sz.Width) / 2, picB.Height / 2, 0, size, color)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Brings visuData up to date for this drawing and box. It then composes a new box image from
    ''' the grid, the visible part of bmpProfil and the visible part of bmpTool, in that order, so
    ''' the tool appears over the profile.
    ''' </summary>
    Public Sub Show_ProfilAndTool(ByVal picB As System.Windows.Forms.PictureBox, ByVal dxfRef As DXFRefData, ByVal actVisuData As visualingData, _
                                  Optional ByVal resetRefData As Boolean = False, Optional ByVal mausInfo As MouseInfoPoint = Nothing)
        Try
            scalPicToVisuData(picB.Size, dxfRef, visuData, resetRefData)
            ' Missing profile dimensions are taken from the maximum bounds before the grid uses
            ' them for the safety circle. For example, yBound.Max 45 mm gives PrfHeight 45.
            If actVisuData.SafetyData.PrfHeight = 0 OrElse actVisuData.SafetyData.PrfWidth = 0 Then
                actVisuData.SafetyData.PrfHeight = dxfRef.yBound.Max
                actVisuData.SafetyData.PrfWidth = dxfRef.xBound.Max
            End If
            ' Nothing is drawn when scalPicToVisuData could not produce a valid mapping.
            If visuData.Ok Then
                ' The previous image is disposed only after the box holds the new one, so the
                ' control never refers to a disposed image.
                Dim oldImage As Image = picB.Image
                picB.Image = New Bitmap(picB.Width, picB.Height)
                If oldImage IsNot Nothing Then oldImage.Dispose()
                Using g As Graphics = Graphics.FromImage(picB.Image)
                    g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed
                    g.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighSpeed
                    g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed
                    With visuData
                        createBackgroundGrid(g, picB.Size, visuData, actVisuData)
                        ' srcRectangle is trgRectangle times ActualScaling, so this shrinks the
                        ' base bitmap by ActualScaling. With scaling 1.89, a 756 x 567 pixel
                        ' region fills a 400 x 300 box.
                        g.DrawImage(bmpProfil, .trgRectangle, .srcRectangle, GraphicsUnit.Pixel)
                        g.DrawImage(bmpTool, .trgRectangle, .srcRectangle, GraphicsUnit.Pixel)
                    End With
                End Using
                picB.Invalidate()
                ' The flip mirrors the finished image, grid included. Invalidate only schedules a
                ' repaint, so the flip and the texts drawn next still appear.
                If visuData.MirrorIsOn Then
                    picB.Image.RotateFlip(RotateFlipType.RotateNoneFlipX)
                End If
                ' Info and mouse texts are drawn after the flip, so they stay readable in a
                ' mirrored view.
                If visuData.InfoText.Length > 0 Then showGlobalInfotext(picB.Image, visuData.InfoText)
                ' Comparing a string with Nothing treats Nothing as empty, so both a missing and
                ' an empty mouse text are skipped.
                If mausInfo.InfoText <> Nothing Then showTextAtPosition(picB, mausInfo.InfoText, mausInfo.MousePoint)
            End If
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the drawing point under the mouse in place while zooming. It converts the mouse
    ''' position to millimetres before and after applying the new zoom, and pans the view by the
    ''' difference.
    ''' </summary>
    Public Sub Zoom_ProfilAndTool(ByVal picB As System.Windows.Forms.PictureBox, ByVal dxfRef As DXFRefData, _
                                  ByVal srcPoint As Point, ByVal actVisuData As visualingData, _
                                  Optional ByVal resetRefData As Boolean = False, Optional ByVal mausInfo As MouseInfoPoint = Nothing)
        Try
            ' Taken before rescaling, so it uses the old mapping.
            Dim lastPoint As PointMillimeter = Get_MetricCoordinates(srcPoint)
            ' This call applies the new actZoom and records it in ActualZoom. The second call
            ' inside Show_ProfilAndTool then skips the zoom step and only applies the shift
            ' computed below.
            scalPicToVisuData(picB.Size, dxfRef, visuData, resetRefData)
            ' Idee ist nun eine Verschiebung des Prfilbildes um die Differenz lastP.X / newP.X
            ' Dann lässt sich das Profil auch bei ZOOM verfolgen
            Dim newPoint As PointMillimeter = Get_MetricCoordinates(srcPoint)
            With dxfRef.actDotShift
                ' scalPicToVisuData multiplies the shift by ActualScaling, so it is passed in
                ' picture-box pixels.
                .dX = modDxf.MillimetersToPixels(lastPoint.X - newPoint.X, 192) / visuData.ActualScaling
                ' Negated because drawing Y grows upward while pixel Y grows downward.
                .dY = -modDxf.MillimetersToPixels(lastPoint.Y - newPoint.Y, 192) / visuData.ActualScaling
                ' dxfRef is a copy, so this shift and position reach only the following redraw,
                ' not the caller's record.
                .OnVisuInPixel = srcPoint
            End With
            Show_ProfilAndTool(picB, dxfRef, actVisuData, resetRefData, mausInfo)
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Converts a picture-box pixel to drawing millimetres. It scales the pixel into base-bitmap
    ''' pixels, converts that to mm and subtracts the origin's distance from the visible corner.
    ''' With ActualScaling 2, srcRectangle.X 1512 px (200 mm) and mouse X 378, the point is 100 mm
    ''' past the corner and the origin 250 - 200 = 50 mm past it, giving X = 50 mm. An invalid view
    ''' returns (0, 0).
    ''' </summary>
    Public Function Get_MetricCoordinates(ByVal mousePoint As Point) As PointMillimeter
        Dim metricPoint As PointMillimeter
        Try
            With visuData
                If .Ok Then
                    Dim zeroX As Double = .PointZero_MM.X - modDxf.PixelsToMillimeter(visuData.srcRectangle.X, .BaseBmpDpi)
                    If .MirrorIsOn Then
                        ' In a mirrored view the box image is flipped, so the origin is reflected
                        ' across the visible width and the resulting X is negated.
                        zeroX = modDxf.PixelsToMillimeter(visuData.srcRectangle.Width, .BaseBmpDpi) - zeroX
                        metricPoint.X = (modDxf.PixelsToMillimeter(mousePoint.X * visuData.ActualScaling, .BaseBmpDpi) - zeroX) * -1
                    Else
                        metricPoint.X = modDxf.PixelsToMillimeter(mousePoint.X * visuData.ActualScaling, .BaseBmpDpi) - zeroX
                    End If
                    ' Negated because drawing Y grows upward and box Y downward.
                    metricPoint.Y = (modDxf.PixelsToMillimeter(mousePoint.Y * visuData.ActualScaling, .BaseBmpDpi) - (.PointZero_MM.Y - modDxf.PixelsToMillimeter(visuData.srcRectangle.Y, .BaseBmpDpi))) * -1
                End If
            End With
        Catch exc As Exception
            metricPoint.X = 0
            metricPoint.Y = 0
        End Try
        Return metricPoint
    End Function
    ''' <summary>
    ''' setMirror 0 toggles, 1 sets the given state, and any other value leaves it unchanged. The
    ''' result is the mirror state now in force, which is read by Show_ProfilAndTool,
    ''' Get_MetricCoordinates, panning, and saving with useProfillage.
    ''' </summary>
    Public Function Toggle_VisuMirror(Optional ByVal setMirror As Integer = 0, Optional ByVal state As Boolean = False) As Boolean
        Try
            Select Case setMirror
                Case 0
                    visuData.MirrorIsOn = Not visuData.MirrorIsOn
                Case 1
                    visuData.MirrorIsOn = state
            End Select
            Toggle_VisuMirror = visuData.MirrorIsOn
        Catch exc As Exception
            Toggle_VisuMirror = False
        End Try
    End Function
    ''' <summary>
    '''   Holt das Profil bzw die Kontur neu ein - um danach ein Werkzeug abzubilden 
    ''' </summary>
    ''' <param name="importModus">0 entspricht einer DXF-Datei - 1 & 2 entspricht einem BITMAP-Datei und muss nun verifiziert werden</param>
    ''' <remarks></remarks>
    Public Sub getMinMaxForVisu(ByRef dxf As dxfData, ByVal prfName As String, ByVal importModus As Integer)
        Dim Pm1 As PointMillimeter
        Dim Pm2 As PointMillimeter
        Try
            Select Case importModus
                Case importModi.DXF
                    getMinMaxFromDXf(dxf, Pm1, Pm2)
                    dxf.RefData.MinFrame = VISU_PICFRAME
                    If (Pm1.Ok AndAlso Pm2.Ok) Then
                        dxf.RefData.xBound.Min = Pm1.X : dxf.RefData.xBound.Max = Pm2.X
                        dxf.RefData.yBound.Min = Pm1.Y : dxf.RefData.yBound.Max = Pm2.Y
                        dxf.RefData.bNullPunktObenLinks = False
                    End If
                Case Else
            End Select
            With dxf
                ' die Referenzpunkte nach dem Import muss man neu zentrieren !!
                .RefData.actZoom = 0
                .RefData.actDotShift.OnVisuInPixel.X = 0
                .RefData.actDotShift.OnVisuInPixel.Y = 0
                .RefData.actDotShift.dX = 0
                .RefData.actDotShift.dY = 0
                .ProfilName = prfName
                .RefData.Ok = True
            End With
        Catch exc As Exception

        End Try
    End Sub
#Region "Rechnergrafik"

    ''' <summary>
    '''     Bitmaps
    ''' </summary>
    ''' <remarks></remarks>    
    Private Sub createBitmap(ByRef image As Image, ByVal w As Integer, ByVal h As Integer)
        Try
            If image IsNot Nothing Then image.Dispose()
            image = New Bitmap(w, h)
        Catch exc As Exception
            image = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Also sets 192 dpi, the resolution that every millimetre/pixel conversion in this module
    ''' relies on; at 192 dpi one millimetre is about 7.56 pixels.
    ''' </summary>
    Private Sub createBitmap(ByRef image As Bitmap, ByVal w As Integer, ByVal h As Integer)
        Try
            If image IsNot Nothing Then image.Dispose()
            image = New Bitmap(w, h)
            image.SetResolution(192, 192)
        Catch exc As Exception
            image = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Loads from a file. GDI+ keeps the file open for as long as the bitmap lives.
    ''' </summary>
    Private Sub createBitmap(ByRef image As Image, ByVal filename As String)
        Try
            If image IsNot Nothing Then image.Dispose()
            image = New Bitmap(filename)
        Catch
            image = Nothing
        End Try
    End Sub
    Private Sub disposeBitmap(ByRef image As Image)
        Try
            If image IsNot Nothing Then image.Dispose()
            image = Nothing
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Fills the whole image with one colour. A Nothing image is ignored. Images that
    ''' Graphics.FromImage cannot draw on, such as indexed-pixel formats, fail silently.
    ''' </summary>
    Private Sub clearBitmap(ByRef image As Image, ByVal clrColor As Color)
        Try
            If image IsNot Nothing Then
                Using g As Graphics = Graphics.FromImage(image)
                    g.Clear(clrColor)
                    g.Dispose()
                End Using
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Draws in picture-box pixels: black axes through the drawing origin, a red cross of ±10 mm,
    ''' an optional magenta safety circle and an optional grey dashed 10 mm grid.
    ''' </summary>
    Private Sub createBackgroundGrid(ByVal bgGrid As Graphics, ByVal picBSize As Size, _
                                     ByRef visuData As VisuRefData, ByVal actVisuData As visualingData)
        Dim hx, hy, hp, vp, dimScal As Single
        Dim refX_Mitte, refY_Mitte As Single
        Try
            drawPen = New Pen(Color.FromArgb(255, 0, 0, 0))
            drawPen.Width = 0.1 '0.1 mm
            ' Origin position in the box. With PointZero_PX.X 1890, srcRectangle.X 1512 and
            ' ActualScaling 2, it lies at (1890 - 1512) / 2 = 189 px.
            refX_Mitte = (visuData.PointZero_PX.X - visuData.srcRectangle.X) / visuData.ActualScaling
            refY_Mitte = (visuData.PointZero_PX.Y - visuData.srcRectangle.Y) / visuData.ActualScaling
            ' VisuScaling is box pixels per drawing millimetre, so dimScal is the box length of 10
            ' mm. At ActualScaling 2 and 192 dpi that is 3.78 * 10 = 37.8 px.
            dimScal = visuData.VisuScaling * 10
            drawPen.DashStyle = Drawing2D.DashStyle.Solid
            bgGrid.DrawLine(drawPen, refX_Mitte, 0, refX_Mitte, picBSize.Height)
            bgGrid.DrawLine(drawPen, 0, refY_Mitte, picBSize.Width, refY_Mitte)
            drawPen.Color = Color.Red
            bgGrid.DrawLine(drawPen, refX_Mitte, refY_Mitte - dimScal, refX_Mitte, refY_Mitte + dimScal)
            bgGrid.DrawLine(drawPen, refX_Mitte - dimScal, refY_Mitte, refX_Mitte + dimScal, refY_Mitte)
            ' set unsafety area ? should be drawen ???
            If actVisuData.bShowSafetyArea Then
                Dim radSecure As Single
                drawPen.Color = Color.Magenta
                If (actVisuData.SafetyData.PrfHeight > 0.0 AndAlso actVisuData.SafetyData.PrfWidth > 0.0) Then
                    If actVisuData.SafetyData.Radius > 0.0F Then
                        radSecure = actVisuData.SafetyData.Radius
                    Else
                        ' Without an explicit radius, the circle encloses the profile rectangle
                        ' with a radius of half its diagonal. For example, 60 mm wide and 80 mm
                        ' high gives sqrt(30² + 40²) = 50 mm.
                        radSecure = Sqrt((actVisuData.SafetyData.PrfHeight / 2) ^ 2 + (actVisuData.SafetyData.PrfWidth / 2) ^ 2)
                    End If
                    ' The circle centre defaults to the middle of the profile rectangle. KreisX or
                    ' KreisY replace it when they differ from Nothing, so a centre coordinate of
                    ' exactly 0 falls back to the default. The values computed are the bounding
                    ' box's left and top edges in drawing millimetres.
                    Dim xkreO = (actVisuData.SafetyData.PrfWidth / 2) - radSecure
                    If actVisuData.SafetyData.KreisX <> Nothing Then xkreO = actVisuData.SafetyData.KreisX - radSecure
                    Dim ykreO = (actVisuData.SafetyData.PrfHeight / 2) + radSecure
                    If actVisuData.SafetyData.KreisY <> Nothing Then ykreO = CSng(actVisuData.SafetyData.KreisY) + radSecure
                    ' Bounding box in box pixels: the left edge is refX_Mitte plus the scaled left
                    ' coordinate, and the top edge lies above the axis by the scaled top
                    ' coordinate.
                    bgGrid.DrawArc(drawPen, _
                                   refX_Mitte + visuData.VisuScaling * xkreO, refY_Mitte - visuData.VisuScaling * ykreO, _
                                   visuData.VisuScaling * 2 * radSecure, visuData.VisuScaling * 2 * radSecure, _
                                   0, 360)
                End If

            End If
            If actVisuData.bShowGrid Then
                drawPen.Color = Color.DarkGray
                ' Dashes and gaps of one millimetre, given to GDI+ in units of the pen width.
                drawPen.DashPattern = {visuData.VisuScaling, visuData.VisuScaling, visuData.VisuScaling, visuData.VisuScaling}
                drawPen.DashStyle = Drawing2D.DashStyle.Custom
                ' On the upper side and the left side, lines start one millimetre away from the
                ' axis, leaving a small gap next to the axes there.
                vp = refY_Mitte - visuData.VisuScaling
                hx = refX_Mitte - dimScal
                ' Each loop steps outward from the origin by 10 mm until it leaves the box,
                ' covering both sides of both axes.
                Do Until hx < 0
                    bgGrid.DrawLine(drawPen, hx, refY_Mitte, hx, picBSize.Height)
                    bgGrid.DrawLine(drawPen, hx, vp, hx, 0)
                    hx = hx - dimScal
                Loop
                hx = refX_Mitte + dimScal
                Do Until hx > picBSize.Width
                    bgGrid.DrawLine(drawPen, hx, refY_Mitte, hx, picBSize.Height)
                    bgGrid.DrawLine(drawPen, hx, vp, hx, 0)
                    hx = hx + dimScal
                Loop
                hp = refX_Mitte - visuData.VisuScaling
                hy = refY_Mitte - dimScal
                Do Until hy < 0
                    bgGrid.DrawLine(drawPen, refX_Mitte, hy, picBSize.Width, hy)
                    bgGrid.DrawLine(drawPen, hp, hy, 0, hy)
                    hy = hy - dimScal
                Loop
                hy = refY_Mitte + dimScal
                Do Until hy > picBSize.Height
                    bgGrid.DrawLine(drawPen, refX_Mitte, hy, picBSize.Width, hy)
                    bgGrid.DrawLine(drawPen, hp, hy, 0, hy)
                    hy = hy + dimScal
                Loop
            End If
        Catch
        Finally
            ' The module-level drawPen is replaced on each call and disposed here, so no other
            ' method may rely on it afterwards.
            If drawPen IsNot Nothing Then drawPen.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the visible part of a painted DXF profile to cvPath &amp; ProfilName &amp; "." &amp;
    ''' extension, so cvPath must end with a path separator. It does nothing for non-DXF imports, an
    ''' invalid view or an empty path. Target "DXF" produces a transparent BMP carrying two property
    ''' tags, a marker text and the bounds, which importBitmapProfilPic uses to place the picture
    ''' again. Other targets get a white background and may be resized to the box size or mirrored.
    ''' </summary>
    Private Sub saveConvertedDxf(ByVal dxf As dxfData, ByVal bmpPic As Bitmap, ByVal vData As VisuRefData, _
                                 ByVal cvPath As String, ByVal trgExt As String, _
                                 Optional ByVal usePicSize As Boolean = False, Optional ByVal useProfillage As Boolean = False)
        Dim xykomm As String
        Dim imFormat As ImageFormat
        Try
            If (dxf.ImportModus = importModi.DXF) AndAlso (vData.Ok) AndAlso (cvPath.Length > 0) Then
                ' The output size is srcRectangle, the base-bitmap pixels behind the current view.
                ' It uses the same 192 dpi, so the copy is pixel for pixel.
                Using bmpPack As Bitmap = New Bitmap(vData.srcRectangle.Width, vData.srcRectangle.Height)
                    ' PropertyItem has no public constructor, so an item is taken from an embedded
                    ' resource image and rewritten for each tag.
                    Dim myPropItem As PropertyItem = My.Resources.Cross_16.PropertyItems(0)
                    bmpPack.SetResolution(192, 192)
                    Select Case trgExt.ToUpper
                        Case "BMP" : imFormat = ImageFormat.Bmp
                        Case "JPG" : imFormat = ImageFormat.Jpeg
                        Case "PNG" : imFormat = ImageFormat.Png
                        Case "WMF" : imFormat = ImageFormat.Wmf
                        Case "EMF" : imFormat = ImageFormat.Emf
                        ' Marked output is never resized or mirrored, and gets the BMP extension.
                        Case "DXF" : imFormat = ImageFormat.MemoryBmp : usePicSize = False : useProfillage = False : trgExt = "BMP"
                        Case Else : imFormat = ImageFormat.Bmp
                    End Select
                    If (imFormat Is ImageFormat.MemoryBmp) Then
                        myPropItem.Id = &H131 : myPropItem.Value = System.Text.Encoding.Default.GetBytes("BeckhoffTwinCatVisu" & vbNullChar)
                        ' Type 2 marks the value as null-terminated ASCII text, hence the
                        ' vbNullChar at the end of each value.
                        myPropItem.Type = 2
                        Try
                            bmpPack.SetPropertyItem(myPropItem)
                        Catch cException As Exception

                        End Try
                        ' Seven fields separated by "#": x min, x max, y min, y max, frame,
                        ' srcRectangle.X and srcRectangle.Y, for example
                        ' "-20#30#0#45#15#1550#1436". Numbers use the current culture's decimal
                        ' separator, and importBitmapProfilPic parses them with the current
                        ' culture too, so writer and reader must run under the same separator.
                        xykomm = dxf.RefData.xBound.Min & "#" & dxf.RefData.xBound.Max.ToString & "#"
                        xykomm = xykomm & dxf.RefData.yBound.Min.ToString & "#" & dxf.RefData.yBound.Max.ToString & "#"
                        xykomm = xykomm & dxf.RefData.MinFrame & "#" & vData.srcRectangle.X & "#" & vData.srcRectangle.Y & vbNullChar
                        myPropItem.Id = &H9286 : myPropItem.Value = System.Text.Encoding.Default.GetBytes(xykomm)
                        Try
                            bmpPack.SetPropertyItem(myPropItem)
                        Catch cException As Exception

                        End Try
                    End If
                    Using gPack = Graphics.FromImage(bmpPack)
                        ' Only unmarked formats get a white background; the marked bitmap keeps
                        ' its transparency.
                        If (imFormat IsNot ImageFormat.MemoryBmp) Then gPack.Clear(Color.White)
                        gPack.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                        gPack.DrawImage(bmpPic, 0, 0, vData.srcRectangle, GraphicsUnit.Pixel)
                        ' Mirroring is applied only for profillage output while the view is
                        ' mirrored.
                        If useProfillage AndAlso vData.MirrorIsOn Then bmpPack.RotateFlip(RotateFlipType.RotateNoneFlipX)
                        If usePicSize Then
                            ' The thumbnail scales the crop down or up to the picture-box size.
                            bmpPack.GetThumbnailImage(vData.trgRectangle.Width, vData.trgRectangle.Height, Nothing, System.IntPtr.Zero).Save(cvPath & dxf.ProfilName & "." & trgExt, imFormat)
                        Else
                            bmpPack.Save(cvPath & dxf.ProfilName & "." & trgExt, imFormat)
                        End If
                        If (imFormat Is ImageFormat.MemoryBmp) Then
                            Dim FI = New IO.FileInfo(cvPath & dxf.ProfilName & "." & trgExt)
                            ' The output gets the DXF file's last-write time, as recorded by
                            ' ImportDXF.
                            FI.LastWriteTime = New DateTime(dxf.CreateTimeTicks)
                            FI = Nothing
                        End If

                    End Using
                End Using
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Recomputes the whole mapping when vData is not valid, a reset is requested or the box size
    ''' changed; otherwise it only applies a changed zoom and a pan. The full path fits the bounds
    ''' plus frame into the box and then centres the drawing. The partial path keeps the view centre
    ''' while zooming.
    ''' </summary>
    Private Sub scalPicToVisuData(ByVal picBSize As Size, ByVal dxfRef As DXFRefData, ByRef vData As VisuRefData, ByVal resetVisuData As Boolean)
        Dim changedSizeToVisu As Boolean
        Dim bBoundWidth, bBoundHeight As Double
        Dim pbWidthInMm, pbHeightInMm As Single
        Dim scalX As Single
        Dim scalY As Single
        Dim pRecW, pRecH As Single
        Try
            ' g comes from a small bitmap of its own with the 192 dpi of the base bitmap, so every
            ' mm/pixel conversion below uses that resolution, not the screen DPI.
            Using bmpDpi As Bitmap = New Bitmap(1, 1)
            bmpDpi.SetResolution(192, 192)
            Using g As Graphics = Graphics.FromImage(bmpDpi)
                ' trgRectangle holds the box size from the previous full computation.
                If ((picBSize.Width <> vData.trgRectangle.Width) OrElse (picBSize.Height <> vData.trgRectangle.Height)) Then changedSizeToVisu = True
                If (Not (vData.Ok) OrElse resetVisuData) OrElse changedSizeToVisu Then
                    ' Extent plus frame on each side. Bounds x -20..30 and y 0..45 with a 15 mm
                    ' frame give 80 mm by 75 mm.
                    bBoundWidth = Abs(dxfRef.xBound.Max) + dxfRef.MinFrame + (Abs(dxfRef.xBound.Min) + dxfRef.MinFrame)
                    bBoundHeight = Abs(dxfRef.yBound.Max) + dxfRef.MinFrame + (Abs(dxfRef.yBound.Min) + dxfRef.MinFrame)
                    ' A 400 x 300 pixel box at 192 dpi measures 52.9 x 39.7 mm.
                    pbWidthInMm = modDxf.PixelsToMillimeter(picBSize.Width, g.DpiX)
                    pbHeightInMm = modDxf.PixelsToMillimeter(picBSize.Height, g.DpiY)
                    ' For the example, scalX = 52.9 / 80 = 0.661 and scalY = 39.7 / 75 = 0.529.
                    scalX = pbWidthInMm / bBoundWidth
                    scalY = pbHeightInMm / bBoundHeight
                    vData.HomeScaling = scalX
                    ' Der Profiltool soll immer IN das vorgegebene PictureBox-Rechteck passen
                    If (bBoundHeight * scalX <= pbHeightInMm) Then
                        If ((bBoundWidth * scalY) < pbWidthInMm) Then vData.HomeScaling = scalY
                    Else
                        If ((bBoundWidth * scalY) <= pbWidthInMm) Then vData.HomeScaling = scalY
                    End If
                    ' Jetzt habe ich den scal mit dem möglichst alles abgebildet werden kann (maximal möglich)
                    ' Nun ermittle ich die für die "Erstanzeige" notwendigen Daten in meinem Visudxfdata
                    bBoundWidth = Abs(dxfRef.xBound.Min) + Abs((pbWidthInMm / vData.HomeScaling) - (Abs(dxfRef.xBound.Max) + Abs(dxfRef.xBound.Min))) / 2
                    bBoundHeight = Abs(dxfRef.yBound.Max) + Abs((pbHeightInMm / vData.HomeScaling) - (Abs(dxfRef.yBound.Max) + Abs(dxfRef.yBound.Min))) / 2
                    If (dxfRef.bNullPunktObenLinks) Then
                        ' Plain bitmaps are drawn from the base bitmap's corner, so the view
                        ' starts there and PointZero_MM moves to 0. When vData is visuData, this
                        ' changes where later drawings are placed.
                        vData.srcRectangle.X = 0 : vData.srcRectangle.Y = 0
                        vData.PointZero_MM.X = 0 : vData.PointZero_MM.Y = 0
                    Else
                        ' 45 mm and 60 mm become 340 and 454 pixels, so srcRectangle starts at
                        ' (1890 - 340, 1890 - 454) = (1550, 1436) in the base bitmap.
                        vData.srcRectangle.X = modDxf.MillimetersToPixels(bBoundWidth, g.DpiX) : vData.srcRectangle.Y = modDxf.MillimetersToPixels(bBoundHeight, g.DpiY)
                        vData.srcRectangle.X = (vData.BaseBmpSize.Width / 2) - vData.srcRectangle.X
                        vData.srcRectangle.Y = (vData.BaseBmpSize.Height / 2) - vData.srcRectangle.Y
                    End If
                    ' so mit Defaultdaten ergeben sich folgende, ursprüngliche Visudaten
                    vData.trgRectangle.Width = picBSize.Width : vData.trgRectangle.Height = picBSize.Height
                    vData.ActualZoom = 0
                    vData.BaseBmpDpi = g.DpiX
                    ' dxfRef is a copy, so this reset lasts only for the calculation below.
                    If resetVisuData Then dxfRef.actZoom = 0
                    ' Base pixels per box pixel. At zoom 0 it is 1 / 0.529 = 1.89, so srcRectangle
                    ' becomes 756 x 567 pixels, exactly 100 x 75 mm. A zoom of 0.5 halves it for a
                    ' closer view, a negative zoom enlarges it, and a zoom of 1 would make it 0.
                    vData.ActualScaling = (1 - dxfRef.actZoom) / vData.HomeScaling
                    ' In the example, 0.529 / 25.4 * 192 = 4.0 box pixels per drawing millimetre.
                    vData.VisuScaling = modDxf.MillimetersToPixels(1 / vData.ActualScaling, vData.BaseBmpDpi)
                    vData.srcRectangle.Width = Convert.ToInt32(vData.trgRectangle.Width * vData.ActualScaling)
                    vData.srcRectangle.Height = Convert.ToInt32(vData.trgRectangle.Height * vData.ActualScaling)
                    vData.Ok = True
                Else
                    ' jetzt muss ich prüfen, ob der ACTZOOM, DOTSHIFT zum Verändernd des "visuData's" übergeben wurden
                    ' wenn ja ist "visuData" entsprechend zu ändern
                    If vData.Ok Then
                        ' A changed zoom recomputes the size. The old size is kept in pRecW/pRecH
                        ' so the origin can be moved by half the difference further down.
                        If vData.ActualZoom <> dxfRef.actZoom Then
                            pRecW = vData.trgRectangle.Width * vData.ActualScaling
                            pRecH = vData.trgRectangle.Height * vData.ActualScaling
                            vData.ActualScaling = (1 - dxfRef.actZoom) / vData.HomeScaling
                            vData.VisuScaling = modDxf.MillimetersToPixels(1 / vData.ActualScaling, vData.BaseBmpDpi)
                            vData.srcRectangle.Width = Convert.ToInt32(vData.trgRectangle.Width * vData.ActualScaling)
                            vData.srcRectangle.Height = Convert.ToInt32(vData.trgRectangle.Height * vData.ActualScaling)
                        End If
                        ' The pan arrives in box pixels and is scaled into base pixels; for
                        ' example, dX 10 at scaling 1.89 moves the view 19 pixels. In a mirrored
                        ' view X runs the other way.
                        If (dxfRef.actDotShift.dX <> 0) OrElse (dxfRef.actDotShift.dY <> 0) Then
                            Dim scalingPeekX As Integer
                            If vData.MirrorIsOn Then
                                scalingPeekX = Convert.ToInt32(dxfRef.actDotShift.dX * -1 * vData.ActualScaling)
                            Else
                                scalingPeekX = Convert.ToInt32(dxfRef.actDotShift.dX * vData.ActualScaling)
                            End If
                            Dim scalingPeekY = Convert.ToInt32(dxfRef.actDotShift.dY * vData.ActualScaling)
                            vData.srcRectangle.Offset(scalingPeekX, scalingPeekY)
                        End If
                        ' Moving the corner by half the change keeps the centre: a width going
                        ' from 756 to 378 moves X right by 189 pixels. ActualZoom is updated here
                        ' only for a non-zero zoom.
                        If (dxfRef.actZoom <> 0) AndAlso (vData.ActualZoom <> dxfRef.actZoom) Then
                            vData.srcRectangle.X = vData.srcRectangle.X + Convert.ToInt32(((pRecW - vData.srcRectangle.Width) / 2))
                            vData.srcRectangle.Y = vData.srcRectangle.Y + Convert.ToInt32(((pRecH - vData.srcRectangle.Height) / 2))
                            vData.ActualZoom = dxfRef.actZoom
                        End If
                    End If
                End If
            End Using
            End Using
        Catch exc As Exception
        End Try
    End Sub
#End Region
#Region "Import Profil-BMP"
    ''' <summary>
    ''' Loads a bitmap and looks for the software tag and user comment written by saveConvertedDxf.
    ''' A file with the marker and at least seven comment fields restores the DXF bounds, is drawn
    ''' into bmpPic at the stored offset so it lands where it was cut from, and sets mode CVDXF. A
    ''' file without the marker is accepted only in CVDXF or BITMAP mode; it gets bounds from its
    ''' size, a top-left origin and mode BITMAP. Other modes and any exception return False.
    ''' </summary>
    Public Function importBitmapProfilPic(ByVal fileDXF As String, ByRef dxfImport As DxfImportData, ByRef bmpPic As Bitmap) As Boolean
        Dim propItem As System.Drawing.Imaging.PropertyItem
        Dim propString As String = ""
        Dim propComment As String
        Dim propParts() As String = New String() {""}
        Dim iI As Integer = 0
        Dim y As Integer = 0

        importBitmapProfilPic = False
        Try
            Using bmp_saved As Bitmap = New Bitmap(fileDXF)
                ' iI counts the recognised tags so the scan can stop once both are found.
                For Each propItem In bmp_saved.PropertyItems
                    Select Case CType(propItem.Id, DxfImportData.bmpPropID)
                        Case DxfImportData.bmpPropID.PropertyTagSoftwareUsed
                            Try
                                propString = System.Text.Encoding.ASCII.GetString(propItem.Value)
                                iI = iI + 1
                            Catch
                            End Try
                        Case DxfImportData.bmpPropID.PropertyTagExifUserComment
                            Try
                                propComment = System.Text.Encoding.ASCII.GetString(propItem.Value)
                                propParts = propComment.Split(New Char() {"#"c})
                                iI = iI + 1
                            Catch
                            End Try
                    End Select
                    If iI = 2 Then Exit For
                Next
                If propString.Contains("BeckhoffTwinCatVisu") Then
                    ' so ein Bitmap-Import wird nur um einen vorgegebenen Offset angepasst
                    clearBitmap(bmpPic, Color.Transparent)
                    ' With fewer than seven fields the function returns False and bmpPic stays
                    ' cleared.
                    If propParts.GetUpperBound(0) >= 6 Then
                        With dxfImport.DxfData
                            .RefData.xBound.Min = Convert.ToDouble(propParts(0))
                            .RefData.xBound.Max = Convert.ToDouble(propParts(1))
                            .RefData.yBound.Min = Convert.ToDouble(propParts(2))
                            .RefData.yBound.Max = Convert.ToDouble(propParts(3))
                            .RefData.MinFrame = Convert.ToDouble(propParts(4))
                            .RefData.bNullPunktObenLinks = False
                            ' iI is reused here as the X offset, the stored srcRectangle position.
                            iI = Convert.ToInt32(propParts(5)) : y = Convert.ToInt32(propParts(6))
                            Using gp As Graphics = Graphics.FromImage(bmpPic)
                                gp.DrawImage(bmp_saved, iI, y)
                            End Using
                            dxfImport.ImportModus = importModi.CVDXF
                            importBitmapProfilPic = True
                        End With
                    End If
                Else
                    Select Case dxfImport.ImportModus
                        Case importModi.CVDXF, importModi.BITMAP ' Umschlusspicture held the minMax
                            clearBitmap(bmpPic, Color.Transparent)
                            Using gp As Graphics = Graphics.FromImage(bmpPic)
                                With dxfImport.DxfData
                                    .RefData.xBound.Min = 0
                                    ' The size is measured with bmpPic's resolution: a 756 x 567
                                    ' pixel image on a 192 dpi target gives bounds of 100 x 75 mm.
                                    .RefData.xBound.Max = modDxf.PixelsToMillimeter(bmp_saved.Width, gp.DpiX)
                                    .RefData.yBound.Min = 0
                                    .RefData.yBound.Max = modDxf.PixelsToMillimeter(bmp_saved.Height, gp.DpiY)
                                    .RefData.bNullPunktObenLinks = True
                                End With
                                gp.DrawImage(bmp_saved, iI, y)
                            End Using
                            dxfImport.ImportModus = importModi.BITMAP
                            importBitmapProfilPic = True
                        Case Else
                    End Select
                End If
            End Using
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Returns 1 unless reading the first line fails, for example on an empty file where ReadLine
    ''' gives Nothing. In every case the reader is rewound and its buffer discarded, so parsing
    ''' starts at line one.
    ''' </summary>
    Private Function CheckFileformat(ByRef fr As StreamReader) As Integer
        Dim lineString As String
        CheckFileformat = 1
        Try
            lineString = fr.ReadLine
            If lineString.Contains(vbCrLf) Then CheckFileformat = 0
        Catch ex As Exception
            CheckFileformat = 0
        Finally
            fr.BaseStream.Seek(0, SeekOrigin.Begin)
            fr.DiscardBufferedData()
        End Try
    End Function
#End Region
#Region "Import DXF-Files"
    ''' <summary>
    ''' Reads trimmed, upper-cased lines until one equals Command exactly, then returns 1 with the
    ''' reader just after that line. At the end of the file ReadLine gives Nothing and Trim throws,
    ''' so the result is 0 and the underlying stream is set back to its start.
    ''' </summary>
    Private Function FindCommand(ByVal fr As StreamReader, ByVal Command As String) As Integer
        Dim sdf As String
        FindCommand = 0
        Try
            Try
                Do
                    sdf = fr.ReadLine.Trim.ToUpper
                Loop Until sdf = Command
                FindCommand = 1
            Catch
                fr.BaseStream.Seek(0, SeekOrigin.Begin)
            End Try
        Catch
            fr.BaseStream.Seek(0, SeekOrigin.Begin)
        End Try
    End Function
    ''' <summary>
    ''' Walks the header until ENDSEC or until the version is accepted. After a "$" variable line it
    ''' consumes the following group-code line, and for $ACADVER and $USERI1 the value as well. The
    ''' result is True only when the version contains "AC10", and the stream is always rewound. An
    ''' empty line before that makes Ligne(0) throw, which ends the scan with False.
    ''' </summary>
    Private Function GetHeaderData(ByVal fr As StreamReader) As Boolean
        Dim Ligne As String
        Dim Bacdav33 As Boolean
        Dim bUserI1 As Boolean
        Dim bb As Boolean
        Dim sd As String
        GetHeaderData = False
        Try
            Bacdav33 = False : bUserI1 = False
            Do
                Ligne = fr.ReadLine.Trim.ToUpper
                If Ligne(0) = "$" Then
                    sd = fr.ReadLine
                    Select Case Ligne
                        Case "$ACADVER"
                            sd = fr.ReadLine.Trim.ToUpper                          ' Suche nach A .. C .. 1 .. 0 ...
                            If sd.Contains("AC10") Then Bacdav33 = True
                            sd = fr.ReadLine
                        Case "$USERI1"
                            sd = fr.ReadLine.Trim.ToUpper
                            If Val(sd) = 9213 Then bUserI1 = True
                    End Select
                End If
                bb = (Ligne <> "ENDSEC") AndAlso Not Bacdav33
            Loop While bb
            GetHeaderData = Bacdav33
        Catch exc As Exception
        Finally
            fr.BaseStream.Seek(0, SeekOrigin.Begin)
            fr.DiscardBufferedData()
        End Try
    End Function
    ''' <summary>
    ''' Skips to the first line equal to cmdStart and returns False if secEnd comes first. It then
    ''' stores every line up to cmdEnd in sData from index 1, leaving index 0 Nothing. All lines are
    ''' trimmed and upper-cased, which is why DXF text strings end up in capitals. Reaching the end
    ''' of the file also returns False, with sData holding what was read so far.
    ''' </summary>
    Private Function GetSectionData(ByVal sr As StreamReader, ByVal cmdStart As String, _
                                    ByVal cmdEnd As String, ByVal secEnd As String, ByRef sData() As String) As Boolean
        GetSectionData = False
        Try
            Dim Ligne As String = ""
            Dim c As Long = 0
            Dim bStop As Integer = 0
            Try
                Do
                    Ligne = sr.ReadLine.Trim.ToUpper
                    ' Setting bStop before the throw lets the filtered Catch below tell this
                    ' planned stop from other failures; both end with False.
                    If Ligne = secEnd Then bStop = 1 : Throw New ArgumentException
                Loop Until (Ligne = cmdStart)

                ReDim sData(0)
                Ligne = sr.ReadLine.Trim.ToUpper
                Do Until Ligne = cmdEnd
                    c = c + 1
                    ReDim Preserve sData(c)
                    sData(c) = Ligne
                    Ligne = sr.ReadLine.Trim.ToUpper
                Loop
                GetSectionData = True
            Catch exc As ArgumentException When bStop = 1
                GetSectionData = False
            Catch exc As Exception

            End Try
        Catch exc As Exception

        End Try
    End Function
    ''' <summary>
    ''' For every LAYER line, it looks for a "2" code line whose value is followed by a "70" or "62"
    ''' code. It takes that value as the layer name, then reads code pairs up to the next "0",
    ''' keeping linetype (6) and colour (62). For "2", "WALLS", "70", "0", "62", "1", "6",
    ''' "CONTINUOUS", "0" it stores WALLS with colour 1 and linetype CONTINUOUS. A duplicate name is
    ''' written, but c does not advance, so the next layer overwrites it.
    ''' </summary>
    Private Function GetLayerData(ByRef sData() As String, ByRef tLayer() As Layer, ByVal addLayer As Boolean) As Boolean
        GetLayerData = False
        Try
            Dim c As Long = 0
            Dim d As Long = 0
            Dim l As Long = 0
            Dim i As Long = 0
            Try
                ' When tLayer is still Nothing, GetUpperBound throws and appending starts at 0.
                If addLayer Then c = tLayer.GetUpperBound(0) + 1
            Catch
                c = 0
            End Try
            Try
                For i = l To sData.GetUpperBound(0)
                    If (sData(i) = "LAYER") Then
                        i = i + 2
                        Do
                            d = SearchSectionVal(sData, i, "2", "LAYER")
                            If d > 0 Then
                                i = d
                                If sData(i + 2) <> "70" And sData(i + 2) <> "62" Then i = i + 1 Else Exit Do
                            End If
                        Loop Until d < 0
                        If d > 0 Then
                            ReDim Preserve tLayer(c)
                            tLayer(c).Name = sData(i + 1)
                            Do Until sData(i) = "0"
                                Select Case sData(i)
                                    Case "6" : tLayer(c).Linestyle_6 = sData(i + 1)
                                    Case "62" : tLayer(c).Color_62 = CType(sData(i + 1), Long)
                                End Select
                                i = i + 2
                            Loop
                        End If
                        Dim ItExists As Boolean = False
                        For d = 0 To c - 1
                            If tLayer(c).Name = tLayer(d).Name Then ItExists = True
                        Next d
                        If Not ItExists Then c = c + 1
                    End If
                Next i
            Catch exc As Exception
            End Try
        Catch exc As Exception
        End Try
    End Function
    ''' <summary>
    ''' Accepts a block only if it has a "5" line and a later "1" line with a non-empty value. It
    ''' then reads each LINE, CIRCLE, ARC, ELLIPSE or TEXT from there, collecting code/value pairs
    ''' up to the next "0" code, and converts each with AnalyseEntitiess. It returns True once at
    ''' least one entity was read. The block name is the value after the first "2" line that follows
    ''' the "5".
    ''' </summary>
    Public Function GetBlockData(ByRef sTab() As String, _
                                 ByRef tBlock As Block) As Boolean
        GetBlockData = False
        Try
            Dim c As Long = 0
            Dim d As Long
            Dim l As Long = 0
            Dim i As Long = 0
            ' Attribut 5 :  Suche nach Startwert
            c = SearchSectionVal(sTab, c, "5")
            If c >= 0 Then
                ' Attribut 1 : Suche nach Geometrie
                d = SearchSectionVal(sTab, c, "1")
                If d >= 0 AndAlso sTab(d + 1).Length > 0 Then
                    '## Nach den einzelnen Attributen suchen ...
                    For d = c To sTab.GetUpperBound(0)
                        If CheckInstructionCommand(sTab(d)) Then
                            ReDim Preserve tBlock.Entities(l)
                            tBlock.Entities(l).Type = sTab(d)
                            Select Case tBlock.Entities(l).Type
                                Case "INSERT", "DIMENSION"
                                    d = SearchSectionVal(sTab, d, "2")
                                Case "TEXT"
                                    ' Text records start at their string (code 1) when it comes
                                    ' before the 10/20 pair, otherwise at the pair.
                                    d = SearchStartOfText(sTab, d)
                                Case Else
                                    ' Other types start at the first 10/20 coordinate pair, so
                                    ' codes before it are not collected for this entity.
                                    d = SearchStartKoordinaten(sTab, d)
                            End Select
                            ' Stops at the next "0" code; the For loop's increment then moves on
                            ' to that entity's type name.
                            Do Until sTab(d) = "0"
                                ReDim Preserve tBlock.Entities(l).Data(i)
                                tBlock.Entities(l).Data(i).Key = CType(sTab(d), Integer)
                                tBlock.Entities(l).Data(i).Value = sTab(d + 1)
                                i = i + 1 : d = d + 2
                            Loop
                            AnalyseEntitiess(tBlock.Entities(l))
                            l = l + 1 : i = 0 : GetBlockData = True
                        End If
                    Next d
                    If GetBlockData Then
                        c = SearchSectionVal(sTab, c, "2") + 1
                        tBlock.Name = sTab(c)
                    End If
                End If
            End If
        Catch exc As Exception
        End Try
    End Function
    ''' <summary>
    ''' True only for the five entity types the drawing code handles; both readers skip every other
    ''' entity type.
    ''' </summary>
    Public Function CheckInstructionCommand(ByVal dxfCmd As String)
        Select Case dxfCmd
            Case "LINE", "CIRCLE", "ARC", "ELLIPSE", "TEXT"
            Case Else : Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Returns the index of the first line at or after start that equals Value, or -1 when secEnd
    ''' (if given) or the end of the list comes first. Code lines and value lines are searched
    ''' alike.
    ''' </summary>
    Private Function SearchSectionVal(ByRef sData() As String, ByVal start As Long, ByVal Value As String, _
                                      Optional ByVal secEnd As String = "") As Long
        SearchSectionVal = -1
        Try
            Dim i As Long = start
            Do
                If sData(i) = Value Then SearchSectionVal = i : Exit Do
                If secEnd.Length > 0 AndAlso sData(i) = secEnd Then Exit Do
                i = i + 1
            Loop Until i >= sData.Length
        Catch excex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Steps over code lines only (start is the type line, so start + 1 is a code) and remembers
    ''' the last "1" code before the first 10/20 pair. For "TEXT", "8", "0", "1", "HELLO", "10",
    ''' "5", "20", "7" it returns the index of the "1". Without a pair it returns -1.
    ''' </summary>
    Public Function SearchStartOfText(ByRef sTab() As String, ByVal start As Long) As Integer
        SearchStartOfText = -1
        Dim i As Long
        Dim textString As Long
        Try
            For i = start + 1 To sTab.GetUpperBound(0) Step 2
                If sTab(i) = "1" Then textString = i
                If sTab(i) = "10" AndAlso sTab(i + 2) = "20" Then
                    If textString > start Then SearchStartOfText = textString Else SearchStartOfText = i
                    Exit For
                End If
            Next i
        Catch exc As Exception
        End Try
    End Function
    ''' <summary>
    ''' Looks for the first code line "10" directly followed by a "20" code. A "10" in the last pair
    ''' makes the lookahead throw, and the result stays -1.
    ''' </summary>
    Public Function SearchStartKoordinaten(ByRef sTab() As String, ByVal start As Long) As Integer
        SearchStartKoordinaten = -1
        Dim i As Long
        Try
            For i = start + 1 To sTab.GetUpperBound(0) Step 2
                If sTab(i) = "10" And sTab(i + 2) = "20" Then SearchStartKoordinaten = i : Exit For
            Next i
        Catch exc As Exception
        End Try
    End Function
    ''' <summary>
    ''' Dient der Kontrolle ob das Profil "prinzipiell" passt (in Bezug auf BMP-Daten)
    ''' </summary>
    ''' <param name="Geo"></param>
    ''' <remarks></remarks>
    Public Sub AnalyseEntitiess(ByRef Geo As Geometrie)
        Dim tG As Geometrie
        Try
            tG = Nothing
            tG.Type = Geo.Type
            ' cVal returns 0 for a missing code, so an entity without a colour gets 0 and
            ' showDXFGeometrie falls back to its layer colour.
            tG.Color_62 = cVal(Geo.Data, 62)
            tG.Layer_8 = cVal(Geo.Data, 8)
            tG.Thickness_39 = cVal(Geo.Data, 39)

            Select Case LTrim(RTrim(cVal(Geo.Data, 6)))
                Case "0" : tG.Linestyle_6 = 0
                Case "HIDDEN" : tG.Linestyle_6 = 1
                Case "CONTINUOUS" : tG.Linestyle_6 = 0
                Case "CENTRE", "CENTER" : tG.Linestyle_6 = 3
                Case "DASHED3" : tG.Linestyle_6 = 4
                Case "BYBLOCK" : tG.Linestyle_6 = 1
                Case Else : tG.Linestyle_6 = 0
            End Select
            Select Case Geo.Type
                Case "LINE"
                    ReDim tG.Data(3)
                    tG.Data(0).Value = cVal(Geo.Data, 10)
                    tG.Data(1).Value = cVal(Geo.Data, 20)
                    tG.Data(2).Value = cVal(Geo.Data, 11)
                    tG.Data(3).Value = cVal(Geo.Data, 21)
                    ReDim Geo.Data(3)
                Case "ARC"
                    ReDim tG.Data(4)
                    tG.Data(0).Value = cVal(Geo.Data, 10)
                    tG.Data(1).Value = cVal(Geo.Data, 20)
                    tG.Data(2).Value = cVal(Geo.Data, 40)
                    tG.Data(3).Value = CDbl(modDxf.RoundVal(cVal(Geo.Data, 50), 5))
                    tG.Data(4).Value = CDbl(modDxf.RoundVal(cVal(Geo.Data, 51), 5))
                    ' A negative extrusion (code 230) negates the centre X and mirrors and swaps
                    ' the angles, keeping the counter-clockwise order. An arc from 0° to 90°
                    ' becomes one from Mirror_Angle(90) = 90° to Mirror_Angle(0) = 180° around
                    ' (-cx, cy).
                    If (cVal(Geo.Data, 230) < 0) Then
                        ' Val reads the dot decimal that cVal produced, whatever the culture.
                        tG.Data(0).Value = Val(cVal(Geo.Data, 10)) * (-1)
                        tG.Data(3).Value = Mirror_Angle(modDxf.RoundVal(cVal(Geo.Data, 51), 5))
                        tG.Data(4).Value = Mirror_Angle(modDxf.RoundVal(cVal(Geo.Data, 50), 5))
                    End If
                    ReDim Geo.Data(4)
                Case "CIRCLE"
                    ReDim tG.Data(2)
                    Dim dim0 As Integer = 1
                    ' Only a value of exactly -1 mirrors circles and ellipses, by negating the
                    ' centre X.
                    If Val(cVal(Geo.Data, 230)) = -1 Then dim0 = -1
                    tG.Data(0).Value = Val(cVal(Geo.Data, 10)) * dim0
                    tG.Data(1).Value = cVal(Geo.Data, 20)
                    tG.Data(2).Value = cVal(Geo.Data, 40)
                    ReDim Geo.Data(2)
                Case "ELLIPSE"
                    ReDim tG.Data(6)
                    Dim dim0 As Integer = 1
                    If Val(cVal(Geo.Data, 230)) = -1 Then dim0 = -1
                    tG.Data(0).Value = Val(cVal(Geo.Data, 10)) * dim0
                    tG.Data(1).Value = cVal(Geo.Data, 20)
                    tG.Data(2).Value = cVal(Geo.Data, 11)
                    tG.Data(3).Value = cVal(Geo.Data, 21)
                    tG.Data(4).Value = cVal(Geo.Data, 40)
                    tG.Data(5).Value = cVal(Geo.Data, 41)
                    tG.Data(6).Value = cVal(Geo.Data, 42)
                    ReDim Geo.Data(6)
                Case "VERTEX"
                    ReDim tG.Data(1)
                    tG.Data(0).Value = cVal(Geo.Data, 10)
                    tG.Data(1).Value = cVal(Geo.Data, 20)
                    ReDim Geo.Data(1)
                Case "TEXT"
                    ReDim tG.Data(4)
                    tG.Data(0).Value = cVal(Geo.Data, 10)
                    tG.Data(1).Value = cVal(Geo.Data, 20)
                    tG.Data(2).Value = cVal(Geo.Data, 40)
                    tG.Data(3).Value = cVal(Geo.Data, 50)
                    ' Placeholder codes are replaced before display.
                    tG.Data(4).Value = text_replacePlaceholder(cVal(Geo.Data, 1))
                    ReDim Geo.Data(4)
                Case Else
            End Select
            ' The positional record replaces the raw one, and SetGeoDataKey numbers its keys 0, 1,
            ' 2, ...
            Geo = tG
            SetGeoDataKey(Geo)
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' For each entity of a known type, a first pass counts the code/value pairs up to the next "0"
    ''' code to size Data, and a second pass fills Data. Both passes skip groups that open with a
    ''' "{" value and run to a "}" line. For LINE lines "8", "0", "10", "1", "20", "2", "11", "5",
    ''' "21", "6", "0" the count is five pairs, giving Data(0 To 4). Entities without pairs are left
    ''' out.
    ''' </summary>
    Public Function GetDXFInstructions(ByRef sTab() As String, ByRef tGeo() As Geometrie) As Boolean
        GetDXFInstructions = False
        Try
            Dim i As Long
            Dim standswap As Long
            Dim Valu As Long
            Dim l As Long = 0
            For i = standswap To sTab.GetUpperBound(0)
                If CheckInstructionCommand(sTab(i)) Then
                    Valu = -1
                    standswap = i + 1
                    Do Until sTab(standswap) = "0"
                        If sTab(standswap + 1) = "{" Then
                            standswap = standswap + 2
                            Do Until sTab(standswap) = "}"
                                standswap = standswap + 1
                            Loop
                            If sTab(standswap) = "}" Then standswap = standswap + 1
                        Else
                            Valu = Valu + 1 : standswap = standswap + 2
                        End If
                    Loop
                    ' Valu starts at -1, so after counting it is the upper bound of Data.
                    If Valu >= 0 Then
                        ReDim Preserve tGeo(l)
                        ReDim tGeo(l).Data(Valu)
                        tGeo(l).Type = sTab(i)
                        Valu = 0
                        i = i + 1
                        Do Until sTab(i) = "0"
                            If sTab(i + 1) = "{" Then
                                i = i + 2
                                Do Until sTab(i) = "}"
                                    i = i + 1
                                Loop
                                If sTab(i) = "}" Then i = i + 1
                            Else
                                tGeo(l).Data(Valu).Key = CType(sTab(i), Integer)
                                tGeo(l).Data(Valu).Value = sTab(i + 1)
                                Valu = Valu + 1 : i = i + 2
                            End If
                        Loop
                        AnalyseEntitiess(tGeo(l))
                        l = l + 1
                    End If
                End If
            Next i
            ' True once the whole list was scanned. Running past its end throws and returns False,
            ' keeping the entities already stored.
            GetDXFInstructions = True
        Catch exc As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns the index of the first block with exactly this name, or -1 when none matches.
    ''' </summary>
    Public Function GetBlockNum(ByVal dxf As dxfData, ByVal Name As String) As Integer
        Dim i As Integer
        GetBlockNum = -1
        Try
            For i = 0 To UBound(dxf.Block, 1)
                If dxf.Block(i).Name = Name Then
                    GetBlockNum = i
                    Exit For
                End If
            Next i
        Catch exc As Exception
        End Try
    End Function
    ''' <summary>
    ''' Draws one entity. It skips the entity when a layer filter is set and differs, uses the
    ''' entity colour or else its layer colour, and replaces black with mergeColour when one is
    ''' given. It then rotates about the origin by angle (radians), moves by cX, cY and plunges by
    ''' Tiefe. With the default bNoPicRotate True the rotation is dropped, so only MergeToolDXF can
    ''' rotate.
    ''' </summary>
    Private Sub showDXFGeometrie(ByVal g As Graphics, ByVal dxfGeo() As Geometrie, ByVal geoIndex As Integer, _
                                ByVal cX As Single, ByVal cY As Single, ByVal angle As Double, Optional ByVal Tiefe As Double = 0, _
                                Optional ByVal lay As String = "", Optional ByVal mergeColour As Color? = Nothing, Optional ByVal bNoPicRotate As Boolean = True)
        Dim X1, Y1, X2, Y2, cx_1, cy_1, Angle1, Angle2, Ang1, Ang2, rad As Double
        Dim drawPen As Pen = Nothing
        Try
            ' ruft die einzelnen Unterroutinen auf ....
            If lay <> "" And lay <> dxfGeo(geoIndex).Layer_8 Then Exit Sub
            If dxfGeo(geoIndex).Type = Nothing Then Exit Sub
            Dim col As Color
            ' Colour 0 counts as unset. A layer name missing from PicLayer yields 0 and a missing
            ' table yields 7; Convert_Color draws both black.
            If dxfGeo(geoIndex).Color_62 <> Nothing Then col = modDxf.Convert_Color(dxfGeo(geoIndex).Color_62) Else col = modDxf.Convert_Color(modDxf.GetColorData(dxfGeo(geoIndex).Layer_8))
            If (mergeColour IsNot Nothing) AndAlso (col = Color.Black) Then col = mergeColour.Value
            drawPen = New Pen(col)
            drawPen.Width = modDxf.PENWIDTH_DEFAULT
            ' The numbers from AnalyseEntitiess are DashStyle values; for example, 3 draws
            ' DashDot.
            If dxfGeo(geoIndex).Linestyle_6 > 0 Then drawPen.DashStyle = dxfGeo(geoIndex).Linestyle_6 Else drawPen.DashStyle = Drawing2D.DashStyle.Solid
            If bNoPicRotate Then angle = 0
            ' Every handled type keeps its reference point in Data(0) and Data(1).
            X1 = Val(dxfGeo(geoIndex).Data(0).Value)
            Y1 = Val(dxfGeo(geoIndex).Data(1).Value)
            Select Case dxfGeo(geoIndex).Type
                Case "LINE"
                    X2 = Val(dxfGeo(geoIndex).Data(2).Value)
                    Y2 = Val(dxfGeo(geoIndex).Data(3).Value)
                    showDXFLineMoved(g, drawPen, X1, Y1, X2, Y2, cX, cY, angle, Tiefe)
                Case "ARC"
                    Ang1 = Val(dxfGeo(geoIndex).Data(3).Value)
                    Ang2 = Val(dxfGeo(geoIndex).Data(4).Value)
                    ' Arcs whose start and end angles lie within 1°, also across 360° (e.g. 359.5°
                    ' to 0.3°), are drawn as a straight line between their end points. This path
                    ' moves the end points like a line, with rotation, offset and plunge.
                    If Abs(Ang1 - Ang2) <= 1 Or (Ang1 > Ang2 And 360 + Ang2 - Ang1 <= 1) Then
                        ' Hier zeichne ich in Wahrheit kein Bogen ...sondern eine Linie
                        rad = Val(dxfGeo(geoIndex).Data(2).Value)
                        cx_1 = Cos(Val(dxfGeo(geoIndex).Data(3).Value) * PI / 180) * rad + X1
                        cy_1 = Sin(Val(dxfGeo(geoIndex).Data(3).Value) * PI / 180) * rad + Y1
                        X2 = Cos(Val(dxfGeo(geoIndex).Data(4).Value) * PI / 180) * rad + X1
                        Y2 = Sin(Val(dxfGeo(geoIndex).Data(4).Value) * PI / 180) * rad + Y1
                        showDXFLineMoved(g, drawPen, cx_1, cy_1, X2, Y2, cX, cY, angle, Tiefe)
                    Else
                        rad = Val(dxfGeo(geoIndex).Data(2).Value)
                        Angle1 = Val(dxfGeo(geoIndex).Data(3).Value)
                        Angle2 = Val(dxfGeo(geoIndex).Data(4).Value)
                        If angle <> 0 Then
                            cx_1 = modDxf.RotationX(X1, Y1, angle)
                            cy_1 = modDxf.RotationY(X1, Y1, angle)
                            X1 = cx_1
                            Y1 = cy_1
                        End If
                        ' The rotation, converted from radians, is added to the arc angles in
                        ' degrees.
                        Angle1 = Angle1 + (angle * 180 / PI)
                        Angle2 = Angle2 + (angle * 180 / PI)
                        X1 = X1 + cX
                        Y1 = Y1 + cY
                        ' The plunge moves the centre Tiefe millimetres against the rotation
                        ' direction; for example, angle 0 and Tiefe 5 move it 5 mm in -X.
                        If Tiefe <> 0 Then
                            cx_1 = modDxf.EintauchenX(Tiefe, angle)
                            cy_1 = modDxf.EintauchenY(Tiefe, angle)
                            X1 = X1 + cx_1
                            Y1 = Y1 + cy_1
                            X2 = X2 + cx_1
                            Y2 = Y2 + cy_1
                        End If
                        ' Abs keeps a negative radius drawable.
                        showDXFArc(g, drawPen, 1, X1, Y1, Math.Abs(rad), Angle1, Angle2)
                    End If
                Case "CIRCLE"
                    rad = Val(dxfGeo(geoIndex).Data(2).Value)
                    If angle <> 0 Then
                        cx_1 = modDxf.RotationX(X1, Y1, angle)
                        cy_1 = modDxf.RotationY(X1, Y1, angle)
                        X1 = cx_1
                        Y1 = cy_1
                    End If
                    X1 = X1 + cX
                    Y1 = Y1 + cY
                    If Tiefe <> 0 Then
                        cx_1 = modDxf.EintauchenX(Tiefe, angle)
                        cy_1 = modDxf.EintauchenY(Tiefe, angle)
                        X1 = X1 + cx_1
                        Y1 = Y1 + cy_1
                        X2 = X2 + cx_1
                        Y2 = Y2 + cy_1
                    End If
                    showDXFCircle(g, drawPen, 1, X1, Y1, Math.Abs(rad))
                Case "ELLIPSE"
                    X2 = Val(dxfGeo(geoIndex).Data(2).Value)
                    Y2 = Val(dxfGeo(geoIndex).Data(3).Value)
                    Ang2 = Val(dxfGeo(geoIndex).Data(4).Value)
                    Angle1 = Val(dxfGeo(geoIndex).Data(5).Value)
                    Angle2 = Val(dxfGeo(geoIndex).Data(6).Value)
                    If angle <> 0 Then
                        cx_1 = modDxf.RotationX(X1, Y1, angle)
                        cy_1 = modDxf.RotationY(X1, Y1, angle)
                        X1 = cx_1
                        Y1 = cy_1
                        cx_1 = modDxf.RotationX(X2, Y2, angle)
                        cy_1 = modDxf.RotationY(X2, Y2, angle)
                        X2 = cx_1
                        Y2 = cy_1
                    End If
                    X1 = X1 + cX
                    Y1 = Y1 + cY
                    If Tiefe <> 0 Then
                        cx_1 = modDxf.EintauchenX(Tiefe, angle)
                        cy_1 = modDxf.EintauchenY(Tiefe, angle)
                        X1 = X1 + cx_1
                        Y1 = Y1 + cy_1
                        X2 = X2 + cx_1
                        Y2 = Y2 + cy_1
                    End If
                    ShowDXFEllipse(g, drawPen, 1, X1, Y1, X2, Y2, Ang2, Angle1, Angle2, 32, &H80L)
                Case "TEXT"
                    Dim text As String
                    If angle <> 0 Then
                        cx_1 = modDxf.RotationX(X1, Y1, angle)
                        cy_1 = modDxf.RotationY(X1, Y1, angle)
                        X1 = cx_1
                        Y1 = cy_1
                    End If
                    rad = Val(dxfGeo(geoIndex).Data(2).Value)
                    Angle1 = Val(dxfGeo(geoIndex).Data(3).Value) + (angle * 180 / PI)
                    text = dxfGeo(geoIndex).Data(4).Value
                    X1 = X1 + cX
                    Y1 = Y1 + cY
                    ' The group 40 height is used as an Arial size in points, and text is always
                    ' drawn grey.
                    showDXFText(g, text, 1, X1, Y1, Angle1, rad, Color.Gray)
                Case Else
            End Select
        Catch exc As Exception
        Finally
            ' The pen is disposed on every path.
            If drawPen IsNot Nothing Then drawPen.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Draws the line from X1, Y1 to X2, Y2 turned by angle, moved by cX, cY and, with a plunge depth Tiefe, moved
    ''' further opposite the rotation direction, as showDXFGeometrie moves every entity.
    ''' </summary>
    Private Sub showDXFLineMoved(ByVal g As Graphics, ByVal drawPen As Pen, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, _
                                 ByVal cX As Single, ByVal cY As Single, ByVal angle As Double, ByVal Tiefe As Double)
        Dim cx_1, cy_1 As Double
        ' With angle π/2 and cX 5, the line (10, 0)-(20, 0) turns to (0, 10)-(0, 20) and moves to
        ' (5, 10)-(5, 20).
        If angle <> 0 Then
            cx_1 = modDxf.RotationX(X1, Y1, angle)
            cy_1 = modDxf.RotationY(X1, Y1, angle)
            X1 = cx_1
            Y1 = cy_1
            cx_1 = modDxf.RotationX(X2, Y2, angle)
            cy_1 = modDxf.RotationY(X2, Y2, angle)
            X2 = cx_1
            Y2 = cy_1
        End If
        X1 = X1 + cX
        Y1 = Y1 + cY
        X2 = X2 + cX
        Y2 = Y2 + cY
        If Tiefe <> 0 Then
            cx_1 = modDxf.EintauchenX(Tiefe, angle)
            cy_1 = modDxf.EintauchenY(Tiefe, angle)
            X1 = X1 + cx_1
            Y1 = Y1 + cy_1
            X2 = X2 + cx_1
            Y2 = Y2 + cy_1
        End If
        showDXFLine(g, drawPen, 1, X1, Y1, X2, Y2)
    End Sub
    ''' <summary>
    ''' After this the keys are array positions, no longer group codes, so a processed record must
    ''' not be searched with cVal.
    ''' </summary>
    Public Sub SetGeoDataKey(ByRef Geo As Geometrie)
        Dim u As Integer
        Dim i As Integer
        Try
            u = Geo.Data.Length
            For i = 0 To u - 1
                Geo.Data(i).Key = i
            Next
        Catch exc As Exception
        End Try
    End Sub
#End Region
#Region "Calc-functions"
    ''' <summary>
    ''' DXF angles run counter-clockwise with Y up, GDI+ angles clockwise with Y down. 360 - a
    ''' converts one into the other; for example, 90° becomes 270°.
    ''' </summary>
    Public Function Convert_Angle(ByVal angle As Double) As Double
        Convert_Angle = 360 - angle
    End Function
    ''' <summary>
    ''' Reflects a direction across the Y axis: 30° becomes 150°, 200° becomes 340°, and 270° stays
    ''' 270°.
    ''' </summary>
    Public Function Mirror_Angle(ByVal angle As Double) As Double
        If angle > 180 Then Mirror_Angle = 360 - (angle - 180) Else Mirror_Angle = 180 - angle
    End Function
    ''' <summary>
    ''' Polar angle of (X1, Y1) in radians, from 0 to 2π. Points on an axis are handled directly;
    ''' otherwise Atan gives -90 to 90 degrees and the quadrant is fixed afterwards. For (-1, 1),
    ''' Atan gives -45, adding 360 gives 315, adding 180 for negative X gives 495, and subtracting
    ''' 360 leaves 135°. The origin yields 90°, which does no harm because its distance is 0.
    ''' </summary>
    Public Function PtAng(ByVal X1 As Double, ByVal Y1 As Double) As Double
        If X1 = 0 Then
            If Y1 >= 0 Then PtAng = 90 Else PtAng = 270
        Else
            If Y1 = 0 Then
                If X1 >= 0 Then PtAng = 0 Else PtAng = 180
            Else
                PtAng = Atan(Y1 / X1)
                PtAng = PtAng * 180 / PI
                If PtAng < 0 Then PtAng = PtAng + 360
                If PtAng > 360 Then PtAng = PtAng - 360
                If X1 < 0 Then PtAng = PtAng + 180
                If Y1 < 0 And PtAng < 90 Then PtAng = PtAng + 180
                If PtAng < 0 Then PtAng = PtAng + 360
                If PtAng > 360 Then PtAng = PtAng - 360
            End If
        End If
        PtAng = PtAng * PI / 180
    End Function
    Public Function hypotenuse(ByVal X1 As Double, ByVal Y1 As Double) As Double
        hypotenuse = Sqrt(X1 * X1 + Y1 * Y1)
    End Function
    Public Function distance(ByVal P1 As PointMillimeter, ByVal P2 As PointMillimeter) As Double
        distance = Sqrt((P2.X - P1.X) ^ 2 + (P2.Y - P1.Y) ^ 2)
    End Function
#End Region
#Region "Draw DXF -with MerkMaker"
    ''' <summary>
    ''' Draws a marker onto bmpTool, in millimetres around the origin, at RefData.refX_mm/refY_mm;
    ''' mTyp chooses the marker. Some types write the computed tool point back into mData.RefData
    ''' (DotPointX/Y, DotEndX/Y) for the caller. ToolDistance counts as set when it is not 0.
    ''' </summary>
    Public Sub Paint_MarkingPoint(ByVal PicB As System.Windows.Forms.PictureBox, ByRef mData As dxfData, _
                                  Optional ByVal mTyp As Integer = 0, Optional ByVal mColor As Color = Nothing, _
                                  Optional ByVal mText As String = "")
        Dim g As Graphics
        Dim tX1 As Single
        Dim tY2 As Single
        Dim staX, staY As Single
        Dim scalIdx As Single
        Try
            ' An omitted colour arrives as the empty Color and becomes red.
            If mColor = Nothing Then mColor = Color.Red
            If bmpTool IsNot Nothing Then
                g = Graphics.FromImage(bmpTool)
                Try
                    drawPen = New Pen(mColor)
                    drawPen.Width = 0.1
                    drawPen.DashStyle = Drawing2D.DashStyle.Solid
                    g.PageUnit = GraphicsUnit.Millimeter
                    g.TranslateTransform(visuData.PointZero_MM.X, visuData.PointZero_MM.Y)
                    With mData.RefData
                        staX = .refX_mm
                        staY = .refY_mm
                        Select Case mTyp
                            ' Type 1 draws a cross at the reference point. With a tool distance it
                            ' adds a line to the tool point and a small black circle and cross
                            ' there. The tool point lies ToolDistance against ToolAngle: reference
                            ' (10, 5), angle 0 and distance 8 give (2, 5).
                            Case 1 ' Für Blechmarkierung: Kreuz in Werkzeugfarbe und verlängerte Mitte
                                showDxfCross(g, drawPen, 1, staX, staY, 5)
                                ' wenn eine Mittenauswanderung vorliegt dann zwischenzeitlich verschieben nun wird auf den "neuen" Mittelpunkt verschoben ???
                                If .ToolDistance <> Nothing Then
                                    tX1 = staX + modDxf.EintauchenX(.ToolDistance, .ToolAngle * PI / 180)
                                    tY2 = staY + modDxf.EintauchenY(.ToolDistance, .ToolAngle * PI / 180)
                                    showDXFLine(g, drawPen, 1, staX, staY, tX1, tY2)
                                    .DotEndX = tX1 : .DotEndY = tY2
                                    drawPen.Color = Color.Black
                                    showDXFCircle(g, drawPen, 1, tX1, tY2, 1)
                                    showDxfCross(g, drawPen, 1, tX1, tY2, 1.5)
                                    .DotPointX = tX1 : .DotPointY = tY2
                                End If
                            ' Type 7 is like type 1 but entirely in the marker colour, plus a 20
                            ' mm line through the tool point at right angles to the tool
                            ' direction.
                            Case 7 ' Für Blechmarkierung: Kreuz in Werkzeugfarbe und verlängerte Mitte
                                showDxfCross(g, drawPen, 1, staX, staY, 5)
                                ' wenn eine Mittenauswanderung vorliegt dann zwischenzeitlich verschieben nun wird auf den "neuen" Mittelpunkt verschoben ???
                                If .ToolDistance <> Nothing Then
                                    tX1 = staX + modDxf.EintauchenX(.ToolDistance, .ToolAngle * PI / 180)
                                    tY2 = staY + modDxf.EintauchenY(.ToolDistance, .ToolAngle * PI / 180)
                                    showDXFLine(g, drawPen, 1, staX, staY, tX1, tY2)
                                    .DotEndX = tX1 : .DotEndY = tY2
                                    showDXFCircle(g, drawPen, 1, tX1, tY2, 1)
                                    showDxfCross(g, drawPen, 1, tX1, tY2, 1.5)
                                    .DotPointX = tX1 : .DotPointY = tY2
                                    drawPen.Width = 0.2
                                    ' The line starts 10 mm to one side of the tool point, and
                                    ' showDXFLineArc runs 20 mm back across it. For ToolAngle 0 it
                                    ' spans from 10 mm below the point to 10 mm above it.
                                    tX1 = .DotPointX + modDxf.EintauchenX(10, (.ToolAngle + 90) * PI / 180)
                                    tY2 = .DotPointY + modDxf.EintauchenY(10, (.ToolAngle + 90) * PI / 180)
                                    showDXFLineArc(g, drawPen, 1, tX1, tY2, .ToolAngle - 90, 20)
                                End If
                            ' Type 2 draws a vertical line through the reference X over the full
                            ' bitmap height and a red cross; the tool point is the reference point
                            ' itself.
                            Case 2 ' Ausgabe: senkrechte  durch 0 in Werkzeugfarbe & oberes Kreuz in Markierfarbe
                                ' Half the bitmap height in millimetres, 250 mm for the 3780-pixel
                                ' base bitmap, so the line spans the whole bitmap.
                                scalIdx = modDxf.PixelsToMillimeter(bmpProfil.Height, g.DpiY) / 2
                                showDXFLine(g, drawPen, 1, staX, -scalIdx, staX, scalIdx)
                                If .ToolDistance <> Nothing Then
                                    .DotPointX = staX
                                    .DotPointY = staY
                                End If
                                drawPen.Color = Color.Red
                                showDxfCross(g, drawPen, 1, staX, staY, 5)
                            ' Type 3 is the same with a horizontal line over the full bitmap
                            ' width.
                            Case 3 ' Ausgabe: waagrechte  durch 0 in Werkzeugfarbe & unteres Kreuz in Markierfarbe
                                scalIdx = modDxf.PixelsToMillimeter(bmpProfil.Width, g.DpiX) / 2
                                showDXFLine(g, drawPen, 1, -scalIdx, staY, scalIdx, staY)
                                If .ToolDistance <> Nothing Then
                                    .DotPointX = staX
                                    .DotPointY = staY
                                End If
                                drawPen.Color = Color.Red
                                showDxfCross(g, drawPen, 1, staX, staY, 5)
                            ' Type 4 draws a 20 mm cross at the reference, a line to the tool
                            ' point with a 4 mm cross there, and a red arc of radius 2 mm from 0°
                            ' to ToolAngle marking the approach angle. The tool point is always
                            ' computed and stored here, even for distance 0.
                            Case 4 ' Anfahrrichtung (Origin, Länge, Winkel)
                                showDXFLine(g, drawPen, 1, staX - 10, staY, staX + 10, staY)
                                showDXFLine(g, drawPen, 1, staX, staY - 10, staX, staY + 10)
                                tX1 = staX + modDxf.EintauchenX(.ToolDistance, .ToolAngle * PI / 180)
                                tY2 = staY + modDxf.EintauchenY(.ToolDistance, .ToolAngle * PI / 180)
                                .DotPointX = tX1 : .DotPointY = tY2
                                showDXFLine(g, drawPen, 1, staX, staY, tX1, tY2)
                                drawPen.Width = 0.1
                                showDxfCross(g, drawPen, 1, tX1, tY2, 4)
                                showDXFLine(g, drawPen, 1, staX, staY, tX1, tY2)
                                drawPen.Color = Color.Red
                                showDXFArc(g, drawPen, 1, tX1, tY2, 2, 0, mData.RefData.ToolAngle)
                            ' Type 6 draws magenta horizontal and vertical lines through the
                            ' reference over the whole bitmap, with an orange-red cross. Type 5
                            ' draws the same two lines in the marker colour without a cross.
                            Case 6
                                drawPen.Color = Color.Magenta
                                scalIdx = modDxf.PixelsToMillimeter(bmpProfil.Height, g.DpiY) / 2
                                showDXFLine(g, drawPen, 1, staX, -scalIdx, staX, scalIdx)
                                scalIdx = modDxf.PixelsToMillimeter(bmpProfil.Width, g.DpiX) / 2
                                showDXFLine(g, drawPen, 1, -scalIdx, staY, scalIdx, staY)
                                drawPen.Color = Color.OrangeRed
                                showDxfCross(g, drawPen, 1, staX, staY, 5)
                            Case 5 ' Ausgabe: senkrechte  durch 0 in Werkzeugfarbe & oberes Kreuz in Markierfarbe
                                scalIdx = modDxf.PixelsToMillimeter(bmpProfil.Height, g.DpiY) / 2
                                showDXFLine(g, drawPen, 1, staX, -scalIdx, staX, scalIdx)
                                ' Ausgabe: waagrechte  durch 0 in Werkzeugfarbe & unteres Kreuz in Markierfarbe
                                scalIdx = modDxf.PixelsToMillimeter(bmpProfil.Width, g.DpiX) / 2
                                showDXFLine(g, drawPen, 1, -scalIdx, staY, scalIdx, staY)
                            ' Any other type draws only the 10 mm cross.
                            Case Else
                                showDxfCross(g, drawPen, 1, staX, staY, 5)
                        End Select
                        ' The next Show_ProfilAndTool shows this text; a "#" splits it into lines.
                        If mText.Length > 0 Then visuData.InfoText = mText
                    End With
                Finally
                    If g IsNot Nothing Then g.Dispose()
                End Try
            End If
        Catch exc As Exception

        End Try
    End Sub
#End Region
#Region "Draw Tool-profile"
    ''' <summary>
    ''' Draws a second drawing, such as a tool contour, into bmpTool over what is already there. Its
    ''' entities are moved to RefData.refX_mm/refY_mm, rotated by angle degrees unless
    ''' NoRotateMergePic is set, and plunged by ToolDistance. Black lines take the given colour,
    ''' blue by default. Only top-level entities are drawn, not blocks, and clearing bmpTool is left
    ''' to VisuPics_Clear.
    ''' </summary>
    Public Sub MergeToolDXF(ByVal PicB As System.Windows.Forms.PictureBox, ByVal dxf As dxfData, _
                            Optional ByVal angle As Double = 0, Optional ByVal colour As Color = Nothing, _
                            Optional ByVal sText As String = "")
        Dim iI As Integer
        Try
            If colour = Nothing Then colour = Color.Blue
            If (bmpTool IsNot Nothing) Then
                Using g As Graphics = Graphics.FromImage(bmpTool)
                    With g
                        .SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed
                        .TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                        .PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighSpeed
                        .InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Low
                        .CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed
                        .PageUnit = GraphicsUnit.Millimeter
                        .TranslateTransform(visuData.PointZero_MM.X, visuData.PointZero_MM.Y)
                    End With
                    For iI = 0 To dxf.Entities.GetUpperBound(0)
                        showDXFGeometrie(g, dxf.Entities, iI, _
                                         dxf.RefData.refX_mm, dxf.RefData.refY_mm, angle * PI / 180, dxf.RefData.ToolDistance, "", colour, NoRotateMergePic)
                    Next iI
                End Using
            End If
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Arms of crossSize on each side of the point; Y is negated because drawing Y grows upward.
    ''' </summary>
    Private Sub showDxfCross(ByVal g As Graphics, ByVal pen As Pen, ByVal scaling As Single, ByVal X As Single, _
                             ByVal Y As Single, Optional ByVal crossSize As Single = 5)
        Try
            g.DrawLine(pen, (X - crossSize) * scaling, (-Y) * scaling, (X + crossSize) * scaling, (-Y) * scaling)
            g.DrawLine(pen, (X) * scaling, (-(Y - crossSize)) * scaling, (X) * scaling, (-(Y + crossSize)) * scaling)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Lines aside center line
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="pen"></param>
    ''' <param name="scaling"></param>
    ''' <param name="X1"></param>
    ''' <param name="Y1"></param>
    ''' <param name="X2"></param>
    ''' <param name="Y2"></param>
    ''' <remarks></remarks>
    Private Sub showDXFLine(ByVal g As Graphics, ByVal pen As Pen, ByVal scaling As Single, ByVal X1 As Single, _
                            ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single)
        Try
            ' ich muss die x-Werte mit einem Skalifaktor versehen und mit den Y-Werten eine Konvertierung durchführen !
            g.DrawLine(pen, (X1) * scaling, (-Y1) * scaling, (X2) * scaling, (-Y2) * scaling)
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Line on aside Lineobject
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="pen"></param>
    ''' <param name="scaling"></param>
    ''' <param name="X1"></param>
    ''' <param name="Y1"></param>
    ''' <param name="arc"></param>
    ''' <param name="length"></param>
    ''' <remarks></remarks>
    Private Sub showDXFLineArc(ByVal g As Graphics, ByVal pen As Pen, ByVal scaling As Single, _
                               ByVal X1 As Single, ByVal Y1 As Single, ByVal arc As Single, ByVal length As Single)
        Dim X2, Y2 As Single
        Try
            X2 = X1 + System.Math.Cos(arc * PI / 180) * (-length)
            Y2 = Y1 + System.Math.Sin(arc * PI / 180) * (-length)
            g.DrawLine(pen, (X1) * scaling, (-Y1) * scaling, (X2) * scaling, (-Y2) * scaling)
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' DXF arcs run counter-clockwise from Angle1 to Angle2, and the sweep wraps, so 350° to 10°
    ''' gives 20°. The start angle is converted to the clockwise GDI+ system and the sweep is drawn
    ''' negative. For example, 0° to 90° becomes start 360° with sweep -90°, running from the right
    ''' side up to the top.
    ''' </summary>
    Private Sub showDXFArc(ByVal g As Graphics, ByVal pen As Pen, ByVal scaling As Single, _
                           ByVal X1 As Single, ByVal Y1 As Single, ByVal rad As Single, _
                           ByVal Angle1 As Single, ByVal Angle2 As Single)
        Dim SweepAngle As Single
        Try
            If Angle1 > Angle2 Then
                SweepAngle = (360 - (Angle1 - Angle2))
            Else
                SweepAngle = (Angle2 - Angle1)
            End If
            Angle1 = modDxf.RoundVal(Convert_Angle(Angle1), 5)
            Angle2 = modDxf.RoundVal(Convert_Angle(Angle2), 5)
            g.DrawArc(pen, (X1 - rad) * scaling, (-(Y1 + rad)) * scaling, (2 * rad) * scaling, (2 * rad) * scaling, Angle1, -SweepAngle)
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Bounding box of the circle with Y negated, so the top edge is at -(Y1 + rad).
    ''' </summary>
    Private Sub showDXFCircle(ByVal g As Graphics, ByVal pen As Pen, ByVal scaling As Single, _
                              ByVal X1 As Single, ByVal Y1 As Single, ByVal rad As Single)
        Try
            g.DrawEllipse(pen, (X1 - rad) * scaling, -(Y1 + rad) * scaling, (2 * rad) * scaling, (2 * rad) * scaling)
        Catch exc As Exception
        End Try
    End Sub
    Public Sub ShowDXFEllipse(ByVal g As Graphics, ByVal pen As Pen, ByVal scaling As Single, ByVal cX As Single, ByVal cY As Single, _
                             ByVal mX As Double, ByVal mY As Double, ByVal Ratio As Double, ByVal Angle1 As Double, ByVal Angle2 As Double, _
                             ByVal NumPoints As Integer, ByVal colour As Long)
        Try
        Catch exc As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Filled disc of radius Width around the point, with Y negated like the other helpers.
    ''' </summary>
    Private Sub showDXFPoint(ByVal g As Graphics, ByVal brush As Brush, ByVal scaling As Single, ByVal X1 As Single, _
                             ByVal Y1 As Single, Optional ByVal Width As Single = 3)
        Try
            g.FillEllipse(brush, (X1 - Width) * scaling, -(Y1 + Width) * scaling, (2 * (Width)) * scaling, (2 * (Width)) * scaling)
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The Graphics state is saved and restored, so the text's translate and rotate do not affect
    ''' later entities drawn with the same Graphics. Rotation is negated because DXF angles are
    ''' counter-clockwise. The text's top-left corner sits at the insertion point.
    ''' </summary>
    Private Sub showDXFText(ByVal g As Graphics, ByVal text As String, ByVal scaling As Single, _
                            ByVal X1 As Single, _
                            ByVal Y1 As Single, ByVal angle As Double, ByVal Size As Single, ByVal colour As Color)
        Dim ftf As Font
        Dim fb As SolidBrush
        Try
            ftf = New Font("Arial", Size)
            fb = New SolidBrush(colour)
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
            Dim gState As Drawing2D.GraphicsState = g.Save()
            Try
                g.TranslateTransform((X1) * scaling, (-Y1) * scaling)
                g.RotateTransform(CSng(-angle))
                g.DrawString(text, ftf, fb, 0, 0)
            Finally
                g.Restore(gState)
            End Try
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Draws at plain image pixel coordinates, without the Y flip used for drawing coordinates.
    ''' </summary>
    Private Sub showDXFText(ByVal ImagePic As Image, ByVal text As String, _
                            ByVal X1 As Single, ByVal Y1 As Single, ByVal angle As Double, ByVal Size As Single, ByVal colour As Color)
        Dim ftf As Font
        Dim fb As SolidBrush
        Try
            ftf = New Font("Arial", Size)
            fb = New SolidBrush(colour)
            Using g As Graphics = Graphics.FromImage(ImagePic)
                g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                g.DrawString(text, ftf, fb, (X1), (Y1))
            End Using
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws only texts that contain a "#". "Tool A#Depth 5" gives two green lines at y 10 and 26;
    ''' a text without "#" draws nothing.
    ''' </summary>
    Private Sub showGlobalInfotext(ByVal ImagePic As Image, ByVal infoText As String)
        Try
            If infoText IsNot Nothing AndAlso infoText.Length > 0 Then
                Dim infolist() As String = infoText.Split(New Char() {"#"c})
                If infolist.GetUpperBound(0) > 0 Then
                    Dim i As Integer
                    For i = 0 To infolist.GetUpperBound(0)
                        If infolist(i).Length > 0 Then showDXFText(ImagePic, infolist(i), 10, 10 + i * 16, 0, 10, Color.Green)
                    Next
                End If
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Draws blue text 4 pixels right of and below the mouse point.
    ''' </summary>
    Public Sub showTextAtPosition(ByVal picB As System.Windows.Forms.PictureBox, ByVal text As String, ByVal p As Point)
        Dim f As Font
        Dim sz As SizeF
        Try
            f = New Font("Arial", 10)
            sz = New SizeF
            Using g As Graphics = Graphics.FromImage(picB.Image)
                sz = g.MeasureString(text, f, picB.Width)
            End Using
            showDXFText(picB.Image, text, Convert.ToSingle(p.X + 4), Convert.ToSingle(p.Y + 4), 0, 10, Color.Blue)
        Catch exc As Exception
        End Try
    End Sub
#End Region
#Region "Asynchronous Import/Convert DXF"
    ''' <summary>
    ''' Creates the import worker and attaches its handlers only once; later calls do nothing.
    ''' </summary>
    Private Sub importWorker_Init()
        Try
            If importDxfWorker Is Nothing Then
                importDxfWorker = New BackgroundWorker
                AddHandler importDxfWorker.DoWork, AddressOf importWorker_DoWork
                AddHandler importDxfWorker.RunWorkerCompleted, AddressOf importWorker_Completed
                importDxfWorker.WorkerSupportsCancellation = True
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a pool thread and fills importDxfData directly. DXF mode reads through ImportDXF.
    ''' The bitmap modes read through importBitmapProfilPic, which draws into the shared bmpProfil.
    ''' Any other mode and every failure end in IMPORT_ERROR.
    ''' </summary>
    Private Sub importWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim retValBoll As Boolean
        Try
            importDxfData.State = DxfImportData.importState.IS_ACTIVE
            Select Case importDxfData.ImportModus
                Case importModi.DXF
                    retValBoll = ImportDXF(importDxfData.filePath, importDxfData.DxfData)
                Case importModi.CVDXF, importModi.BITMAP
                    retValBoll = importBitmapProfilPic(importDxfData.filePath, importDxfData, bmpProfil)
                Case Else
            End Select
            If retValBoll Then
                importDxfData.State = DxfImportData.importState.IMPORT_OK
            Else
                importDxfData.State = DxfImportData.importState.IMPORT_ERROR
            End If
        Catch exc As Exception
            importDxfData.State = DxfImportData.importState.IMPORT_ERROR
        End Try
    End Sub
    ''' <summary>
    ''' Runs after DoWork. It overrides State only for a cancel or an error and clears Runs last, so
    ''' a poller that sees Runs False also sees the final State.
    ''' </summary>
    Private Sub importWorker_Completed(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            If e.Cancelled Then
                importDxfData.State = DxfImportData.importState.IMPORT_CANCELED
            ElseIf e.Error IsNot Nothing Then
                importDxfData.State = DxfImportData.importState.IMPORT_ERROR
            End If
            importDxfData.Runs = False
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' ConvertWorker_DoWork - invertiert die Asynchroner Verarbeitung von dxf-Daten (für Bibliotheksverarbeitung)
    ''' der "public-Import dient nur der Übergabe der Parameter-Daten"
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub convertWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Die einzulesene Kontur soll auf dieses Bildformat umgerechnet werden.
        Dim trgSize As Size
        ' Each entry is one profile. A leading "$DXF$", "$PRF$" or "$XXX$" gives the type and may
        ' carry the output extension, and "#CPY#" asks for a plain copy of the DXF. Any other name
        ' is judged by its own extension or by srcExtension. For example, "$DXF$ProfA.png" reads
        ' srcDxfPath & "ProfA.DXF" and saves ProfA.PNG.
        Try
            Dim srcExtension As String = ""
            convertDxfData.State = DxfImportData.importState.IS_ACTIVE
            trgSize.Height = convertDxfProfile.trgSize.Height : trgSize.Width = convertDxfProfile.trgSize.Width
            While convertDxfProfile.ReadIndex <= convertDxfProfile.Name.GetUpperBound(0)
                ' Checked before each profile. The early exit still runs Finally, and
                ' convertWorker_Completed then sets IMPORT_CANCELED.
                If convertDxfWorker.CancellationPending Then e.Cancel = True : Exit Sub
                Dim prfN As String
                Dim trgFileI As FileInfo
                Dim withPackType As Boolean
                With convertDxfProfile
                    withPackType = False
                    ' An empty or missing name ends the whole batch, not just this entry.
                    If (.Name(.ReadIndex) Is Nothing OrElse .Name(.ReadIndex).Length = 0) Then Exit While
                    If .Name(.ReadIndex).Length > 0 Then
                        ' first check for existing $DXF$
                        If (.Name(.ReadIndex).Length >= 5) Then prfN = .Name(.ReadIndex).Substring(0, 5) Else prfN = .Name(.ReadIndex)
                        Select Case prfN
                            Case "$DXF$", "$PRF$", "$XXX$"
                                ' Only "$DXF$" yields "DXF" and takes the DXF path; "PRF" and
                                ' "XXX" fall through to the bitmap branch below.
                                prfN = .Name(.ReadIndex).Substring(1, 3).ToUpper
                                trgFileI = New FileInfo(.Name(.ReadIndex).Substring(5))
                                If trgFileI.Extension.Length = 0 Then
                                    srcExtension = .srcExtension
                                    .Name(.ReadIndex) = .Name(.ReadIndex).Substring(5)
                                Else
                                    srcExtension = trgFileI.Extension.Substring(1).ToUpper
                                    .Name(.ReadIndex) = .Name(.ReadIndex).Replace(trgFileI.Extension, "").Substring(5)
                                End If
                            Case "#CPY#"
                                ' den potentiellen PackFiletyp $XXX entfernen - um danach nur eine 1zu1 Kopie der BMP- bzw DXF-Datei zu erstellen  
                                withPackType = True
                                .Name(.ReadIndex) = .Name(.ReadIndex).Substring(5)
                            Case Else
                                trgFileI = New FileInfo(.Name(.ReadIndex))
                                prfN = ""
                                If trgFileI.Extension.Length = 0 Then
                                    srcExtension = .srcExtension
                                Else
                                    srcExtension = trgFileI.Extension.Substring(1).ToUpper
                                    ' For example, "ProfB.dxf" becomes "ProfB" with extension
                                    ' "DXF", which selects the DXF path and produces a marked BMP.
                                    .Name(.ReadIndex) = .Name(.ReadIndex).Replace(trgFileI.Extension, "").Substring(0)
                                End If
                                If srcExtension.ToUpper = "DXF" Then prfN = "DXF"
                        End Select

                        If prfN = "DXF" Then
                            convertDxfData.filePath = .srcDxfPath & .Name(.ReadIndex) & ".DXF"
                            Try
                                If System.IO.File.Exists(convertDxfData.filePath) Then
                                    If ImportDXF(convertDxfData.filePath, convertDxfData.DxfData) Then
                                        ' vData is a copy of visuData rescaled to trgSize, so the
                                        ' interactive view stays as it was; Paint_Dxf still uses
                                        ' the shared origin PointZero_MM.
                                        Dim vData As VisuRefData : vData = Nothing
                                        Call getMinMaxForVisu(convertDxfData.DxfData, .Name(.ReadIndex), 0)
                                        VisuPics_Clear(clearFunc:=funcImages.RESET_CNVBMP)
                                        Paint_Dxf(convertDxfData.DxfData, bmpCnvProfil)
                                        vData = visuData : scalPicToVisuData(trgSize, convertDxfData.DxfData.RefData, vData, True)
                                        saveConvertedDxf(convertDxfData.DxfData, bmpCnvProfil, vData, .trgDxfPath, srcExtension, .trgWithPicSize, .trgWithProfillage)
                                    End If
                                End If
                            Catch
                            End Try
                        ElseIf withPackType Then
                            convertDxfData.filePath = .srcDxfPath & .Name(.ReadIndex) & ".DXF"
                            Try
                                If System.IO.File.Exists(convertDxfData.filePath) Then
                                    ' File.Copy with two arguments does not overwrite, so an
                                    ' existing target throws and the empty Catch skips it.
                                    System.IO.File.Copy(convertDxfData.filePath, .trgDxfPath & .Name(.ReadIndex) & ".DXF")
                                End If
                            Catch
                            End Try
                        Else
                            convertDxfData.filePath = .srcDxfPath & .Name(.ReadIndex) & "." & srcExtension
                            Try
                                If System.IO.File.Exists(convertDxfData.filePath) Then
                                    ' A bitmap file is read into a temporary bitmap of bmpProfil's
                                    ' size, which is disposed afterwards.
                                    Using bmp As New Bitmap(bmpProfil.Width, bmpProfil.Height)
                                        importBitmapProfilPic(convertDxfData.filePath, convertDxfData, bmp)
                                    End Using
                                End If
                            Catch
                            End Try
                        End If
                    End If
                    ' Advanced after every entry, including skipped ones, so the loop always
                    ' progresses.
                    .ReadIndex += 1
                End With
            End While
        Catch exc As Exception
        Finally
            ' Zum Schluss die Bisu-Flags wieder auf "NOT_ACTIVE" setzen...
            convertDxfData.State = DxfImportData.importState.NOT_ACTIVE
        End Try
    End Sub
    ''' <summary>
    ''' Overrides the NOT_ACTIVE state for a cancel or an error, and clears Runs last so
    ''' ConvertDxfProfil_Runs reports False only after State is final.
    ''' </summary>
    Private Sub convertWorker_Completed(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            If e.Cancelled Then
                convertDxfData.State = DxfImportData.importState.IMPORT_CANCELED
            ElseIf e.Error IsNot Nothing Then
                convertDxfData.State = DxfImportData.importState.IMPORT_ERROR
            End If
            convertDxfData.Runs = False
        Catch
        End Try
    End Sub
#End Region
#End Region
#Region "Helper"
    ''' <summary>
    ''' Bounding box of the top-level entities, selected by the first letter of their type from
    ''' "LACET". A line contributes both ends, an arc its start and end points, and a circle the
    ''' corners of its enclosing square. An ellipse and a text contribute only their first point.
    ''' For example, an arc around (0, 0) with radius 10 from 0° to 180° contributes (10, 0) and
    ''' (-10, 0).
    ''' </summary>
    Private Sub getMinMaxFromDXf(ByVal dxfData As dxfData, ByRef PoMini As PointMillimeter, ByRef PoMaxi As PointMillimeter)
        Dim i As Long
        Dim X1, Y1, X2, Y2 As Double
        Dim u, v As Double
        Dim kenn As String
        Try
            kenn = "LACET"
            resetMinMax(PoMini, PoMaxi)
            For i = 0 To dxfData.Entities.GetUpperBound(0)
                ' An empty record with Type Nothing throws here and stops the scan, keeping the
                ' bounds found so far.
                If kenn.Contains(dxfData.Entities(i).Type.Substring(0, 1)) Then
                    X1 = Val(dxfData.Entities(i).Data(0).Value)
                    Y1 = Val(dxfData.Entities(i).Data(1).Value)
                    Select Case dxfData.Entities(i).Type
                        Case "LINE"
                            X2 = Val(dxfData.Entities(i).Data(2).Value)
                            Y2 = Val(dxfData.Entities(i).Data(3).Value)
                            setMinMax(PoMini, PoMaxi, X1, Y1)
                            setMinMax(PoMini, PoMaxi, X2, Y2)
                        Case "ARC"
                            X2 = Val(dxfData.Entities(i).Data(2).Value)
                            u = Cos(Val(dxfData.Entities(i).Data(3).Value) * PI / 180) * X2 + X1
                            v = Sin(Val(dxfData.Entities(i).Data(3).Value) * PI / 180) * X2 + Y1
                            setMinMax(PoMini, PoMaxi, u, v)
                            u = Cos(Val(dxfData.Entities(i).Data(4).Value) * PI / 180) * X2 + X1
                            v = Sin(Val(dxfData.Entities(i).Data(4).Value) * PI / 180) * X2 + Y1
                            setMinMax(PoMini, PoMaxi, u, v)
                        Case "CIRCLE"
                            X2 = Val(dxfData.Entities(i).Data(2).Value)
                            setMinMax(PoMini, PoMaxi, X1 + X2, Y1 + X2)
                            setMinMax(PoMini, PoMaxi, X1 - X2, Y1 - X2)
                        Case "ELLIPSE"
                            X2 = Val(dxfData.Entities(i).Data(2).Value)
                            Y2 = Val(dxfData.Entities(i).Data(3).Value)
                            setMinMax(PoMini, PoMaxi, X1, Y1)
                            ' Ellipse stellt auch ein Kreis dar (hier muss ich den letzten Bereich betrachten)
                        Case "TEXT"
                            setMinMax(PoMini, PoMaxi, X1, Y1)
                    End Select
                End If
            Next i
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Widens both corners to include the point and marks them valid.
    ''' </summary>
    Private Sub setMinMax(ByRef PoMini As PointMillimeter, ByRef PoMaxi As PointMillimeter, ByVal X As Double, ByVal Y As Double)
        If X < PoMini.X Then PoMini.X = X
        If Y < PoMini.Y Then PoMini.Y = Y
        PoMini.Ok = True
        If X > PoMaxi.X Then PoMaxi.X = X
        If Y > PoMaxi.Y Then PoMaxi.Y = Y
        PoMaxi.Ok = True
    End Sub
    Private Sub resetMinMax(ByRef PoMini As PointMillimeter, ByRef PoMaxi As PointMillimeter)
        PoMaxi.X = INFINITY * (-1) : PoMaxi.Y = INFINITY * (-1)
        PoMaxi.Ok = False
        PoMini.X = INFINITY : PoMini.Y = INFINITY
        PoMini.Ok = False
    End Sub
    ''' <summary>
    ''' Returns the value of the first Data entry whose Key equals the group code, with commas
    ''' turned into dots. Returns 0 when the code is absent or Data is Nothing.
    ''' </summary>
    Private Function cVal(ByVal Data() As Variable, ByVal CleRef As Integer) As Object
        Dim i As Integer
        cVal = 0
        Try
            For i = 0 To Data.GetUpperBound(0)
                If Data(i).Key = CleRef Then
                    cVal = Replace(Data(i).Value, ",", ".")
                    Exit For
                End If
            Next i
        Catch exc As Exception
        End Try
    End Function
    ''' <summary>
    ''' On a comma-decimal system, dots are turned into commas so the culture-aware conversion can
    ''' parse them; "12.345678" becomes 12.34568 and is returned as "12,34568". The result is a
    ''' string in the current culture's format.
    ''' </summary>
    Public Function RoundVal(ByVal cVal As String, ByVal afterDecimal As Integer) As String
        If decimalChar = "," Then
            cVal = Replace(cVal, ".", ",")
            RoundVal = Math.Round(CType(cVal, Double), afterDecimal)
        Else
            RoundVal = Math.Round(CType(cVal, Double), afterDecimal)
        End If
    End Function
    ''' <summary>
    ''' Formats 1 with two decimals in the current culture, as "1.00" or "1,00", and returns the
    ''' second character, the decimal separator.
    ''' </summary>
    Public Function GetSystemDecimalChar() As String
        GetSystemDecimalChar = Mid((FormatNumber(Val("1.00"), 2, TriState.UseDefault, TriState.UseDefault, TriState.True)), 2, 1)
    End Function
    ''' <summary>
    ''' Returns the colour index of the first layer with this name. An unknown name gives 0; a table
    ''' that was never filled makes the loop throw and gives 7.
    ''' </summary>
    Public Function GetColorData(ByVal Name_layer As Object) As Integer
        GetColorData = Nothing
        Dim i As Integer
        Dim v As Double = Nothing
        Try
            For i = 0 To PicLayer.GetUpperBound(0)
                If PicLayer(i).Name = Name_layer Then
                    v = PicLayer(i).Color_62 : Exit For
                End If
            Next i
            GetColorData = v
        Catch exc As Exception
            GetColorData = 7
        End Try
    End Function
    ''' <summary>
    ''' Rotates about the origin through polar form, r · cos(φ + angle). Rotating (10, 0) by π/2
    ''' gives about 0 here and 10 from RotationY.
    ''' </summary>
    Public Function RotationX(ByVal X1 As Single, ByVal Y1 As Single, ByVal angle As Single) As Single
        RotationX = modDxf.hypotenuse(X1, Y1) * Cos(modDxf.PtAng(X1, Y1) + angle)
    End Function
    Public Function RotationY(ByVal X1 As Single, ByVal Y1 As Single, ByVal angle As Single) As Single
        RotationY = modDxf.hypotenuse(X1, Y1) * Sin(modDxf.PtAng(X1, Y1) + angle)
    End Function
    ''' <summary>
    ''' Offset of depth along the direction opposite to angle: angle 0 and depth 5 give -5 in X and
    ''' 0 in Y.
    ''' </summary>
    Public Function EintauchenX(ByVal depth As Single, ByVal angle As Single) As Single
        EintauchenX = Cos(angle) * depth * (-1)
    End Function
    Public Function EintauchenY(ByVal depth As Single, ByVal angle As Single) As Single
        EintauchenY = Sin(angle) * depth * (-1)
    End Function
    ''' <summary>
    ''' Maps DXF colour indexes to drawing colours. 0, 7 and every unlisted index give black, which
    ''' is also the colour showDXFGeometrie replaces with a merge colour.
    ''' </summary>
    Public Function Convert_Color(ByVal autoCadcolor As Object) As Color
        Select Case Val(autoCadcolor)
            Case 0 : Return Color.Black
            Case 1 : Return Color.Red
            Case 2 : Return Color.Yellow
            Case 3 : Return Color.Green
            Case 4 : Return Color.Cyan
            Case 5 : Return Color.Blue
            Case 6 : Return Color.Magenta
            Case 7 : Return Color.Black
            Case 8 : Return Color.FromArgb(64, 64, 64) ' Gray40
            Case 9 : Return Color.Gray
            Case 20 : Return Color.OrangeRed
            Case 30 : Return Color.Orange
            Case 40 : Return Color.Gold
            Case 50 : Return Color.Yellow
            Case 210 : Return Color.Pink
            Case Else : Return Color.Black
        End Select
    End Function
    ''' <summary>
    ''' Swaps the two references.
    ''' </summary>
    Public Sub SetInvert(ByRef a As Object, ByRef b As Object)
        Dim temp As Object
        temp = a
        a = b
        b = temp
    End Sub
    ''' <summary>
    ''' Turns the DXF codes %%C and %%P into the diameter and plus-minus characters of the current
    ''' ANSI code page. Section lines are upper-cased on reading, so lower-case codes such as %%c
    ''' arrive upper-case and are replaced too.
    ''' </summary>
    Public Function text_replacePlaceholder(ByVal string_start As String) As String
        ' String untersuchen, ob Durchmesser vorhanden ist
        Dim new_string As String
        new_string = string_start
        new_string = mReplaceInString(string_start, "%%C", Chr(216)) 'Ersetzt %%C durch chr(216) (Durchmesser Symbol)
        new_string = mReplaceInString(new_string, "%%P", Chr(177)) 'Ersetzt %%P durch chr(177) (+/- Symbol)
        Return new_string
    End Function
    ''' <summary>
    ''' Replaces the first occurrence and searches again from the start until none is left. The
    ''' replacement must not contain vstrA, or the loop never ends.
    ''' </summary>
    Public Function mReplaceInString(ByVal vstrInputString As String, ByVal vstrA As String, ByVal vstrB As String) As String
        Dim lngX As Integer
        lngX = InStr(1, vstrInputString, vstrA)
        Do Until lngX = 0
            vstrInputString = Mid(vstrInputString, 1, lngX - 1) & vstrB & Mid(vstrInputString, lngX + Len(vstrA))
            lngX = InStr(1, vstrInputString, vstrA)
        Loop
        mReplaceInString = vstrInputString
    End Function
    ''' <summary>
    ''' Uses 25.4 mm per inch; for example, 756 pixels at 192 dpi give 100 mm.
    ''' </summary>
    Public Function PixelsToMillimeter(ByVal pixels As Single, ByRef Dpi As Single) As Double
        Return (pixels / Dpi) * 25.4F
    End Function
    ''' <summary>
    ''' The inverse conversion; for example, 500 mm at 192 dpi give 3779.5 pixels.
    ''' </summary>
    Public Function MillimetersToPixels(ByVal mm As Double, ByRef Dpi As Single) As Double
        Return (mm / 25.4F) * Dpi
    End Function
#End Region

End Module
