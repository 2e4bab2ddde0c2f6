Imports System.IO
Imports System.Data.OleDb

Imports ProjNetMain.clsAppData
Imports ProjNetMain.clsVboxFunc

Imports projProfilDXFVisu.modGlobal
Imports projProfilDXFVisu.modDxf

Partial Public Class ctrlProfilDXFVisu
    Inherits System.Windows.Forms.UserControl

    Private Local_Text As String() = {"Hintergrundraster anzeigen", _
                                        "Nur Koordinatenkreuz anzeigen", _
                                        "Spiegelung aktivieren", _
                                        "Spiegelung NICHT aktivieren", _
                                        "Zusatzmenü anzeigen", _
                                        "Zusatzmenü ausschalten", _
                                        ""}
 
    Private sApplPath As String = ""
    Private sDxfPath As String = ""
    Private sCvDxfPath As String = ""
    Private iCvTrgCode As Integer = 0
    Private sErrFunction As String = ""
    Private sToolCharacter As String = ""

    Private bFirstStart As Boolean = True
    Private actBearbData As processingData = New processingData
    Private actDxfPath As String = ""
    ''' <summary>
    ''' Keyed by the full tool number WkzNr.
    ''' </summary>
    Private dicToolConfig As Dictionary(Of Long, toolConfigData) = New Dictionary(Of Long, toolConfigData)
    ''' <summary>
    ''' Maps a tool number to a value added to the safety tool depth. When it is empty, no special
    ''' tool is drawn.
    ''' </summary>
    Private dicSpezConfig As Dictionary(Of Long, Double) = New Dictionary(Of Long, Double)
    Private dicNCParameter As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    Private extConfigData As externalConfigData = New externalConfigData
    Private visuActualProcessData As visuDxf_ProcessData = New visuDxf_ProcessData

    ''' <summary>
    ''' Setting this reloads the display settings. It must be set to True before the path,
    ''' connection and editor properties, because their setters silently drop values while it is
    ''' False.
    ''' </summary>
    Public Property UseProperties() As Boolean
        Set(ByVal value As Boolean)
            bUseProperties = value
            getDisplayDataSettings(True)
        End Set
        Get
            Return bUseProperties
        End Get
    End Property

    ''' <summary>
    ''' Ignored while UseProperties is False. The value is trimmed, so a Nothing value throws, and
    ''' that exception is not caught here.
    ''' </summary>
    Public Property ProfildatenDBConnectionString() As String
        Set(ByVal value As String)
            If bUseProperties Then
                sDBConnectionString = value.Trim
                getDisplayDataSettings(True)
            End If
        End Set
        Get
            Return sDBConnectionString
        End Get
    End Property

    ''' <summary>
    ''' Ignored while UseProperties is False. A new value is trimmed and the display settings are
    ''' reloaded.
    ''' </summary>
    Public Property DataApplicationPath() As String
        Set(ByVal value As String)
            If bUseProperties Then
                sApplPath = value.Trim
                getDisplayDataSettings(True)
            End If
        End Set
        Get
            Return sApplPath
        End Get
    End Property

    ''' <summary>
    ''' Ignored while UseProperties is False. Unlike the path setters, this stores the value without
    ''' reloading the settings.
    ''' </summary>
    Public Property ProfilBildAnzeige() As Integer
        Set(ByVal value As Integer)
            If bUseProperties Then
                iCvTrgCode = value
            End If
        End Set
        Get
            Return iCvTrgCode
        End Get
    End Property

    ''' <summary>
    ''' Always stored, whatever UseProperties is set to.
    ''' </summary>
    Public Property ErrorFunction() As String
        Set(ByVal value As String)
            sErrFunction = value
        End Set
        Get
            Return sErrFunction
        End Get
    End Property

    ''' <summary>
    ''' Ignored while UseProperties is False. A new value is trimmed and the display settings are
    ''' reloaded.
    ''' </summary>
    Public Property DxfProfilFilePath() As String
        Set(ByVal value As String)
            If bUseProperties Then
                sDxfPath = value.Trim
                getDisplayDataSettings(True)
            End If
        End Set
        Get
            Return sDxfPath
        End Get
    End Property

    ''' <summary>
    ''' Only 1 enables the editor; any other value is stored as 0. With 0, the Load functions draw
    ''' nothing and CopyAndConvert returns 1010.
    ''' </summary>
    Public Property DxfProfilEditor() As Integer
        Set(ByVal value As Integer)
            If bUseProperties Then
                Select Case value
                    Case 1
                        iConfigDataSelection = value
                    Case Else
                        iConfigDataSelection = 0
                End Select
                getDisplayDataSettings(True)
            End If
        End Set
        Get
            Return iConfigDataSelection
        End Get
    End Property

    ''' <summary>
    ''' Not gated by UseProperties. The value goes straight to setVisuMirror.
    ''' </summary>
    Public Property ProfillagePVC() As Integer
        Set(ByVal value As Integer)
            setVisuMirror(value)
        End Set
        Get
            Return CInt(Toggle_VisuMirror(2, False))
        End Get
    End Property

    ''' <summary>
    ''' Always stored and not trimmed.
    ''' </summary>
    Public Property WerkzeugBildPrefix() As String
        Set(ByVal value As String)
            sToolCharacter = value
        End Set
        Get
            Return sToolCharacter
        End Get
    End Property


#Region "public functions"

    Public Sub New()
        InitializeComponent()

        Try
            ' Double buffering with all painting done in WM_PAINT keeps the drawing from
            ' flickering during zoom and resize.
            Dim flags As ControlStyles = ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer
            Me.SetStyle(flags, True)

            cAppData = New clsAppData
            actLoading = New visualingData
            actVisual = New visualingData

            setCntToggleAddMenuPic(False)
            VisuPics_Init(picVisuDxf)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Any size change redraws the control at the new client size.
    ''' </summary>
    Private Sub ctrlProfilDXFVisu_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
        Try
            Refresh()
        Catch

        End Try
    End Sub

    '****************************************************************************
    '* Procedure: LoadDXFProfilPicture
    '* Parameters:
    '*  ByVal profilname As String - Name des Profils (DXF)
    '*
    '* Returns: Integer - Errorcode
    '*
    '* Description: Funktionsaufruf Visu und Warnung
    '*
    '****************************************************************************

    Public Function LoadDXFProfilPicture(ByVal profilname As String, Optional ByVal withGrid As Boolean = True) As Integer
        ' Forwards to LoadProfilPicture, which returns 0 unless an exception is caught (1000).
        Return LoadProfilPicture(profilname, withGrid)
    End Function

    '****************************************************************************
    '* Procedure: LoadProfilBearbeitungsPicture
    '* Parameters:
    '*  ByVal profilName As String - Name des Profils (DXF)
    '*  ByVal bearbNr As Long - Aufzurufende Bearbeitungsnummer
    '*  ByVal paramName As String - Parametername für die Einblendung des Vorpositionierungs-Rechtecks
    '*  ByVal paramVal As Double - Parameterwert für die Einblendung des Vorpositionierungs-Rechtecks
    '*  ByVal toolColor As Color - Werkzeugfarbe
    '*  ByVal withGrid As Boolean - Ausgabe des Rasters?
    '*
    '* Returns: Object - visuDxf_ReturnIds.CALL_SUCCEED =0 definierter Wert für Funktionserfolg
    '*
    '* Description: Funktionsaufruf Visu und Warnung
    '*
    '****************************************************************************

    Public Function LoadProfilBearbeitungsPicture(ByVal profilName As String, _
                                                  Optional ByVal bearbNr As Long = 0, _
                                                  Optional ByVal paramName As String = "", _
                                                  Optional ByVal paramVal As Double = 0, _
                                                  Optional ByVal toolColor As Color = Nothing, _
                                                  Optional ByVal withGrid As Boolean = True) As Object

        ' Only profilName, bearbNr, paramName, toolColor and withGrid are passed on.
        Return LoadProfilPictureWithTool(profilName, bearbNr, paramName, toolColor, withGrid)
    End Function

    '****************************************************************************
    '* Procedure: LoadProfilPicture
    '* Parameters:
    '*  ByVal profilname As String - Name des Profils (DXF)
    '*
    '* Returns: Integer - Errorcode
    '*
    '* Description: Funktionsaufruf BasisKontroll Visu und Warnung
    '*
    '****************************************************************************

    Public Function LoadProfilPicture(ByVal profilname As String, Optional ByVal withGrid As Boolean = True) As Integer
        Dim iErr As Integer = 0

        Try
            ' The settings are reloaded on every call, so changes made by the host take effect
            ' before the editor check below.
            getDisplayDataSettings(iConfigDataSelection, False)

            If iConfigDataSelection <> 0 Then
                With actLoading
                    .PrfName = profilname
                    .BNr = 0
                    .ParameterName = ""
                    .bParamFromExtern = False
                    .bShowGrid = withGrid
                    'ohne Buttons
                    .BackgroundState = 10

                    positionsMessungEnd()
                End With
            End If
        Catch
            iErr = visuDxf_ReturnIds.GEN_EXCEPTION
        End Try

        ' iErr is changed only when an exception is caught, so this returns 0 even when nothing
        ' is drawn.
        Return iErr
    End Function

    '****************************************************************************
    '* Procedure: LoadProfilPictureWithTool
    '* Parameters:
    '*  ByVal profilName As String - Name des Profils (DXF)
    '*  ByVal bearbNr As Long - Aufzurufende Bearbeitungsnummer
    '*  ByVal paramName As String - Parametername für die Einblendung des Vorpositionierungs-Rechtecks
    '*  ByVal toolColor As Color - Werkzeugfarbe
    '*  ByVal withGrid As Boolean - Ausgabe des Rasters?
    '*
    '* Returns: Object - visuDxf_ReturnIds.CALL_SUCCEED =0 definierter Wert für Funktionserfolg
    '*
    '* Description: Funktionsaufruf Visu
    '*
    '****************************************************************************

    Public Function LoadProfilPictureWithTool(ByVal profilName As String, _
                                              Optional ByVal bearbNr As Long = 0, _
                                              Optional ByVal paramName As String = "", _
                                              Optional ByVal toolColor As Color = Nothing, _
                                              Optional ByVal withGrid As Boolean = True) As Object

        ' This stays CALL_SUCCEED on every path, including when the editor is off, unless an
        ' exception is caught.
        Dim iErr As Object = visuDxf_ReturnIds.CALL_SUCCEED

        Try
            getDisplayDataSettings(iConfigDataSelection, False)

            If iConfigDataSelection <> 0 Then
                With actLoading
                    .PrfName = profilName
                    .BNr = bearbNr
                    .ParameterName = getNcParametername(paramName)
                    .bParamFromExtern = False
                    .WkzColor = toolColor
                    .bShowGrid = withGrid
                    'ohne Buttons
                    .BackgroundState = 10

                    positionsMessungEnd()
                End With
            End If
        Catch
            iErr = visuDxf_ReturnIds.GEN_EXCEPTION
        End Try


        Return iErr
    End Function

    '****************************************************************************
    '* Procedure: LoadProfilPictureWithTool
    '* Parameters:
    '*  ByVal profilName As String - Name des Profils (DXF)
    '*  ByVal toolData As visuDxf_ProcessData - Daten des Werkzeugs
    '*  ByVal paramName As String - Parametername für die Einblendung des Vorpositionierungs-Rechtecks
    '*  ByVal withGrid As Boolean - Ausgabe des Rasters?
    '*
    '* Returns: Integer - Errorcode
    '*
    '* Description: Funktionsaufruf Visu
    '*
    '****************************************************************************

    Public Function LoadProfilPictureWithTool(ByVal profilName As String, _
                                              ByVal toolData As visuDxf_ProcessData, _
                                              Optional ByVal paramName As String = "", _
                                              Optional ByVal withGrid As Boolean = True) As Integer

        Dim iErr As Integer = 0

        Try
            getDisplayDataSettings(iConfigDataSelection, False)

            ' With the editor off, toolData is not read at all and 0 is returned.
            If iConfigDataSelection <> 0 Then
                With actLoading
                    .PrfName = profilName
                    .BNr = toolData.BNr
                    .ParameterName = getNcParametername(paramName)

                    With .ExtParamData
                        .BNr = toolData.BNr
                        .Tiefe = toolData.Tiefe
                        .Wkz = toolData.WkzNr
                        .WkzNr = toolData.SpzWkzNr
                        .yPos = toolData.YPos
                        .zPos = toolData.ZPos
                        .WkzWinkel = toolData.WkzWinkel
                        .WkzLaenge = toolData.WkzLaenge
                        ' When NC register IDs are disabled, IDParam becomes -2 and the NcParam
                        ' fields are not copied, so ExtParamData keeps whatever NcParam values it
                        ' already held.
                        If bDisableNCRegisterID = False Then
                            .IDParam = -1
                            .NcParam.Param = toolData.NcParam.Param
                            .NcParam.Tiefe = toolData.NcParam.Tiefe
                            .NcParam.VorPosTiefe = toolData.NcParam.VorPosTiefe
                            .NcParam.VorPosOffset = toolData.NcParam.VorPosOffset
                        Else
                            .IDParam = -2
                        End If
                        .picColor = toolData.WkzPicColor
                    End With

                    ' Only this overload sets bParamFromExtern to True. The other Load functions
                    ' reset it to False, so tool data filled in here does not carry over to them.
                    .bParamFromExtern = True
                    .WkzColor = toolData.WkzPicColor
                    .bShowGrid = withGrid
                    'ohne Buttons
                    .BackgroundState = 10

                    ' Called last, after every actLoading field for this request has been filled
                    ' in.
                    positionsMessungEnd()
                End With
            End If
        Catch
            iErr = visuDxf_ReturnIds.GEN_EXCEPTION
        End Try

        Return iErr
    End Function

    '****************************************************************************
    '* Procedure: ShowOnlyText
    '* Parameters:
    '*  ByVal text As String - Auszugebender Text
    '*  ByVal verodern As Boolean - Verodern oder nicht
    '*
    '* Returns: -
    '*
    '* Description: Funktionsaufruf Visu und Warnung
    '*
    '****************************************************************************

    Public Sub ShowOnlyText(ByVal text As String, Optional ByVal verodern As Boolean = False)
        ' Without verodern, the picture is cleared and profilPic is reset to the empty state
        ' before the text is drawn. With verodern, the text is drawn over the current picture and
        ' profilPic is left as it is.
        Try
            If Not verodern Then
                VisuPics_Clear(picVisuDxf, funcImages.RESET_ALLPICS)
                profilPic = emptyDxfLoaded
                Show_OnlyText(picVisuDxf, text, 16, Nothing)
            Else
                Show_Text(picVisuDxf, text, 16, Nothing)
            End If

            positionsMessungEnd()
        Catch
        End Try
    End Sub

    '****************************************************************************
    '* Procedure: Refresh
    '* Parameters: 
    '*
    '* Returns: -
    '*
    '* Description: Neudarstellung
    '*
    '****************************************************************************

    Public Overrides Sub Refresh()
        Try
            ' ClientSize is used so that borders are left out of the drawing area.
            resizeControl(ClientSize.Width, ClientSize.Height, False)
        Catch
        End Try
    End Sub

    '****************************************************************************
    '* Procedure: Clear
    '* Parameters: 
    '*
    '* Returns: -
    '*
    '* Description: clear und leeres Bild
    '*
    '****************************************************************************

    Public Sub Clear()
        ' New visualingData instances replace the old ones, so no field of the previous load is
        ' carried into the next one.
        Try
            profilPic = emptyDxfLoaded
            actLoading = New visualingData
            actVisual = New visualingData

            VisuPics_Clear(picVisuDxf, funcImages.RESET_ALLPICS)
            ' The stored process data is reset as well, so a later redraw cannot show the old tool
            ' position.
            resetActualProcessData()

            Refresh()
        Catch

        End Try
    End Sub

    '****************************************************************************
    '* Procedure: CopyAndConvert
    '* Parameters:
    '*  ByVal cpySrcPath As String - QuellPfad für die Konvertierung (opt. bei leer Übergabe kopiert aus internen Quellpfad)
    '*  ByVal cpyTrgPath As String - ZielPfad für die Konvertierung (opt. bei leer Übergabe kopiert aus internen Zielpfad)
    '*  ByVal cpyExtension As String - Extension der Dateien der Konvertierung (default "DXF")
    '*  ByVal cnvPicWidth As Integer - Breite des erzeugten Bilds beim Konvertieren
    '*  ByVal cnvPicHeight As Integer - Höhe des erzeugten Bilds beim Konvertieren
    '*
    '* Returns: Integer - Errorcode
    '*
    '* Description: Kopiert die Quellbiddateien in das Zielverzeichnis und
    '*              konvertiert in die Zieldateiformate.
    '*
    '****************************************************************************

    Public Function CopyAndConvert(ByVal cpySrcPath As String, ByVal cpyTrgPath As String, Optional ByVal cpyExtension As String = "DXF", Optional ByVal cnvPicWidth As Integer = CNV_PICWIDTH, Optional ByVal cnvPicHeight As Integer = CNV_PICHEIGHT) As Integer
        Dim iErr As Integer = 0
        Dim i As Integer = 0
        Dim dxfNames(0) As String

        Try
            getDisplayDataSettings()

            If iConfigDataSelection <> 0 Then
                ' Whitespace-only parameters count as empty and trigger the fallback.
                If cpySrcPath.Trim.Length > 0 Then
                    cpySrcPath = cpySrcPath.Trim
                Else
                    ' An empty source falls back to DxfProfilFilePath and an empty target to the
                    ' stored conversion path. Only the source fallback is trimmed here.
                    cpySrcPath = sDxfPath.Trim
                End If
                If cpyTrgPath.Trim.Length > 0 Then
                    cpyTrgPath = cpyTrgPath.Trim
                Else
                    cpyTrgPath = sCvDxfPath
                End If

                ' Error codes: 1010 means the editor is off, 1002 means no source or target path
                ' or no matching files, 1003 means a conversion is already running, and 1000 means
                ' an exception. If ConvertDxfProfil returns True the result is 1; otherwise it is
                ' 0, which includes a missing target folder.
                If cpySrcPath.Trim.Length > 0 AndAlso cpyTrgPath.Trim.Length > 0 Then
                    ' Blocks a second conversion from starting while one is still running.
                    If Not modDxf.ConvertDxfProfil_Runs Then
                        If getAllProfilNameFromDir(cpySrcPath, dxfNames, cpyExtension) Then
                            ' The trailing backslash is added only after the file list has been
                            ' read, so only ConvertDxfProfil gets the slash-terminated form.
                            ' Example: "Dxf" becomes "Dxf\".
                            If Not cpySrcPath.EndsWith("\") Then
                                cpySrcPath += "\"
                            End If
                            If Not cpyTrgPath.EndsWith("\") Then
                                cpyTrgPath += "\"
                            End If

                            'Zielverzeichnis muss schon vorhanden sein
                            If Directory.Exists(cpyTrgPath) Then
                                If modDxf.ConvertDxfProfil(cpySrcPath, dxfNames, cpyTrgPath, cpyExtension, cnvPicWidth, cnvPicHeight, False, False) Then
                                    iErr = 1
                                End If
                            End If
                        Else
                            iErr = visuDxf_ReturnIds.MIS_EXCEPTION
                        End If
                    Else
                        iErr = visuDxf_ReturnIds.BGA_EXCEPTION
                    End If
                Else
                    iErr = visuDxf_ReturnIds.MIS_EXCEPTION
                End If
            Else
                iErr = visuDxf_ReturnIds.FUNC_NOTENABLED
            End If
        Catch
            iErr = visuDxf_ReturnIds.GEN_EXCEPTION
        End Try

        Return iErr
    End Function

#End Region


End Class
