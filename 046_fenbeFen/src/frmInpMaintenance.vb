' Keeps a table of monitored inputs, each with a message limit, a quit priority, a help file and a
' picture, edits it in a grid and stores it as InputMaintenance.xml in the System folder. A timer
' reads messages from the application event log or from a logdatei.mdb database. It counts them
' per input by finding the input name in the message text and writes the counter, first and last
' entry and entry times back into the row. When a counter reaches its limit, a question window
' opens and the request stays in a dictionary, so it reappears after a delay until quit. A user
' close only hides the form, so the timer and the pending requests keep working.
Imports ProjNetMain
Imports valroLix
Imports valroLix.modABTools
Imports projStyleIcons
Imports C1.Win.C1TrueDBGrid
Imports System.Xml
Imports System.Data.OleDb

Friend Class frmInpMaintenance
    ''' <summary>
    ''' Each id is an index into Local_Text and is passed to getResText. The 31 ids before MAX line
    ''' up one to one with the 31 texts of Local_Text, so a new id needs its default text at the
    ''' same position in that array.
    ''' </summary>
    Public Enum LOCAL_TEXTID
        TXT_HEADER_INPTAB
        LBL_NEWENTRY
        LBL_COPYENTRY
        LBL_LOADDATA
        LBL_REN
        TXT_ENTRY
        TXT_INPNAME
        TXT_PRIOR
        TXT_NOPRIO
        TXT_PRIO1
        TXT_PRIO2
        TXT_PRIO3
        QUEST_DEL
        QUEST_QUIT
        HINT_NAMEEXIST
        HINT_WRCHG
        HINT_LOADED
        HINT_INSERT
        HINT_RENAMED
        HINT_DELETED
        HINT_SAVED
        HINT_QUITTED
        HINT_ERRFILEDATA
        HINT_ERRINPUT
        HINT_NOQUITRIGHTS
        HINT_MAINTENANCEDONE
        HINT_LATER
        HINT_MENU
        HINT_HELP
        FUNC_SWITCHOFF
        HINT_INTERNALERR
        MAX
    End Enum
    ''' <summary>
    ''' Each value is an index into INPMAINTENANCETABLE_COLNAME, whose 11 names follow the same
    ''' order, and COL_TABMAX equals that count. initInpMsgTable adds the columns in another order.
    ''' Only Eingang, Beschreibung, Quittpriorität, Letzte_Quittierung, Hilfedatei, Wartungsbild and
    ''' Einträge sit at their enum index in the table, so values 2 to 5 may only be used to look up
    ''' names, never as positions.
    ''' </summary>
    Public Enum INPMAINTENANCETABLE_COLUMNS       ' @ InputMaintenanceTable
        COL_INPUTNAME = 0
        COLl_DESCRIPTION = 1
        COL_MAXWERT = 2
        COL_COUNTER = 3
        COL_FIRSTENTRY = 4
        COL_LASTENTRY = 5
        COL_PRIOR = 6
        COL_LASTQUIT = 7
        COL_HLPFILE = 8
        COL_PICFILE = 9
        COL_ENTRYS = 10
        COL_TABMAX
    End Enum
    ''' <summary>
    ''' Shown with the product and form name in the version menu entry by setFixFieldText.
    ''' </summary>
    Private Const FRM_VERSION As String = "1.0.1.1"
    Private cBase As clsAppData
    ''' <summary>
    ''' One TextBox serves as the editor of every grid column. gridSetInternalEditor sets its
    ''' context menu, setFrmColorSchema sets its back colour, and delTabFilter clears it.
    ''' </summary>
    Private txtEditor As TextBox
    Private Const inpMaintenance_FileName As String = "InputMaintenance"
    ''' <summary>
    ''' Name of the DataTable and therefore of the row elements in the XML file. It is also the
    ''' grid's DataMember after loading and, compared lower-cased, the element that
    ''' getInputDropDownListFromPlcXml looks for.
    ''' </summary>
    Private Const inpMaintenance_TabName As String = "dataentry"
    Private dtInpMaintenance As DataTable
    ''' <summary>
    ''' Slot 0 holds the dropdown of input names and slot 1 the priority dropdown. Both are created
    ''' anew by gridSetDropDowns each time editing is switched on.
    ''' </summary>
    Private gridInpDropDown(1) As C1TrueDBDropdown
    ''' <summary>
    ''' These names are the DataTable column names, so WriteXml uses them as element names and every
    ''' Select, RowFilter and cell lookup in this form builds its text from them. Renaming one
    ''' changes the stored file format.
    ''' </summary>
    Private INPMAINTENANCETABLE_COLNAME() As String = {"Eingang", "Beschreibung", "Maximalwert", "Aktueller_Zähler", "Erstes_Ereignis", "Letztes_Ereignis", "Quittpriorität", "Letzte_Quittierung", "Hilfedatei", "Wartungsbild", "Einträge"}
    ''' <summary>
    ''' One pending maintenance request. displDelay counts buffer passes while no window is open,
    ''' isDisplayed stops that count while a window is open, and quittLevel is the row's
    ''' Quittpriorität used for the rights check.
    ''' </summary>
    Public Structure requestData
        Dim displDelay As Integer
        Dim isDisplayed As Boolean
        Dim descrText As String
        Dim quittLevel As Integer
        Dim pathPicture As String
        Dim pathHelp As String
    End Structure
    ''' <summary>
    ''' Keyed by input name, with at most one entry per input whose counter reached its limit.
    ''' Entries leave on quit and all leave when CloseForm runs.
    ''' </summary>
    Private dicMaintenanceRequest As New Dictionary(Of String, requestData)
    Private dicNoModalQuestionBoxes As New Dictionary(Of String, frmInpMaintenanceQuestion)
    ''' <summary>
    ''' User names handed to every question window. setUserlistCollection rebuilds it with an empty
    ''' first item.
    ''' </summary>
    Private cUsername As Collection = New Collection
    '
    Private displayedImage As Bitmap
    ''' <summary>
    ''' Counts timer ticks so that the request buffer is processed on every second tick only.
    ''' </summary>
    Private minutenCount As Integer
    Private flag_LockSizing As Boolean
    ''' <summary>
    ''' Set by edits made through this form's dialogs. Together with the grid's own DataChanged it
    ''' decides whether closeInternal asks before saving.
    ''' </summary>
    Private flagDataChanged As Boolean
    Private flagFirstDisplayDone As Boolean
    ''' <summary>
    ''' Background switch from the settings. Together with inputMsgLog &gt; 0 it decides whether
    ''' tmrRefresh runs.
    ''' </summary>
    Private flagWithBackgroundFunc As Boolean
    Private flag_BeckhoffStyle As Boolean
    Private sflagRefreshGridStyle As String
    '
    Private checkEntriesTable As New DataTable
    ''' <summary>
    ''' Today at midnight. It is the lower bound for rows without a first entry and the date shown
    ''' in lblLastCheck.
    ''' </summary>
    Private checkEntriesDateTime As DateTime
    ''' <summary>
    ''' Status text built by load, save, insert, rename, delete and quit, and shown by setInfoText.
    ''' </summary>
    Private infoText As String
    '
    Private Const BASEPATH_TOOLPICTURES As String = "Bilder\Wartung\ToolPicture"
    Private Const BASEPATH_HELPFILES As String = "Bilder\Wartung\HelpFile"
    Private Const BASEEXT_TOOLPICTURES As String = ".jpg"
    Private Const BASEEXT_HELPFILES As String = ".pdf"
    ''' <summary>
    ''' Prefix of the language resource key that holds an input's description. The input name
    ''' follows the prefix.
    ''' </summary>
    Private Const RESTEXTSIGN As String = "~user.txt~Input-"
    ''' <summary>
    ''' Default texts in LOCAL_TEXTID order. %s marks the place that callers fill with Replace.
    ''' </summary>
    Private Local_Text() As String = {"Eingangskontrolltabelle", "Neuer Eintrag", "Kopiere Eintrag", "Daten / Sicherung laden?", "Umbenennen %s", "Eintrag", "Eingangsbeschreibung", "Priorität", "Keine Priorität", "Supervisor", "Meister", "Vorarbeiter", " %s wirklich löschen ?", "Meldungszähler quittieren?", " %s existiert schon bzw. ist nicht eindeutig!!", "Änderungen übernehmen?", "geladen", "eingefügt", "umbenannt", "gelöscht", "gesichert", "quittiert", "Fehler beim Laden der Datensicherung!", "Fehler bei Datenvorgabe!", "Keine Berechtigung zur Quittierung!", "Wartung ausgeführt", "Später", "Wartungsmenü", "Hilfe", "Funktion: <%s> deaktiviert!", "Interner Fehler / Funktion nicht möglich! (siehe Details)"}
    ' ------------------------------------------------------------------------

    ' ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Visuparas from settings
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private colorSchemaData As clsColorSchema
    ''' <summary>
    ''' Name of the colour schema from the settings, default Base. setFrmColorSchema uses it to
    ''' build clsColorSchema.
    ''' </summary>
    Private frmSchemaName As String
    ''' <summary>
    ''' Source for the input-name lists: 1 reads the XML file, 3 reads the text file named in the
    ''' settings, other values add nothing.
    ''' </summary>
    Private inputDescription_Format As Integer
    ''' <summary>
    ''' Start and optional length used by scanInputDesc to cut names. Element 0 is stored zero-based
    ''' after the setting is read.
    ''' </summary>
    Private inputDescription_Scan() As String
    ''' <summary>
    ''' Message source for counting: 0 none, 1 event log, 2 database. Any value above 0 also lets
    ''' the timer run.
    ''' </summary>
    Private inputMsgLog As Integer
    ''' <summary>
    ''' Where users and rights come from: 0 the user list of the application path, 1 the registry.
    ''' </summary>
    Private codeGetUser As Integer
    ''' <summary>
    ''' Number of buffer passes, from 5 to 120, that a request left without quitting waits before
    ''' its window is shown again.
    ''' </summary>
    Private recallTimeMsg As Integer
    ''' <summary>
    ''' Setting in the range 2 to 10. It is multiplied by 60 and passed to each question window as
    ''' Displayzeit.
    ''' </summary>
    Private displayTimeMsg As Integer
    ''' <summary>
    ''' Path of the event log query file, kept only if the file exists, or empty so that DefQuery is
    ''' used.
    ''' </summary>
    Private eventLogQuery As String
    Private eventLogPath As String
    Private eventLogSelect As String
    ''' <summary>
    ''' Complete query XML with today's time range, rebuilt by setActualQuery before each event log
    ''' read.
    ''' </summary>
    Private eventLogQueryActual As String
    ''' <summary>
    ''' Fallback query XML used by getQuery when no query file is set. Its time clause is always
    ''' replaced with today's range by setActualQuery.
    ''' </summary>
    Private Const DefQuery As String = "<QueryList><Query Id = '0' Path='Application'><Select Path = 'Application' >*[System[Provider[@Name='TcSysSrv'] and (Level=1  or Level=2 or Level=3 or Level=4 or Level=0 or Level=5) and TimeCreated[@SystemTime&gt;='2018-07-25T22:00:00.000Z' and @SystemTime&lt;='2018-07-26T21:59:59.999Z']]]</Select></Query></QueryList>"
    '
    Private Const FRMRES_NAME As String = "InpMaintenance"
    Private Const FRMRES_BACKGROUND As String = "Backgroundfunction"
    Private Const FRMRES_INPDESCFMT As String = "CodeInputBeschreibungsformat"
    Private Const FRMRES_INPDESCSCAN As String = "ScanInputBeschreibung"
    Private Const FRMRES_INPFILEPATH As String = "FilepathInputBeschreibung"
    Private Const FRMRES_INPMSGLOG As String = "CodeLogging"
    Private Const FRMRES_GETUSER As String = "CodeGetUserRights"
    Private Const FRMRES_RECALLTIMEMSG As String = "ReCallTimeMsg"
    Private Const FRMRES_DISPLAYTIMEMSG As String = "DisplayTimeMsg"
    Private Const FRMRES_DISPLSCHEMA As String = "DisplColorSchema"
    Private Const FRMRES_GRIDFONTSIZE As String = "GridFontSize"
    Private Const FRMRES_EVENTLOGQUERY As String = "EventLogQueryPathFile"
    Private Const FRMRES_LASTCHECKDATE As String = "LastCheckDate"
    ''' <summary>
    ''' Both group names hold the same text, so in resF_evUserFkt one event passes both the local
    ''' and the main test.
    ''' </summary>
    Private Const FRMRESFKEYS_MAIN = "InpMaintenance"
    Private Const FRMRESFKEYS_LOC = "InpMaintenance"
    Private Const FRMRESFKEY_SHOW = "Show"
    Private Const LOCFRMRESFKEY_DELFILTER = "DelFilter"
    Private Const LOCFRMRESFKEY_REFRESHFRM = "RefreshForm"
    Private Const LOCFRMRESFKEY_EXIT = "Exit"
    Private Const LOCFRMRESFKEY_NEWENTRY = "NewEntry"
    Private Const LOCFRMRESFKEY_COPY = "EditCopy"
    Private Const LOCFRMRESFKEY_DEL = "EditDelete"
    Private Const LOCFRMRESFKEY_QUIT = "QuitEntry"
    ' =======================================================================================================================================================================================================================================================================================================================
    'Globals
    ' =======================================================================================================================================================================================================================================================================================================================
