#Region "Imports"
Imports System.Threading
Imports System.Xml
Imports System.Xml.XPath
#End Region

Partial Friend Module modConnBuilder

#Region "Controls, Themes, Usings"

    ''' <summary>
    ''' All form and class references are Nothing until assigned, so callers must check them
    ''' before use.
    ''' </summary>
    Friend rootForm As Form
    Friend flagDebug As Boolean '=true: Berechtigung zu allen Masken
    Friend projLogoPicPath As String 'Pfad auf das Startup-Logo
    Friend fRefresh As frmRefresh
    Friend fNumInput As frmNumInput
    Friend fMain As frmMain
    Friend fPlcMan As frmPlcMan
    Friend fWatchTree As frmWatchTree
    Friend fAchshand As frmAchshand
    Friend fNCIKanal As frmNCIKanal
    Friend fAnlagenstatus As frmAnlagenstatus
    Friend fVerfolgung As frmVerfolgung 'Verfolgung
    Friend fVerfolgungTeil As frmVerfolgungShowTeile 'Teileverfolgung
    Friend fEditFrmRes As frmEditFrmRes
    Friend fEditGridRes As frmEditGridRes
    Friend fEditMySettings As frmEditSettings
    Friend fEditGridDropDownRes As frmEditGridDropDownRes
    Friend fPlcComm As frmEditPLCComm
    Friend preRes As String 'Bezeichner der GridRessource z.B. Anlagenstatus
    Friend plcRuntime As Integer '1 = TwinCAT1, 2 = TwinCAT2 Runtime, 3 = TwinCAT3 Runtime
    Friend plcTpyFile As String 'Pfad dere Tpy-Datei
    Friend flagTpyBackup As Boolean 'generiert beim Parsen nach Änderung eine Sicherungskopie der Tpy-Datei
    Friend helpDatei As String 'Windoh-Help-Datei(Offline-Version)
    Friend defaultGridFontSize As Integer
    Friend defaultGridCapFontSize As Integer
    Friend fixedGridRowHeightOnOff As Integer
    Friend maxGridFontSize As Integer
    Friend maxGridCapFontSize As Integer
    Friend errColorPrior0 As Integer
    Friend errColorPrior1 As Integer
    Friend errColorPrior2 As Integer
    Friend errColorPrior3 As Integer
    Friend manualBackColor1 As Integer 'BackColor für Grid-Handeingabe prior 1-3
    Friend manualBackColor2 As Integer 'BackColor für Grid-Handeingabe prior 4
    Friend flagSystemNotifyMsgbox As Short '0=Regler 1=Msgbox
    ''' <summary>
    ''' Values of flagSystemNotifyMsgbox (SystemNotifyMsgBox): 2 keeps the notify form hidden, never
    ''' does not create it.
    ''' </summary>
    Friend Enum enumSysNotifyShow As Short
        regler = 0
        msgBox = 1
        hidden = 2
        never = 3
    End Enum
    Friend treeFontSize As Integer
    Friend treeLevel As Short
    Friend manualTreeFontSize As Integer 'FontSize für LBL_HAND
    Friend watchTreeFontSize As Integer
    Friend manualDataFontSize As Integer
    Friend watchTreeShowPlcVars As Short 'Watchtree nur Maschinen-Variablen(2) , alle GVL-Var(0), alle Var mit Watchtable(1)
    Friend flagMDBSupportOnOff As Short '0=Off, 1=On Es gibt bei der MDB nicht TC1 und TC2
    Friend flagMaschdatEditOnOff As Short '0=Off, 1=On
    Friend manualSetBitRule As Integer   '0=wie hand setzen aus Watchtree
    Friend fktLabelBackColor As Integer 'Labelfarbe für Label links in Fsktbutton-Groupbox
    Friend mnuImageAboveText As Integer 'Label links oder oberhalb der Icons 0=nein 1=ja(default)
    Friend fktButtonBackColor As Integer 'Standard-Buttonfarbe
    Friend fktButtonBorderSpace As Integer 'Abstand der Buttons zum Border der Fkt-Panels
    Friend fktButtonTopSpace As Integer 'Abstand der Buttons zur Überschrift des Fkt-Panels
    Friend fktButtonStringSpace As Integer 'Abstand der Buttons untereinander
    Friend fktLabelFontSize As Integer  'Standardfontsize zu Groupbox-Label (Buttons, linke Seite)
    Friend fktButtonHeight As Integer   'Standardbuttonhöhe(Grundeinstellung, kann mir Icons größer werden)
    Friend fktButtonBorderColor As Integer  'Farbe der Panelrahmen der Fktbuttons
    Friend fktButtonStyle As Integer   '0=flat, 1=popup, 2=PopupButtonOnly , 3=Flat-gerade Ecken=normaler Button 
    Friend menuStripImageMinSize As Integer
    Friend contextMenuStripImageMinSize As Integer
    Friend flagIgnoreBase As Integer 'OnlineProjInitPlc-true or false=default, is true if Ctrl-key id pressed by start
    Friend plcVarMachineMenuAktiv As String 'Name einer Bool-Variable; Wenn true ist Menue sichtbar
    Friend flagCorrectCodePageError As Integer
    ''' <summary>
    ''' Values above 5 are not supported for the machine data menu.
    ''' </summary>
    Friend maxMaschdatMenue As Integer 'max. 5 definierte Files; >5 ist nicht möglich
    Friend flagMaschdatOnOff As Integer 'Grundeinstellung für Visibility Maschdat
    Friend flagProdDatOnOff As Integer 'Grundeinstellung für Visibility ProduktDat(Datensatz)
    Friend flagAutodownload As Boolean 'Grundeinstellung für Autodownload; Initial-TRUE
    Friend flagMaschKonstOnOff As Integer 'Grundeinstellung für Visibility MaschKonst
    Friend flagSPSHandOnOff As Integer 'Grundeinstellung für Visibility SPSHand
    Friend flagSPSFehlerOnOff As Integer 'Grundeinstellung für Visibility SPSFehler
    Friend flagSPSTexteOnOff As Integer 'Grundeinstellung für Visibility SPSTexte
    Friend flagSPSWatchOnOff As Integer 'Grundeinstellung für Visibility Anlagenstatus ANZ_SPSWATCH
    Friend flagProfilOnOff As Integer 'Grundeinstellung für Visibility Profilbestimmung
    Friend flagShowMsgBoxWithParent As Integer
    Friend flagAnlagenStatusOnOff As Integer 'Grundeinstellung für Visibility Anlagenstatus
    Friend flagTeileverfolgungOnOff As Integer 'Grundeinstellung für Visibility Teileverfolgung
    Friend flagAchshandOnOff As Integer 'Grundeinstellung für Visibility Achshand
    Friend flagNCIKanalOnOff As Integer 'Grundeinstellung für Visibility NCIKanal
    Friend flagDropdownShow As Boolean 'belegt für alle Grids: Zeigt RowDropDown-Zeilen auf Mouse-Hover
    Friend flagExportErrList As Boolean 'belegt bei Programmstart für alle Cnc-Programm, falls Datei N_ErrLst vorhanden
    Friend screenNr As Integer
    Friend mainFrmMaximized As Boolean 'Ist das MainForm maximized
    Friend achsFilter As String 'Auswahlfilter für Achsnamen in Dialogen
    Friend importExportPath As String
    ''' <summary>
    ''' Through WithEvents, Handles clauses on projSettings attach when a new instance is
    ''' assigned and detach from the previous one. Assigning Nothing stops the events.
    ''' </summary>
    Friend WithEvents projSettings As clsMySettings
    Friend instance As Integer
    Friend cBuild As clsConnBuilder
    ''' <summary>
    ''' Same WithEvents rule: handlers follow whichever MenuStrip is currently assigned.
    ''' </summary>
    Private WithEvents SysMenuStrip As System.Windows.Forms.MenuStrip
    Friend cConnData As clsConnData
    Friend cHand As clsSPSHand  'Klasse für die Behandlung von Handeingaben
    Friend aktClsConn As clsConn
    Friend aktFrmResName As String
    Friend aktGridResName As String
    Friend fErrList As frmErrorList
    Friend cWriteMaschdat As clsWriteMaschdat
    ''' <summary>
    ''' The VB Collections here are 1-based and their string keys are case-insensitive, unlike
    ''' colFlex below.
    ''' </summary>
    Friend colData As Collection
    Friend colWatch As Collection
    Friend colHand As Collection
    Friend colWindowID As Collection
    ''' <summary>
    ''' The Dictionary compares keys case-sensitively. Adding an existing key throws, and
    ''' reading a missing key through the indexer throws KeyNotFoundException, so use
    ''' ContainsKey or TryGetValue.
    ''' </summary>
    Friend colFlex As Dictionary(Of String, clsConn)
    ' Message-Ressourcen-Einstellungen
    Friend flagMnuMaschdat As Boolean
    Friend flagMnuMaschkonst As Boolean
    Friend flagMnuSPSError As Boolean
    Friend flagMnuSPSHand As Boolean
    Friend flagMnuWatch As Boolean
    Friend flagMnuAchsHand As Boolean
    Friend flagMnuNCIKanal As Boolean
    Friend flagMnuTeileverfolgung As Boolean
    Friend flagMnuAnlagenstatus As Boolean
    Friend flagOnlyTouch As Boolean
    Friend flagMnuCNC As Boolean
    Friend flagWrapTextCellOnOff As Boolean
    Friend colObj As Collection
    Friend flagAddMsgTask As Boolean
    Friend flagInsMsgIdWrite As Boolean
    Friend flagInitRegion As Boolean
    ''' <summary>
    ''' These three flags start False and are Private, so only code in this module can read or
    ''' reset them.
    ''' </summary>
    Private maxWatchMsgDone As Boolean = False
    Private maxHandMsgDone As Boolean = False
    Private maxMaschMsgDone As Boolean = False
    Friend flagUTF7Loc As Short
    Friend maxTreeEntrys As Integer
    Friend maxTableEntrys As Integer
    ''' <summary>
    ''' These values match the Windows Forms Keys.Shift, Keys.Control and Keys.Alt modifiers and
    ''' are combined with a key code by Or, e.g. Ctrl+S = &amp;H20000 Or &amp;H53 = &amp;H20053.
    ''' </summary>
    Friend Const ControlModifierShift = &H10000 'shift
    Friend Const ControlModifierCtrl = &H20000  'Ctrl
    Friend Const ControlModifierAlt = &H40000   'Alt
    Friend Const MsgTab As String = "~MSG~"  'for default message definiotns
    Friend Const LocTab As String = "~LOC~"
    Friend Const WatchTab As String = "~WATCH~"
    Friend Const HMIINFO As String = "HMIINFO"
    ''' <summary>
    ''' Kept as a String, so it must be compared with text, not with a number.
    ''' </summary>
    Friend Const VisibleRightsNone As String = "64" 'no Rights to see => "64"
    Friend maxTouchPoints As Integer
    Friend win8 As Boolean
    Friend flagMultiTouch As Integer
    Friend cStartUp As clsStartup
    Friend cTranslate As clsTranslate 'Callback-Klasse für Übersetzung
    Friend ExternApplication1Path As String
    Friend ExternApplication2Path As String
    Friend ExternApplication3Path As String
    Friend ExternApplication4Path As String
    Friend ExternApplication5Path As String
    Friend colExternMaschName As Collection
    Friend cDefPicture As clsDefPicture
