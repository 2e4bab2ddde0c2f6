' Shared types, constants and a keyboard API import for the DXF profile display. A loaded DXF file
' is held with its drawing style and parsed data, and each display request carries a
' processingData with the tool position and NC parameters. Classes allocate their arrays in their
' constructors, so callers can index them without a ReDim of their own. The module field
' emptyDxfLoaded and the enum values are visible to all code in the project.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Drawing

Module modGlobal

#Region "APIdefinitions"
    ''' <summary>
    ''' Win32 call that takes a Keys value; by the Win32 convention, the high bit of the returned
    ''' Short is set while that key is held down.
    ''' </summary>
    Public Declare Auto Function GetAsyncKeyState Lib "user32.dll" (ByVal nVirtKey As Keys) As Short
#End Region

    ''' <summary>
    ''' Never assigned here, so every field keeps its default: Nothing strings, Color.Empty and a
    ''' picKind of 0.
    ''' </summary>
    Public emptyDxfLoaded As dxfLoaded

    Public Structure dxfLoaded
        Dim filename As String
        Dim picColor As Color
        Dim picKind As Integer
        Dim picSign As String
        Dim dxfData As modDxf.dxfData
    End Structure
    Public Structure safetyConfigData
        Public PrfHeight As Single
        Public PrfWidth As Single
        Public Radius As Single
        Public KreisX As Single
        Public KreisY As Single
    End Structure
    Public Structure toolConfigData
        Public Angle As Double
        Public Length As Double
    End Structure

    Public Enum markMoveKinds
        MMPOINT
        MMDEPTH
        MMROTATION
    End Enum

    ''' <summary>
    ''' The values 0, 10, 50 and 100 are the same numbers used by ProcessStates.
    ''' </summary>
    Public Enum backgroundFunc
        WAITING = 0
        SHOW_VISU = 10
        LOAD_VISU = 50
        REFRESH_VISU = 100
    End Enum

    ''' <summary>
    ''' States of the display pipeline in visualingData.BackgroundState, run by the refresh timer:
    ''' idle, new profile requested, import of the current file, redraw.
    ''' </summary>
    Public Enum ProcessStates
        tiPrepareForDisplay = 0
        tiLoadProfil = 10
        tiReady = 50
        tiPrepareForAddPathDisplay = 100
    End Enum

    ''' <summary>
    ''' Marker kinds of Paint_MarkingPoint for a single position parameter: a line through the
    ''' Y position, a line through the Z position, the approach direction of the tool angle.
    ''' </summary>
    Public Enum ProcessingParameterTypes
        tiYPos = 2
        tiZPos = 3
        tiWkzWinkel = 4
    End Enum

    Public Class visualingData
        Implements ICloneable
        Public PrfName As String
        Public BNr As Long
        ''' <summary>
        ''' Created together with each visualingData instance, so this field is not Nothing on a
        ''' fresh object.
        ''' </summary>
        Public ExtParamData As processingData = New processingData()
        Public SafetyData As safetyConfigData
        Public WkzColor As Color
        Public ParameterName As String
        Public bParamFromExtern As Boolean
        Public bShowGrid As Boolean
        Public bViewInHomeSize As Boolean
        Public bShowSafetyArea As Boolean
        Public BackgroundState As Integer
        ''' <summary>
        ''' MemberwiseClone makes a shallow copy, so the clone and the original share one
        ''' ExtParamData object; a change made through either one shows in both.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

    Public Structure ncParameter
        ''' <summary>
        ''' These arrays are not sized by the structure; the processingData constructors ReDim them.
        ''' </summary>
        Dim Tiefe() As Double                           'in der Reihenfolge aus dem Tool (s. DK)
        Dim Param() As Double
        Dim VorPosOffset As Double                      'der VorPosTiefe aufgesetzt
        Dim VorPosTiefe() As Double
    End Structure
    Public Class processingData

        Public BNr As Long
        Public Wkz As Long
        Public WkzNr As Long
        Public yPos As Double
        Public zPos As Double
        Public Tiefe As Double
        Public WkzWinkel As Double
        Public WkzLaenge As Double
        ''' <summary>
        ''' Defaults to blue unless the caller sets another color.
        ''' </summary>
        Public picColor As Color = Color.Blue
        Public IDParam As Long
        Public bFromExtern As Boolean
        Public Profilname As String
        Public NcParam As ncParameter
        Public Valid As Boolean                         'Flag um Streckenfehler zu kennzeichnen
        Public Sub New()                                'Default-Konstruktor
            Profilname = ""
            ' ReDim gives the upper bound, so Tiefe and VorPosTiefe get 6 elements (0 to 5) and
            ' Param gets 9 elements (0 to 8).
            ReDim NcParam.Tiefe(5)
            ReDim NcParam.Param(8)
            ReDim NcParam.VorPosTiefe(5)
        End Sub

        ''' <summary>
        ''' Allocates the same arrays as the default constructor, but leaves Profilname as Nothing
        ''' instead of an empty string.
        ''' </summary>
        Public Sub New(ByVal holdWkzWinkel As Double)   'Konstruktor mit Winkelübergabe
            WkzWinkel = holdWkzWinkel
            ReDim NcParam.Tiefe(5)
            ReDim NcParam.Param(8)
            ReDim NcParam.VorPosTiefe(5)
        End Sub
    End Class
    Public Class externalConfigData
        Public toolCfg As extCfgData
        Public spezCfg As extCfgData
        ''' <summary>
        ''' Both configurations get identical defaults: srcCode -1, empty strings, a one-element
        ''' sTables and three empty varTool entries.
        ''' </summary>
        Sub New()
            ' extCfgData is a structure, and With on this field changes the field itself rather
            ' than a copy.
            With toolCfg
                .sModule = ""
                ReDim .sTables(0)
                .sParamNode = ""
                ReDim .varTool(2)
                .varTool(0) = ""
                .varTool(1) = ""
                .varTool(2) = ""
                .srcCode = -1
                .path = ""
            End With
            With spezCfg
                .sModule = ""
                ReDim .sTables(0)
                .sParamNode = ""
                ReDim .varTool(2)
                .varTool(0) = ""
                .varTool(1) = ""
                .varTool(2) = ""
                .srcCode = -1
                .path = ""
            End With
        End Sub
        Public Structure extCfgData
            Public srcCode As Integer
            Public path As String
            Public sModule As String
            Public sTables() As String
            Public sParamNode As String
            Public varTool() As String
        End Structure
    End Class