#Region "Globals and Subs"
    ''' <summary>
    ''' Base folder for the XML table, the pictures, the help files, the XML and text name sources
    ''' and the database log. initInpMsgTable sets it, and ShowMenue reinitialises when a different
    ''' path is passed.
    ''' </summary>
    Private aktAppPath As String
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'RessourceManager
    Private WithEvents FormSettings As clsMySettings
    ''' <summary>
    ''' Project-wide settings. Their save event refreshes the grid when this module's display format
    ''' has changed.
    ''' </summary>
    Private WithEvents ProjSettings As clsMySettings
    ''' <summary>
    ''' Function-key and toolbar handler of this form. Its events reach resF_evUserFkt, resF_errLine
    ''' and resF_refreshForm.
    ''' </summary>
    Private WithEvents ResF As clsFormRes
    ' ------------------------------------------------------------------------------
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub ShowMenue(Optional ByVal applPath As String = Nothing, Optional ByVal showMaximized As Boolean = False)
        '
        Me.Cursor = Cursors.WaitCursor
        ' Reinitialises the whole table only when a different application path is given. Nothing
        ' keeps the current data. The edit state is applied again from the menu check on every
        ' show, so column locks and timer match it.
        Try
            If applPath IsNot Nothing Then
                If aktAppPath <> applPath Then
                    initInpMsgTable(applPath)
                End If
            End If
            setMnuVisible(showMaximized)
            setEditEnable(mnuEditOnOff.Checked)
            ' A LockResize value other than 0 locks sizing.
            setFieldSizingLocked(cBase.LockResize <> 0)
        Catch ex As Exception
            ' Errors are reported together with the code INPMSG:10 so the failing step can be told
            ' apart in the log.
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <INPMSG:10>")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Callback that each question window receives. State 1 quits at once. State 2 quits only if
    ''' the typed user and password have rights for quitRights. Any other state, or failed
    ''' credentials, marks the request as left, so the buffer starts counting towards a new window.
    ''' An empty ID does nothing.
    ''' </summary>
    Public Sub MaintenanceDone(ByVal inputID As String, ByVal state As Integer, ByVal userName As String, ByVal password As String, ByVal quitRights As Integer)
        '
        Try
            If inputID.Length > 0 Then
                Select Case state
                    Case 1                              ' Maintenance done
                        maintenanceRequest_Quit(inputID, True)
                    Case 2                              ' Leave Maintenance and quit
                        If maintenanceRequest_CheckQuitLevel(userName, password, quitRights) Then
                            maintenanceRequest_Quit(inputID, True)
                        Else
                            maintenanceRequest_Leaved(inputID)
                        End If
                    Case Else
                        maintenanceRequest_Leaved(inputID)
                End Select
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Second callback of the question windows. It always shows maximized and passes no path, so
    ''' the loaded table is kept.
    ''' </summary>
    Public Sub MaintenanceShowMenu()
        '
        Try
            ShowMenue(showMaximized:=True)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Really ends the form: it closes the function-key handler and drops every pending request.
    ''' Visible is set to False before Close because frm_FormClosing cancels user closes only while
    ''' the form is visible.
    ''' </summary>
    Public Sub CloseForm()
        '------------------------------------------------
        If cBase IsNot Nothing Then cBase.msgBoxComm("Closing: SubClose InpMaintenance", False)
        Try
            If ResF IsNot Nothing Then ResF.close()
            maintenanceRequest_ResetBuffer()
        Catch
        End Try
        Me.Visible = False
        Me.Close()
        '
    End Sub
    ''' <summary>
    ''' Clears the column filters from the main menu.
    ''' </summary>
    Private Sub mnuDelFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelFilter.Click
        '------------------------------------------------
        delTabFilter(gridInpMaintenance)
        '
    End Sub

    ''' <summary>
    ''' Level 0 applies the schema again only if its setting changed, then refreshes texts and row
    ''' info.
    ''' </summary>
    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        '------------------------------------------------
        refreshForm(0)
        '
    End Sub
    ''' <summary>
    ''' Asks first and then replaces the table with the file contents, so unsaved grid edits are
    ''' dropped.
    ''' </summary>
    Private Sub mnuLoadData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadData.Click
        '------------------------------------------------
        loadEntrys(True)
        '
    End Sub
    ''' <summary>
    ''' Serves the main menu and the context menu and writes without asking.
    ''' </summary>
    Private Sub mnuSaveData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveData.Click, cMnuInpTabSave.Click
        '------------------------------------------------
        saveEntrys()
        '
    End Sub
    ''' <summary>
    ''' Toggles editing. setEditEnable writes the new check state itself.
    ''' </summary>
    Private Sub mnuEditOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditOnOff.Click
        '------------------------------------------------
        setEditEnable(Not mnuEditOnOff.Checked)
        '
    End Sub
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        '------------------------------------------------
        Try
            CloseForm()
        Catch
        End Try
        '
    End Sub
    ''' <summary>
    ''' A user close of a visible form becomes a hide with editing switched off. The instance, its
    ''' timer and its pending requests live on, and other close reasons pass through.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '------------------------------------------------------------------------------
        Try
            If e.CloseReason = CloseReason.UserClosing AndAlso Me.Visible Then
                setEditEnable(False)
                e.Cancel = True
                Me.Hide()
                Exit Sub
            End If
        Catch
        End Try
        '
    End Sub
    ''' <summary>
    ''' Loading and saving are offered only while editing is on.
    ''' </summary>
    Private Sub mnuData_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuData.DropDownOpened
        '------------------------------------------------
        Try
            mnuLoadData.Visible = mnuEditOnOff.Checked
            mnuSaveData.Visible = mnuEditOnOff.Checked
        Catch
            '
        End Try
        '
    End Sub
    Private Sub cMnuDelFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuInpTabDelFilter.Click
        '------------------------------------------------
        delTabFilter(gridInpMaintenance)
        '
    End Sub
    ''' <summary>
    ''' New entry from the context menu. Unlike the function key, this path does not check the edit
    ''' state again.
    ''' </summary>
    Private Sub cMnuNewEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuInpTabNewEntry.Click
        '------------------------------------------------
        entryAddNew(False)
        '
    End Sub
    Private Sub cMnuRenameEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuInpTabEditEntry.Click
        '------------------------------------------------
        entryRename()
        '
    End Sub
    Private Sub cMnuCopyEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuInpTabCopyEntry.Click
        '------------------------------------------------
        entryAddNew(True)
        '
    End Sub
    Private Sub cMnuDeleteEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuInpTabDelEntry.Click
        '------------------------------------------------
        entryDeleteSelect()
        '
    End Sub
    Private Sub cMnuQuittEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuInpTabQuit.Click
        '------------------------------------------------
        entryQuitSelect()
        '
    End Sub
    ''' <summary>
    ''' Items that change entries appear only in edit mode. Filter removal and quitting are always
    ''' offered.
    ''' </summary>
    Private Sub cMnuInpTab_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuInpTab.Opened
        '------------------------------------------------
        Try
            cMnuInpTabDelEntry.Visible = mnuEditOnOff.Checked
            cMnuInpTabNewEntry.Visible = cMnuInpTabDelEntry.Visible
            cMnuInpTabEditEntry.Visible = cMnuInpTabDelEntry.Visible
            cMnuInpTabCopyEntry.Visible = cMnuInpTabDelEntry.Visible
            cMnuInpTabSave.Visible = cMnuInpTabDelEntry.Visible
            cMnuInpTabDelFilter.Visible = True
            cMnuInpTabQuit.Visible = True
        Catch
        End Try
        '
    End Sub
    ''' <summary>
    ''' Each tick reads and counts messages. On every second tick the request buffer runs, so with
    ''' recallTimeMsg 20 a window left open without quitting returns after 21 passes, about 42
    ''' ticks. Exceptions are swallowed so the timer keeps going.
    ''' </summary>
    Private Sub tmrRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        '------------------------------------------------
        Try
            getInputMessages()
            minutenCount += 1
            If minutenCount >= 2 Then
                maintenanceRequest_ShowBuffer()
                minutenCount = 0
            End If
        Catch ex As Exception
            '
        End Try
        '
    End Sub
    ''' <summary>
    ''' Construction already loads the table, runs the daily reset and may start the timer,
    ''' according to the settings.
    ''' </summary>
    Public Sub New()
        '------------------------------------------------
        InitializeComponent()
        cBase = New clsAppData
        initForm(cBase.appPath)
        '
    End Sub
    ''' <summary>
    ''' Attached to the help browser's document. Setting ReturnValue to False suppresses the
    ''' browser's own context menu.
    ''' </summary>
    Private Sub WebContextMenuShowing(ByVal sender As Object, ByVal e As HtmlElementEventArgs)
        e.ReturnValue = False
    End Sub
#End Region
    ' =======================================================================================================================================================================================================================================================================================================================
    'Events_SubClass handlers
    ' =======================================================================================================================================================================================================================================================================================================================
#Region "Events"
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'RessourceManager
    Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles ResF.errLine
        '------------------------------------------------
        Try
            ' Errors from the function-key handler appear in lblSPS only while the form is
            ' visible.
            If Me.Visible Then ShowErrorInLine(e, lblSPS, BackColor)
        Catch
        End Try
        '
    End Sub
    ''' <summary>
    ''' Only key-up events are handled, so each press acts once.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles ResF.evUserFkt
        '------------------------------------------------------------------------------------------------
        Try
            If Not e.buttonUp Then Exit Sub
        Catch
        End Try
        Try
            ' Because both group constants are equal, Show is handled first and leaves. Every
            ' other sub key reaches the second block. While the form is hidden those keys are
            ' marked handled without any action.
            If e.fktName = FRMRESFKEYS_MAIN OrElse e.fktName = FRMRESFKEYS_LOC Then
                If e.fktName = FRMRESFKEYS_LOC Then
                    Select Case e.subFktName
                        Case FRMRESFKEY_SHOW
                            ShowMenue(aktAppPath)
                            e.handled = True
                            Exit Sub
                        Case Else
                    End Select
                End If
                If e.fktName = FRMRESFKEYS_MAIN Then
                    If Me.Visible Then
                        Select Case e.subFktName
                            Case LOCFRMRESFKEY_DELFILTER
                                delTabFilter(gridInpMaintenance)
                                e.handled = True
                            Case LOCFRMRESFKEY_REFRESHFRM
                                refreshForm(0)
                                e.handled = True
                            Case LOCFRMRESFKEY_NEWENTRY
                                keyAddNewEntry()
                                e.handled = True
                            Case LOCFRMRESFKEY_COPY
                                keyCopyData()
                                e.handled = True
                            Case LOCFRMRESFKEY_DEL
                                keyDeleteData()
                                e.handled = True
                            Case LOCFRMRESFKEY_QUIT
                                keyQuitData()
                                e.handled = True
                            Case LOCFRMRESFKEY_EXIT
                                ' The exit key asks to save pending changes before closing.
                                closeInternal()
                                e.handled = True
                            Case Else
                        End Select
                    Else
                        e.handled = True
                    End If
                End If
            End If
        Catch
            '
        End Try
        '
    End Sub
    ''' <summary>
    ''' Sizing lock and display are refreshed when the function-key handler asks for it.
    ''' </summary>
    Private Sub resF_refreshForm() Handles ResF.refreshForm
        '-------------------------------------------
        setFieldSizingLocked(cBase.LockResize <> 0)
        refreshForm()
        '
    End Sub
    ''' <summary>
    ''' Level 2 forces the schema to be applied again and also refreshes the function keys. It runs
    ''' only if this module's grid format changed.
    ''' </summary>
    Private Sub projSettings_SettingsSaved() Handles ProjSettings.SettingsSaved
        '-------------------------------------------
        Try
            '--------------------------------------------------------------------------
            If BaseGridDisplFormat.HasChanged(FRMRES_NAME) Then refreshForm(2)
            '--------------------------------------------------------------------------
        Catch ex As Exception
        End Try
        '
    End Sub
    ''' <summary>
    ''' Reads all form settings again after they were edited, with the same defaults and ranges as
    ''' initForm, so changes apply without a restart.
    ''' </summary>
    Private Sub formSettings_SettingsSaved() Handles FormSettings.SettingsSaved
        '-------------------------------------------
        Try
            ' When the background switch changed, lblLastCheck shows either the switch-off text or
            ' the new check date of today.
            If GetChangedSettingParameter(FormSettings.Item(FRMRES_BACKGROUND), False, flagWithBackgroundFunc) Then
                If flagWithBackgroundFunc = False Then
                    ' The placeholder is removed with its spaces, so "Funktion: <%s> deaktiviert!"
                    ' becomes "Funktion: deaktiviert!".
                    lblLastCheck.Text = getResText(LOCAL_TEXTID.FUNC_SWITCHOFF).Replace(" <%s> ", " ")
                Else
                    checkEntriesDateTime = Now.Date
                    lblLastCheck.Text = checkEntriesDateTime.ToShortDateString
                End If
            End If
            inputDescription_Format = GetCheckedSettingParameter(FormSettings.Item(FRMRES_INPDESCFMT), 0, "0#4")
            inputDescription_Scan = GetCheckedSettingParameter(FormSettings.Item(FRMRES_INPDESCSCAN), "0").Split(SPLIT_CHARS)
            ' A start of 3 from the settings becomes 2 for Substring. A setting of 0 stays 0.
            If CInt(inputDescription_Scan(0)) > 0 Then inputDescription_Scan(0) = (CInt(inputDescription_Scan(0)) - 1).ToString
            recallTimeMsg = GetCheckedSettingParameter(FormSettings.Item(FRMRES_RECALLTIMEMSG, "20"), 20, "5#120")
            displayTimeMsg = GetCheckedSettingParameter(FormSettings.Item(FRMRES_DISPLAYTIMEMSG, "2"), 2, "2#10")
            inputMsgLog = GetCheckedSettingParameter(FormSettings.Item(FRMRES_INPMSGLOG), 0, "0#2")
            getEvenlogQueryFilePath(GetCheckedSettingParameter(FormSettings.Item(FRMRES_EVENTLOGQUERY, ""), ""))
            ' While editing, the timer is left as setEditEnable set it.
            If Not mnuEditOnOff.Checked Then tmrRefresh.Enabled = (inputMsgLog > 0) AndAlso flagWithBackgroundFunc
            codeGetUser = GetCheckedSettingParameter(FormSettings.Item(FRMRES_GETUSER), 0, "0#1")
            setFrmColorSchema()
        Catch ex As Exception
            cBase.msgBoxComm(ex, String.Concat(getResText(LOCAL_TEXTID.HINT_INTERNALERR), " <INPMSG: 90>"))
        End Try
        '
    End Sub
#End Region
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' =======================================================================================================================================================================================================================================================================================================================
    'Control_Events handlers
    ' =======================================================================================================================================================================================================================================================================================================================
#Region "Control_Events"
    ''' <summary>
    ''' Creates the schema if it is missing and shows help and picture for the current row when
    ''' there is one.
    ''' </summary>
    Private Sub rebindGrid()
        '------------------------------------------------
        Try
            If colorSchemaData Is Nothing Then _
                   colorSchemaData = New clsColorSchema(cBase.appPath, FRMRES_NAME, frmSchemaName)
            If gridInpMaintenance.RowCount > 0 Then getInputInfos(gridInpMaintenance)

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Empties every column filter and the editor text. The view's RowFilter itself is rebuilt only
    ''' in grid_FilterChange.
    ''' </summary>
    Private Sub delTabFilter(ByVal grid As C1TrueDBGrid)
        '------------------------------------------------
        Try
            For Each col As C1DataColumn In grid.Columns
                If col.FilterText.Length > 0 Then col.FilterText = ""
                If txtEditor.Visible Then
                    If txtEditor.Text.Length > 0 Then
                        txtEditor.Text = ""
                    End If
                End If
            Next
            grid.Update()
        Catch
        End Try
        '
    End Sub
    ''' <summary>
    ''' A row resize switches the timer on or off from the background flag alone, without checking
    ''' inputMsgLog.
    ''' </summary>
    Private Sub grid_RowResize(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles gridInpMaintenance.RowResize
        'Do not display new count all 30 sec's
        'only after every new fill
        Try
            Dim dispGrid As C1TrueDBGrid = DirectCast(sender, C1TrueDBGrid)
            sflagRefreshGridStyle = dispGrid.DataMember
            tmrRefresh.Enabled = flagWithBackgroundFunc
        Catch
        End Try
        '
    End Sub
    ''' <summary>
    ''' Builds the view's RowFilter from all column filters joined with " And ". Text columns match
    ''' by prefix. Numeric columns are turned into strings first, so 12 under Maximalwert keeps 12,
    ''' 120 and 1200. Single quotes are doubled, and columns of other types are ignored.
    ''' </summary>
    Private Sub grid_FilterChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridInpMaintenance.FilterChange
        '-----------------------------------------------------------
        Try
            Dim filterstr As New System.Text.StringBuilder
            Dim grid As C1TrueDBGrid = DirectCast(sender, C1TrueDBGrid)
            For Each col As C1DataColumn In grid.Columns
                If col.FilterText.Trim.Length > 0 Then
                    If filterstr.Length > 0 Then filterstr.Append(" And ")
                    If col.DataType Is GetType(String) Then
                        filterstr.Append(col.DataField & " Like '" & col.FilterText.Replace("'", "''") & "*'")
                        '
                    ElseIf col.DataType Is GetType(Int16) Then
                        filterstr.Append("Convert(" & col.DataField & ", 'System.String') LIKE '" & col.FilterText.Replace("'", "''") & "*'")
                        '
                    ElseIf col.DataType Is GetType(Int32) Then
                        filterstr.Append("Convert(" & col.DataField & ", 'System.String') LIKE '" & col.FilterText.Replace("'", "''") & "*'")

                        '
                    ElseIf col.DataType Is GetType(Double) Then
                        filterstr.Append("Convert(" & col.DataField & ", 'System.String') LIKE '" & col.FilterText.Replace("'", "''") & "*'")
                        '
                    End If
                End If
            Next
            Try
                ' If the filter text is rejected, the previous filter stays active.
                dtInpMaintenance.DefaultView.RowFilter = filterstr.ToString

            Catch ex As Exception

            End Try
        Catch
        End Try
        '
    End Sub
    ''' <summary>
    ''' Each move to another row or column updates help, picture and label.
    ''' </summary>
    Private Sub gridInpMaintenance_RowColChange(ByVal sender As Object, ByVal e As RowColChangeEventArgs) _
                                              Handles gridInpMaintenance.RowColChange
        '-----------------------------------------------------------
        Try
            getInputInfos(gridInpMaintenance)
        Catch
        End Try
        '
    End Sub
    ''' <summary>
    ''' Only in edit mode does a double click open the file dialog, unless PointAt returns 15.
    ''' </summary>
    Private Sub gridInpMaintenance_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridInpMaintenance.MouseDoubleClick
        '------------------------------------------------------------------------------
        If mnuEditOnOff.Checked Then
            If gridInpMaintenance.PointAt(e.X, e.Y) <> CType(15, PointAtEnum) Then getFileNameOverDialog(gridInpMaintenance)
        End If
        '
    End Sub