#End Region

#Region "Variables DateTime, Refresh"

    'Wird belegt mit dem Aufruf der translate-Funktion und sind die Defaultwerte durch Fehlen eines entsprechenden
    'Eintrages in den Xml-Files
    Friend gradientModeGrid As Short = 4
    Friend gridDirectionAfterEnter As Short = 1

#End Region

#Region "Initialization Rules"

    Friend office As Boolean = False 'Falls true; Office-Version gestartet Standardeinstellungen                                 
    ''' <summary>
    ''' When True this overrides every call of BaseFrm_Load.
    ''' </summary>
    Friend earlyInitOff As Boolean = False '= true: Off wenn produktiv;  Variable überschreibt alle Aufrufe von BaseFrm_Load

#End Region

#Region "TwinCAT-Settings"

    Friend TwinCATVersion As Integer = 2 'Öffnen in DB Dialoge 
    Friend isTwinCATVersion As Integer = 2 'Version, die der UserGroup zugeordnet ist
    Friend isXMLDataSvrVersion As Integer = 0 'Version, die der UserGroup zugeordnet ist
    Friend adsInitErr As String = "" 'Text für Fehler in frm_main_init
    Friend GVLName As String = "GVL" 'Name der GlobalVariablenListe
    ''' <summary>
    ''' Nothing here means no parent form is set for message boxes.
    ''' </summary>
    Friend baseFormMsgBox As Form = Nothing
    ''' <summary>
    ''' VB converts any non-zero number to True, so -1 gives True, and True converts back to -1
    ''' when cast to an integer.
    ''' </summary>
    Friend TabStopOnOff As Boolean = (-1) 'Gesamtsteuerung TabStops Ein oder Aus