#Region "PointResultsOnPicture"

    Public Const VISUBMP_SIZE_MM As Integer = 500
    Public Const VISUBMP_DISPLSCALFACTOR As Single = 2.0
    Public Const VISU_DISPLRESOLUTION As Single = 96
    ''' <summary>
    ''' 192 / 96 = 2, which matches VISUBMP_DISPLSCALFACTOR.
    ''' </summary>
    Public Const VISU_BITMAPRESOLUTION As Single = 192
    Public Enum picKinds
        MKCROSS
        MKDEPTH
        MKLINEX
        MKLINEY
        MKARC
        MKHINTCROSS
        MKRELBASE
        MKVPO
    End Enum
    Public Structure mousePointInPic
        Public ZeroOffset As Point            'Null-Punkt auf dem Bildschirm
        Public OnVisuInPixel As Point          'absoluter Punkt auf dem Visu-Bild
        Public BasePosRelInMM As modDxf.PointMillimeter
        Public tmpOnVisuPixel As Point           'Punkt innerhalb des Visu-Bilds (für die mouse-move Darstellung)
        Public tmpOnVisuInMM As modDxf.PointMillimeter
        Public bMoveVisuArea As Boolean
        Public bZoomPlusVisuArea As Boolean
        Public bZoomMinusVisuArea As Boolean
        Public bShowMouseInfo As Boolean            'als Grundeinstellung nicht angezeigen
        Public dX As Double                         'Differenz X der Markierung aud dem Visu
        Public dY As Double                         'Differenz Y der Markierung aud dem Visu
        Public ZooomPoint As Drawing.Point          'Punkt auf den gezoomt wurde
    End Structure

    ''' <summary>
    ''' The members are bit flags and can be combined with Or; each reset kind has its own power of
    ''' two.
    ''' </summary>
    Public Enum funcImages
        RESET_NOTHING = 0
        RESET_PROFIL = 1
        RESET_WKZ = 2
        RESET_RESV = 4
        RESET_VISUBOX = 8
        RESET_VISUDATA = 16
        RESET_CNVBMP = 32
        ''' <summary>
        ''' 2 + 4 + 16 = 22, which resets the WKZ, RESV and VISUDATA images only.
        ''' </summary>
        RESET_WKZVISU = RESET_WKZ + RESET_RESV + RESET_VISUDATA
        ''' <summary>
        ''' 1 + 2 + 4 + 8 + 16 = 31; RESET_CNVBMP (32) is not part of this set.
        ''' </summary>
        RESET_ALLPICS = RESET_PROFIL + RESET_WKZ + RESET_RESV + RESET_VISUBOX + RESET_VISUDATA
        ''' <summary>
        ''' 1 + 128 = 129, so testing this value's bits also finds the RESET_PROFIL bit set.
        ''' </summary>
        DISPOSE_PROFIL = RESET_PROFIL + 128
    End Enum

    Public Enum importModi
        DXF
        CVDXF
        BITMAP
    End Enum
#End Region
End Module