#End Region
    ' =======================================================================================================================================================================================================================================================================================================================
    'Methods
    ' =======================================================================================================================================================================================================================================================================================================================
#Region "Methods"
    ': wird als Hilfsfunktion aufgerufen
    Private Function dtGetSelectionFromDisplTable(ByVal dtable As DataTable, ByVal selStr1 As String, Optional ByVal selStr2 As String = "", Optional ByVal selStr3 As String = "", _
                                                 Optional ByVal withMsg As Boolean = True) As Boolean
        '------------------------------------------------
        Dim flagFound As Boolean = False
        ' Reports whether any Eingang contains selStr1 anywhere (LIKE '%x%'). A new name A1
        ' therefore counts as existing when A10 is present. With withMsg a hint names the entry. A
        ' failing query returns False.
        Try
            Dim rows() As DataRow = dtable.Select(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME) & " LIKE '%" & selStr1.Replace("'", "''") & "%'")
            If rows.Count > 0 Then
                If withMsg Then ShowHintMsgBox(getResText(LOCAL_TEXTID.TXT_ENTRY, "") & getResText(LOCAL_TEXTID.HINT_NAMEEXIST).Replace("%s", selStr1), Nothing, Me.Text, Nothing, "$1000$", 20)
                flagFound = True
            End If
        Catch ex As Exception
        End Try
        dtGetSelectionFromDisplTable = flagFound
    End Function
    ''' <summary>
    ''' In view mode the limit, priority, file, last-quit and entry-time columns are hidden and
    ''' every column is read-only. Eingang stays locked even while editing, because names change
    ''' only through the rename dialog, which also rewrites the description under the new key.
    ''' </summary>
    Private Sub gridSetColumsLocked(ByVal grid As C1TrueDBGrid, Optional ByVal stateVarEdit As Boolean = False, Optional ByVal clearCellStyle As Boolean = True, Optional ByVal setAutoSize As Boolean = True)
        '------------------------------------------------
        Dim col As C1DisplayColumn
        Try
            With grid
                If clearCellStyle Then .ClearCellStyle(CellStyleFlag.AllCells)
                For Each col In .Splits(0).DisplayColumns
                    Select Case col.DataColumn.DataField
                        Case INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_MAXWERT), INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_PRIOR), _
                             INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_HLPFILE), INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_PICFILE), INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTQUIT), _
                             INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_ENTRYS)
                            col.Visible = stateVarEdit
                    End Select
                    If col.DataColumn.DataField = INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME) Then
                        col.Locked = True
                    Else
                        col.Locked = Not stateVarEdit
                    End If
                    If setAutoSize Then col.AutoSize()
                Next
            End With
        Catch
        End Try
        '
    End Sub
    ''' <summary>
    ''' Both lists are rebuilt. A dropdown is attached only if it has rows, so an empty name source
    ''' leaves the cell free for typing. Indexes 0 and 6 match the table positions of Eingang and
    ''' Quittpriorität.
    ''' </summary>
    Private Sub gridSetDropDowns()
        '------------------------------------------------
        Try
            getInputDropDownList(gridInpDropDown(0))
            getInputPriorDropDownList(gridInpDropDown(1))

            With gridInpMaintenance
                If gridInpDropDown(0).Rows.Count > 0 Then
                    .Columns(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME).DropDown = gridInpDropDown(0)
                Else
                    .Columns(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME).DropDown = Nothing
                End If
                If gridInpDropDown(1).Rows.Count > 0 Then
                    .Columns(INPMAINTENANCETABLE_COLUMNS.COL_PRIOR).DropDown = gridInpDropDown(1)
                Else
                    .Columns(INPMAINTENANCETABLE_COLUMNS.COL_PRIOR).DropDown = Nothing
                End If
            End With
        Catch ex As Exception
        End Try
        '
    End Sub
    ''' <summary>
    ''' The shared TextBox becomes the editor of every column. Its context menu is the one passed
    ''' in, or otherwise the grid's, so a right click inside the editor offers the same items.
    ''' </summary>
    Private Sub gridSetInternalEditor(ByVal grid As C1TrueDBGrid, Optional ByVal cMnu As ContextMenuStrip = Nothing)
        '------------------------------------------------
        Try
            For Each col As C1DataColumn In grid.Columns
                col.Editor = txtEditor
            Next
            If cMnu IsNot Nothing Then
                txtEditor.ContextMenuStrip = cMnu
            Else
                txtEditor.ContextMenuStrip = grid.ContextMenuStrip
            End If

        Catch ex As Exception
            cBase.msgBoxComm(ex, "SetGridEditor")
        End Try
    End Sub
    ''' <summary>
    ''' For the current row, the help file and picture come from its Hilfedatei and Wartungsbild
    ''' cells or default to the input name. A row S12 with an empty Hilfedatei leads to S12.pdf in
    ''' the help folder. The label shows the Eingang header, the name and the description.
    ''' </summary>
    Private Sub getInputInfos(ByVal grid As C1TrueDBGrid)
        '------------------------------------------------
        Try
            Dim fPath As String = ""
            fPath = getInfoFilepath(grid, INPMAINTENANCETABLE_COLUMNS.COL_HLPFILE, aktAppPath & "\" & BASEPATH_HELPFILES, _
                                                                                   CStr(grid(grid.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME))), _
                                                                                   BASEEXT_HELPFILES)
            showHelpfile(fPath, aktAppPath & "\" & BASEPATH_HELPFILES)
            fPath = getInfoFilepath(grid, INPMAINTENANCETABLE_COLUMNS.COL_PICFILE, aktAppPath & "\" & BASEPATH_TOOLPICTURES, _
                                                                                   CStr(grid(grid.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME))), _
                                                                                   BASEEXT_TOOLPICTURES)

            showPicture(fPath, aktAppPath & "\" & BASEPATH_TOOLPICTURES)
            lblInputInfo.Text = gridInpMaintenance.Splits(0).DisplayColumns(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).Name & ":  " & _
                                grid(grid.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).Trim & " / " & grid(grid.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COLl_DESCRIPTION)).trim()

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Blanks help and picture after the last row is gone.
    ''' </summary>
    Private Sub clearInputInfo()
        '------------------------------------------------
        Try
            showHelpfile("", "")
            showPicture("", "")
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' A missing column or DBNull fails in CStr and gives an empty name, so the input name is used
    ''' instead.
    ''' </summary>
    Private Function getInfoFilepath(ByVal inputDataRow As DataRow, ByVal colIndex As Integer, ByVal basePath As String, ByVal baseName As String, ByVal baseExtension As String) As String
        '------------------------------------------------
        Dim fPath As String = ""
        Try
            fPath = CStr(inputDataRow(INPMAINTENANCETABLE_COLNAME(colIndex)))
        Catch
            fPath = ""
        End Try
        getInfoFilepath = getInfoFilepathFromInput(fPath, basePath, baseName, baseExtension)
    End Function
    ''' <summary>
    ''' Same rules as the DataRow version, applied to the grid's current row.
    ''' </summary>
    Private Function getInfoFilepath(ByVal grid As C1TrueDBGrid, ByVal colIndex As Integer, ByVal basePath As String, ByVal baseName As String, ByVal baseExtension As String) As String
        '------------------------------------------------
        Dim fPath As String = ""
        Try
            fPath = CStr(grid(grid.Row, INPMAINTENANCETABLE_COLNAME(colIndex)))
        Catch
            fPath = ""
        End Try
        getInfoFilepath = getInfoFilepathFromInput(fPath, basePath, baseName, baseExtension)
    End Function
    ''' <summary>
    ''' Resolves a file name. An empty name becomes baseName plus extension. A name without a
    ''' backslash gets basePath in front. A path without any dot gets the extension. So manual
    ''' becomes basePath\manual.pdf, while docs\x.pdf is kept as given. The dot test covers the
    ''' whole path, base folder included.
    ''' </summary>
    Private Function getInfoFilepathFromInput(ByVal filename As String, ByVal basePath As String, ByVal baseName As String, ByVal baseExtension As String) As String
        '------------------------------------------------
        Dim fPath As String = ""
        Try
            Try
                If filename IsNot Nothing Then fPath = filename.Trim
                If fPath.Length = 0 Then _
                fPath = baseName.Trim & baseExtension
            Catch ex As Exception
                fPath = baseName
            End Try
            If fPath.Length > 0 Then
                Try
                    If Not fPath.Contains("\") Then fPath = basePath & "\" & fPath
                    If Not fPath.Contains(".") Then fPath &= baseExtension
                Catch
                    fPath = ""
                End Try
            End If
        Catch
            '
        Finally
            getInfoFilepathFromInput = fPath
        End Try
        '
    End Function
    ''' <summary>
    ''' Only the help and picture columns open a file dialog. Positions 8 and 9 are also their table
    ''' positions. The chosen name is written to the cell and shown at once, and the data counts as
    ''' changed.
    ''' </summary>
    Private Sub getFileNameOverDialog(ByVal grid As C1TrueDBGrid)
        '------------------------------------------------
        Try
            Dim flag_valid As Boolean
            Dim fName As String = ""
            Select Case grid.Col
                Case INPMAINTENANCETABLE_COLUMNS.COL_HLPFILE
                    flag_valid = getFilePath(aktAppPath & "\" & BASEPATH_HELPFILES, fName, _
                                             "PDf (*.pdf)|*.pdf|Text (*.txt)|*.txt|Helpfile (*.chm)|*.chm)", _
                                             "Select file", False, True)
                    If flag_valid Then
                        grid(grid.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_HLPFILE)) = fName
                        grid.Focus()
                        showHelpfile(fName, aktAppPath & "\" & BASEPATH_HELPFILES)
                        flagDataChanged = True
                    End If
                Case INPMAINTENANCETABLE_COLUMNS.COL_PICFILE
                    flag_valid = getFilePath(aktAppPath & "\" & BASEPATH_TOOLPICTURES, fName, _
                                             "JPG (*.jpg)|*.jpg|Bitmap (*.bmp)|*.bmp|JPEG (*.jpeg)|*.jpeg|PNG (*.png)|*.png", _
                                             "Select file", False, True)
                    If flag_valid Then
                        grid(grid.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_PICFILE)) = fName
                        grid.Focus()
                        showPicture(fName, aktAppPath & "\" & BASEPATH_TOOLPICTURES)
                        flagDataChanged = True
                    End If
            End Select
        Catch ex As Exception
            '
        End Try
    End Sub
    ''' <summary>
    ''' A configured query file that does not exist is dropped, so getQuery falls back to DefQuery.
    ''' </summary>
    Private Sub getEvenlogQueryFilePath(ByVal pathFile As String)
        '--------------------------------------------------------------------------------
        Try
            eventLogQuery = ""
            If pathFile.Length > 0 Then
                If IO.File.Exists(pathFile) Then eventLogQuery = pathFile
            End If
        Catch
            '
        End Try

    End Sub
    ''' <summary>
    ''' Completes the name like getInfoFilepathFromInput, but with the fixed picture extension. The
    ''' previous image is always released before a new one is loaded. A missing file leaves an empty
    ''' box.
    ''' </summary>
    Private Sub showPicture(ByVal picFile As String, ByVal basePath As String)
        '------------------------------------------------
        Try
            If picFile.Length > 0 Then
                If Not picFile.Contains("\") Then picFile = basePath & "\" & picFile
                If Not picFile.Contains(".") Then picFile &= BASEEXT_TOOLPICTURES
                If Not IO.File.Exists(picFile) Then
                    clearPicture()
                Else
                    clearPicture()
                    displayedImage = New Bitmap(picFile)
                    Try
                        ' The scaled copy is shown while the loaded bitmap stays in
                        ' displayedImage, so clearPicture can dispose both.
                        displPicture.Image = cBase.ConnBuilder.StyleIcons.ImageScalToSize(displayedImage, displPicture.Width, displPicture.Height, False)
                    Catch ex As Exception
                        displPicture.Image = Nothing
                        displayedImage.Dispose()
                    End Try
                End If
            Else
                clearPicture()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Empties the picture box and disposes the shown (scaled) image and the loaded bitmap.
    ''' </summary>
    Private Sub clearPicture()
        Dim oldImage As Image = displPicture.Image
        displPicture.Image = Nothing
        If oldImage IsNot Nothing AndAlso oldImage IsNot displayedImage Then oldImage.Dispose()
        If displayedImage IsNot Nothing Then displayedImage.Dispose()
    End Sub
    ''' <summary>
    ''' Navigates the help browser to the resolved file, or to about:blank when the file is missing
    ''' or the name is empty.
    ''' </summary>
    Private Sub showHelpfile(ByVal helpFile As String, ByVal basePath As String)
        '------------------------------------------------
        Dim flag As Boolean
        Try
            If helpFile.Length > 0 Then
                If Not helpFile.Contains("\") Then helpFile = basePath & "\" & helpFile
                If Not helpFile.Contains(".") Then helpFile &= BASEEXT_HELPFILES
                Try
                    ' The context-menu handler is added only when no document existed before this
                    ' call, so it is attached on the first navigation and not again.
                    If displHelp.Document Is Nothing Then flag = True
                    If Not IO.File.Exists(helpFile) Then
                        displHelp.Navigate("about:blank")
                    Else
                        displHelp.Navigate(helpFile)
                    End If
                    If flag Then AddHandler displHelp.Document.ContextMenuShowing, AddressOf WebContextMenuShowing
                Catch ex As Exception

                    '
                End Try
            Else
                displHelp.Navigate("about:blank")
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub gridShowSelect(ByVal grid As C1TrueDBGrid, Optional ByVal setFocus As Boolean = False)
        '-----------------------------------------------------------
        Try
            If setFocus Then grid.Focus()
        Catch ex As Exception
        End Try
        '
    End Sub
    ''' <summary>
    ''' Order matters here. The editor exists before anything sets its colour. Function-key entries
    ''' are registered before ResF is created. Every setting is registered with its default, and the
    ''' value returned by FormSettings.add is used. The grid is styled before initInpMsgTable binds,
    ''' loads and resets the data.
    ''' </summary>
    Private Sub initForm(ByVal applPath As String)
        '------------------------------------------------
        Try
            txtEditor = New TextBox
            setFixProperties()
            MyResource_SetText(cBase, Local_Text)

            ResF = New clsFormRes(Me, FRMRESFKEYS_MAIN, FRMRESFKEYS_LOC, Panel1, Nothing, False, Nothing, "", True, 0)
            ' F5, F6, F8 and F12 raise the local sub keys NewEntry, EditCopy, EditDelete and Exit
            ' in resF_evUserFkt.
            ResF.setFktButtonText(Keys.F5, 0, "Neuer Eintrag", FRMRESFKEYS_LOC, LOCFRMRESFKEY_NEWENTRY, False)
            ResF.setFktButtonText(Keys.F6, 0, "Kopieren", FRMRESFKEYS_LOC, LOCFRMRESFKEY_COPY, False)
            ResF.setFktButtonText(Keys.F8, 0, "Eintrag löschen", FRMRESFKEYS_LOC, LOCFRMRESFKEY_DEL, False)
            ResF.setFktButtonText(Keys.F12, 0, LOCFRMRESFKEY_EXIT, FRMRESFKEYS_LOC, LOCFRMRESFKEY_EXIT, False)
            FormSettings = New clsMySettings(FRMRES_NAME)
            ProjSettings = cBase.getSettings("ProjectSettings")
            ' -------------------------------------------------------------------------------------
            flagWithBackgroundFunc = GetCheckedSettingParameter(FormSettings.add(FRMRES_BACKGROUND, CStr(False)), False)
            inputDescription_Format = GetCheckedSettingParameter(FormSettings.add(FRMRES_INPDESCFMT, "0"), 0, "0#4")
            inputDescription_Scan = GetCheckedSettingParameter(FormSettings.add(FRMRES_INPDESCSCAN, "0"), "0").Split(SPLIT_CHARS)
            ' Same zero-based conversion of the start position as in formSettings_SettingsSaved.
            If CInt(inputDescription_Scan(0)) > 0 Then inputDescription_Scan(0) = (CInt(inputDescription_Scan(0)) - 1).ToString
            Dim inputfile_path As String = FormSettings.add(FRMRES_INPFILEPATH, "")
            inputMsgLog = GetCheckedSettingParameter(FormSettings.add(FRMRES_INPMSGLOG, "0"), 0, "0#2")
            ' The timer runs only with a message source and the background switch both on.
            If inputMsgLog > 0 Then tmrRefresh.Enabled = flagWithBackgroundFunc
            getEvenlogQueryFilePath(GetCheckedSettingParameter(FormSettings.add(FRMRES_EVENTLOGQUERY, ""), ""))
            codeGetUser = GetCheckedSettingParameter(FormSettings.add(FRMRES_GETUSER, "0"), 0, "0#1")
            recallTimeMsg = GetCheckedSettingParameter(FormSettings.add(FRMRES_RECALLTIMEMSG, "20"), 20, "5#120")
            displayTimeMsg = GetCheckedSettingParameter(FormSettings.add(FRMRES_DISPLAYTIMEMSG, "2"), 2, "2#10")
            frmSchemaName = GetCheckedSettingParameter(FormSettings.add(FRMRES_DISPLSCHEMA, "Base"), "Base")
            FormSettings.add(FRMRES_GRIDFONTSIZE, "")

            ' The form stays hidden until ShowMenue or a Show key displays it.
            Me.Visible = False
            '-------------------------------------------------------------------------------------
            BaseGridDisplFormat.AddModul(FRMRES_NAME)
            setFrmColorSchema(1)
            initInpMsgTable(applPath)
            setInfoText()
        Catch ex As Exception
            cBase.msgBoxComm(ex.Message & " <INPM:3>", clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, True)
        End Try

    End Sub
    ''' <summary>
    ''' Asks to save only when there are pending changes, then closes.
    ''' </summary>
    Private Sub closeInternal()
        '------------------------------------------------
        Try
            saveEntrys(True)
            Me.Close()
        Catch
        End Try
        '
    End Sub
    '------------------------------------------------------------------------------------------------
    ' Inputtable maintnance
    '------------------------------------------------------------------------------------------------
    Private Sub initInpMsgTable(ByVal applPath As String)
        '------------------------------------------------
        Try
            ' Sets the base path, builds a new table and binds the grid to it. Loading comes
            ' before initMessageing so that a new day's reset acts on the loaded rows.
            If applPath Is Nothing Then
                aktAppPath = cBase.appPath
            Else
                aktAppPath = applPath
            End If
            Try
                dtInpMaintenance = New DataTable
                With dtInpMaintenance
                    .TableName = inpMaintenance_TabName
                    ' This column order defines the positions in the table and grid. See the note
                    ' on INPMAINTENANCETABLE_COLUMNS before using an enum value as an index.
                    .Columns.Add(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME), GetType(String))
                    .Columns.Add(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COLl_DESCRIPTION), GetType(String))
                    .Columns.Add(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_FIRSTENTRY), GetType(String))
                    .Columns.Add(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTENTRY), GetType(String))
                    .Columns.Add(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_COUNTER), GetType(Integer))
                    .Columns.Add(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_MAXWERT), GetType(Integer))
                    .Columns.Add(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_PRIOR), GetType(Integer))
                    .Columns.Add(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTQUIT), GetType(String))
                    .Columns.Add(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_HLPFILE), GetType(String))
                    .Columns.Add(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_PICFILE), GetType(String))
                    .Columns.Add(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_ENTRYS), GetType(String))
                End With
                With gridInpMaintenance
                    .Caption = getResText(LOCAL_TEXTID.TXT_HEADER_INPTAB)
                    .AllowSort = True
                    ' The grid shows DefaultView, so the RowFilter hides rows only on screen.
                    ' dtInpMaintenance keeps all rows, which is why lookups use
                    ' dtInpMaintenance.Select.
                    .DataSource = dtInpMaintenance.DefaultView
                    .EmptyRows = False
                    .ExtendRightColumn = False
                    .DataView = CType(3, DataViewEnum)
                    .GroupByAreaVisible = False
                    .ColumnHeaders = True
                    .AllowAddNew = True '  User allow to add rows
                End With
                Grid_GetColumnsText(gridInpMaintenance, cBase, "~Column")
                gridSetInternalEditor(gridInpMaintenance)
                ' loadEntrys must run before initMessageing, which may clear the counters of the
                ' loaded rows and write the file.
                loadEntrys()
                initMessageing()
            Catch ex As Exception
                cBase.msgBoxComm(ex.Message & " <INPM:10-2>", clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, True)
            End Try
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <INPM:10-1")
        End Try
        '
    End Sub
    ''' <summary>
    ''' reLoadRes is a bit set. 1 rebuilds the schema with caption and font. 2 forces the schema to
    ''' be applied again and also refreshes the function keys. 0 applies it again only if the schema
    ''' setting changed.
    ''' </summary>
    Private Sub refreshForm(Optional ByVal reLoadRes As Integer = 0)
        '------------------------------------------------
        Try
            setFrmColorSchema(reLoadRes)
            rebindGrid()
            setLanguage() ' :Form/ctrl.Text
            If (reLoadRes And 2) <> 0 Then ResF.refresh()
            '
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Bit 1 does the first full styling. Otherwise the schema is rebuilt when bit 2 is set or when
    ''' the schema name setting changed against frmSchemaName, and the font size from the settings
    ''' is applied. In every case the editor takes the schema's selected-cell colour.
    ''' </summary>
    Private Sub setFrmColorSchema(Optional ByVal funcCall As Integer = 0)
        Try
            Dim grid As C1TrueDBGrid
            If (funcCall And 1) <> 0 Then
                colorSchemaData = New clsColorSchema(cBase.appPath, FRMRES_NAME, frmSchemaName)
                grid = gridInpMaintenance
                Grid_SetToColorSchema(grid, colorSchemaData, True, _
                                      getResText(LOCAL_TEXTID.TXT_HEADER_INPTAB), _
                                      0, False, FormSettings.Item(FRMRES_GRIDFONTSIZE), 0)
                gridInpMaintenance = grid
            Else
                If (funcCall And 2) <> 0 OrElse GetChangedSettingParameter(FormSettings.Item(FRMRES_DISPLSCHEMA), "Base", frmSchemaName) Then
                    colorSchemaData = New clsColorSchema(cBase.appPath, FRMRES_NAME, frmSchemaName)
                    grid = gridInpMaintenance
                    Grid_SetToColorSchema(grid, colorSchemaData, False, "", 0, False, "", 0)
                    gridInpMaintenance = grid
                End If
                If gridInpMaintenance IsNot Nothing Then Grid_SetDiplayFont(gridInpMaintenance, FormSettings.Item(FRMRES_GRIDFONTSIZE), False, 0, 0, 0)
            End If
            If txtEditor IsNot Nothing Then txtEditor.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CLR_SELECTCELL, False, 25.0F, BaseGridDisplFormat.DefaultGridSelectedCellColor)

        Catch
        End Try
        '
    End Sub
    ''' <summary>
    ''' Refreshes fixed texts: the version entry, the column headers from resources, the user list
    ''' and the style flag.
    ''' </summary>
    Private Sub setFixFieldText()
        '---------------------------------------------------
        Try
            mnuSubVersion.Text = Me.ProductName & vbCrLf & Me.Name & " / V " & FRM_VERSION
            If gridInpMaintenance IsNot Nothing Then Grid_GetColumnsText(gridInpMaintenance, cBase, "~Column")
            setUserlistCollection()
            setBeckhoffStyle()
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Registers the function-key entries with their icons for this form and writes icon tags into
    ''' the menu items. It is called before ResF is created.
    ''' </summary>
    Private Sub setFixProperties()
        '---------------------------------------------------
        Try
            With cBase
                .resAddUserFkt(FRMRESFKEYS_MAIN, FRMRESFKEY_SHOW, StyleIcons.DefIconNames.EYE_OPEN)
                .resAddUserFkt(FRMRESFKEYS_MAIN, LOCFRMRESFKEY_DELFILTER, StyleIcons.DefIconNames.FILTER_REMOVE)
                .resAddUserFkt(FRMRESFKEYS_MAIN, LOCFRMRESFKEY_REFRESHFRM, StyleIcons.DefIconNames.RELOAD)
                .resAddUserFkt(FRMRESFKEYS_MAIN, LOCFRMRESFKEY_NEWENTRY, StyleIcons.DefIconNames.ADD)
                .resAddUserFkt(FRMRESFKEYS_MAIN, LOCFRMRESFKEY_COPY, StyleIcons.DefIconNames.COPY)
                .resAddUserFkt(FRMRESFKEYS_MAIN, LOCFRMRESFKEY_DEL, StyleIcons.DefIconNames.DELETE_RED)
                .resAddUserFkt(FRMRESFKEYS_MAIN, LOCFRMRESFKEY_QUIT, StyleIcons.DefIconNames.ACCEPT)
                .resAddUserFkt(FRMRESFKEYS_MAIN, LOCFRMRESFKEY_EXIT, StyleIcons.DefIconNames.EXIT)
                .WriteStyleIconInfoToCtrlTag(Me.lblInfo, StyleIcons.DefIconNames.LIGHT_BULB, 16)
                .WriteStyleIconInfoToCtrlTag(Me.mnuData, StyleIcons.DefIconNames.DOCUMENT_INFORMATION, -1)
                .WriteStyleIconInfoToCtrlTag(Me.mnuExit, StyleIcons.DefIconNames.EXIT, -1)
                .WriteStyleIconInfoToCtrlTag(Me.mnuDelFilter, StyleIcons.DefIconNames.FILTER_REMOVE, -1)
                .WriteStyleIconInfoToCtrlTag(Me.mnuRefresh, StyleIcons.DefIconNames.RELOAD, -1)
                .WriteStyleIconInfoToCtrlTag(Me.mnuLoadData, StyleIcons.DefIconNames.OPEN, -1)
                .WriteStyleIconInfoToCtrlTag(Me.mnuSaveData, StyleIcons.DefIconNames.SAVE, -1)
                .WriteStyleIconInfoToCtrlTag(Me.mnuVersion, StyleIcons.DefIconNames.INFORMATION, -1)
                .WriteStyleIconInfoToCtrlTag(Me.mnuSubVersion, StyleIcons.DefIconNames.INFORMATION, -1)
                .WriteStyleIconInfoToCtrlTag(Me.cMnuInpTabDelFilter, StyleIcons.DefIconNames.FILTER_REMOVE, -1)
                .WriteStyleIconInfoToCtrlTag(Me.cMnuInpTabNewEntry, StyleIcons.DefIconNames.ADD, -1)
                .WriteStyleIconInfoToCtrlTag(Me.cMnuInpTabEditEntry, StyleIcons.DefIconNames.PROPERTIES, -1)
                .WriteStyleIconInfoToCtrlTag(Me.cMnuInpTabCopyEntry, StyleIcons.DefIconNames.COPY, -1)
                .WriteStyleIconInfoToCtrlTag(Me.cMnuInpTabSave, StyleIcons.DefIconNames.SAVE, -1)
                .WriteStyleIconInfoToCtrlTag(Me.cMnuInpTabDelEntry, StyleIcons.DefIconNames.DELETE, -1)
                .WriteStyleIconInfoToCtrlTag(Me.cMnuInpTabQuit, StyleIcons.DefIconNames.ACCEPT, -1)
            End With
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' The visual style flag is read again when it changed or while the first display is still
    ''' pending.
    ''' </summary>
    Private Sub setBeckhoffStyle()
        '------------------------------------------------
        Try
            If (flag_BeckhoffStyle <> VisuInBeckhoffstyle(cBase, -1)) _
                                    OrElse Not flagFirstDisplayDone Then _
                                    Me.flag_BeckhoffStyle = VisuInBeckhoffstyle(cBase, -1)

        Catch
        End Try
        '
    End Sub
    ''' <summary>
    ''' Sets the caption and fixed texts, then replaces the row descriptions with those of the
    ''' current language.
    ''' </summary>
    Private Sub setLanguage()
        '------------------------------------------------
        Try
            gridInpMaintenance.Caption = getResText(LOCAL_TEXTID.TXT_HEADER_INPTAB)
            setFixFieldText()
            getDescriptionText()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Each call starts a new collection with an empty first item. codeGetUser 0 fills it from the
    ''' user list, 1 from the registry, and any other value leaves only the empty item.
    ''' </summary>
    Private Sub setUserlistCollection()
        '------------------------------------------------
        Try
            cUsername = New Collection
            cUsername.Add("", Nothing, Nothing, Nothing)
            Select Case codeGetUser
                Case 0
                    Get_UserList(aktAppPath, cUsername)
                Case 1
                    Get_UserRegistryList(cUsername)
            End Select

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Texts are refreshed first. The first display forces a normal window state. The normal path
    ''' shows through cBase.showFrm, the maximized one shows directly. Then the current row's info
    ''' is loaded.
    ''' </summary>
    Private Sub setMnuVisible(Optional ByVal showMaximized As Boolean = False)
        '------------------------------------------------
        setLanguage() ' :Form/ctrl.Text
        If Not flagFirstDisplayDone Then
            flagFirstDisplayDone = True
            Me.WindowState = FormWindowState.Normal
        End If
        If Not showMaximized Then
            cBase.showFrm(Me, "")
        Else
            Me.WindowState = FormWindowState.Maximized
            MyBase.Show()
            Me.Activate()
        End If
        If gridInpMaintenance.RowCount > 0 Then getInputInfos(gridInpMaintenance)

    End Sub
    ''' <summary>
    ''' Switches editing as a whole: menu check and icon, timer, the dropdowns (rebuilt only when
    ''' editing is switched on), column visibility and locks, and whether the grid allows adding and
    ''' updating.
    ''' </summary>
    Private Sub setEditEnable(ByVal setEnable As Boolean)
        '------------------------------------------------
        Dim iconSize As Integer
        Try
            Dim style As New C1.Win.C1TrueDBGrid.Style

            mnuEditOnOff.Checked = setEnable
            If setEnable Then
                ' Switching editing on only starts the timer, and only when a message source is
                ' set. Otherwise the timer keeps its state.
                If inputMsgLog > 0 Then tmrRefresh.Enabled = flagWithBackgroundFunc

                If VisuInBeckhoffstyle(iconSize) Then
                    mnuEditOnOff.Image = cBase.ConnBuilder.StyleIcons.ImageScalToSize(flag_BeckhoffStyle, StyleIcons.DefIconNames.ACCEPT, iconSize, iconSize, False)
                Else
                    mnuEditOnOff.Image = cBase.ConnBuilder.StyleIcons.ImageScalToSize(flag_BeckhoffStyle, StyleIcons.DefIconNames.ACCEPT, iconSize, iconSize, False)

                End If
                gridSetDropDowns()
            Else
                If VisuInBeckhoffstyle(iconSize) Then
                    mnuEditOnOff.Image = cBase.ConnBuilder.StyleIcons.ImageScalToSize(flag_BeckhoffStyle, StyleIcons.DefIconNames.DELETE_RED, iconSize, iconSize, False)
                Else
                    mnuEditOnOff.Image = cBase.ConnBuilder.StyleIcons.ImageScalToSize(flag_BeckhoffStyle, StyleIcons.DefIconNames.DELETE_RED, iconSize, iconSize, False)
                End If
                ' In view mode the timer follows message source and background switch.
                tmrRefresh.Enabled = (inputMsgLog > 0 AndAlso flagWithBackgroundFunc)
            End If
            gridSetColumsLocked(gridInpMaintenance, setEnable, False, True)
            Grid_SetMultiSelect(gridInpMaintenance, True)
            With gridInpMaintenance
                .AllowAddNew = setEnable
                .AllowUpdate = setEnable
                .EditActive = setEnable
                .Focus()
            End With
        Catch ex As Exception
            '
        End Try

    End Sub
    Private Sub setFieldSizingLocked(ByVal value As Boolean)
        '---------------------------------------------------
        flag_LockSizing = value
    End Sub
    '------------------------------------------------------------------------------------------------
    ' INIT / LANGUAGE / ICON-STAES-COLORS
    '------------------------------------------------------------------------------------------------
    Private Function getResText(ByVal resTextID As Integer, Optional ByVal killPlural As String = Nothing) As String
        '------------------------------------------------
        Try
            ' Gets the text for an id from the resources, with Local_Text as default. If that
            ' fails, a placeholder with the id is returned, so callers always get a string.
            Return MyResource_GetText(cBase, Local_Text, resTextID, killPlural, Me.Text)
            '
        Catch
            Return "InpMaintenanceResMsgID:  " & resTextID & " "
        End Try
    End Function
    ''' <summary>
    ''' Each row whose language resource under RESTEXTSIGN plus its name holds text gets that text
    ''' as description. Rows without stored text keep the description from the file.
    ''' </summary>
    Private Sub getDescriptionText()
        '---------------------------------------------------------------------------------------------------
        Try
            Dim selDescrText As String
            If dtInpMaintenance.Rows.Count > 0 Then
                For Each foundRow As DataRow In dtInpMaintenance.Rows
                    selDescrText = (cBase.resStr("", RESTEXTSIGN & foundRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME))).ToString.Trim)
                    If selDescrText.Length > 0 Then _
                    foundRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COLl_DESCRIPTION)) = selDescrText
                Next
            End If
        Catch
        End Try
        '
    End Sub
    ''' <summary>
    ''' Writes every row's description into the language resources of the current language.
    ''' saveEntrys calls it before the XML is written.
    ''' </summary>
    Private Sub saveDescriptionText()
        '---------------------------------------------------------------------------------------------------
        Try
            If dtInpMaintenance.Rows.Count > 0 Then
                For Each foundRow As DataRow In dtInpMaintenance.Rows
                    cBase.setLanguageResStr(foundRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COLl_DESCRIPTION)).ToString, RESTEXTSIGN & foundRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).ToString & "~", cBase.getCurrendLangString)
                Next
            End If
        Catch
        End Try
        '
    End Sub
    ''' <summary>
    ''' Reduces a rights bitmask to the single highest right, in the order system (Supervisor),
    ''' supervisor (Service), Meister (ChiefStaff), Vorarbeiter (MachineStaff). A mask with none of
    ''' these bits gives 0.
    ''' </summary>
    Private Function convertUserrightsToMember(ByVal userRights As Integer) As clsConnBuilder.enumUserRights
        '------------------------------------------------
        Dim flag_member As clsConnBuilder.enumUserRights = 0

        Try
            If (userRights And clsConnBuilder.enumUserRights.Supervisor) <> 0 Then
                flag_member = clsConnBuilder.enumUserRights.Supervisor
            ElseIf (userRights And clsConnBuilder.enumUserRights.Service) <> 0 Then
                flag_member = clsConnBuilder.enumUserRights.Service
            ElseIf (userRights And clsConnBuilder.enumUserRights.ChiefStaff) <> 0 Then
                flag_member = clsConnBuilder.enumUserRights.ChiefStaff
            ElseIf (userRights And clsConnBuilder.enumUserRights.MachineStaff) <> 0 Then
                flag_member = clsConnBuilder.enumUserRights.MachineStaff
            End If
        Catch

        Finally
            convertUserrightsToMember = flag_member
        End Try
    End Function
    Private Function hasUserQuitRights(ByVal quitEntryRights As Integer) As Boolean
        '------------------------------------------------
        Dim foundRights As clsConnBuilder.enumUserRights
        Dim ret As Boolean = False
        Try
            Select Case codeGetUser
                Case 0
                    cBase.getUser(foundRights)
                    foundRights = convertUserrightsToMember(foundRights)
                Case 1
                    foundRights = clsConnBuilder.enumUserRights.Service
                    If System.IO.File.Exists(aktAppPath & "\System\userinfo.txt") Then
                        Try
                            Using rFile As New System.IO.StreamReader(aktAppPath & "\System\userinfo.txt")
                                Dim inputStr As String = rFile.ReadLine
                                Dim chunk() As String = inputStr.Split(";"c)
                                If chunk.GetUpperBound(0) >= 1 Then foundRights = convertUserrightsToMember(CInt(chunk(1)))
                            End Using
                        Catch

                        End Try
                    End If
            End Select
            ret = hasQuitRights(foundRights, quitEntryRights)
        Catch
            '
        End Try
        hasUserQuitRights = ret
    End Function
    ''' <summary>
    ''' Checks typed credentials. The user list is searched with the name in lower case, the
    ''' registry with the name as typed. An unknown user or a password that differs leaves rights at
    ''' 0, which passes only level 0.
    ''' </summary>
    Private Function hasUserQuitRights(ByVal userName As String, ByVal password As String, ByVal quitEntryRights As Integer) As Boolean
        '------------------------------------------------
        Dim ret As Boolean = False
        Try
            Dim foundPassword As String = ""
            Dim foundRights As Integer = 0
            Dim uRights As clsConnBuilder.enumUserRights = 0
            Select Case codeGetUser
                Case 0
                    If Read_UserFromList(aktAppPath, userName.ToLower, foundRights, foundPassword) Then
                        If password = foundPassword Then
                            uRights = convertUserrightsToMember(foundRights)
                        End If
                    End If
                Case 1
                    If Read_UserFromRegistry(userName, foundRights, foundPassword) Then
                        If password = foundPassword Then
                            uRights = convertUserrightsToMember(foundRights)
                        End If
                    End If
            End Select
            ret = hasQuitRights(uRights, quitEntryRights)
        Catch
            '
        End Try
        hasUserQuitRights = ret
    End Function
    ''' <summary>
    ''' Level 0 or below lets anyone quit. Supervisor passes every level. Service passes any level
    ''' from 1 up. ChiefStaff and MachineStaff pass only levels 2 and higher. So level 1 with only
    ''' ChiefStaff fails, while level 3 passes.
    ''' </summary>
    Private Function hasQuitRights(ByVal userRights As clsConnBuilder.enumUserRights, ByVal quitEntryRights As Integer) As Boolean
        '------------------------------------------------
        Dim ret As Boolean = True
        'Quitterlevel  0=all ,  1=Supervisor, 2=Meister, 3=Vorarbeiter
        If quitEntryRights > 0 Then
            Try
                ret = False
                If userRights > 0 Then
                    If (userRights And clsConnBuilder.enumUserRights.Supervisor) <> 0 Then
                        ret = True
                    Else
                        If (userRights And clsConnBuilder.enumUserRights.Service) And (quitEntryRights >= 1) Then
                            ret = True
                        Else
                            If (userRights And (clsConnBuilder.enumUserRights.ChiefStaff Or clsConnBuilder.enumUserRights.MachineStaff)) And (quitEntryRights >= 2) Then _
                                ret = True
                        End If
                    End If
                End If
            Catch
            End Try
        End If
        hasQuitRights = ret
    End Function
    ' ------------------------------------------------------------------------------------------------------------------
    ' Dropdownfunktions
    ' ------------------------------------------------------------------------------------------------------------------
    Private Sub getInputDropDownList(ByRef cellDropDown As C1TrueDBDropdown)
        '------------------------------------------------
        Dim cellDropDownSize As New Drawing.Size(150, 200)
        ' Creates a new dropdown in the ByRef slot with one name column. Format 1 reads the XML
        ' file even without a configured path. Format 3 reads the configured text file. Format 2
        ' adds nothing.
        Try
            Dim inputDescriptionPath As String
            cellDropDown = New C1TrueDBDropdown
            With cellDropDown
                .Size = cellDropDownSize
                .Columns.Add(New C1.Win.C1TrueDBGrid.C1DataColumn(getResText(LOCAL_TEXTID.TXT_INPNAME), GetType(String)))
                .AlternatingRows = True
                .ExtendRightColumn = True
                .SetDataBinding()
            End With
            '--------------------------------------------------------------------------
            inputDescriptionPath = GetCheckedSettingParameter(FormSettings.Item(FRMRES_INPFILEPATH), "")
            ' Without a configured path, only format 1 can fill the list.
            If inputDescriptionPath.Length > 0 OrElse inputDescription_Format = 1 Then
                Select Case inputDescription_Format
                    Case 1
                        getInputDropDownListFromPlcXml(cellDropDown)
                    Case 2
                    Case 3
                        getInputDropDownListFromTextfile(cellDropDown, inputDescriptionPath)
                End Select
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same sources for the dialog's combo box. Only a filled list switches it to the DropDown
    ''' style.
    ''' </summary>
    Private Sub getInputDropDownList(ByRef cmbDropDown As ComboBox)
        '------------------------------------------------
        Try
            Dim inputDescriptionPath As String = GetCheckedSettingParameter(FormSettings.Item(FRMRES_INPFILEPATH), "")
            If inputDescriptionPath.Length > 0 OrElse inputDescription_Format = 1 Then
                Select Case inputDescription_Format
                    Case 1
                        getInputDropDownListFromPlcXml(cmbDropDown)
                    Case 2
                    Case 3
                        getInputDropDownListFromTextfile(cmbDropDown, inputDescriptionPath)
                End Select
                If cmbDropDown.Items.Count > 0 Then cmbDropDown.DropDownStyle = ComboBoxStyle.DropDown
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds the priority dropdown with ID values 0 to 3 and their texts. ValueMember ID makes the
    ''' cell store the number while the list shows the text.
    ''' </summary>
    Private Sub getInputPriorDropDownList(ByRef cellDropDown As C1TrueDBDropdown)
        '------------------------------------------------
        Dim cellDropDownSize As New Drawing.Size(150, 200)
        Try
            cellDropDown = New C1TrueDBDropdown
            With cellDropDown
                .Size = cellDropDownSize
                .Columns.Add(New C1.Win.C1TrueDBGrid.C1DataColumn("ID", GetType(Integer)))
                .Columns.Add(New C1.Win.C1TrueDBGrid.C1DataColumn(getResText(LOCAL_TEXTID.TXT_PRIOR), GetType(String)))
                .DisplayColumns(0).Width = 25
                .ValueMember = "ID"
                .ExtendRightColumn = True
                .SetDataBinding()
            End With
            cellDropDown.AddRow("0;" & getResText(LOCAL_TEXTID.TXT_NOPRIO), ";"c)
            cellDropDown.AddRow("1;" & getResText(LOCAL_TEXTID.TXT_PRIO1), ";"c)
            cellDropDown.AddRow("2;" & getResText(LOCAL_TEXTID.TXT_PRIO2), ";"c)
            cellDropDown.AddRow("3;" & getResText(LOCAL_TEXTID.TXT_PRIO3), ";"c)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Items read "n - text". insert_Entry reads the number with Val, so "2 - Meister" is stored as
    ''' 2.
    ''' </summary>
    Private Sub getInputPriorDropDownList(ByRef cmbDropDown As ComboBox)
        '------------------------------------------------
        Try
            cmbDropDown.Items.Clear()
            cmbDropDown.Items.Add("0 - " & getResText(LOCAL_TEXTID.TXT_NOPRIO))
            cmbDropDown.Items.Add("1 - " & getResText(LOCAL_TEXTID.TXT_PRIO1))
            cmbDropDown.Items.Add("2 - " & getResText(LOCAL_TEXTID.TXT_PRIO2))
            cmbDropDown.Items.Add("3 - " & getResText(LOCAL_TEXTID.TXT_PRIO3))
            cmbDropDown.DropDownStyle = ComboBoxStyle.DropDown

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads Meldungen\Schalterbezeichnung.xml. After the first element named dataentry, compared
    ''' case-insensitively, the inner loop reads to the end of the file. Every element whose name
    ''' contains Adresse gives a name, which is cut by scanInputDesc. Texts containing "&lt;![CDATA"
    ''' and duplicates are skipped.
    ''' </summary>
    Private Sub getInputDropDownListFromPlcXml(ByRef cmbDropDown As C1TrueDBDropdown)
        '------------------------------------------------
        Dim sname As String
        Try
            Dim uReader As XmlReader = New XmlTextReader(aktAppPath & "\Meldungen\Schalterbezeichnung.xml")
            ' A resolver of Nothing stops the reader from fetching external DTDs or entities.
            DirectCast(uReader, XmlTextReader).XmlResolver = Nothing
            While uReader.Read()
                Select Case uReader.NodeType
                    Case XmlNodeType.Element
                        If uReader.Name.ToLower = inpMaintenance_TabName Then
                            While uReader.Read()
                                Select Case uReader.NodeType
                                    Case XmlNodeType.Element
                                        If uReader.Name.Contains("Adresse") Then
                                            sname = uReader.ReadElementString.Trim
                                            If sname.Length > 0 Then
                                                If Not sname.Contains("<![CDATA") Then
                                                    sname = CStr(scanInputDesc(sname))
                                                    If Not cmbDropDown.Rows.Contains(sname) Then
                                                        Try
                                                            cmbDropDown.AddRow(sname)
                                                        Catch
                                                        End Try
                                                    End If
                                                End If
                                            End If
                                        End If
                                End Select
                            End While
                        End If
                End Select
            End While
            uReader.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same scan as the dropdown version, except that the combo box is emptied first.
    ''' </summary>
    Private Sub getInputDropDownListFromPlcXml(ByRef cmbDropDown As ComboBox)
        '------------------------------------------------
        Dim sname As String
        Try
            Dim uReader As XmlReader = New XmlTextReader(aktAppPath & "\Meldungen\Schalterbezeichnung.xml")
            DirectCast(uReader, XmlTextReader).XmlResolver = Nothing
            cmbDropDown.Items.Clear()
            While uReader.Read()
                Select Case uReader.NodeType
                    Case XmlNodeType.Element
                        If uReader.Name.ToLower = inpMaintenance_TabName Then
                            While uReader.Read()
                                Select Case uReader.NodeType
                                    Case XmlNodeType.Element
                                        If uReader.Name.Contains("Adresse") Then
                                            sname = uReader.ReadElementString.Trim
                                            If sname.Length > 0 Then
                                                If Not sname.Contains("<![CDATA") Then
                                                    sname = CStr(scanInputDesc(sname))
                                                    If Not cmbDropDown.Items.Contains(sname) Then
                                                        Try
                                                            cmbDropDown.Items.Add(sname)
                                                        Catch
                                                        End Try
                                                    End If
                                                End If
                                            End If
                                        End If
                                End Select
                            End While
                        End If
                End Select
            End While
            uReader.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A name containing "\\" or ":" is opened as given, any other name relative to the application
    ''' path. Each non-empty line, with tabs removed and trimmed, is cut by scanInputDesc.
    ''' Duplicates are not checked.
    ''' </summary>
    Private Sub getInputDropDownListFromTextfile(ByRef cmbDropDown As ComboBox, ByVal fName As String)
        '------------------------------------------------
        Try
            Dim fstr As System.IO.FileStream
            If fName.Contains("\\") Or fName.Contains(":") Then
                fstr = New System.IO.FileStream(fName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Else
                fstr = New System.IO.FileStream(aktAppPath & "\" & fName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            End If
            cmbDropDown.Items.Clear()
            Dim rFile As System.IO.StreamReader = New IO.StreamReader(fstr)
            rFile.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
            While rFile.Peek > -1
                Dim readStr As String = rFile.ReadLine
                readStr = readStr.Replace(vbTab, "")
                readStr = Trim(readStr)
                If readStr.Length > 0 Then
                    cmbDropDown.Items.Add(scanInputDesc(readStr))
                End If
            End While
            rFile.Close()
            fstr.Close()
        Catch ex As Exception
            '
        End Try
    End Sub
    ''' <summary>
    ''' Same reading rules as the combo box version, adding one row per line.
    ''' </summary>
    Private Sub getInputDropDownListFromTextfile(ByRef cmbDropDown As C1TrueDBDropdown, ByVal fName As String)
        '------------------------------------------------
        Try
            Dim fstr As System.IO.FileStream
            If fName.Contains("\\") Or fName.Contains(":") Then
                fstr = New System.IO.FileStream(fName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Else
                fstr = New System.IO.FileStream(aktAppPath & "\" & fName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            End If
            Dim rFile As System.IO.StreamReader = New IO.StreamReader(fstr)
            rFile.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
            While rFile.Peek > -1
                Dim readStr As String = rFile.ReadLine
                readStr = readStr.Replace(vbTab, "")
                readStr = Trim(readStr)
                If readStr.Length > 0 Then
                    cmbDropDown.Rows.Add(New Object() {scanInputDesc(readStr)})
                End If
            End While
            rFile.Close()
            fstr.Close()
        Catch ex As Exception
            '
        End Try
    End Sub
    ''' <summary>
    ''' Cuts a name with the scan setting. Start 2 (setting 3) and length 5 turn AB1234567 into
    ''' 12345. Without a length it becomes 1234567. Names not longer than the start, or not longer
    ''' than start plus length, keep the earlier result.
    ''' </summary>
    Private Function scanInputDesc(ByVal desc As String) As Object
        '------------------------------------------------
        Dim ret As Object = desc
        Try
            If inputDescription_Scan.Length > 0 AndAlso desc.Length > CInt(inputDescription_Scan(0)) Then
                ret = desc.Substring(CInt(inputDescription_Scan(0)))
                If inputDescription_Scan.Length > 1 Then
                    If desc.Length > CInt(inputDescription_Scan(0)) + CInt(inputDescription_Scan(1)) Then _
                            ret = desc.Substring(CInt(inputDescription_Scan(0)), CInt(inputDescription_Scan(1)))
                End If
            End If
        Catch ex As Exception

        End Try
        scanInputDesc = ret
    End Function
    ' ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' MSG / CNT
    ' ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub initMessageing()
        '------------------------------------------------
        Try
            ' Daily reset. When the stored check date, a short date text in the current culture,
            ' differs from today, the date is stored again, the counters and entry columns of
            ' every row are cleared, and the file is written at once.
            Dim oldCheckedDate As String = FormSettings.add(FRMRES_LASTCHECKDATE, "").Trim
            Dim flagNewDay As Boolean
            checkEntriesDateTime = Now
            If oldCheckedDate.Length = 0 OrElse oldCheckedDate <> checkEntriesDateTime.ToShortDateString Then
                FormSettings.Item(FRMRES_LASTCHECKDATE) = checkEntriesDateTime.ToShortDateString
                flagNewDay = True
            End If
            ' Midnight rather than the current time, so that every message of today is counted for
            ' rows without a first entry.
            checkEntriesDateTime = Now.Date
            lblLastCheck.Text = checkEntriesDateTime.ToShortDateString

            If flagNewDay AndAlso dtInpMaintenance.Rows.Count > 0 Then
                For Each inputDataRow As DataRow In dtInpMaintenance.Rows
                    inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_FIRSTENTRY)) = ""
                    inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTENTRY)) = ""
                    inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_COUNTER)) = 0
                    inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTQUIT)) = ""
                    inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_ENTRYS)) = ""
                Next
                Try
                    dtInpMaintenance.WriteXml(aktAppPath & "\System\" & inpMaintenance_FileName & ".xml")
                    gridInpMaintenance.UpdateData()
                Catch

                End Try

            End If
        Catch ex As Exception
            '
        End Try
    End Sub
    ''' <summary>
    ''' Picks the message source. The check for FormSettings guards calls that come before
    ''' initialisation has run.
    ''' </summary>
    Private Sub getInputMessages()
        '------------------------------------------------
        Try
            If FormSettings IsNot Nothing Then
                Select Case inputMsgLog
                    Case 1
                        getMsgCountsFromEventLog()
                    Case 2
                        getMsgCountsFromVB6Log()
                End Select
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes the found messages of one input into its row, in the order the source delivers them.
    ''' Entry times are joined with "#", so rows at 06:28, 06:35 and 07:10 give counter 3 and
    ''' Einträge 06:28#06:35#07:10 (short time format). It returns True only when the row was filled
    ''' anew.
    ''' </summary>
    Private Function writeMessageData(ByRef inputDataRow As DataRow, ByVal foundEntryRows() As DataRow) As Boolean
        '------------------------------------------------
        Dim entryChanged As Boolean = False
        Try
            Dim nextEntryTime As String = ""
            Dim strFirstEntry As String = foundEntryRows(0)("Datum").ToString
            Dim strLastEntry As String = foundEntryRows(foundEntryRows.Count - 1)("Datum").ToString
            For i As Integer = 0 To foundEntryRows.Count - 1
                '2;17.11.2019 6:28:41;MELDUNG VERDECKT (OPC 7463)#Freigabezuleitung zu schmal
                '                             ;-----------#Freigabezuleitung zu schmal
                '0                            ;17.11.2019 6:35:12;-----------#Freigabezuleitung zu schmal
                If i > 0 Then nextEntryTime &= "#"
                nextEntryTime &= Convert.ToDateTime(foundEntryRows(i)("Datum").ToString).ToShortTimeString
                '
            Next

            ' The row is filled anew when it has no first entry yet or has been quit since. Last
            ' quit is cleared and every counting column is replaced.
            If Not (inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_FIRSTENTRY)) IsNot Nothing AndAlso inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_FIRSTENTRY)) IsNot DBNull.Value AndAlso inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_FIRSTENTRY)).Length <> 0) _
                OrElse (inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTQUIT)) <> "") Then
                inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTQUIT)) = ""
                inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_FIRSTENTRY)) = strFirstEntry
                inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_COUNTER)) = foundEntryRows.Count
                inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTENTRY)) = strLastEntry
                inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_ENTRYS)) = nextEntryTime
                entryChanged = True
            Else
                'Dieser Input steht schon in der Notifytabelle
                If inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_FIRSTENTRY)) = strFirstEntry OrElse _
                    inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTQUIT)) <> "" Then 'differenzieren um Bild falls neue Meldung dazu  kommt zu aktualisieren
                    'mehrere Meldungen aus dem Log gefunden
                    inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_COUNTER)) = foundEntryRows.Count
                    ' An unchanged first entry means the same message set grew, so counter, last
                    ' entry and entry times are replaced.
                    inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTENTRY)) = strLastEntry
                    inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_ENTRYS)) = nextEntryTime
                Else
                    ' Otherwise each time not already in Einträge is appended and counted one by
                    ' one.
                    For i As Integer = 0 To foundEntryRows.Count - 1
                        nextEntryTime = Convert.ToDateTime(foundEntryRows(i)("Datum").ToString).ToShortTimeString
                        If Not inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_ENTRYS)).ToString.Contains(nextEntryTime) Then
                            inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_ENTRYS)) &= "#" & nextEntryTime
                            inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_COUNTER)) += 1
                        End If
                    Next
                    inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTENTRY)) = strLastEntry
                End If
            End If
            '---------------------------------------
            maintenanceRequest_Check(inputDataRow)
        Catch

        End Try
        ' Updates in the other branches return False, so on their own they do not make
        ' getMsgCountsFromLoadedEntries save.
        writeMessageData = entryChanged
    End Function
    ''' <summary>
    ''' When the counter reaches Maximalwert, a request is recorded for the input and its window
    ''' opens. An input already in the dictionary gets no new window here;
    ''' maintenanceRequest_ShowBuffer shows it again later.
    ''' </summary>
    Private Sub maintenanceRequest_Check(ByRef inputDataRow As DataRow)
        Dim newReqData As requestData
        If inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_COUNTER)) >= inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_MAXWERT)) Then
            Try
                If dicMaintenanceRequest.Count = 0 OrElse Not dicMaintenanceRequest.Keys.Contains(CStr(inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)))) Then
                    With newReqData
                        .descrText = CStr(inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COLl_DESCRIPTION)))
                        .quittLevel = CInt(inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_PRIOR)))
                        .pathHelp = getInfoFilepath(inputDataRow, INPMAINTENANCETABLE_COLUMNS.COL_HLPFILE, _
                        aktAppPath & "\" & BASEPATH_HELPFILES, CStr(inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME))), BASEEXT_HELPFILES)
                        .pathPicture = getInfoFilepath(inputDataRow, INPMAINTENANCETABLE_COLUMNS.COL_PICFILE, _
                        aktAppPath & "\" & BASEPATH_TOOLPICTURES, CStr(inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME))), BASEEXT_TOOLPICTURES)
                    End With

                    dicMaintenanceRequest.Add(CStr(inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME))), newReqData)
                    maintenanceRequest_ShowMsgBox(CStr(inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME))), newReqData)
                End If
            Catch ex As Exception
                '
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Quits one input: counter and entry times are cleared. If it had a first entry, first entry
    ''' becomes last entry plus one second and last quit is set to now. A last entry of 06:35:12
    ''' gives 06:35:13, so the next query (Datum &gt;= first entry) skips messages already counted.
    ''' </summary>
    Private Sub maintenanceRequest_Quit(ByVal inputName As String, Optional ByVal withSave As Boolean = True)
        '------------------------------------------------
        Try

            Dim rowselect() As DataRow = dtInpMaintenance.Select(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME) & _
                                                                 "='" & inputName.Replace("'", "''") & "'")
            If rowselect.Count > 0 Then
                rowselect(0)(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_COUNTER)) = 0
                rowselect(0)(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_ENTRYS)) = ""
                If rowselect(0)(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_FIRSTENTRY)).ToString.Length > 0 Then
                    Dim dt As DateTime = Convert.ToDateTime(rowselect(0)(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTENTRY)))
                    dt = dt.AddSeconds(1)
                    rowselect(0)(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_FIRSTENTRY)) = dt.ToString
                    rowselect(0)(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTENTRY)) = ""
                    rowselect(0)(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_LASTQUIT)) = (Now.ToString)
                End If
                ' Callers that quit several rows pass False and save once at the end.
                If withSave Then saveEntrys()

            End If
        Catch

        End Try
        Try
            ' The request is removed even when no row matched, so its window does not come back.
            If dicMaintenanceRequest.Keys.Contains(inputName) Then
                dicMaintenanceRequest.Remove(inputName)
            End If
        Catch

        End Try

    End Sub
    ''' <summary>
    ''' Errors count as missing rights.
    ''' </summary>
    Private Function maintenanceRequest_CheckQuitLevel(ByVal userName As String, ByVal password As String, ByVal quitRights As Integer) As Boolean
        '------------------------------------------------
        Dim flagQuitt As Boolean = False
        Try
            flagQuitt = hasUserQuitRights(userName, password, quitRights)
        Catch

        End Try
        maintenanceRequest_CheckQuitLevel = flagQuitt
    End Function
    ''' <summary>
    ''' requestData is a structure, so the changed copy must be written back for isDisplayed = False
    ''' to take effect and the delay count to resume.
    ''' </summary>
    Private Sub maintenanceRequest_Leaved(ByVal inputName As String)
        '------------------------------------------------
        Try
            If dicMaintenanceRequest.Keys.Contains(inputName) Then
                Dim getReqData As requestData = dicMaintenanceRequest(inputName)
                getReqData.isDisplayed = False
                dicMaintenanceRequest(inputName) = getReqData
            End If
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Called when the form really closes. Later counts create the requests again.
    ''' </summary>
    Private Sub maintenanceRequest_ResetBuffer()
        '------------------------------------------------
        Try
            dicMaintenanceRequest.Clear()
        Catch

        End Try

    End Sub
    ''' <summary>
    ''' Requests without an open window count up by one per pass. Once displDelay reaches
    ''' recallTimeMsg, the window is shown again and the delay starts over.
    ''' </summary>
    Private Sub maintenanceRequest_ShowBuffer()
        '------------------------------------------------
        Dim getReqData As requestData
        Try
            If dicMaintenanceRequest.Count > 0 Then
                ' The loop runs over a copy because each pass writes back into the dictionary,
                ' which is not allowed while it is being enumerated directly.
                For Each dicEntry As KeyValuePair(Of String, requestData) In dicMaintenanceRequest.ToList()
                    getReqData = dicMaintenanceRequest(dicEntry.Key)
                    If dicEntry.Value.displDelay >= recallTimeMsg Then
                        maintenanceRequest_ShowMsgBox(dicEntry.Key, getReqData)
                    Else
                        If Not getReqData.isDisplayed Then getReqData.displDelay += 1
                    End If
                    dicMaintenanceRequest(dicEntry.Key) = getReqData
                Next
            End If
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Fills the data for a non-modal question window with texts, file paths and both callbacks,
    ''' then shows it. isDisplayed and displDelay are set on the structure passed in.
    ''' </summary>
    Private Sub maintenanceRequest_ShowMsgBox(ByVal inputID As String, ByRef reqData As requestData)
        '------------------------------------------------
        Try

            Dim frmMaintenanceFrm As frmInpMaintenanceQuestion
            Dim questionBoxInfos As New frmInpMaintenanceQuestion.questionInfos
            With questionBoxInfos
                .DialogHeader = getResText(LOCAL_TEXTID.TXT_HEADER_INPTAB)
                .DialogCaption = inputID & ": " & getResText(LOCAL_TEXTID.QUEST_QUIT)
                .HintText = reqData.descrText
                ' The password is required only when the current user lacks rights for the row's
                ' priority.
                .QuitOnlyWithPassword = hasUserQuitRights(reqData.quittLevel) = False
                .QuitLevel = reqData.quittLevel
                .ButtonText(0) = getResText(LOCAL_TEXTID.HINT_MAINTENANCEDONE) '"Wartung ausgeführt"
                .ButtonText(1) = getResText(LOCAL_TEXTID.HINT_LATER) '"Später"
                .ButtonText(2) = getResText(LOCAL_TEXTID.HINT_MENU) '"Wartungsmenü"
                .ButtonText(3) = getResText(LOCAL_TEXTID.HINT_HELP) '"Hilfe"
                .pathHelpFile = reqData.pathHelp
                .pathPictureFile = reqData.pathPicture
                .quitMaintenanceEntry = AddressOf MaintenanceDone
                .callMaintenanceMenu = AddressOf MaintenanceShowMenu
                ' With the setting at 2, the window receives 120.
                .Displayzeit = displayTimeMsg * 60
                .inputID = inputID
            End With
            frmMaintenanceFrm = New frmInpMaintenanceQuestion(questionBoxInfos, cUsername)
            frmMaintenanceFrm.Show()
            reqData.isDisplayed = True
            reqData.displDelay = 0
        Catch

        End Try
    End Sub
    ' ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Message Infos
    ' ----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub setInfoText()
        '------------------------------------------------
        Try
            ' Shows the status text collected by the last action.
            lblInfo.Text = infoText
        Catch
        End Try
        '
    End Sub
    ' ----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub preSetMyInputBox(ByRef inpBox As MyDataInputBox, ByVal caption As String, Optional ByVal lbl() As String = Nothing, Optional ByVal inpText() As String = Nothing, Optional ByVal showSelBox As Boolean = False)
        '------------------------------------------------
        Try
            ' Fills the dialog's header, caption, labels, preset texts and Ok/Abbruch buttons
            ' before it is shown.
            Dim labelText As New MyDataInputBox.labeltext
            With labelText
                .DialogHeader = Me.Text
                .DialogCaption = caption
                .Label = lbl
                .ButtonText = New String() {cBase.resStr("Ok"), cBase.resStr("Abbruch")}
                .inpText = inpText
                .showSelectBox = showSelBox
            End With
            inpBox.SetInputMask(labelText)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' The function keys for new, copy and delete act only in edit mode. Quitting is always
    ''' allowed.
    ''' </summary>
    Private Sub keyAddNewEntry()
        '------------------------------------------------
        Try
            If mnuEditOnOff.Checked Then  'Input hinzufügen
                entryAddNew(False)
            End If
        Catch

        End Try
    End Sub
    Private Sub keyCopyData()
        '------------------------------------------------
        Try
            If mnuEditOnOff.Checked Then  'Input kopieren
                entryAddNew(True)
            End If
        Catch

        End Try
    End Sub
    Private Sub keyDeleteData()
        '------------------------------------------------
        Try
            If mnuEditOnOff.Checked Then  'Input Löschen
                entryDeleteSelect() ' Löschen
            End If
        Catch

        End Try
    End Sub
    Private Sub keyQuitData()
        '------------------------------------------------
        Try
            entryQuitSelect()
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Replaces the rows with the file contents, asking first when withQuestion is set. The table
    ''' is emptied before ReadXml so rows are not added twice. If reading fails, the table stays
    ''' empty and an error hint appears only for the interactive call.
    ''' </summary>
    Private Sub loadEntrys(Optional ByVal withQuestion As Boolean = False)
        '------------------------------------------------
        Dim doit As Boolean
        Try
            doit = Not withQuestion
            If Not doit Then doit = (questionAndAnswer(cBase, getResText(LOCAL_TEXTID.LBL_LOADDATA), Nothing, Me.Text, Nothing, Nothing) = DialogResult.Yes)
            If doit Then
                Dim xmlFilename As String = aktAppPath & "\System\" & inpMaintenance_FileName & ".xml"
                Try
                    dtInpMaintenance.Clear()
                    dtInpMaintenance.ReadXml(xmlFilename)
                    getDescriptionText()
                    infoText = Now & " " & getResText(LOCAL_TEXTID.TXT_HEADER_INPTAB)
                    infoText &= " " & getResText(LOCAL_TEXTID.HINT_LOADED)
                    flagDataChanged = False
                Catch ex As Exception
                    infoText = ""
                    If withQuestion Then ShowHint(getResText(LOCAL_TEXTID.HINT_ERRFILEDATA), Nothing, Me.Text, True)
                Finally
                    gridInpMaintenance.Update()
                    ' The grid is bound to the table again by name after each load attempt.
                    gridInpMaintenance.DataMember = dtInpMaintenance.TableName
                    setInfoText()
                End Try
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <INPM: 401>")
        End Try

    End Sub
    ''' <summary>
    ''' With checkChanged, the user is asked only when this form or the grid reports changes. With
    ''' no changes nothing is written. Without checkChanged it saves without asking.
    ''' </summary>
    Private Sub saveEntrys(Optional ByVal checkChanged As Boolean = False)
        '------------------------------------------------
        Dim doit As Boolean
        Try
            doit = Not checkChanged
            If Not doit AndAlso (flagDataChanged OrElse gridInpMaintenance.DataChanged) Then
                '
                doit = (questionAndAnswer(cBase, getResText(LOCAL_TEXTID.HINT_WRCHG), Nothing, Me.Text, Nothing, Nothing) = DialogResult.Yes)
            End If
            If doit Then
                Dim xmlFilename As String = aktAppPath & "\System\" & inpMaintenance_FileName & ".xml"
                Try
                    ' Descriptions go to the language resources before the XML file is written.
                    saveDescriptionText()
                    dtInpMaintenance.WriteXml(xmlFilename)
                    infoText = Now & " " & getResText(LOCAL_TEXTID.TXT_HEADER_INPTAB)
                    infoText &= " " & getResText(LOCAL_TEXTID.HINT_SAVED)
                    flagDataChanged = False
                Catch ex As Exception
                    infoText = ""
                    ShowHintMsgBox(getResText(LOCAL_TEXTID.HINT_ERRFILEDATA), Nothing, Me.Text, Me, "$1000$", 20)
                Finally
                    setInfoText()
                End Try
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <INPM:402>")
        End Try
    End Sub
    ''' <summary>
    ''' Dialog with name, description, limit and priority. A copy presets these four values from the
    ''' current row, and the dropdowns offer known names and the priorities.
    ''' </summary>
    Private Sub entryAddNew(ByVal asCopy As Boolean)
        '------------------------------------------------
        Try
            Using hintInputbox As New MyDataInputBox
                Dim labels() As String = {"", "", "", ""}
                Dim inputTexts() As String = {"", "", "", ""}
                labels(0) = gridInpMaintenance.Splits(0).DisplayColumns(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).Name & ":"
                labels(1) = gridInpMaintenance.Splits(0).DisplayColumns(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COLl_DESCRIPTION)).Name & ": "
                labels(2) = gridInpMaintenance.Splits(0).DisplayColumns(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_MAXWERT)).Name & ":"
                labels(3) = gridInpMaintenance.Splits(0).DisplayColumns(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_PRIOR)).Name & ": "
                If asCopy Then
                    inputTexts(0) = gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).ToString
                    inputTexts(1) = gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COLl_DESCRIPTION)).ToString
                    inputTexts(2) = gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_MAXWERT)).ToString
                    inputTexts(3) = gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_PRIOR)).ToString
                    preSetMyInputBox(hintInputbox, getResText(LOCAL_TEXTID.LBL_COPYENTRY) & " (" & gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).ToString & ")", labels, inputTexts)
                Else
                    preSetMyInputBox(hintInputbox, getResText(LOCAL_TEXTID.LBL_NEWENTRY), labels)
                End If
                getInputDropDownList(hintInputbox.cmbLabel0)
                getInputPriorDropDownList(hintInputbox.cmbLabel3)
                hintInputbox.ShowDialog()
                If hintInputbox.DialogResult = Windows.Forms.DialogResult.OK Then
                    ' Only confirmed input is inserted. insert_Entry checks the name.
                    insert_Entry(hintInputbox.cmbLabel0.Text, hintInputbox.cmbLabel1.Text, hintInputbox.cmbLabel2.Text, hintInputbox.cmbLabel3.Text)
                End If
            End Using
        Catch ex As Exception
            ShowHintMsgBox(getResText(LOCAL_TEXTID.HINT_ERRINPUT), Nothing, Me.Text, Nothing, "$1000$", 20)
        End Try
    End Sub
    ''' <summary>
    ''' Adds a row only for a non-empty name that no existing name contains. The description is
    ''' stored as a language resource and the returned text goes into the row. Limit and priority
    ''' are read with Val.
    ''' </summary>
    Private Sub insert_Entry(ByVal txtEntry As String, ByVal txtDescribtion As String, ByVal txtMaxwert As String, ByVal txtPrior As String)
        '------------------------------------------------
        Try
            If txtEntry.Length > 0 Then '
                If Not dtGetSelectionFromDisplTable(dtInpMaintenance, txtEntry, , , True) Then
                    Dim nuRow As DataRow = dtInpMaintenance.NewRow
                    nuRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)) = txtEntry
                    nuRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COLl_DESCRIPTION)) = cBase.setLanguageResStr(txtDescribtion, RESTEXTSIGN & txtEntry & "~", cBase.getCurrendLangString)
                    Try
                        ' Val reads the leading number: "12abc" gives 12, "abc" gives 0.
                        nuRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_MAXWERT)) = Val(txtMaxwert)
                    Catch
                        nuRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_MAXWERT)) = 0
                    End Try
                    Try
                        nuRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_PRIOR)) = Val(txtPrior)
                    Catch
                        nuRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_PRIOR)) = 0
                    End Try
                    dtInpMaintenance.Rows.Add(nuRow)
                    gridInpMaintenance.UpdateData()
                    infoText = gridInpMaintenance.Splits(0).DisplayColumns(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).Name
                    infoText &= " " & txtEntry & " "
                    infoText &= getResText(LOCAL_TEXTID.HINT_INSERT)

                    setInfoText()
                    flagDataChanged = True
                End If
                '
            End If
        Catch ex As Exception
            '
        End Try
        '
    End Sub
    ''' <summary>
    ''' Dialog preset with the current row's name and description, with the known names offered for
    ''' the new name.
    ''' </summary>
    Private Sub entryRename()
        '------------------------------------------------
        Try
            Using hintInputbox As New MyDataInputBox
                Dim labels() As String = {"", ""}
                Dim inputTexts() As String = {"", ""}
                labels(0) = gridInpMaintenance.Splits(0).DisplayColumns(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).Name & ":"
                labels(1) = gridInpMaintenance.Splits(0).DisplayColumns(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COLl_DESCRIPTION)).Name & ": "
                inputTexts(0) = gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).ToString
                inputTexts(1) = gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COLl_DESCRIPTION)).ToString
                preSetMyInputBox(hintInputbox, getResText(LOCAL_TEXTID.LBL_REN).Replace("%s", labels(0) & " & " & inputTexts(0) & " ..."), labels, inputTexts)

                getInputDropDownList(hintInputbox.cmbLabel0)
                hintInputbox.ShowDialog()
                If hintInputbox.DialogResult = Windows.Forms.DialogResult.OK Then
                    rename_Entry(hintInputbox.cmbLabel0.Text, hintInputbox.cmbLabel1.Text, inputTexts(0), inputTexts(1))
                End If
            End Using
        Catch ex As Exception
            ShowHintMsgBox(getResText(LOCAL_TEXTID.HINT_ERRINPUT), Nothing, Me.Text, Nothing, "$1000$", 20)
        End Try
    End Sub
    ''' <summary>
    ''' The same name only changes the description. A new name is checked first, and because the
    ''' check matches substrings, a name contained in any existing name is refused: A while A1
    ''' exists, even if A1 is the row being renamed.
    ''' </summary>
    Private Sub rename_Entry(ByVal txtEntryName As String, ByVal txtDescr As String, ByVal oldEntryName As String, ByVal oldDesc As String)
        '------------------------------------------------
        Try
            If txtEntryName.Length > 0 Then '
                If txtEntryName = oldEntryName Then
                    If txtDescr <> oldDesc Then
                        gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COLl_DESCRIPTION)) = cBase.setLanguageResStr(txtDescr, RESTEXTSIGN & txtEntryName & "~", cBase.getCurrendLangString)
                        flagDataChanged = True
                    End If
                Else
                    If Not dtGetSelectionFromDisplTable(dtInpMaintenance, txtEntryName, , , True) Then
                        gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)) = txtEntryName
                        gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COLl_DESCRIPTION)) = cBase.setLanguageResStr(txtDescr, RESTEXTSIGN & txtEntryName & "~", cBase.getCurrendLangString)
                        flagDataChanged = True
                    End If
                End If

                ' The grid is updated and a status shown even when nothing changed.
                gridInpMaintenance.UpdateData()
                infoText = gridInpMaintenance.Splits(0).DisplayColumns(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).Name
                infoText &= " " & txtEntryName
                infoText &= getResText(LOCAL_TEXTID.LBL_REN).Replace("%s", "...")
                setInfoText()
            End If
        Catch ex As Exception
            '
        End Try
    End Sub
    ''' <summary>
    ''' With more than one selected row the question names the table, otherwise "Eingang:
    ''' &lt;name&gt;". That text becomes the status of the deletion.
    ''' </summary>
    Private Sub entryDeleteSelect()
        '------------------------------------------------
        Try
            Dim msgStr As String
            Dim rv As DialogResult
            If gridInpMaintenance.SelectedRows.Count > 1 Then
                msgStr = getResText(LOCAL_TEXTID.TXT_HEADER_INPTAB)
            Else
                msgStr = gridInpMaintenance.Splits(0).DisplayColumns(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).Name
                msgStr &= ": <" & gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).ToString & ">"
            End If
            rv = questionAndAnswer(cBase, getResText(LOCAL_TEXTID.QUEST_DEL).Replace("%s", msgStr), getResText(LOCAL_TEXTID.TXT_HEADER_INPTAB), Me.Text, Nothing, Nothing)
            If rv = Windows.Forms.DialogResult.Yes Then
                delete_Entry(msgStr)
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <INPM:412>")
        End Try
        '
    End Sub
    Private Sub delete_Entry(ByVal msgText As String)
        '------------------------------------------------
        Try
            ' Works on dtInpMaintenance rather than on the view, so rows are deleted even while a
            ' filter hides them. Rows whose name is empty are found with "is null".
            If gridInpMaintenance.RowCount > 0 Then
                Dim selRows() As DataRow
                Dim selEntry As String
                Dim intVal As Integer
                With gridInpMaintenance
                    infoText = msgText
                    If .SelectedRows.Count > 0 Then
                        ' Each selected row is found again by name, and an empty name is looked up
                        ' with "is null". All rows are found before any is deleted, and for each
                        ' selection only the first match not already taken is deleted.
                        Dim delRows As New List(Of DataRow)
                        For intVal = 0 To .SelectedRows.Count - 1
                            selEntry = gridInpMaintenance(.SelectedRows(intVal), INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).ToString
                            If selEntry.Length > 0 Then
                                selRows = dtInpMaintenance.Select(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME) & "='" & selEntry.Replace("'", "''") & "'")
                            Else
                                selRows = dtInpMaintenance.Select(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME) & " is null")
                            End If
                            For Each selRow As DataRow In selRows
                                If Not delRows.Contains(selRow) Then
                                    delRows.Add(selRow)
                                    Exit For
                                End If
                            Next
                        Next
                        For Each delRow As DataRow In delRows
                            delRow.Delete()
                            flagDataChanged = True
                        Next
                        .SelectedRows.Clear()
                        ' After the loop intVal equals the number of selected rows, so three
                        ' selected rows give "(3)".
                        infoText &= " (" & CStr(intVal) & ") "
                    Else
                        ' Without a selection, the current row's name is deleted, taking the first
                        ' match.
                        selEntry = gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).ToString
                        If selEntry.Length > 0 Then
                            selRows = dtInpMaintenance.Select(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME) & "='" & selEntry.Replace("'", "''") & "'")
                        Else
                            selRows = dtInpMaintenance.Select(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME) & " is null")
                        End If
                        If selRows.Count > 0 Then
                            selRows(0).Delete()
                            flagDataChanged = True
                        End If
                        infoText = msgText
                    End If
                    .Update()   ' Tabelle neu aufbauen

                    If flagDataChanged Then
                        infoText &= " " & getResText(LOCAL_TEXTID.HINT_DELETED)
                        setInfoText()
                    End If
                    ' Once no rows are left, help and picture are cleared.
                    If .RowCount = 0 Then clearInputInfo()
                End With


            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <INPM:412-1>")
        End Try
        '
    End Sub
    ''' <summary>
    ''' For a single row the current user's rights are checked here. For several rows quit_Entry
    ''' checks each row. After confirmation the quit is saved once.
    ''' </summary>
    Private Sub entryQuitSelect(Optional ByVal withQuestion As Boolean = True)
        '------------------------------------------------
        Try
            Dim msgStr As String
            Dim entryStr As String
            Dim rv As DialogResult
            If gridInpMaintenance.SelectedRows.Count > 1 Then
                msgStr = getResText(LOCAL_TEXTID.TXT_HEADER_INPTAB)
                entryStr = ""
            Else
                entryStr = gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).ToString
                msgStr = gridInpMaintenance.Splits(0).DisplayColumns(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME)).Name
                msgStr &= ": <" & entryStr & ">"
                ' Val on the priority text, so a cell holding 2 means level 2 and an empty cell
                ' means level 0.
                If Not hasUserQuitRights(CInt(Val(gridInpMaintenance(gridInpMaintenance.Row, INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_PRIOR)).ToString))) Then
                    ShowHintMsgBox(getResText(LOCAL_TEXTID.HINT_NOQUITRIGHTS), msgStr, Me.Text, Nothing, "$1000$", 20)
                    Exit Sub
                End If
            End If
            If withQuestion Then
                rv = questionAndAnswer(cBase, getResText(LOCAL_TEXTID.QUEST_QUIT), msgStr, Me.Text, Nothing, Nothing)
            Else
                rv = Windows.Forms.DialogResult.Yes
            End If
            If rv = Windows.Forms.DialogResult.Yes Then
                If quit_Entry(entryStr, msgStr) Then
                    saveEntrys()
                End If
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <INPM:413>")
        End Try

    End Sub
    ''' <summary>
    ''' Quits the selected rows, or the given input when nothing is selected. It does not save, so
    ''' the caller can save once. It returns True when at least one row was quit.
    ''' </summary>
    Private Function quit_Entry(ByVal inputID As String, ByVal msgText As String) As Boolean
        '------------------------------------------------
        Dim entryChanged As Boolean = False
        Try
            Dim intVal As Integer
            If gridInpMaintenance.RowCount > 0 Then
                With gridInpMaintenance
                    .Update()
                    infoText = msgText
                    If .SelectedRows.Count > 0 Then
                        For intVal = 0 To .SelectedRows.Count - 1
                            Try
                                ' Rows whose priority the current user may not quit are skipped
                                ' without a message.
                                If hasUserQuitRights(CInt(Val(gridInpMaintenance(.SelectedRows(intVal), INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_PRIOR)).ToString))) Then
                                    maintenanceRequest_Quit(CStr(gridInpMaintenance(.SelectedRows(intVal), INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME))), False)
                                    entryChanged = True
                                End If
                            Catch

                            End Try
                        Next
                        .SelectedRows.Clear()
                        ' The number shown is the count of selected rows, including any skipped
                        ' for lack of rights.
                        infoText &= " (" & CStr(intVal) & ") "
                    Else
                        ' This path relies on entryQuitSelect having checked the rights.
                        maintenanceRequest_Quit(inputID, False)
                        entryChanged = True
                    End If
                    If entryChanged Then
                        infoText &= " " & getResText(LOCAL_TEXTID.HINT_QUITTED)
                        setInfoText()
                    End If
                End With
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <INPM:413-1>")
        End Try
        quit_Entry = entryChanged
        '
    End Function
    ' ============================================================================================================================
    'Current Values
    ' ============================================================================================================================
    '------------------------------------------------------------------------------------------------
    ' VB6 based notify file
    '------------------------------------------------------------------------------------------------
    Private Sub getMsgCountsFromLoadedEntries()
        ' Matches each input with a limit above 0 against the messages in checkEntriesTable: text
        ' containing the name, dated on or after the row's first entry or today's midnight. Found
        ' rows go to writeMessageData. The table is saved when a row was filled anew, and the
        ' check time is shown.
        Dim sQuery As String
        Dim foundEntryRows() As DataRow
        Dim strActDate As String
        Dim changeData As Boolean
        Try
            If checkEntriesTable IsNot Nothing AndAlso checkEntriesTable.Rows.Count > 0 Then

                Try
                    strActDate = ""
                    changeData = False
                    For Each inputDataRow As DataRow In dtInpMaintenance.Rows
                        If Val(inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_MAXWERT)).ToString) > 0.0 Then
                            ' #sid# becomes the name with quotes doubled, and #datetime# inside ##
                            ' leaves a #...# date literal for DataTable.Select.
                            sQuery = "(Meldetext LIKE '%#sid#%') And (Datum >= ##datetime##)"
                            sQuery = sQuery.Replace("#sid#", CStr(inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_INPUTNAME))).Replace("'", "''"))
                            Try
                                ' A null, empty or unreadable first entry falls back to today at
                                ' 00:00:00.
                                If IsDBNull(inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_FIRSTENTRY))) Then
                                    strActDate = GetStringDateTime(checkEntriesDateTime, " 00:00:00")
                                ElseIf inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_FIRSTENTRY)).Length = 0 Then
                                    strActDate = GetStringDateTime(checkEntriesDateTime, " 00:00:00")
                                Else
                                    strActDate = GetStringDateTime(CDate(inputDataRow(INPMAINTENANCETABLE_COLNAME(INPMAINTENANCETABLE_COLUMNS.COL_FIRSTENTRY))))
                                End If
                            Catch ex As Exception
                                strActDate = GetStringDateTime(checkEntriesDateTime, " 00:00:00")
                            End Try
                            sQuery = sQuery.Replace("#datetime#", strActDate)
                            Try
                                foundEntryRows = checkEntriesTable.Select(sQuery)
                                ' writeMessageData sits left of Or, so it runs for every matching
                                ' row even when changeData is already True.
                                If foundEntryRows.Count > 0 Then changeData = writeMessageData(inputDataRow, foundEntryRows) Or changeData
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                    ' False saves without asking, because the counts come from the timer.
                    If changeData Then saveEntrys(False)
                    lblLastCheck.Text = checkEntriesDateTime.ToShortDateString & " / " & Now.ToShortTimeString
                Catch

                End Try
            End If
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Loads messages from System\logdatei.mdb over OLE DB into a new checkEntriesTable: only
    ''' MeldeArt '2' with non-empty text, grouped on all three columns so that identical rows appear
    ''' once, ordered by Datum.
    ''' </summary>
    Private Sub readEntriesFromVB6Log()
        '------------------------------------------------
        Try
            Dim oleDbCon As New OleDbConnection
            Dim oleDbCmd As New OleDbCommand
            Dim oleDbDataAdap As New OleDbDataAdapter
            Try
                Dim sQuery As String = "SELECT LogDatei.Datum, LogDatei.MeldeArt, LogDatei.Meldetext FROM LogDatei GROUP BY LogDatei.Datum, LogDatei.MeldeArt, LogDatei.Meldetext " &
                "HAVING(((LogDatei.MeldeArt) = '2') And ((LogDatei.Meldetext) Is Not Null And (LogDatei.Meldetext) <> '')) ORDER BY LogDatei.Datum;"
                checkEntriesTable = New DataTable
                With oleDbCon
                    .ConnectionString = DB_GetConString(aktAppPath & "\system\logdatei.mdb", False)
                    .Open()
                End With
                With oleDbCmd
                    .Connection = oleDbCon
                    .CommandText = sQuery
                End With
                oleDbDataAdap.SelectCommand = oleDbCmd
                oleDbDataAdap.Fill(checkEntriesTable)
                oleDbCon.Close()
            Catch ex As Exception

            Finally
                ' The connection is closed here as well, so a failed fill does not leave it open.
                oleDbCon.Close()
            End Try
        Catch ex As Exception
            '
        End Try

    End Sub
    ''' <summary>
    ''' Reads the database only when there are inputs to match.
    ''' </summary>
    Private Sub getMsgCountsFromVB6Log()
        '------------------------------------------------
        Try
            If dtInpMaintenance.Rows.Count > 0 Then
                readEntriesFromVB6Log()
                getMsgCountsFromLoadedEntries()
            End If
        Catch ex As Exception
            '
        End Try

    End Sub
    '------------------------------------------------------------------------------------------------
    ' Eventlog Tc based 
    '------------------------------------------------------------------------------------------------
    '<QueryList><Query Id = "0" Path="Application"><Select Path = "Application" >*[System [Provider[@Name = "TcSysSrv"]]]</Select></Query></QueryList>
    '<QueryList><Query Id="0" Path="Application"><Select Path="Application">*[System[Provider[@Name='TcSysSrv'] and (Level=1  or Level=2 or Level=3 or Level=4 or Level=0 or Level=5) and TimeCreated[@SystemTime&gt;='2018-07-25T22:00:00.000Z' and @SystemTime&lt;='2018-07-26T21:59:59.999Z']]]</Select></Query></QueryList>

    Private Sub readEntriesFromEventLog()
        '------------------------------------------------
        Dim stime As Date
        ' Builds a table with the same three columns from today's event log records. A query file
        ' or DefQuery gives log name and select text, and setActualQuery limits it to today.
        ' Records with at least three Data elements add a row, with the third element's text as
        ' message.
        Try
            If getQuery(eventLogQuery) AndAlso eventLogPath.Length > 0 Then
                If setActualQuery(eventLogSelect, eventLogPath) Then
                    Dim actualRow As DataRow = Nothing
                    checkEntriesTable = New DataTable
                    checkEntriesTable.Columns.Add("Datum", GetType(DateTime))
                    checkEntriesTable.Columns.Add("MeldeArt", GetType(String))
                    checkEntriesTable.Columns.Add("Meldetext", GetType(String))
                    Try
                        ' The log is read by name with the rebuilt query, which carries today's
                        ' range.
                        Dim evQuery As New System.Diagnostics.Eventing.Reader.EventLogQuery(eventLogPath, System.Diagnostics.Eventing.Reader.PathType.LogName, eventLogQueryActual)
                        Using evReader As New System.Diagnostics.Eventing.Reader.EventLogReader(evQuery)
                        Dim everec As System.Diagnostics.Eventing.Reader.EventRecord = evReader.ReadEvent()
                        If everec IsNot Nothing Then
                            Dim xD As New XmlDocument
                            xD.XmlResolver = Nothing
                            Dim nL As XmlNodeList
                            While everec IsNot Nothing
                                Try
                                    xD.LoadXml(everec.ToXml)
                                    nL = xD.GetElementsByTagName("Data")
                                    If nL.Count > 0 Then
                                        If nL.Count >= 3 Then   'Title is not filled in EventLog.xml / instead Titletext in Text 2
                                            actualRow = checkEntriesTable.NewRow()
                                            GetStringDateTime(everec.TimeCreated.Value, , stime)
                                            ' When the text contains Ax05, it is stored with Ax03
                                            ' and the time is moved four minutes later.
                                            If nL(2).InnerXml.Contains("Ax05") Then
                                                nL(2).InnerXml = nL(2).InnerXml.Replace("Ax05", "Ax03")
                                                actualRow("Datum") = stime.AddMinutes(4)
                                            Else
                                                actualRow("Datum") = stime
                                            End If
                                            If nL.Count > 2 Then
                                                ' MeldeArt 2 matches the message type selected from
                                                ' the database.
                                                actualRow("MeldeArt") = 2
                                                actualRow("Meldetext") = nL(2).InnerXml
                                            End If
                                            checkEntriesTable.Rows.Add(actualRow)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                                ' Each record is disposed before the next is read.
                                everec.Dispose()
                                everec = evReader.ReadEvent
                            End While
                        End If
                        End Using
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the event log only when there are inputs to match.
    ''' </summary>
    Private Sub getMsgCountsFromEventLog()
        '------------------------------------------------
        Try
            If dtInpMaintenance.Rows.Count > 0 Then
                readEntriesFromEventLog()
                getMsgCountsFromLoadedEntries()
            End If
        Catch ex As Exception
            '
        End Try

    End Sub
    ' ----------------------------------------------------------------------------
    ' Get Query File
    Private Function getQuery(ByVal querySrcFile As String) As Boolean
        '------------------------------------------------
        Dim flagReady As Boolean = False
        ' Reads the first Query and Select of a QueryList. The log path comes from the Query's
        ' Path attribute, and a Select Path overrides it. The select text is the node that
        ' follows. It returns True once a Select was read.
        Try
            eventLogPath = ""
            eventLogSelect = ""
            Dim frReader As XmlReader
            If querySrcFile.Length = 0 Then
                ' Without a query file, DefQuery is parsed as an XML fragment.
                frReader = New XmlTextReader(DefQuery, XmlNodeType.Element, Nothing)
            Else
                frReader = New XmlTextReader(querySrcFile)
            End If
            DirectCast(frReader, XmlTextReader).XmlResolver = Nothing
            Try
                While (frReader.Read() And Not flagReady)
                    Select Case frReader.NodeType
                        Case XmlNodeType.Element
                            If frReader.Name.ToLower = "querylist" Then
                                While (frReader.Read() And Not flagReady)
                                    Select Case frReader.NodeType
                                        Case XmlNodeType.Element
                                            If frReader.Name.ToLower = "query" Then
                                                If frReader.AttributeCount > 0 Then
                                                    While frReader.MoveToNextAttribute()
                                                        Select Case frReader.Name.ToLower
                                                            Case "id"
                                                            Case "path"
                                                                eventLogPath = frReader.Value.ToString.Trim
                                                        End Select
                                                    End While
                                                End If
                                            ElseIf frReader.Name.ToLower = "select" Then
                                                If frReader.AttributeCount > 0 Then
                                                    While frReader.MoveToNextAttribute()
                                                        Select Case frReader.Name.ToLower
                                                            Case "path"
                                                                eventLogPath = frReader.Value.ToString.Trim
                                                        End Select
                                                    End While
                                                End If
                                                ' The next node after Select is its text, which is
                                                ' taken as the select expression.
                                                frReader.Read()
                                                eventLogSelect = frReader.Value.ToString.Trim
                                                flagReady = True
                                            End If
                                    End Select
                                End While
                            End If
                    End Select
                End While
            Catch ex As Exception

            Finally
                frReader.Close()
            End Try
        Catch ex As Exception

        End Try
        getQuery = flagReady
    End Function
    Private Function setActualQuery(ByVal queryString As String, ByVal logPath As String) As Boolean
        '------------------------------------------------
        Dim flagReady As Boolean = False
        Try
            Dim querystr As String = ""
            Dim termstr As String = ""
            If queryString.Contains("TimeCreated[") Then
                Dim inBp As Integer = queryString.IndexOf("TimeCreated[@SystemTime")
                Dim outBp As Integer = queryString.IndexOf("]", inBp)
                querystr = queryString.Substring(inBp, outBp - inBp + 1)
                ' XmlTextReader returns the Select text unescaped, but the rebuilt query is XML
                ' again, so the comparison signs of the new clause are written as &gt; and &lt;.
                termstr = "TimeCreated[@SystemTime&gt;='" & GetStringDateTime(Now, "T00:00:00.000Z") & "' and @SystemTime&lt;='" & GetStringDateTime(Now, "T23:59:59.999Z") & "']" ' 2018-08-15T10:08:26.262Z
                flagReady = True
            End If
            If flagReady Then
                ' The rebuilt query uses logPath for both the Query and the Select path, with the
                ' changed select text in between.
                eventLogQueryActual = "<QueryList>" & vbCrLf
                eventLogQueryActual &= "<Query Id=" & Chr(34) & "0" & Chr(34) & " Path=" & Chr(34) & logPath & Chr(34) & ">" & vbCrLf
                eventLogQueryActual &= "<Select Path=" & Chr(34) & logPath & Chr(34) & ">"
                eventLogQueryActual &= queryString.Replace(querystr, termstr)
                eventLogQueryActual &= "</Select>" & vbCrLf
                eventLogQueryActual &= "</Query>" & vbCrLf
                eventLogQueryActual &= "</QueryList>"
            End If
        Catch ex As Exception

        End Try
        setActualQuery = flagReady
    End Function
    '-----------------------------------------------------
    Private Function GetStringDate(ByVal dTc As DateTime) As String   ' 2018-08-14
        '-----------------------------------------------------------------
        Dim retStr As String = FormatDateTime(dTc, DateFormat.ShortDate)
        ' Returns the date as year, month and day with zero padding, so month 3 and day 5 become
        ' 03 and 05. If that fails, the culture's short date is kept.
        Try
            Dim stime As DateTime = CDate(FormatDateTime(dTc, DateFormat.ShortDate))
            retStr = Format(stime.Year, "0000") & "-" & Format(stime.Month, "00") & "-" & Format(stime.Day, "00")
        Catch ex As Exception

        End Try
        GetStringDate = retStr
    End Function
    ''' <summary>
    ''' Same date text as GetStringDate, followed by setTimeTo when given, or else by a space and
    ''' the long time. outdT receives the text parsed back to a DateTime, or dTc when parsing fails.
    ''' </summary>
    Private Function GetStringDateTime(ByVal dTc As DateTime, Optional ByVal setTimeTo As String = Nothing, Optional ByRef outdT As DateTime = Nothing) As String   ' 2018-08-14
        '-----------------------------------------------------------------
        Dim retStr As String = FormatDateTime(dTc, DateFormat.ShortDate)
        Try
            Dim stime As DateTime = CDate(FormatDateTime(dTc, DateFormat.ShortDate))
            retStr = Format(stime.Year, "0000") & "-" & Format(stime.Month, "00") & "-" & Format(stime.Day, "00")
        Catch ex As Exception

        End Try
        If setTimeTo IsNot Nothing Then
            retStr &= setTimeTo
        Else
            retStr &= " " & dTc.ToLongTimeString
        End If
        ' "18:04:14"
        If Not IsNothing(outdT) Then
            ' readEntriesFromEventLog uses this parsed value as the message time.
            If Not DateTime.TryParse(retStr, outdT) Then
                outdT = dTc
            End If
        End If
        GetStringDateTime = retStr
    End Function
#End Region
 End Class