#End Region

#Region "General"
    'Connect#######################
    Friend settingADSAmsNetId As String = "" 'Verbindungsstring zur TC_Routerkonfiguration
    Friend settingConnectZyklus As Boolean = True 'Wiederholung Connectversuch bei Totalabbruch der Verbindung 
    Friend externKonfig As Boolean = False

    ''' <summary>
    ''' Colours are stored as ARGB integers and go back through Color.FromArgb. Because alpha is
    ''' 255 the values are negative, e.g. SteelBlue &amp;HFF4682B4 is -12156236.
    ''' </summary>
    Friend gridCaptionBackColor As Integer = Color.SteelBlue.ToArgb
    Friend gridCaptionBackColor2 As Integer = Color.WhiteSmoke.ToArgb
    Friend gridSplitCaptionBackColor As Integer = Color.SkyBlue.ToArgb
    Friend gridSplitCaptionBackColor2 As Integer = Color.WhiteSmoke.ToArgb
    Friend gridHeaderBackColor As Integer = Color.LightBlue.ToArgb
    Friend gridHeaderBackColor2 As Integer = Color.WhiteSmoke.ToArgb
    Friend gridHighlightRowColor As Integer = Color.WhiteSmoke.ToArgb
    Friend gridHighlightRowColor2 As Integer = Color.White.ToArgb
    Friend gridSelectedRowColor As Integer = Color.LightSkyBlue.ToArgb
    Friend gridSelectedRowColor2 As Integer = Color.WhiteSmoke.ToArgb
    Friend gridSelectedCellColor As Integer = Color.LightCyan.ToArgb
    Friend gridSelectedCellColor2 As Integer = Color.WhiteSmoke.ToArgb
    Friend gridFilterBarColor As Integer = Color.Yellow.ToArgb
    Friend gridFilterBarColor2 As Integer = Color.WhiteSmoke.ToArgb
    ''' <summary>
    ''' Only one alternating row colour is kept. It has no second gradient colour like the pairs
    ''' above.
    ''' </summary>
    Friend gridAlternatingRowColor As Integer = Color.LightCyan.ToArgb

    '##Errorlist
    Friend sortErrorlist As String = ""

    Friend flagLogAllSymbolNotFound As Boolean = False
    Friend flagEinheitsprofilMaschdat As Boolean = True
    Friend flagExportErrListRefresh As Integer = 2
    Friend flagExportErrListHistRefresh As Integer = 10
    Friend connectRefresh As Integer = 800
    Friend translateGermanCells As Short = 1
    Friend exceptionLogging As Short = 1
    Friend msgLoginErrPsw As String = ""

#End Region

#Region "Msgbox Initialize"

    'Bereich MSgbox
    Friend rwlock As New ReaderWriterLockSlim

#End Region

#Region "FlexCell"
    Friend flagAllowColMoveOnOff As Boolean = False
    Friend flagAllowColMove As Boolean = True
    Friend flagAllowColSort As Boolean = False
#End Region

    Friend flagADSDebug As Integer = 0
    Friend flagEinricht As Integer = 0
    Friend flagGetStackDetail As Boolean = False

#Region "Register"

    ''' <summary>
    ''' Module-level initialisers run in declaration order on the first access to any member of
    ''' this module, so this object is created then, not at program start.
    ''' </summary>
    Friend cReg As New clsAppRegistation(".NetMain")
    Friend colReg As New Collection
    Friend regMail As String = ""
    Friend regCall As String = ""

    Friend proxyAddress As String = ""
    Friend isEnde As Boolean = False 'Falls true; Hang framework beim Startup

#End Region

End Module
