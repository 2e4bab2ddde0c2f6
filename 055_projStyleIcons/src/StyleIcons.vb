' Resolves icon names to images held in per-style, per-group ImageLists of a UserControl, for two
' visual styles chosen either by a Boolean or by a DefStyleType number where only 3 means
' Beckhoff. A name, given as a DefIconNames value or as a string, is first mapped through
' iconKeyOf when it is an alias. getImageData then splits it at "_" into a group and an image key,
' and a bare key falls into the Base group. GetStyleImageList turns the group string into one
' ImageList, the key picks the image, and ImageScalToSize fits it into a box while keeping its
' aspect ratio. GetIconFromStyleImageList turns that result into a System.Drawing.Icon. Failures
' along the way are caught and surface as Nothing, or as the Windows base list.
Imports System.Drawing.Drawing2D

Partial Public Class StyleIcons
    Inherits System.Windows.Forms.UserControl

#Region "Ä1. ENUMERATIONS und Ä2 STRUCTURES"
    ''' <summary>
    ''' enumeration of the different icon styles
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum DefStyleType As Integer
        ''' <summary>
        ''' Only Beckhoff (3) is ever tested. An iModeStyle of 0, 1, 2 or any other number takes the
        ''' Windows lists and the Windows default size.
        ''' </summary>
        NoDefined = 0
        Windows7 = 1
        Type2 = 2
        Beckhoff = 3
    End Enum

    ''' <summary>
    ''' enumeration of the different icon groups
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DefIconGroups As Integer
        ''' <summary>
        ''' These names double as the group prefixes inside icon names. The text before the first
        ''' underscore is matched against them in upper case, and a name without an underscore
        ''' belongs to Base, which selects the general list of each style.
        ''' </summary>
        Base = 0
        FrmIcon
        Prop
        Table
        Machine
        Job
        Prf
        Bda
        Media
        ''' <summary>
        ''' Flags is served by the one list ImageListFlags whatever the style. No DefIconNames entry
        ''' carries a Flags_ prefix, so icon lookups reach it only through string names.
        ''' </summary>
        Flags
        ''' <summary>
        ''' MAX is not a list. It bounds the name search in the string overloads of
        ''' GetStyleImageList, and a group string "MAX" is turned back into Base there.
        ''' </summary>
        MAX
    End Enum

    ''' <summary>
    ''' Enumeration of icon names
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DefIconNames As Integer
        ''' <summary>
        ''' NULL (0) is what GetImageNameData reports when a string matches no entry. Looked up as
        ''' an icon, it becomes the Base group with key "NULL".
        ''' </summary>
        NULL = 0             ' 0
        ''' <summary>
        ''' The entries from here down to Watch have no underscore, so each is a key in the Base
        ''' list of the chosen style; for example, Copy resolves to Base and Copy.
        ''' </summary>
        About                ' 1 (base)
        Add
        Apply
        ApplyGray
        Back
        Backup
        BackupGo
        Blank
        Browser
        BrowserPage
        Calculator
        CallClient
        Cancel
        CancelCross
        Copy

        ColumnAdd            ' column controls
        ColumnDel
        ColumnOpti

        Connect
        ConnectToMdb         ' connect to data base
        ConnectToSql         ' connect to SQL-server
        Convert
        CopyAdd              ' copy and add  (in Job-Form)
        Cut
        Database
        Delete
        DeleteData
        DeleteBroken         ' delete with stop-symbol
        DeleteMissing        ' delete with stop-symbol
        Deselect
        Details
        Display
        DocNew
        DocCancel
        DocCancelAll
        DocEdit
        DocEnableAll
        DocEnable
        DocEnableOpti
        DocTree
        Down
        DownLoad
        DynForms
        Edit
        EditCfg
        EditTimer
        ErrorSign
        ExitDoor
        ExitCross
        Export
        Favorit
        Filter
        FilterDelete
        Folder
        FolderCloud
        FolderDownload
        FolderFavorit
        FolderNet
        FolderOpen
        FolderProfile
        FolderSearch
        FolderTools
        FolderUpload
        FolderUsb
        Form
        Help
        Hints
        Home
        ImageLnk
        Import
        ImportConvert
        Info
        InfoPage
        InfoEdit
        Insert
        KeyAdd
        Language
        LayoutEdit
        LengthOpti
        Logdatei
        Machine
        NewFile
        OptiGrid
        Picture
        Plus
        Print
        PrinterSelect
        Printer
        ProdFile
        Profil
        PushOnOff
        ReCut
        Refresh
        Rename
        Resource
        Reprint
        Rules
        SaveToDisk
        SaveToDiskAs
        SaveToHD
        SaveToHDAs
        Scan
        Search
        SelectOne
        SelectAll
        SelectData
        SelectMnu
        SelectNext
        Settings
        SortAlphanumeric
        SortNumeric
        SortTools
        StatusAnlage
        StatusGears
        StatusGraph
        StatusBoxes
        TeileVerf
        TC3Plc
        Tools
        ToolsSystem
        Trash
        Up
        UpLoad
        UserLogin
        UserList
        Watch
        ''' <summary>
        ''' From here on, the part before the first underscore names the group. Table_Table is
        ''' looked up as key Table in the Table list of the style, and Machine_AmpelRed as key
        ''' AmpelRed in the Machine list.
        ''' </summary>
        Table_Table          ' Table (begin of table group icons)
        Table_Accept
        Table_Insert
        Table_Delete
        Table_ColInsert
        Table_ColDelete
        Table_ColMove
        Table_Import
        Table_RowInsert
        Table_RowDelete
        Table_DeleteCol
        Table_InsertCol
        Table_DeleteRow
        Table_InsertRow
        Table_EditCell
        Table_Sum
        Table_GridStyle
        Table_ColStyle
        Machine_Data         ' Machine comission  (begin of machine group icons)
        Machine_AmpelRed
        Machine_AmpelYellow
        Machine_AmpelGreen
        Machine_SignalRed
        Machine_SignalYellow
        Machine_SignalGreen
        Machine_AStart
        Machine_AStartGrundPos
        Machine_AStop
        Machine_KeyPlus
        Machine_KeyPlusPlus
        Machine_KeyReset
        Machine_PowerOff
        Machine_Reset
        Machine_Switch
        Machine_SwitchOn
        Machine_SwitchOff
        Machine_MakeEmpty
        Machine_StationEmpty
        Machine_WartungsPos
        Machine_StartGrundPos
        Job_Job              ' Job (begin of job group icons)
        Job_JobAccept
        Job_JobDelete
        Job_JobInsert
        Job_JobRefresh
        Job_JobCancel
        Job_PrfJob
        Job_PrfAccept
        Job_PrfDelete
        Job_PrfInsert
        Job_PrfRefresh
        Job_PrfCancel
        Job_BarJob
        Job_BarAccept
        Job_BarDelete
        Job_BarInsert
        Job_BarRefresh
        Job_BarCancel
        Job_DeleteTermin
        Job_AddBar
        Job_MoveBar
        Job_AddPiece
        Job_ShowReady
        Job_Accept           ' small icons  (Accept, Add, Cancel, Copy, Compress, Delete, Edit, View, Move, Insert, Switch)
        Job_Add
        Job_Cancel
        Job_Copy
        Job_Compress
        Job_Delete
        Job_Edit
        Job_Move
        Job_Show
        Prf_Data             ' Profile data (begin of profile group icons)
        Prf_Add
        Prf_Delete
        Prf_Edit
        Prf_Kopfdaten        ' head data  (left icon)
        Prf_Bearbdaten       ' working data  (right icon)
        Prf_KopfBearbdaten   ' full profiles data
        Prf_Farben           ' colors
        Prf_Formel           ' formulas
        Prf_Liste            ' object lists
        Prf_Macro            ' macros
        Prf_Organize         ' organize folder
        Prf_EditFormel       ' edit Formulas
        Prf_EditFarben       ' edit Colors
        Prf_EditMacro        ' edit macros
        Prf_Pvc              ' PVC profiles
        Prf_Stahl            ' STAHL profiles
        Bda_BDA              ' BDA (begin of BDA group icons)
        Bda_CalDayView
        Bda_CalWeekView
        Bda_CalMonthView
        Bda_CalYearView
        Bda_Chart
        Bda_ExportToExcel
        Bda_ExportToDatabase
        Bda_PauseStart
        Bda_PauseStop
        Bda_Machine
        Bda_MachineAdd
        Bda_MachineDelete
        Bda_MeldungSummiert
        Bda_MaxCounter
        Bda_MaxTime
        Bda_ProduktionTimes
        Bda_ProduktionCounts
        Bda_SummenBearb
        Bda_SummenProduktion
        Bda_SummenTeile
        Bda_SummenTools
        Bda_TrendUp
        Bda_TrendDown
        Bda_Wartung
        Bda_WartungAdd
        Bda_WartungDelete
        Bda_WartungDone
        Bda_WartungSort
        Bda_WartungZahlen
        Bda_Zoom1To1
        Bda_ZoomIn
        Bda_ZoomOut
        Prop_Button          ' Properties (begin of Properties group icons)  (Button, Image, Form, Labels, ...)
        Prop_ButtonDown
        Prop_ButtonPlcFkt
        Prop_Image
        Prop_Form
        Prop_Locked
        Prop_Menu
        Prop_Msg
        Prop_LichtEin
        Prop_PlcFkt
        Prop_SubMenu
        Prop_UserFkt
        Prop_UserRights
        Prop_Visible
        Media_ArrowStart     ' scrolling buttons  (begin of media Icons group icons)
        Media_ArrowLast
        Media_ArrowLeft
        Media_ArrowRight
        Media_CtrlStartBlue
        Media_CtrlLastBlue
        Media_CtrlPlayLBlue
        Media_CtrlPlayRBlue
        Media_CtrlPauseBlue
        Media_CtrlStartGray
        Media_CtrlLastGray
        Media_CtrlPlayLGray
        Media_CtrlPlayRGray
        Media_CtrlPauseGray
        Media_DocPageStart
        Media_DocPageLast
        Media_DocPageLeft
        Media_DocPageRight
        FrmIcon_About        ' application form icons  (About, ...)  (begin of FormIcons)
        FrmIcon_Backup
        FrmIcon_BDA
        FrmIcon_Browser
        ''' <summary>
        ''' The lowercase i still finds FrmIcon, because the group search upper-cases both sides
        ''' before comparing.
        ''' </summary>
        Frmicon_Convert
        FrmIcon_Data
        FrmIcon_Edit
        FrmIcon_Label
        FrmIcon_Language
        FrmIcon_Status
        FrmIcon_NCI
        FrmIcon_ObjectCall
        FrmIcon_ObjectShow
        FrmIcon_PlcMsg
        FrmIcon_ProdData
        FrmIcon_ProfilData
        FrmIcon_ReCut
        FrmIcon_System
        FrmIcon_ToolData
        FrmIcon_TeileVerf
        ''' <summary>
        ''' From here on the names the callers use for an image that is kept under another key.
        ''' Each one is mapped to its "Group_Key" in iconKeyOf below.
        ''' </summary>
        Abmelden
        ACCEPT
        ActExit
        add_document
        add_to_cart
        AddNew
        AddSelection
        AddSelectionPopUp
        air_ingang_eingezaehlt
        application_chart_line
        ApplicationFileOpen
        Arrow4
        arrowTurnCcwGreen
        AUTOSIZECOL
        Barcode24
        BaseFolder
        batchstart
        BDAEditor
        Berechnung
        black_printing_icon
        ButtonOK
        CancelGrayRed32
        chart_bar
        chat
        Checked
        Checkout
        Clear
        close
        CloseForm
        closegr
        ClosePanel
        CloseWindow
        coffeY
        ColumnSize
        compile
        Configuration
        ConnectVar
        ConnectVarDyn
        CopyAll
        CopyBack
        Dashboard
        DateiNeuLaden
        DBTABLE
        DELETE_RED
        DeleteFilter
        DeleteFull
        DeleteRow
        DESKTOP
        document_edit
        DOCUMENT_INFORMATION
        DONAU
        DOTChecker
        downloadRedo
        EditProfil
        EditStahldaten
        edittext
        eraser
        EventLogComment
        exchange
        ''' <summary>
        ''' The brackets only escape the keyword. ToString yields Exit, which iconKeyOf maps to the
        ''' ExitDoor key of the Base list.
        ''' </summary>
        [Exit]
        Exit_Quit
        Exit_S
        EXITAPPL
        expander
        Explorer
        EYE_OPEN
        FACTORY
        ffto_chart_business
        File
        FileExplorerNew
        filehdd
        filenet
        FileTyp257
        FILTER_REMOVE
        FilterText
        Financial_Files_icon
        first
        flCaptionArrow_24_withCaption
        FolderImport24
        foreign_language_icon
        ftbfolder_gr
        GearList
        GenJob
        graph_business_pie
        Handeingabe
        Helpbook
        IconFavorites
        IE
        INFORMATION
        INVALID
        iSymbExit
        iSymbList
        iSymbNew
        iSymbSave
        job_details_icon
        konstruktion_Worker_Construction_icon2_40
        Label_2_16
        languageAdd
        LanguageDelete
        Laser
        last
        LICENSE
        Lieferpapiere
        LIGHT_BULB
        Liste
        Loeschen
        LoeschenZeile
        MainForm24
        Message
        MinusTable
        msginfoimp
        NachfertigungEntfernen
        ''' <summary>
        ''' [New] prints as New, and iconKeyOf resolves it to the NewFile key of the Base list.
        ''' </summary>
        [New]
        next_
        ok
        online
        OPEN
        openFileFree
        Optimized
        pencil
        Pfeil_Rechts
        pie_chart
        Player_Play2_24
        powerDown
        presentation
        previous
        PrintChart
        PrintFormular
        PrintMessages
        PrintProductionNumbers
        PrintProductionTimes
        PrintReportList
        process_play
        Profildaten
        Profilliste
        ProgramExit
        PROPERTIES
        properties_icon
        Question16
        QuestionMark32
        quickboot
        ReadFromMachine
        RefreshData
        Release
        RELOAD
        Reload25
        Remove
        RESET
        resources_icon
        RessourcenFormDynForms
        RessourcenFormExit
        RessourcenFormGridSys
        RessourcenFormLanguageResource
        RessourcenFormPLC
        RessourcenFormPLCComm
        RessourcenFormSave
        RessourcenFormSetting
        RUNNING
        Save
        SaveAs32
        SaveCurr28
        SaveDataset
        SaveGreen
        Scan_Picture_export_Symbol_48
        Scanner
        searchtoolbar_icon
        SettingsGears
        SETTOFACTORYSETTING
        Shutdown
        Shutdown_48x48_icon
        SQL16
        star
        StartAnlageAbschn
        StartProcess
        statistic
        Step_into_icon
        Stop1
        systemstart
        TargetFolder
        Television
        text
        ToggleEdit
        tractor
        Translate
        uncheck
        Unchecked
        UpdatePict
        USBFolder
        User_group3_icon
        UserDyn
        USERFunktion
        Users_Male_Light_icon
        VERSION
        VersionInfo
        View
        ViewGroup
        WEBService
        BlueLight
        ClearFilter
        blackRefresh
        Edit3
        Exit_28
        Close_X2
        UpDown1
        preferences
        DeleteTable
        NewObjekt
        EditPencil
        ''' <summary>
        ''' Every lookup by DefIconNames rejects values that are not below MAX, so a new name must
        ''' be added above this line to be found.
        ''' </summary>
        MAX
    End Enum
#End Region

    ' ----------------------------------------------------------------------------
    ' #### variables ####

    ''' <summary>
    ''' "Group_Key" of the image that each of the added DefIconNames shows; a bare key belongs to
    ''' the base group. Every other name is split as it stands.
    ''' </summary>
    Private Shared ReadOnly iconKeyOf As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"coffeY", "About"}, {"Label_2_16", "About"}, {"VERSION", "About"}, {"VersionInfo", "About"},
        {"ACCEPT", "Apply"}, {"ButtonOK", "Apply"}, {"Checked", "Apply"}, {"ok", "Apply"},
        {"process_play", "BackupGo"}, {"quickboot", "BackupGo"},
        {"application_chart_line", "Bda_Chart"}, {"chart_bar", "Bda_Chart"},
        {"graph_business_pie", "Bda_Chart"}, {"pie_chart", "Bda_Chart"},
        {"DONAU", "Browser"}, {"IE", "Browser"}, {"WEBService", "Browser"},
        {"Berechnung", "Calculator"},
        {"online", "CallClient"},
        {"CancelGrayRed32", "CancelCross"},
        {"AUTOSIZECOL", "ColumnOpti"}, {"ColumnSize", "ColumnOpti"},
        {"add_to_cart", "Connect"}, {"ConnectVar", "Connect"}, {"ConnectVarDyn", "Connect"},
        {"RessourcenFormPLCComm", "Connect"},
        {"SQL16", "ConnectToSql"},
        {"CopyBack", "Copy"},
        {"CopyAll", "CopyAdd"},
        {"DBTABLE", "Database"},
        {"DELETE_RED", "Delete"}, {"Loeschen", "Delete"},
        {"NachfertigungEntfernen", "DeleteData"},
        {"Checkout", "Deselect"}, {"Remove", "Deselect"}, {"uncheck", "Deselect"}, {"Unchecked", "Deselect"},
        {"Liste", "Details"},
        {"DESKTOP", "Display"}, {"EYE_OPEN", "Display"}, {"View", "Display"}, {"ViewGroup", "Display"},
        {"closegr", "DocCancel"},
        {"DeleteFull", "DocCancelAll"},
        {"document_edit", "DocEdit"}, {"edittext", "DocEdit"}, {"text", "DocEdit"},
        {"Release", "DocEnable"},
        {"batchstart", "DocNew"},
        {"expander", "DocTree"},
        {"downloadRedo", "DownLoad"}, {"Player_Play2_24", "DownLoad"},
        {"RessourcenFormDynForms", "DynForms"},
        {"Handeingabe", "Edit"}, {"pencil", "Edit"},
        {"close", "ExitCross"}, {"INVALID", "ExitCross"},
        {"ActExit", "ExitDoor"}, {"CloseForm", "ExitDoor"}, {"ClosePanel", "ExitDoor"},
        {"CloseWindow", "ExitDoor"}, {"Exit", "ExitDoor"}, {"Exit_Quit", "ExitDoor"}, {"Exit_S", "ExitDoor"},
        {"EXITAPPL", "ExitDoor"}, {"iSymbExit", "ExitDoor"}, {"powerDown", "ExitDoor"},
        {"ProgramExit", "ExitDoor"}, {"RessourcenFormExit", "ExitDoor"}, {"Shutdown", "ExitDoor"},
        {"Shutdown_48x48_icon", "ExitDoor"},
        {"ffto_chart_business", "Export"},
        {"IconFavorites", "Favorit"}, {"star", "Favorit"},
        {"FilterText", "Filter"},
        {"Clear", "FilterDelete"}, {"DeleteFilter", "FilterDelete"}, {"eraser", "FilterDelete"},
        {"FILTER_REMOVE", "FilterDelete"}, {"RESET", "FilterDelete"},
        {"TargetFolder", "Folder"},
        {"filenet", "FolderNet"},
        {"ApplicationFileOpen", "FolderOpen"}, {"FileExplorerNew", "FolderOpen"}, {"OPEN", "FolderOpen"},
        {"openFileFree", "FolderOpen"},
        {"BaseFolder", "FolderProfile"}, {"ftbfolder_gr", "FolderProfile"}, {"tractor", "FolderProfile"},
        {"Explorer", "FolderSearch"},
        {"USBFolder", "FolderUsb"},
        {"MainForm24", "Form"},
        {"BDAEditor", "FrmIcon_Edit"},
        {"Helpbook", "Help"}, {"Question16", "Help"}, {"QuestionMark32", "Help"},
        {"chat", "Hints"}, {"LIGHT_BULB", "Hints"},
        {"FolderImport24", "Import"},
        {"iSymbList", "ImportConvert"},
        {"INFORMATION", "Info"},
        {"DOCUMENT_INFORMATION", "InfoPage"},
        {"AddNew", "Insert"},
        {"job_details_icon", "Job_Job"},
        {"GenJob", "Job_JobInsert"},
        {"LICENSE", "KeyAdd"},
        {"foreign_language_icon", "Language"}, {"languageAdd", "Language"}, {"LanguageDelete", "Language"},
        {"RessourcenFormLanguageResource", "Language"}, {"Translate", "Language"},
        {"Optimized", "LengthOpti"},
        {"EventLogComment", "Logdatei"}, {"msginfoimp", "Logdatei"},
        {"FACTORY", "Machine"}, {"Laser", "Machine"},
        {"StartProcess", "Machine_AStart"},
        {"Stop1", "Machine_AStop"},
        {"last", "Media_ArrowLast"},
        {"previous", "Media_ArrowLeft"},
        {"next_", "Media_ArrowRight"},
        {"first", "Media_ArrowStart"},
        {"add_document", "NewFile"}, {"File", "NewFile"}, {"FileTyp257", "NewFile"}, {"iSymbNew", "NewFile"},
        {"New", "NewFile"},
        {"RessourcenFormGridSys", "OptiGrid"},
        {"Profildaten", "Prf_Data"},
        {"EditProfil", "Prf_Edit"},
        {"Profilliste", "Prf_Liste"},
        {"EditStahldaten", "Prf_Stahl"},
        {"Barcode24", "Print"}, {"black_printing_icon", "Print"}, {"exchange", "Print"},
        {"PrintChart", "Print"}, {"PrintFormular", "Print"}, {"PrintMessages", "Print"},
        {"PrintProductionNumbers", "Print"}, {"PrintProductionTimes", "Print"}, {"PrintReportList", "Print"},
        {"RUNNING", "Print"},
        {"Financial_Files_icon", "ProdFile"}, {"Lieferpapiere", "ProdFile"},
        {"Message", "Prop_Msg"},
        {"UserDyn", "Prop_UserFkt"}, {"USERFunktion", "Prop_UserFkt"},
        {"flCaptionArrow_24_withCaption", "PushOnOff"}, {"ToggleEdit", "PushOnOff"},
        {"arrowTurnCcwGreen", "Refresh"}, {"DateiNeuLaden", "Refresh"}, {"RefreshData", "Refresh"},
        {"RELOAD", "Refresh"}, {"Reload25", "Refresh"}, {"UpdatePict", "Refresh"},
        {"resources_icon", "Resource"},
        {"iSymbSave", "SaveToDisk"}, {"RessourcenFormSave", "SaveToDisk"}, {"Save", "SaveToDisk"},
        {"SaveCurr28", "SaveToDisk"}, {"SaveDataset", "SaveToDisk"}, {"SaveGreen", "SaveToDisk"},
        {"SaveAs32", "SaveToDiskAs"},
        {"compile", "SaveToHD"}, {"filehdd", "SaveToHD"},
        {"Scan_Picture_export_Symbol_48", "Scan"}, {"Scanner", "Scan"},
        {"searchtoolbar_icon", "Search"},
        {"DOTChecker", "SelectAll"},
        {"AddSelection", "SelectData"}, {"AddSelectionPopUp", "SelectData"},
        {"Pfeil_Rechts", "SelectNext"}, {"Step_into_icon", "SelectNext"},
        {"Configuration", "Settings"}, {"PROPERTIES", "Settings"}, {"properties_icon", "Settings"},
        {"RessourcenFormSetting", "Settings"}, {"SettingsGears", "Settings"},
        {"SETTOFACTORYSETTING", "Settings"},
        {"StartAnlageAbschn", "StatusAnlage"},
        {"GearList", "StatusGears"},
        {"Dashboard", "StatusGraph"}, {"presentation", "StatusGraph"}, {"statistic", "StatusGraph"},
        {"MinusTable", "Table_ColDelete"},
        {"DeleteRow", "Table_DeleteRow"}, {"LoeschenZeile", "Table_DeleteRow"},
        {"Arrow4", "Table_EditCell"},
        {"RessourcenFormPLC", "TC3Plc"}, {"Television", "TC3Plc"},
        {"air_ingang_eingezaehlt", "TeileVerf"},
        {"konstruktion_Worker_Construction_icon2_40", "Tools"},
        {"systemstart", "ToolsSystem"},
        {"ReadFromMachine", "UpLoad"},
        {"User_group3_icon", "UserList"},
        {"Abmelden", "UserLogin"}, {"Users_Male_Light_icon", "UserLogin"},
        {"BlueLight", "Hints"}, {"ClearFilter", "FilterDelete"}, {"blackRefresh", "Refresh"}, {"Edit3", "Edit"},
        {"Exit_28", "ExitDoor"}, {"Close_X2", "ExitCross"}, {"UpDown1", "SortNumeric"}, {"preferences", "Settings"},
        {"DeleteTable", "Table_Delete"}, {"NewObjekt", "Insert"}, {"EditPencil", "Edit"}
    }

    ''' <summary>
    ''' Default edge length in pixels, applied by the iModeStyle overloads when iconSize is negative
    ''' and the style is 3. The Windows value on the next line serves every other style number.
    ''' GetImageFromStyleImageList with a Boolean style and ImageScalToSize never read either value.
    ''' </summary>
    Private iconSizeBkhf As Integer = 48
    Private iconSizeWin7 As Integer = 32

    ''' <summary>
    ''' Frees the unmanaged icon handle that Bitmap.GetHicon creates in GetIconFromStyleImageList.
    ''' An Icon made with Icon.FromHandle does not release that handle itself, so each call would
    ''' otherwise leave one handle allocated.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ' #### properties ####


    Public Property IconSizeBeckhoffStyle() As Integer
        Get
            ' The setter is private, so callers can read but not change the default size that
            ' replaces a negative iconSize for style 3.
            Return iconSizeBkhf
        End Get
        Private Set(ByVal value As Integer)
            iconSizeBkhf = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the size used by every non-Beckhoff style number, 32 unless changed inside
    ''' the class.
    ''' </summary>
    Public Property IconSizeWindowsStyle() As Integer
        Get
            Return iconSizeWin7
        End Get
        Private Set(ByVal value As Integer)
            iconSizeWin7 = value
        End Set
    End Property

    ' #### functions ####
    ''' <summary>
    ''' returns the image_list for the chosen style
    ''' </summary>
    ''' <param name="flag_BeckhoffStyle"></param>
    ''' <returns>selected ImageList, or ImageListWin7 on error</returns>
    ''' <remarks></remarks>
    Public Function GetStyleImageList(ByVal flag_BeckhoffStyle As Boolean) As ImageList
        ' true gives the Beckhoff base list and false the Windows base list. Group lists cannot be
        ' reached through this overload.
        Try
            If flag_BeckhoffStyle Then
                Return ImageListBkhf
            Else
                Return ImageListWin7
            End If
        Catch
            Return ImageListWin7
        End Try
    End Function

    ''' <summary>
    ''' liefert die ImageListe für das gewählte Style
    ''' </summary>
    ''' <param name="iModeStyle"></param>
    ''' <param name="iconGroup"></param>
    ''' <returns>ausgewählte ImageListe, oder ImageListWin7 bei Fehler</returns>
    ''' <remarks></remarks>
    Public Function GetStyleImageList(ByVal iModeStyle As Integer, ByVal iconGroup As DefIconGroups) As ImageList
        Try
            If iModeStyle = DefStyleType.Beckhoff Then
                ' Base, and any value outside the named groups, fall to Case Else and get the base
                ' list of the style. That includes the 11 that the string overloads produce for an
                ' unknown group name.
                Select Case iconGroup
                    Case DefIconGroups.FrmIcon
                        Return ImageListFormsBkhf
                    Case DefIconGroups.Prop
                        Return ImageListPropertiesBkhf
                    Case DefIconGroups.Table
                        Return ImageListTableBkhf
                    Case DefIconGroups.Prf
                        Return ImageListProfilBkhf
                    Case DefIconGroups.Machine
                        Return ImageListMachineBkhf
                    Case DefIconGroups.Job
                        Return ImageListJobBkhf
                    Case DefIconGroups.Bda
                        Return ImageListBdaBkhf
                    Case DefIconGroups.Media
                        Return ImageListMediaBkhf
                    Case DefIconGroups.Flags
                        Return ImageListFlags
                    Case Else
                        Return ImageListBkhf
                End Select
            Else
                ' Every style number other than 3 lands here, so style 0 or 2 behaves exactly like
                ' Windows7 (1).
                Select Case iconGroup
                    Case DefIconGroups.FrmIcon
                        Return ImageListFormsWin7
                    Case DefIconGroups.Prop
                        Return ImageListPropertiesWin7
                    Case DefIconGroups.Table
                        Return ImageListTableWin7
                    Case DefIconGroups.Prf
                        Return ImageListProfilWin7
                    Case DefIconGroups.Machine
                        Return ImageListMachineWin7
                    Case DefIconGroups.Job
                        Return ImageListJobWin7
                    Case DefIconGroups.Bda
                        Return ImageListBdaWin7
                    Case DefIconGroups.Media
                        Return ImageListMediaWin7
                    Case DefIconGroups.Flags
                        Return ImageListFlags
                    Case Else
                        Return ImageListWin7
                End Select
            End If
        Catch
            Return ImageListWin7
        End Try
    End Function

    ''' <summary>
    ''' liefert die ImageListe für das gewählte Style
    ''' </summary>
    ''' <param name="flag_BeckhoffStyle"></param>
    ''' <param name="iconGroup"></param>
    ''' <returns>ausgewählte ImageListe, oder ImageListWin7 bei Fehler</returns>
    ''' <remarks></remarks>
    Public Function GetStyleImageList(ByVal flag_BeckhoffStyle As Boolean, ByVal iconGroup As DefIconGroups) As ImageList
        ' Translates the flag into DefStyleType 3 or 1, so the group-to-list table exists only in
        ' the iModeStyle overload.
        Try
            If flag_BeckhoffStyle Then
                Return GetStyleImageList(DefStyleType.Beckhoff, iconGroup)
            Else
                Return GetStyleImageList(DefStyleType.Windows7, iconGroup)
            End If
        Catch
            Return ImageListWin7
        End Try
    End Function

    ''' <summary>
    ''' liefert die ImageListe für das gewählte Style
    ''' </summary>
    ''' <param name="iModeStyle">Modus: 1=Windows 7; 3=Beckhoff TC3</param>
    ''' <param name="iconGroup">ImageList-Gruppe als String</param>
    ''' <returns>Gewählte ImageListe bei Erfolg, sonst ImageListWin7</returns>
    ''' <remarks></remarks>
    Public Function GetStyleImageList(ByVal iModeStyle As Integer, ByVal iconGroup As String) As ImageList
        Try
            ' String bereinigen
            iconGroup = iconGroup.Trim
            ' A Nothing iconGroup makes Trim throw before this test, so such a call ends in the
            ' Catch with ImageListWin7 even for style 3. Only a blank or all-space string reaches
            ' the Base default here.
            If iconGroup Is Nothing OrElse iconGroup = "" Then iconGroup = DefIconGroups.Base.ToString
            ' auswerten
            Dim gDef As DefIconGroups = DefIconGroups.Base
            ' Linear search over the group names in upper case, so "machine" selects Machine. An
            ' unknown name runs past MAX and leaves gDef at 11, which the enum overload sends to
            ' Case Else, the base list. A name equal to "MAX" stops at 10 and is reset to Base
            ' below, so both cases end at the same list.
            Do
                If gDef.ToString.ToUpper = iconGroup.ToUpper Then Exit Do
                gDef += 1
            Loop Until gDef > DefIconGroups.MAX
            If gDef = DefIconGroups.MAX Then gDef = DefIconGroups.Base
            ' und liefern
            Return GetStyleImageList(iModeStyle, gDef)
        Catch
            Return ImageListWin7
        End Try
    End Function


    ''' <summary>
    ''' liefert die ImageListe für das gewählte Style
    ''' </summary>
    ''' <param name="flag_BeckhoffStyle"></param>
    ''' <param name="iconGroup">ImageList-Gruppe als String</param>
    ''' <returns>Gewählte ImageListe bei Erfolg, sonst ImageListWin7</returns>
    ''' <remarks></remarks>
    Public Function GetStyleImageList(ByVal flag_BeckhoffStyle As Boolean, ByVal iconGroup As String) As ImageList
        Try
            ' String bereinigen
            iconGroup = iconGroup.Trim
            If iconGroup Is Nothing OrElse iconGroup = "" Then iconGroup = DefIconGroups.Base.ToString
            ' auswerten
            Dim gDef As DefIconGroups = DefIconGroups.Base
            ' Same group search as the iModeStyle overload, including the unknown-name case ending
            ' at 11. The result then goes through the Boolean group overload, which turns the flag
            ' into style 3 or 1.
            Do
                If gDef.ToString.ToUpper = iconGroup.ToUpper Then Exit Do
                gDef += 1
            Loop Until gDef > DefIconGroups.MAX
            If gDef = DefIconGroups.MAX Then gDef = DefIconGroups.Base
            ' und liefern
            Return GetStyleImageList(flag_BeckhoffStyle, gDef)
        Catch
            Return ImageListWin7
        End Try
    End Function


    ''' <summary>
    ''' Bereitstellen des Icons als Bitmap
    ''' </summary>
    ''' <param name="flag_BeckhoffStyle">Icon-Style (true=Beckhoff-Type, false=Windows 7 Type)</param>
    ''' <param name="imgName">der gewünschte Icon</param>
    ''' <param name="iconSize">optionale Größe; bei Vorgabe -1 wird diese variabel ermittelt</param>
    ''' <returns>das gewünschte Icon im vorgegebenen Format aus der ImageList</returns>
    ''' <remarks></remarks>
    Public Function GetImageFromStyleImageList(ByVal flag_BeckhoffStyle As Boolean, ByVal imgName As DefIconNames, Optional ByVal iconSize As Integer = -1) As System.Drawing.Image
        Dim oImg As Image = Nothing

        Try
            ' Style defaults are not applied on this path. The default -1 reaches ImageScalToSize
            ' as a non-positive box, which skips scaling and returns the list image at its stored
            ' size. Values at or above MAX return Nothing.
            If imgName < StyleIcons.DefIconNames.MAX Then
                oImg = ImageScalToSize(flag_BeckhoffStyle, imgName, iconSize, iconSize)
            End If
        Catch
            ' nothing to do; return Nothing
        End Try

        ' liefert das Icon
        Return oImg
    End Function

    ''' <summary>
    ''' Bereitstellen des Icons als Bitmap, im gewünschten Stil
    ''' </summary>
    ''' <param name="iModeStyle">gewünschte Style (1=WindowsStyle, 3=BeckhoffStyle)</param>
    ''' <param name="imgName">der gewünschte Icon</param>
    ''' <param name="iconSize">optionale Größe; bei Vorgabe -1 wird diese variabel ermittelt</param>
    ''' <returns>das gewünschte Icon im vorgegebenen Format aus der ImageList</returns>
    ''' <remarks></remarks>
    Public Function GetImageFromStyleImageList(ByVal iModeStyle As Integer, ByVal imgName As DefIconNames, Optional ByVal iconSize As Integer = -1) As System.Drawing.Image
        Dim oImg As Image = Nothing

        Try
            If imgName < StyleIcons.DefIconNames.MAX Then
                Try
                    Dim oStyle As System.Windows.Forms.ImageList = Nothing
                    Dim imgData() As String
                    ' Example: Machine_AmpelRed with style 3 splits into Machine and AmpelRed,
                    ' picks ImageListMachineBkhf, and with iconSize -1 is fitted into a 48 by 48
                    ' box.
                    imgData = getImageData(imgName)
                    ' If getImageData returned Nothing, oStyle stays Nothing, the Images access
                    ' below throws, and the inner Catch leaves oImg as Nothing.
                    If Not imgData Is Nothing Then
                        oStyle = GetStyleImageList(iModeStyle, imgData(0))
                        If iModeStyle = StyleIcons.DefStyleType.Beckhoff Then
                            If iconSize < 0 Then iconSize = Me.iconSizeBkhf
                        Else
                            If iconSize < 0 Then iconSize = Me.iconSizeWin7
                        End If
                    End If
                    Try
                        ' No bStretch is passed, so images already inside the box keep their size
                        ' and only larger ones shrink. A key the list does not hold yields Nothing
                        ' from Images, which ImageScalToSize hands back unchanged.
                        oImg = ImageScalToSize(oStyle.Images(imgData(1)), iconSize, iconSize)
                    Catch ex As Exception
                        ' Fehler..
                    End Try
                Catch
                    ' nichts machen; liefert dann Nothing
                End Try
            End If
        Catch
            ' nothing to do; return Nothing
        End Try

        ' liefert das Icon
        Return oImg
    End Function
    Public Function GetImageFromStyleImageList(ByVal iModeStyle As Integer, ByVal imgName As String, Optional ByVal iconSize As Integer = -1) As System.Drawing.Image
        Dim oImg As Image = Nothing

        Try
            ' A Nothing imgName throws on Length, and the outer Catch returns Nothing. Aliases are
            ' matched in iconKeyOf ignoring case, so "OK" and "ok" both reach the Apply key.
            If imgName.Length > 0 Then
                Try
                    Dim oStyle As System.Windows.Forms.ImageList = Nothing
                    Dim imgData() As String
                    ' Because the text comes from the caller, any "Group_Key" form works here,
                    ' including Flags names that no DefIconNames entry produces.
                    imgData = getImageData(imgName)
                    If Not imgData Is Nothing Then
                        oStyle = GetStyleImageList(iModeStyle, imgData(0))
                        If iModeStyle = StyleIcons.DefStyleType.Beckhoff Then
                            If iconSize < 0 Then iconSize = Me.iconSizeBkhf
                        Else
                            If iconSize < 0 Then iconSize = Me.iconSizeWin7
                        End If
                    End If
                    Try
                        oImg = ImageScalToSize(oStyle.Images(imgData(1)), iconSize, iconSize)
                        ' This fallback applies only to the Flags list: a missing key is retried
                        ' under the key "WWF" in the same list. Equals compares the list instance
                        ' with ImageListFlags.
                        If oStyle.Equals(ImageListFlags) AndAlso oImg Is Nothing Then
                            oImg = ImageScalToSize(oStyle.Images("WWF"), iconSize, iconSize)
                        End If
                    Catch ex As Exception
                    End Try
                Catch
                    ' nichts machen; liefert dann Nothing
                End Try
            End If
        Catch
            ' nothing to do; return Nothing
        End Try

        ' liefert das Icon
        Return oImg
    End Function

    ''' <summary>
    ''' gibt das gewünschte Icon als System.Drawing.Icon zurück
    ''' </summary>
    ''' <param name="flag_BeckhoffStyle">Icon-Style (true=Beckhoff-Type, false=Windows 7 Type)</param>
    ''' <param name="imgName">Image-Idendifikation (als Sorting-Key)</param>
    ''' <param name="iconSize">optionale Größe; bei Vorgabe -1 wird diese variabel ermittelt</param>
    ''' <returns>ein Icon des gewünschten Formats</returns>
    ''' <remarks></remarks>
    Public Function GetIconFromStyleImageList(ByVal flag_BeckhoffStyle As Boolean, ByVal imgName As DefIconNames, Optional ByVal iconSize As Integer = -1) As System.Drawing.Icon
        Dim oRet As System.Drawing.Icon = Nothing

        Try
            ' Delegates with style 3 or 1. Unlike GetImageFromStyleImageList with a Boolean, a
            ' negative iconSize here does receive the default size of the style.
            If imgName < StyleIcons.DefIconNames.MAX Then
                If flag_BeckhoffStyle Then
                    oRet = GetIconFromStyleImageList(DefStyleType.Beckhoff, imgName, iconSize)
                Else
                    oRet = GetIconFromStyleImageList(DefStyleType.Windows7, imgName, iconSize)
                End If
            End If
        Catch
            ' nothing to do; return Nothing
        End Try

        ' liefert das Icon
        Return oRet
    End Function

    ''' <summary>
    ''' gibt das gewünschte Icon als System.Drawing.Icon zurück
    ''' </summary>
    ''' <param name="iModeStyle">Icon-Style (1=Windows 7 Type; 3=Beckhoff-Type)</param>
    ''' <param name="imgName">Image-Idendifikation (als Sorting-Key)</param>
    ''' <param name="iconSize">optionale Größe; bei Vorgabe -1 wird diese variabel ermittelt</param>
    ''' <returns>ein Icon des gewünschten Formats</returns>
    ''' <remarks></remarks>
    Public Function GetIconFromStyleImageList(ByVal iModeStyle As Integer, ByVal imgName As DefIconNames, Optional ByVal iconSize As Integer = -1) As System.Drawing.Icon
        Dim oImg As Image = Nothing
        Dim oRet As System.Drawing.Icon = Nothing

        Try
            If imgName < StyleIcons.DefIconNames.MAX Then
                Try
                    Dim oStyle As System.Windows.Forms.ImageList = Nothing
                    Dim imgData() As String
                    imgData = getImageData(imgName)
                    If Not imgData Is Nothing Then
                        ' Group selection and size defaulting follow the same steps as the
                        ' iModeStyle image overload, so an unresolvable name ends with oStyle
                        ' Nothing and a caught exception.
                        oStyle = GetStyleImageList(iModeStyle, imgData(0))
                        If iModeStyle = StyleIcons.DefStyleType.Beckhoff Then
                            If iconSize < 0 Then iconSize = Me.iconSizeBkhf
                        Else
                            If iconSize < 0 Then iconSize = Me.iconSizeWin7
                        End If
                    End If
                    Try
                        ' Scaling runs first, so the icon is built from the fitted image rather
                        ' than the stored one.
                        oImg = ImageScalToSize(oStyle.Images(imgData(1)), iconSize, iconSize)
                        If Not oImg Is Nothing Then
                            ' GetHicon is a Bitmap method while oImg is typed as Image, hence this
                            ' Bitmap copy. The Using disposes the copy once the icon has been
                            ' cloned.
                            Using bmpImg As New System.Drawing.Bitmap(oImg)
                                ' FromHandle does not take ownership of this handle. The Clone
                                ' must be taken while the handle is still valid, and only then
                                ' does DestroyIcon release it, so the returned icon is the clone,
                                ' never tmpIcon.
                                Dim hIcon As IntPtr = bmpImg.GetHicon
                                Using tmpIcon As System.Drawing.Icon = Drawing.Icon.FromHandle(hIcon)
                                    oRet = CType(tmpIcon.Clone, System.Drawing.Icon)
                                End Using
                                oImg.Dispose()
                                DestroyIcon(hIcon)
                            End Using
                        End If
                    Catch ex As Exception
                    End Try

                Catch
                    ' nichts machen; liefert dann Nothing
                End Try
            End If
        Catch
            ' nothing to do; return Nothing
        End Try

        ' liefert das Icon
        Return oRet
    End Function


    ''' <summary>
    ''' Gibt das gewünschte Icon als skalierte Image zurück (mit Begrenzung der Größe an Höhe und Breite) ohne STRETCH
    ''' </summary>
    ''' <param name="flag_BeckhoffStyle">Icon-Style; true=Beckhoff-Type, false=Windows 7 Type)</param>
    ''' <param name="imgName">Image-Idendifikation (als Sorting-Key)</param>
    ''' <param name="maxWidth">Maximale zulässige Breite im Ergebnis</param>
    ''' <param name="maxHeight">Maximale zulässige Höhe im Ergebnis</param>
    ''' <param name="bStretch"></param>
    ''' <returns>das gewünschte Icon des gewünschten Formats, größen skaliert auf max_Maß</returns>
    ''' <remarks></remarks>
    Public Function ImageScalToSize(ByVal flag_BeckhoffStyle As Boolean, ByVal imgName As DefIconNames, ByVal maxWidth As Integer, ByVal maxHeight As Integer, Optional ByVal bStretch As Boolean = False) As System.Drawing.Image
        Dim oRet As Image = Nothing

        Try
            If imgName < StyleIcons.DefIconNames.MAX Then
                Dim oStyle As System.Windows.Forms.ImageList = Nothing
                Dim imgData() As String
                imgData = getImageData(imgName)
                ' Unlike the iModeStyle overloads, maxWidth and maxHeight are used as given. Zero
                ' or negative values mean no scaling, and the style is chosen through the Boolean
                ' group overload.
                If Not imgData Is Nothing Then
                    oStyle = GetStyleImageList(flag_BeckhoffStyle, imgData(0))
                    oRet = ImageScalToSize(oStyle.Images(imgData(1)), maxWidth, maxHeight, bStretch)
                End If
            End If
        Catch
            ' nothing to do; return Nothing
        End Try

        ' liefert das Icon
        Return oRet
    End Function

    ''' <summary>
    ''' skalieren eine gewünschte Bitmap auf die maximal gewünschte Größe
    ''' </summary>
    ''' <param name="oBitmap">Quell-Bitmap</param>
    ''' <param name="maxWidth">maximal gewünschte Breite</param>
    ''' <param name="maxHeight">maximal gewünschte Höhe</param>
    ''' <param name="bStretch">Flag, ob Skalierung auch bei kleinerer Bitmap als Gewünscht erfolgt</param>
    ''' <returns>skalierte Bitmap</returns>
    ''' <remarks>im Fehlerfall wird die Ausgangsbitmap inklusive evtl NULL-Bitmap geliefert</remarks>
    Public Function ImageScalToSize(ByVal oBitmap As Image, ByVal maxWidth As Integer, ByVal maxHeight As Integer, Optional ByVal bStretch As Boolean = False) As System.Drawing.Image
        ' Starts as the input, so every path that does not scale, and any exception before the
        ' final assignment, returns the original image object itself rather than a copy.
        Dim imgRet As Image = oBitmap

        Try
            ' wenn keine Begrenzung erforderlich: ende
            If maxHeight > 0 AndAlso maxWidth > 0 AndAlso Not oBitmap Is Nothing Then
                ' The aspect ratios of the box and of the image decide which side binds. VB's /
                ' divides in floating point, so a 48 by 32 box gives 1.5, not 1.
                Dim maxFactor As Single = CSng(maxWidth / maxHeight)
                Dim oWidth As Integer = oBitmap.Width
                Dim oHeight As Integer = oBitmap.Height
                Dim ovFactor As Single = CSng(oWidth / oHeight)

                ' Scaling happens when either side overflows the box, or always when bStretch is
                ' set, which also enlarges small images. Without bStretch, a 16 by 16 image in a
                ' 32 by 32 box is returned untouched.
                If oWidth > maxWidth Or oHeight > maxHeight Or bStretch Then
                    ' die neuen Baumaße ermitteln
                    If ovFactor <= maxFactor Then
                        ' The image is relatively taller than the box, so height binds. Example:
                        ' 30 by 60 into 48 by 48 has factor 0.5, not above 1, so width becomes 30
                        ' / (60 / 48) = 24 and height becomes 48.
                        oWidth = CType(CDbl(oWidth) / (CDbl(oHeight) / CDbl(maxHeight)), Integer)
                        oHeight = maxHeight
                    Else
                        ' The image is relatively wider, so width binds. Example: 50 by 30 into 32
                        ' by 32 has factor 1.67, so height becomes 30 / (50 / 32) = 19.2, rounded
                        ' to 19, and width becomes 32.
                        oHeight = CType(CDbl(oHeight) / (CDbl(oWidth) / CDbl(maxWidth)), Integer)
                        oWidth = maxWidth
                    End If
                    ' The caller owns this new bitmap. For a very thin image a side can round to
                    ' 0, for example 1 by 100 into 10 by 10; the constructor then throws and the
                    ' Catch returns the unscaled original.
                    Dim newBitmap As New Bitmap(oWidth, oHeight)
                    Using g As Graphics = Graphics.FromImage(newBitmap)
                        ' Bicubic interpolation gives smoother edges both when shrinking and when
                        ' stretching. The Using disposes the Graphics before the bitmap is handed
                        ' back.
                        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                        g.DrawImage(oBitmap, New Rectangle(0, 0, oWidth, oHeight))
                    End Using
                    imgRet = newBitmap
                Else
                    imgRet = oBitmap
                End If
            End If

        Catch ex As Exception
        End Try

        ' liefert das Bild
        Return imgRet
    End Function

    ''' <summary>
    ''' bereitstellen Icon-Name und Icon-Group aus den Eingabedaten
    ''' </summary>
    ''' <param name="imgName">DefIconNames</param>
    ''' <returns>String-Array (0=GroupName, 1=iconName  aus der ImageList</returns>
    ''' <remarks></remarks>
    Public Function GetImageNameData(ByVal imgName As StyleIcons.DefIconNames) As String()
        ' Returns the group in slot 0 and the key in slot 1 after alias mapping. For example,
        ' Job_Add gives Job and Add, and ok gives Base and Apply.
        Return getImageData(imgName)
    End Function

    ''' <summary>
    ''' bereitstellen Icon-Name und Icon-Group aus den Eingabedaten
    ''' </summary>
    ''' <param name="imgName">DefIconString (nach Darstellung im Enum)</param>
    ''' <returns>String-Array (0=ImageListName, 1=iconName  aus der ImageList</returns>
    ''' <remarks></remarks>
    Public Function GetImageNameData(ByVal imgName As String) As String()
        ' A Nothing name returns Nothing, because the dictionary lookup inside getImageData throws
        ' ArgumentNullException, which is caught there.
        Return getImageData(imgName)
    End Function

    ''' <summary>
    ''' bereitstellen Icon-Name und Icon-Group aus den Eingabedaten
    ''' </summary>
    ''' <param name="imgName">DefIconString (nach Darstellung im Enum)</param>
    ''' <param name="styleIconID">Variable für Rückschlüsse auf StyleIconsEnum; NULL, wenn nicht bestimmbar</param>
    ''' <returns>String-Array (0=ImageListName, 1=iconName  aus der ImageList</returns>
    ''' <remarks></remarks>
    Public Function GetImageNameData(ByVal imgName As String, ByRef styleIconID As DefIconNames) As String()
        ' Reset first, so a name that matches no entry reports NULL while the array is still
        ' returned.
        styleIconID = DefIconNames.NULL

        ' zerlegen nach Group; Name
        Dim sTmp() As String = getImageData(imgName)

        Try
            ' The search starts at About and stops before MAX, so neither NULL nor MAX is ever
            ' reported as a match. The names are compared with = and without upper-casing, unlike
            ' the group search. An alias such as ok yields DefIconNames.ok even though the
            ' returned array points at the Apply key.
            Dim oDefNames As StyleIcons.DefIconNames = StyleIcons.DefIconNames.About
            Do
                If oDefNames.ToString = imgName Then
                    styleIconID = oDefNames
                    Exit Do
                End If
                ' Enum values are consecutive from About to MAX, so stepping by one visits every
                ' name exactly once.
                oDefNames += 1
            Loop Until oDefNames >= StyleIcons.DefIconNames.MAX
        Catch
            ' nothing to do
        End Try

        Return sTmp
    End Function

    Private Shared Function iconKey(ByVal sName As String) As String
        Dim sKey As String = Nothing
        ' Aliases map to their stored "Group_Key", ignoring case. Any name not in iconKeyOf comes
        ' back as it stands, so regular names pass through unchanged. A Nothing name makes
        ' TryGetValue throw, and getImageData catches that.
        If iconKeyOf.TryGetValue(sName, sKey) Then Return sKey
        Return sName
    End Function

    Private Function getImageData(ByVal imgName As StyleIcons.DefIconNames) As String()
        Dim sTmp() As String = Nothing

        Try
            ' Callers read only slots 0 and 1, so a key with more underscores keeps just its first
            ' two parts.
            sTmp = iconKey(imgName.ToString).Split("_"c)
            ' A key without an underscore belongs to Base. The array grows to three slots (upper
            ' bound 2), the key moves to slot 1 and "Base" goes into slot 0, while slot 2 stays
            ' Nothing.
            If sTmp.Length = 1 Then
                ReDim Preserve sTmp(2)
                sTmp(1) = sTmp(0)
                sTmp(0) = StyleIcons.DefIconGroups.Base.ToString
            End If
        Catch ex As Exception
            ' nichts machen, liefert Nothing
        End Try
        Return sTmp
    End Function

    Private Function getImageData(ByVal imgName As String) As String()
        Dim sTmp() As String = Nothing
        Try
            ' Same steps as the enum version, but the caller supplies the text, so the match
            ' against iconKeyOf is the only place where letter case is ignored for the whole name.
            sTmp = iconKey(imgName).Split("_"c)
            If sTmp.Length = 1 Then
                ReDim Preserve sTmp(2)
                sTmp(1) = sTmp(0)
                sTmp(0) = StyleIcons.DefIconGroups.Base.ToString
            End If
        Catch ex As Exception
            ' nichts machen, liefert nothing
        End Try
        Return sTmp
    End Function

#Region "Ä3. CONSTRUCTOR"
    ''' <summary>
    ''' The icon sizes keep their initial values of 48 and 32, since nothing in this constructor
    ''' sets them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu

    End Sub
#End Region

End Class
