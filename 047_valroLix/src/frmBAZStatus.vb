' Shows the machine's stations in a grid and keeps their state current. The table is filled from
' an XML configuration file in the application folder or from a structure read from the controller
' through clsCommWithPLC, and it can be saved back to that file. readStationConfigData builds a
' typed DataTable whose columns carry a "PLCVarType" extended property, and initGrid binds its
' IDENT-sorted DefaultView to gridStationen and sets up the columns. While only active rows are
' shown, tmrRefresh polls one station per tick, merges the status into that row and writes back
' whether the row is selected here. The constructor must run initForm before ShowBAZStatusMenue is
' called.
Imports ProjNetMain
Imports C1.Win.C1TrueDBGrid
Imports System.Xml

''' <summary>
''' Gives the class a COM programmatic identifier, so it can be created through COM interop under
''' this name.
''' </summary>
<System.Runtime.InteropServices.ProgId("valroLix.frmBAZStatus")>
Public Class frmBAZStatus

    ''' <summary>
    ''' Creates the shared clsAppData before anything else, because initForm and every later handler
    ''' read paths, settings, icons and message functions from cBase.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()


        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu
        cBase = New clsAppData
        bApplRunOnMachine = Not cBase.ConnBuilder.setOfficeVers
        ' initForm registers the function keys, settings, color schema, side labels and cVBStatus;
        ' ShowBAZStatusMenue and the event handlers rely on all of them.
        Call initForm(cBase.appPath)

    End Sub


    ''' <summary>
    ''' Shown with the product and form name in mnuSubVersion by setFixFieldText.
    ''' </summary>
    Private Const FRM_VERSION As String = "1.0.0.3"

    ''' <summary>
    ''' Application context created in the constructor; it supplies the app path, user rights,
    ''' settings, icons and the message boxes used in every error handler.
    ''' </summary>
    Private cBase As clsAppData


    ''' <summary>
    ''' Settings of this form; WithEvents so that formSettings_SettingsSaved can apply changed
    ''' values while the form is running.
    ''' </summary>
    Private WithEvents FormSettings As clsMySettings
    ''' <summary>
    ''' Project-wide settings; when they are saved, projSettings_SettingsSaved re-applies the grid
    ''' color schema if the column layout of this module changed.
    ''' </summary>
    Private WithEvents ProjSettings As clsMySettings
    ''' <summary>
    ''' Function-key and resource handler bound to Panel1. It raises refreshForm, errLine and
    ''' evUserFkt, and it is rebuilt when the number of side labels changes.
    ''' </summary>
    Private WithEvents ResF As clsFormRes
    ''' <summary>
    ''' Grid resource object for gridStationen; each initGrid closes the old one and
    ''' saveGridResourcen creates a new one.
    ''' </summary>
    Private resG As clsGridRes

    ''' <summary>
    ''' Base folder for the configuration file and the temporary XML files; set in initForm and
    ''' again in ShowBAZStatusMenue.
    ''' </summary>
    Private aktAppPath As String = ""
    ''' <summary>
    ''' Color schema applied to gridStationen; rebuilt from frmSchemaName when the DisplColorSchema
    ''' setting changes.
    ''' </summary>
    Private colorSchemaData As clsColorSchema
    Private frmSchemaName As String


    ''' <summary>
    ''' Appended to aktAppPath; loadMachineConfiguration reads this file and
    ''' saveMachineConfiguration overwrites it.
    ''' </summary>
    Private Const BAZSTATUS_STATIONEN_XML As String = "\SYSTEM\MachineStationConfig.xml"
    ''' <summary>
    ''' Variable name given to cVBStatus when it is created in initForm.
    ''' </summary>
    Private Const BAZSTATUS_PLCVAR As String = ".BAZStatus"
    Private Const FRMRES_NAME As String = "BAZStatus"
    Private Const FRMRES_PLCGVLNAME As String = "PLCDef-GVLMaschConfig"
    Private Const FRMRES_PLCSTATIONCONF As String = "PLCVar-Stationconfig"
    ''' <summary>
    ''' Setting key for the status structure read from each station during polling; by default its
    ''' value is the key text itself.
    ''' </summary>
    Private Const FRMRES_PLCSTATUSVAR_MHI As String = "StatusVarFromPLC"
    ''' <summary>
    ''' Setting key for the structure that function calls and the control flag are written to on
    ''' each station.
    ''' </summary>
    Private Const FRMRES_PLCSTATUSVAR_HMI As String = "StatusVarToPLC"
    ''' <summary>
    ''' Setting key for the prefix that getPlcVarName puts in front of a station description when
    ''' PLCMODULNAME is empty.
    ''' </summary>
    Private Const FRMRES_GENVARNAME As String = "GenStationVar"
    Private Const FRMRES_MAXLBLRIGHT As String = "MaxLblRight"
    Private Const FRMRES_MULTISEL As String = "MultiSelect"
    Private Const FRMRES_DISPLSCHEMA = "DisplColorSchema"
    Private Const FRMRES_CODEMNUCALLSEL As String = "StationSelectCodeMenuCall"
    Private Const FRMRES_CODESTATIONSEL As String = "StationSelectCode"
    ''' <summary>
    ''' FRMRESFKEYS_MAIN and FRMRESFKEYS_LOC hold the same text, so resF_evUserFkt accepts events
    ''' registered under either one.
    ''' </summary>
    Private Const FRMRESFKEYS_MAIN As String = "BAZStatus"
    Private Const FRMRESFKEYS_LOC As String = "BAZStatus"
    Private Const FRMRESFKEY_SHOW As String = "Show"
    Private Const FRMRESFKEY_FUNC As String = "StatusFunctionCall"
    Private Const FRMRESFKEY_EXIT As String = "Exit"


    ''' <summary>
    ''' Default texts in the same order as LOCAL_TEXTID, so an enum value is the index of its text;
    ''' getResText passes this array to MyResource_GetText.
    ''' </summary>
    Private Local_Text() As String = {"Maschinenstatus", "Konfiguration der Maschine aus Datei lesen?", "Konfiguration der Maschine scannen?" _
                                    , "Konfiguration der Maschine speichern?", "Die Zeile(n) löschen?", "Keine Konfigurationsdaten gefunden!", "Keine Aktualisierung aktiv!" _
                                    , "Interner Fehler / Funktion nicht möglich! (siehe Details)" _
                                    , ""}
    ''' <summary>
    ''' Order must match Local_Text. MAX indexes the last entry, which setInfoText uses as its base
    ''' message for the normal info line.
    ''' </summary>
    Public Enum LOCAL_TEXTID As Integer
        HEADER_MNU
        QUEST_LOADCONFIG
        QUEST_SCANCONFIG
        QUEST_SAVECONFIG
        QUEST_DELROW
        DATA_NOTFOUND
        NO_REFRESH
        HINT_INTERNALERR
        MAX
    End Enum

    ''' <summary>
    ''' Number of labels in the right panel, taken from the MaxLblRight setting; zero collapses
    ''' Panel2 of SplitContainer1.
    ''' </summary>
    Private maxLblRight As Integer
    ''' <summary>
    ''' Labels created by generateLblOnSide in top-to-bottom order; resizeLblOnSide lays them out
    ''' again in the same order.
    ''' </summary>
    Private colLblRight As Collection
    ''' <summary>
    ''' Tables(0) holds one row per station. The grid binds to its DefaultView, which is sorted by
    ''' IDENT and, in normal view, filtered to active rows.
    ''' </summary>
    Private dsStationen As System.Data.DataSet
    ''' <summary>
    ''' Turns grid multi-selection on or off; read in initForm and updated when the form settings
    ''' are saved.
    ''' </summary>
    Private stationMultiSelect As Boolean
    Private stationMnuCallSelectCode As Integer
    Private stationSelectCode As Integer
    ''' <summary>
    ''' Unbound line-number column. The same instance is inserted at position 0 on every grid
    ''' rebuild, and gridStationen_UnboundColumnFetch supplies its values.
    ''' </summary>
    Private rowLNr As C1DataColumn = New C1DataColumn
    ''' <summary>
    ''' Grid row (view index) that the next timer tick polls; it wraps to 0 after the last row.
    ''' </summary>
    Private timerRowPLC As Integer

    ''' <summary>
    ''' Connection used for every read from and write to the controller; CloseForm closes it.
    ''' </summary>
    Private cPLCCom As clsCommWithPLC = New clsCommWithPLC("")
    ''' <summary>
    ''' Builds the XML payloads for function calls and the control flag; created in initForm.
    ''' </summary>
    Private cVBStatus As clsFormPLCReq
    ''' <summary>
    ''' Builds small XML fragments whose root is a dataentry element; callers pass them to
    ''' WriteStructDataToPLC together with the path "/dataentry".
    ''' </summary>
    Public Class clsFormPLCReq
        Private Const SE_STATEMAIN As String = "StatusVar"
        Private Const SE_DBFUNCX As String = "DBFunc"
        Private Const SE_DBPARAM As String = "Data0"
        Private Const SE_DBSTATUSVBX As String = "DBStatusVB"

        Public Func_Param As Integer = 0
        Public Func_Number As Integer = 0
        Public VBStatus As Integer = 0
        Public xmlPath As String
        Public plcVarName As String

        Public Sub New(ByVal plc_VarName As String)
            plcVarName = plc_VarName
        End Sub

        ''' <summary>
        ''' The function number becomes part of the element name. For example, funcNo 3 with
        ''' funcParam 7 gives a dataentry with &lt;Data0&gt;7&lt;/Data0&gt; and
        ''' &lt;DBFunc3&gt;true&lt;/DBFunc3&gt;, each on its own CRLF-terminated line. An empty
        ''' string is returned on error.
        ''' </summary>
        Public Function GetXMLDataSrvFuncString(ByVal funcNo As Integer, ByVal funcParam As Integer) As String
            Try
                GetXMLDataSrvFuncString = ""
                GetXMLDataSrvFuncString += "<dataentry>" & vbCrLf
                GetXMLDataSrvFuncString += "<" & SE_DBPARAM & ">" & funcParam & "</" & SE_DBPARAM & ">" & vbCrLf
                GetXMLDataSrvFuncString += "<" & SE_DBFUNCX & funcNo & ">" & "true" & "</" & SE_DBFUNCX & funcNo & ">" & vbCrLf
                GetXMLDataSrvFuncString += "</dataentry>" & vbCrLf
            Catch ex As Exception
                GetXMLDataSrvFuncString = ""
            End Try
        End Function
        ''' <summary>
        ''' The bit number becomes the suffix of the element name. For example, (0, 1) gives
        ''' &lt;DBStatusVB0&gt;true&lt;/DBStatusVB0&gt; inside dataentry, which
        ''' writeVBStatusInformation uses to report the control flag.
        ''' </summary>
        Public Function GetXMLDataSrvVBStatusString(ByVal vbStatusBit As Integer, ByVal bitVal As Integer) As String
            Try
                GetXMLDataSrvVBStatusString = ""
                GetXMLDataSrvVBStatusString += "<dataentry>" & vbCrLf
                ' IIf converts bitVal to Boolean, so 0 writes "false" and any other value writes
                ' "true".
                GetXMLDataSrvVBStatusString += "<" & SE_DBSTATUSVBX & vbStatusBit & ">" & IIf(bitVal, "true", "false") & "</" & SE_DBSTATUSVBX & vbStatusBit & ">" & vbCrLf
                GetXMLDataSrvVBStatusString += "</dataentry>" & vbCrLf
            Catch ex As Exception
                GetXMLDataSrvVBStatusString = ""
            End Try
        End Function
    End Class

    Private bApplRunOnMachine As Boolean
    Private bModulClosedItSelf As Boolean
    ''' <summary>
    ''' False until the first setMnuVisible. It forces the window to Normal state once and makes
    ''' setBeckhoffStyle load the info icon on the first display.
    ''' </summary>
    Private bFirstDisplayDone As Boolean

    ''' <summary>
    ''' Last style value seen by setBeckhoffStyle; the info icon is reloaded only when the value
    ''' differs or the first display has not happened yet.
    ''' </summary>
    Private flag_BeckhoffStyle As Boolean

#Region "Form settings"

    ''' <summary>
    ''' Entry point for showing the form. A path of Nothing falls back to cBase.appPath. The
    ''' configuration is reloaded without asking, the row filter follows mnuShowPLCVar, and
    ''' setMnuVisible shows the form. The wait cursor is reset even after an error, because the Try
    ''' block catches it.
    ''' </summary>
    Public Sub ShowBAZStatusMenue(Optional ByVal applPath As String = Nothing)
        Me.Cursor = Cursors.WaitCursor
        Try
            If applPath Is Nothing Then
                aktAppPath = cBase.appPath
            Else
                aktAppPath = applPath
            End If
            ' True skips the confirmation and leaves the view mode unchanged, so every show
            ' rebuilds dsStationen from the file.
            Call loadMachineConfiguration(True)
            ' Must run after loading, because it filters the newly created table; in normal view
            ' it also starts polling.
            Call setDisplayRowFilter(mnuShowPLCVar.Checked)
            Call setMnuVisible()
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) & " <AST:10>")
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Only the extended-view menu state is used here. If that item is disabled but still checked,
    ''' the form returns to normal view, which hides the type 1 columns and restarts polling.
    ''' </summary>
    Public Sub Set_ChangedUserLogin(ByVal userName As String, ByVal UserRights As clsConnBuilder.enumUserRights, ByVal language As clsConnBuilder.enumLanguageID, ByVal hideSystem As Integer)
        Try
            If mnuShowPLCVar.Enabled = False AndAlso mnuShowPLCVar.Checked Then
                mnuShowPLCVar.Checked = False
                Call setColVisible()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes the controller connection first, then the resource objects. Errors are ignored so
    ''' that the form still closes.
    ''' </summary>
    Public Sub CloseForm()
        Try
            cPLCCom.Close_Connection()
            Try
                If Not ResF Is Nothing Then ResF.close()
                If Not resG Is Nothing Then resG.close()
            Catch
                'do nothing
            End Try
            ' Hiding before Close matters: FormClosing cancels a user close only while the form is
            ' visible.
            Me.Visible = False
            Me.Close()
        Catch
            'do nothing
        End Try
    End Sub
#End Region

#Region "Events"

    Private Sub mnuLoadConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadConfig.Click
        Call loadMachineConfiguration()
    End Sub
    Private Sub mnuScanConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuScanConfig.Click
        Call scanMachineConfiguration()
    End Sub
    Private Sub mnuSaveConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveConfig.Click
        Call saveMachineConfiguration()
    End Sub
    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        ' Re-applies the fixed texts and then the color schema to the grid.
        Call setLanguage()
        Call setFixSchemaData()
    End Sub
    ''' <summary>
    ''' Toggles the extended view only while the grid is enabled; initGrid disables it during a
    ''' rebuild.
    ''' </summary>
    Private Sub mnuShowPLCVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowPLCVar.Click
        If Not IsNothing(gridStationen) Then
            If gridStationen.Enabled Then
                mnuShowPLCVar.Checked = Not mnuShowPLCVar.Checked
                Call setColVisible()
            End If
        End If
    End Sub
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            bModulClosedItSelf = True
            Me.Close()
        Catch
            'do nothing
        End Try
    End Sub
    ''' <summary>
    ''' The new row gets the column defaults from readStationConfigData: IDENT 0, AKTIV False,
    ''' string columns empty. The menu is enabled only in extended view.
    ''' </summary>
    Private Sub cMnuInsertRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuInsertRow.Click
        Try
            Dim newRow As DataRow = dsStationen.Tables(0).NewRow
            dsStationen.Tables(0).Rows.Add(newRow)
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) & " <AST:20>")
        End Try
    End Sub
    ''' <summary>
    ''' Asks first, then deletes the selected grid rows from the highest index down. For example,
    ''' with rows 2 and 5 selected, 5 is deleted before 2; deleting 2 first would move the old row 5
    ''' to index 4.
    ''' </summary>
    Private Sub cMnuDeleteLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuDeleteRow.Click
        Try
            If gridStationen.SelectedRows.Count > 0 Then
                Dim retWert As DialogResult = modABTools.questionAndAnswer(cBase, getResText(LOCAL_TEXTID.QUEST_DELROW), Nothing, getResText(LOCAL_TEXTID.HEADER_MNU), Nothing, Nothing)
                If retWert = Windows.Forms.DialogResult.Yes Then
                    Dim selRows As New System.Collections.Generic.List(Of Integer)
                    For Each rownr As Integer In gridStationen.SelectedRows
                        selRows.Add(rownr)
                    Next
                    selRows.Sort()
                    For selIdx As Integer = selRows.Count - 1 To 0 Step -1
                        ' Positions the grid on the row through Bookmark, because Delete acts on
                        ' the current row.
                        gridStationen.Bookmark = selRows(selIdx)
                        gridStationen.Delete()
                    Next
                    gridStationen.SelectedRows.Clear()
                    gridStationen.Refresh()
                End If
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) & " <AST:21>")
        End Try
    End Sub

    ''' <summary>
    ''' A user close while the form is visible is turned into hiding: polling stops, and the data,
    ''' connection and settings stay in place for the next ShowBAZStatusMenue. Closes for other
    ''' reasons, or while hidden, go through normally.
    ''' </summary>
    Private Sub frmBAZStatus_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing AndAlso Me.Visible Then
                tmrRefresh.Stop()
                e.Cancel = True
                Me.Visible = False
            End If
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Polls one row per tick so that each tick makes a single controller read. Nothing is done
    ''' while the grid is disabled during a rebuild.
    ''' </summary>
    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        If Not IsNothing(gridStationen) Then
            If gridStationen.Enabled Then
                Try
                    If CBool(gridStationen.Columns("Aktiv").CellText(timerRowPLC)) Then
                        Dim actSelPLCVar As String = gridStationen.Columns("PLCMODULNAME").CellText(timerRowPLC)
                        If actSelPLCVar.Length > 0 Then
                            ' Polls one station per tick. The grid row comes from the sorted,
                            ' filtered view, so its data row is looked up in the data table to
                            ' get the table index the state is written to.
                            If getStationState(actSelPLCVar, FormSettings.item(FRMRES_PLCSTATUSVAR_MHI), dsStationen.Tables(0).Rows.IndexOf(dsStationen.Tables(0).DefaultView(timerRowPLC).Row)) Then
                                ' Refreshes the grid and reports the control flag only when the
                                ' status was read and merged into the row.
                                gridStationen.Refresh()
                                Call writeVBStatusInformation(actSelPLCVar, timerRowPLC)
                            End If
                        End If
                    End If
                    ' Moves to the next active row. For example, with 4 rows of which 0 and 2 are
                    ' active: from 0 the scan skips 1 and stops at 2; from 2 it skips 3, reaches 4
                    ' and restarts at 0. A restart at 0 is not checked again, so an inactive row 0
                    ' is simply skipped on the next tick.
                    timerRowPLC += 1
                    If timerRowPLC >= gridStationen.Splits(0).Rows.Count Then timerRowPLC = 0
                    If Not CBool(gridStationen.Columns("Aktiv").CellText(timerRowPLC)) Then
                        While Not CBool(gridStationen.Columns("Aktiv").CellText(timerRowPLC))
                            timerRowPLC += 1
                            If timerRowPLC >= gridStationen.Splits(0).Rows.Count Then
                                timerRowPLC = 0
                                Exit While
                            End If
                        End While
                    End If
                Catch
                    'do nothing
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Supplies the 1-based line number for the column tagged "#LNo" (rowLNr); grid row 0 shows
    ''' "1". All other unbound columns are left unchanged.
    ''' </summary>
    Private Sub gridStationen_UnboundColumnFetch(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.UnboundColumnFetchEventArgs) Handles gridStationen.UnboundColumnFetch
        Try
            If e.Column.Tag.ToString = "#LNo" Then
                e.Value = CStr(e.Row + 1)
            End If
        Catch
            'do nothing
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the side labels filling the panel after it is resized.
    ''' </summary>
    Private Sub PanelRight_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelRight.SizeChanged
        Try
            Call resizeLblOnSide(PanelRight)
        Catch
            'do nothing
        End Try
    End Sub
    Private Sub mnuOptiGridSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptiGridSize.Click
        modABTools.Grid_ColAutoSize(gridStationen)
    End Sub
    '###Refresh Form
    Private Sub resF_refreshForm() Handles ResF.refreshForm
        Call setLanguage()
        Call setFixSchemaData()
        Call setAllEnabledMenuFields()
    End Sub
    ''' <summary>
    ''' Shows a clsFormRes error in lblSPS, but only while the form is visible.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles ResF.errLine
        Try
            If Me.Visible Then
                ShowErrorInLine(e, lblSPS, Me.BackColor)
            End If
        Catch
            'do nothing
        End Try
    End Sub
    ''' <summary>
    ''' Handles only the button-up part of a function key. "Show" works even while hidden; the
    ''' function call and Exit work only while visible. Setting e.handled tells the raiser, since e
    ''' is passed ByRef, that this form took the key.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles ResF.evUserFkt
        Try
            ' If reading buttonUp throws, the event is still processed below.
            If Not e.buttonUp Then Exit Sub
        Catch

        End Try

        Try
            If e.fktName = FRMRESFKEYS_MAIN OrElse e.fktName = FRMRESFKEYS_LOC Then
                Select Case e.subFktName
                    Case FRMRESFKEY_SHOW
                        Call ShowBAZStatusMenue(aktAppPath)
                        e.handled = True
                        Exit Sub
                End Select
                If Me.Visible Then
                    Select Case e.subFktName
                        Case FRMRESFKEY_FUNC
                            Call callStationFunction(e.path, e.parameter)
                            e.handled = True
                        Case FRMRESFKEY_EXIT
                            Me.Close()
                            e.handled = True
                    End Select
                Else
                    ' While hidden, any other subfunction under this form's key is marked handled
                    ' without acting on it.
                    e.handled = True
                End If
            End If
        Catch

        End Try
    End Sub
    '###Feststellen Systemsettings geändert (Propertie HasChanged eingesetzt)
    Private Sub projSettings_SettingsSaved() Handles ProjSettings.SettingsSaved
        Try
            If BaseGridDisplFormat.HasChanged(FRMRESFKEYS_MAIN) Then
                If Not colorSchemaData Is Nothing Then
                    Grid_SetToColorSchema(gridStationen, colorSchemaData, False, "", 0, False, "", 0)
                    ResF.refresh()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    '###Feststellen Formsettings wurden geändert (Propertie HasChanged eingesetzt)
    Private Sub formSettings_SettingsSaved() Handles FormSettings.SettingsSaved
        Try
            If GetChangedSettingParameter(FormSettings.item(FRMRES_MAXLBLRIGHT), 0, maxLblRight, "0#20") Then
                ' Rebuilds the labels with the new count, and collapses the right panel when the
                ' count is 0.
                Call generateLblOnSide(maxLblRight, PanelRight)
                SplitContainer1.Panel2Collapsed = (maxLblRight = 0)
                If Not ResF Is Nothing Then
                    ResF.close()
                    ResF = Nothing
                End If

                ' A new clsFormRes with the same arguments as in initForm replaces the closed one.
                ResF = New clsFormRes(Me, FRMRES_NAME, FRMRESFKEYS_LOC, Panel1, Nothing, False, Nothing, "", True, 0)
            End If
            If GetChangedSettingParameter(FormSettings.item(FRMRES_MULTISEL), False, stationMultiSelect) Then
                If Not gridStationen Is Nothing Then
                    If stationMultiSelect Then
                        ' Extended allows several rows to be selected, which callStationFunction
                        ' and writeVBStatusInformation then act on; None turns multi-selection
                        ' off.
                        gridStationen.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Extended
                    Else
                        gridStationen.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
                    End If
                End If
            End If
            Call GetChangedSettingParameter(FormSettings.item(FRMRES_CODEMNUCALLSEL), 0, stationMnuCallSelectCode, "0#4")
            Call GetChangedSettingParameter(FormSettings.item(FRMRES_CODESTATIONSEL), 0, stationSelectCode, "0#4")
            ' A changed schema name (default "Base") rebuilds colorSchemaData from the app path
            ' and applies it to the grid.
            If GetChangedSettingParameter(FormSettings.item(FRMRES_DISPLSCHEMA), "Base", frmSchemaName) Then
                colorSchemaData = New clsColorSchema(cBase.AppPath, FRMRESFKEYS_MAIN, frmSchemaName)
                Call setFixSchemaData()
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) & " <AST:     90>")
        End Try
    End Sub

#End Region

#Region "Form methodes"

    ''' <summary>
    ''' Order matters: user functions and icons are registered first, then the texts and ResF with
    ''' F12 for Exit, then FormSettings gets every key with its default, then the schema, labels and
    ''' cVBStatus. Errors are written to the application log instead of stopping construction.
    ''' </summary>
    Private Sub initForm(ByVal applPath As String)
        Try
            Call setFixProperties()
            Call MyResource_SetText(cBase, Local_Text)

            ResF = New clsFormRes(Me, FRMRES_NAME, FRMRESFKEYS_LOC, Panel1, Nothing, False, Nothing, "", True, 0)
            ' Maps F12 to the Exit subfunction under this form's key; resF_evUserFkt closes the
            ' form when it receives it.
            Call ResF.setFktButtonText(Keys.F12, 0, FRMRESFKEY_EXIT, FRMRESFKEYS_LOC, FRMRESFKEY_EXIT, False)

            FormSettings = New clsMySettings("BAZStatusSettings")

            ProjSettings = cBase.getSettings("ProjectSettings")

            ' add registers each setting with its default; the name settings are read later
            ' through FormSettings.item.
            Dim strDummy As String = FormSettings.add(FRMRES_PLCSTATIONCONF, "BAZ_StationConfig")
            strDummy = FormSettings.add(FRMRES_PLCSTATUSVAR_MHI, FRMRES_PLCSTATUSVAR_MHI)
            strDummy = FormSettings.add(FRMRES_PLCSTATUSVAR_HMI, FRMRES_PLCSTATUSVAR_HMI)
            strDummy = FormSettings.add(FRMRES_GENVARNAME, "P_ABL_")
            strDummy = FormSettings.add(FRMRES_PLCGVLNAME, "")
            ' The string returned by add is checked by GetCheckedSettingParameter with default 0
            ' and the range text as given.
            maxLblRight = GetCheckedSettingParameter(FormSettings.add(FRMRES_MAXLBLRIGHT, "0"), 0, "0#20")
            stationMultiSelect = GetCheckedSettingParameter(FormSettings.add(FRMRES_MULTISEL, "No"), False)
            stationMnuCallSelectCode = GetCheckedSettingParameter(FormSettings.add(FRMRES_CODEMNUCALLSEL, "0"), 0, "0#4")
            stationSelectCode = GetCheckedSettingParameter(FormSettings.add(FRMRES_CODESTATIONSEL, "0"), 0, "0#4")
            ' Registers this module with BaseGridDisplFormat so that projSettings_SettingsSaved
            ' can ask HasChanged for it.
            BaseGridDisplFormat.AddModul(FRMRESFKEYS_MAIN) 'Spaltenanpassungen festhalten
            frmSchemaName = GetCheckedSettingParameter(FormSettings.add(FRMRES_DISPLSCHEMA, "Base"), "Base")
            colorSchemaData = New clsColorSchema(cBase.appPath, FRMRESFKEYS_MAIN, frmSchemaName)
            ' Inner Try: an error while building the labels or cVBStatus is ignored, so aktAppPath
            ' and the info text are still set.
            Try
                Call generateLblOnSide(maxLblRight, PanelRight)
                SplitContainer1.Panel2Collapsed = (maxLblRight = 0)
                cVBStatus = New clsFormPLCReq(BAZSTATUS_PLCVAR)
            Catch

            End Try

            aktAppPath = applPath
            ' No table exists yet at this point; setInfoText only sets the text of lblInfo.
            Call setInfoText(LOCAL_TEXTID.MAX)
        Catch ex As Exception
            cBase.msgBoxComm(ex.Message & " <AST3>", clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, True)
        End Try
    End Sub
    ''' <summary>
    ''' Removes every control from the panel and stacks lblCount bordered labels of equal height,
    ''' named lblRightText0 upward and showing their index. A count of 0 leaves the panel and
    ''' colLblRight empty.
    ''' </summary>
    Public Sub generateLblOnSide(ByVal lblCount As Integer, ByRef panelBox As Panel)
        Try
            colLblRight = New Collection()
            panelBox.Controls.Clear()
            If lblCount > 0 Then
                Dim lbl As Label
                Dim cnt As Integer
                ' CInt rounds the quotient. For example, height 200 with 3 labels gives 67, so the
                ' tops are 0, 67 and 134 and the last label ends at 201.
                Dim lblHeight As Integer = CInt(panelBox.Height / lblCount)
                Dim lblWidth As Integer = panelBox.Width
                For cnt = 0 To lblCount - 1
                    lbl = New Label
                    lbl.BorderStyle = BorderStyle.Fixed3D
                    lbl.Visible = True
                    lbl.Left = 0
                    lbl.Top = cnt * lblHeight
                    lbl.Height = lblHeight
                    lbl.Width = lblWidth
                    lbl.TextAlign = ContentAlignment.MiddleLeft
                    lbl.Text = cnt.ToString
                    lbl.BringToFront()
                    lbl.Name = "lblRightText" & cnt.ToString
                    colLblRight.Add(lbl)
                    panelBox.Controls.Add(lbl)
                Next
            End If
        Catch
            'do nothing
        End Try
    End Sub
#Region "Set feste Felder / Texte / Fields-Properties /"
    Private Sub setFixFieldText()
        Try
            ' Two lines: product name, then form name with " / V " and FRM_VERSION.
            mnuSubVersion.Text = Me.ProductName & vbCrLf & Me.Name & " / V " & FRM_VERSION
            Call setBeckhoffStyle()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Loads the message icon into lblInfo on the first display or when the style value from
    ''' VisuInBeckhoffstyle differs from the cached one; the value is read twice, once to compare
    ''' and once to store.
    ''' </summary>
    Private Sub setBeckhoffStyle()
        Try
            If flag_BeckhoffStyle <> VisuInBeckhoffstyle(cBase, -1) OrElse Not bFirstDisplayDone Then
                flag_BeckhoffStyle = VisuInBeckhoffstyle(cBase, -1)
                lblInfo.Image = cBase.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Message, 16)
            End If
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Registers the Show, StatusFunctionCall and Exit user functions with their icons, and tags
    ''' the menu items with style icons. initForm calls it before ResF is created.
    ''' </summary>
    Private Sub setFixProperties()
        Try
            cBase.resAddUserFkt(FRMRESFKEYS_LOC, FRMRESFKEY_SHOW, projStyleIcons.StyleIcons.DefIconNames.StartAnlageAbschn)
            cBase.resAddUserFkt(FRMRESFKEYS_MAIN, FRMRESFKEY_FUNC, projStyleIcons.StyleIcons.DefIconNames.StartProcess)
            cBase.resAddUserFkt(FRMRESFKEYS_MAIN, FRMRESFKEY_EXIT, projStyleIcons.StyleIcons.DefIconNames.ClosePanel)
            cBase.WriteStyleIconInfoToCtrlTag(mnuData, projStyleIcons.StyleIcons.DefIconNames.Configuration, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuViewSelection, projStyleIcons.StyleIcons.DefIconNames.ViewGroup, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuExit, projStyleIcons.StyleIcons.DefIconNames.ClosePanel, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuLoadConfig, projStyleIcons.StyleIcons.DefIconNames.ReadFromMachine, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuSaveConfig, projStyleIcons.StyleIcons.DefIconNames.SaveDataset, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuScanConfig, projStyleIcons.StyleIcons.DefIconNames.Scanner, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuRefresh, projStyleIcons.StyleIcons.DefIconNames.Refresh, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuOptiGridSize, projStyleIcons.StyleIcons.DefIconNames.ColumnSize, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuShowPLCVar, projStyleIcons.StyleIcons.DefIconNames.Television, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuVersion, projStyleIcons.StyleIcons.DefIconNames.Info, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuSubVersion, projStyleIcons.StyleIcons.DefIconNames.Info, -1)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuDeleteRow, projStyleIcons.StyleIcons.DefIconNames.Delete, -1)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuInsertRow, projStyleIcons.StyleIcons.DefIconNames.AddNew, -1)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Applies colorSchemaData to the grid when the grid exists.
    ''' </summary>
    Private Sub setFixSchemaData()
        Try
            If Not gridStationen Is Nothing Then
                Call Grid_SetToColorSchema(gridStationen, colorSchemaData, False, "", 0, False, "", 0)
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Only the fixed field texts are refreshed here.
    ''' </summary>
    Private Sub setLanguage()
        Try
            Call setFixFieldText()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Repositions the existing labels with the same layout as generateLblOnSide: equal rounded
    ''' heights stacked in collection order. Without labels it does nothing.
    ''' </summary>
    Public Sub resizeLblOnSide(ByRef panelBox As Panel)
        Dim lbl As Label
        Dim cnt As Integer
        Dim lblHeight As Integer
        Dim lblWidth As Integer
        Try
            If Not colLblRight Is Nothing Then
                If colLblRight.Count > 0 Then
                    lblHeight = CInt(panelBox.Height / colLblRight.Count)
                    lblWidth = panelBox.Width
                    cnt = 0
                    For Each lbl In colLblRight
                        lbl.Left = 0
                        lbl.Top = lblHeight * cnt
                        lbl.Height = lblHeight
                        lbl.Width = lblWidth
                        cnt += 1
                    Next
                End If
            End If
        Catch

        End Try
    End Sub
#End Region

#End Region

#Region "Handle Menü"

    ''' <summary>
    ''' Applies the view mode to the columns and rows. setInfoText comes last because it reads
    ''' tmrRefresh.Enabled, which setDisplayRowFilter has just changed.
    ''' </summary>
    Private Sub setColVisible()
        If Not IsNothing(gridStationen) Then
            If gridStationen.Enabled Then
                Call setDisplayColFilter(mnuShowPLCVar.Checked)
                Call setDisplayRowFilter(mnuShowPLCVar.Checked)
                Call setInfoText(LOCAL_TEXTID.MAX)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the info line from the text for msgId and appends the NO_REFRESH text when polling is
    ''' stopped. With the default texts, DATA_NOTFOUND and a stopped timer give "Keine
    ''' Konfigurationsdaten gefunden! / Keine Aktualisierung aktiv!".
    ''' </summary>
    Private Sub setInfoText(Optional ByVal msgId As LOCAL_TEXTID = LOCAL_TEXTID.MAX)
        Try
            Dim msgText As String = ""
            msgText = getResText(msgId)
            If Not tmrRefresh.Enabled Then
                If msgText.Length > 0 Then msgText &= " / "
                msgText &= getResText(LOCAL_TEXTID.NO_REFRESH)
            End If
            lblInfo.Text = msgText

        Catch
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Switches between the two view modes. Extended view shows all rows, allows insert and delete,
    ''' and stops polling. Normal view shows only rows whose AKTIV is True, blocks editing and
    ''' starts polling. So editing rows and polling are never on at the same time.
    ''' </summary>
    Private Sub setDisplayRowFilter(ByVal showAll As Boolean)
        Try
            If showAll Then
                dsStationen.Tables(0).DefaultView.RowFilter = Nothing
                cMnuDeleteRow.Enabled = True
                cMnuInsertRow.Enabled = True
                tmrRefresh.Stop()
            Else
                dsStationen.Tables(0).DefaultView.RowFilter = "AKTIV='True'"
                cMnuDeleteRow.Enabled = False
                cMnuInsertRow.Enabled = False
                tmrRefresh.Start()
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' For each display column with a matching data column, reads PLCVarType. Type 0 and columns
    ''' without the property (Nothing converts to 0) are left unchanged. Type 1 is shown only in
    ''' extended view. Types 1 and 2 get Cornsilk and are editable in extended view; otherwise they
    ''' are white and locked.
    ''' </summary>
    Private Sub setDisplayColFilter(ByVal superUsermode As Boolean)
        Try
            With gridStationen
                For Each disCol As C1DisplayColumn In .Splits(0).DisplayColumns
                    ' The line-number column has no data column, so the lookup returns Nothing and
                    ' the column is skipped.
                    If Not IsNothing(dsStationen.Tables(0).Columns(disCol.Name)) Then
                        Dim showFieldType As Integer = dsStationen.Tables(0).Columns(disCol.Name).ExtendedProperties("PLCVarType")
                        Select Case showFieldType
                            Case 2 'System info
                            Case 1 'invisible normal
                                disCol.Visible = superUsermode
                            Case 0 'always visible
                        End Select
                        If showFieldType = 1 OrElse showFieldType = 2 Then
                            If superUsermode Then
                                disCol.Style.BackColor2 = Color.Cornsilk
                            Else
                                disCol.Style.BackColor2 = Color.White
                            End If
                            disCol.Style.Locked = Not superUsermode
                            disCol.Locked = disCol.Style.Locked
                        End If
                    End If
                Next
            End With
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Order matters: polling starts before setInfoText so the info line reflects it, and the form
    ''' is shown last through cBase.showFrm after texts and menus are set.
    ''' </summary>
    Private Sub setMnuVisible()
        Call setLanguage()
        If Not mnuShowPLCVar.Checked Then tmrRefresh.Start()
        Call setInfoText(LOCAL_TEXTID.MAX)
        Call setAllEnabledMenuFields()
        If Not bFirstDisplayDone Then
            bFirstDisplayDone = True
            Me.WindowState = FormWindowState.Normal
        End If
        cBase.showFrm(Me, "")
    End Sub
    ''' <summary>
    ''' Admins get the load, scan, save and extended-view menus and the insert/delete context menu
    ''' on the grid; other users get none of them.
    ''' </summary>
    Private Sub setAllEnabledMenuFields()
        Try
            Dim enableAdminFct As Boolean = cBase.ConnBuilder.isAdmin
            mnuLoadConfig.Enabled = enableAdminFct
            mnuScanConfig.Enabled = enableAdminFct
            mnuSaveConfig.Enabled = enableAdminFct
            mnuShowPLCVar.Enabled = enableAdminFct
            If enableAdminFct Then
                gridStationen.ContextMenuStrip = cMnuEditTable
            Else
                gridStationen.ContextMenuStrip = Nothing
            End If
        Catch

        End Try
    End Sub
#End Region

#Region "Read / save / manage data"

#Region "Data changes - Config. scan - save etc."
    ''' <summary>
    ''' Asks the given question. On Yes it switches to extended view unless mnuScanConfig is
    ''' checked, which also stops polling before the table is rebuilt, then re-applies columns and
    ''' rows and returns True.
    ''' </summary>
    Private Function question_LoadConfiguration(ByVal msgId As LOCAL_TEXTID) As Boolean
        question_LoadConfiguration = False
        Try
            Dim retWert As DialogResult = modABTools.questionAndAnswer(cBase, getResText(msgId), Nothing, getResText(LOCAL_TEXTID.HEADER_MNU), Nothing, Nothing)
            If retWert = Windows.Forms.DialogResult.Yes Then
                If Not mnuScanConfig.Checked Then mnuShowPLCVar.Checked = True
                Call setColVisible()
                question_LoadConfiguration = True
            End If
        Catch

        End Try
    End Function

    ''' <summary>
    ''' The XPath comes from the PLCVar-Stationconfig setting: its last dot segment is uppercased
    ''' and prefixed with "//". The default "BAZ_StationConfig" gives "//BAZ_STATIONCONFIG". msgID 5
    ''' is DATA_NOTFOUND, so a file without matches shows that hint and initGrid is not called.
    ''' </summary>
    Private Sub loadMachineConfiguration(Optional ByVal withoutQuestion As Boolean = False)
        Try
            If withoutQuestion OrElse question_LoadConfiguration(LOCAL_TEXTID.QUEST_LOADCONFIG) Then
                Dim extPath As String = ""
                Dim varStrings() As String = getPlcVarArr(FormSettings.item(FRMRES_PLCSTATIONCONF), "", extPath)
                If Not IsNothing(varStrings) Then
                    Dim datReader As XmlNodeList = selectXMLNodes(aktAppPath & BAZSTATUS_STATIONEN_XML, extPath, 5)
                    If Not IsNothing(datReader) Then
                        Call initGrid(datReader)
                    End If
                End If
            End If
        Catch
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reads the configuration structure from the controller instead of the file; if nothing was
    ''' read or no row was built, it shows the DATA_NOTFOUND hint.
    ''' </summary>
    Private Sub scanMachineConfiguration()
        Try
            If question_LoadConfiguration(LOCAL_TEXTID.QUEST_SCANCONFIG) Then
                If Not getStationConfig(FormSettings.item(FRMRES_PLCSTATIONCONF)) Then
                    modABTools.ShowHintMsgBox(getResText(LOCAL_TEXTID.DATA_NOTFOUND), "", getResText(LOCAL_TEXTID.HEADER_MNU), Me, "$1000$", 20)
                End If
            End If
        Catch
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Saves a copy of the table so the grid data is not changed. The dataset is renamed to
    ''' dataentry and the table to the uppercased last segment of the configuration variable.
    ''' WriteXml then produces row elements with the name that loadMachineConfiguration selects.
    ''' Columns without PLCVarType, such as status columns added during polling, are removed first.
    ''' </summary>
    Private Sub saveMachineConfiguration()
        Try
            Dim retWert As DialogResult = modABTools.questionAndAnswer(cBase, getResText(LOCAL_TEXTID.QUEST_SAVECONFIG), Nothing, getResText(LOCAL_TEXTID.HEADER_MNU), Nothing, Nothing)
            If retWert = Windows.Forms.DialogResult.Yes Then
                Dim dsReadMachine As System.Data.DataSet = New System.Data.DataSet
                Dim varStrings() As String = getPlcVarArr(FormSettings.item(FRMRES_PLCSTATIONCONF), "")
                If Not IsNothing(varStrings) Then
                    dsReadMachine = dsStationen.Copy()
                    dsReadMachine.DataSetName = "dataentry"
                    Dim tblMachine As DataTable = dsReadMachine.Tables(0)
                    tblMachine.TableName = varStrings(UBound(varStrings))
                    Dim colIdx = 0
                    ' RemoveAt shifts the following columns down, so the index advances only when
                    ' a column is kept. For example, [IDENT, X, AKTIV] with X untagged: keep 0,
                    ' remove X, then AKTIV now at 1 is kept and the loop ends at count 2.
                    Do
                        If tblMachine.Columns(colIdx).ExtendedProperties("PLCVarType") Is Nothing Then
                            tblMachine.Columns.RemoveAt(colIdx)
                        Else
                            colIdx += 1
                        End If
                    Loop While colIdx <> tblMachine.Columns.Count
                    ' cPLCCom adds its index attribute to the rows before the file is written.
                    cPLCCom.AddIndexAttributToDataTable(dsReadMachine, tblMachine.TableName, 1)
                    tblMachine.WriteXml(aktAppPath & BAZSTATUS_STATIONEN_XML)
                    tblMachine = Nothing
                End If
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR))
        End Try
    End Sub
    ''' <summary>
    ''' Called by each initGrid after rebinding. It attaches a new clsGridRes to the grid and then
    ''' re-applies the color schema.
    ''' </summary>
    Private Sub saveGridResourcen()
        Try
            resG = New clsGridRes(ResF, Me, gridStationen, FRMRESFKEYS_MAIN, "Solvaren", True, True)
            Grid_SetToColorSchema(gridStationen, colorSchemaData, False, "", 0, False, "", 0)
        Catch

        End Try
    End Sub
#End Region

#Region "Analyse PLC Var"

    ''' <summary>
    ''' Prefix plus description without spaces; empty if either one is empty. For example, prefix
    ''' "P_ABL_" and "Station 3" give "P_ABL_Station3".
    ''' </summary>
    Private Function getPlcVarName(ByVal bez As String) As String
        getPlcVarName = ""
        Try
            Dim genVarName As String = FormSettings.item(FRMRES_GENVARNAME).Trim
            If genVarName.Length <> 0 AndAlso bez.Length <> 0 Then
                getPlcVarName = genVarName & bez.Replace(" ", "")
            End If
        Catch
            'do nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends plcSubVar directly and splits on '.'. Element 0 is replaced by the full name and the
    ''' last element is uppercased. For example, "St1" with ".Status" gives ["St1.Status", "STATUS"]
    ''' and xmlPath "//STATUS". Without a dot the single element is both, so it ends up uppercased.
    ''' xmlPath is set only when the caller passes a non-Nothing string.
    ''' </summary>
    Private Function getPlcVarArr(ByVal plcVar As String, ByVal plcSubVar As String, Optional ByRef xmlPath As String = Nothing) As String()
        getPlcVarArr = Nothing
        Try
            Dim varStrings() As String = {""}
            If plcSubVar.Length > 0 Then plcVar &= plcSubVar
            varStrings = plcVar.Substring(0).Split(CChar("."))
            If varStrings.Count > 0 Then
                varStrings(0) = plcVar
                varStrings(varStrings.Count - 1) = varStrings(varStrings.Count - 1).ToUpper
                If Not xmlPath Is Nothing Then
                    xmlPath = "//" & varStrings(varStrings.Count - 1)
                End If
                getPlcVarArr = varStrings
            End If
        Catch
            'do nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole configuration structure into a temporary file in the XML folder, selects the
    ''' row nodes and rebuilds the grid. It returns True only when initGrid reports that at least
    ''' one row was read.
    ''' </summary>
    Private Function getStationConfig(ByVal plcVar As String) As Boolean
        getStationConfig = False
        Try
            Dim xmlStationPath As String = ""
            Dim xmlReadPath As String = ""
            Dim varStrings() As String = getPlcVarArr(plcVar, "", xmlStationPath)
            If Not IsNothing(varStrings) Then
                xmlReadPath = aktAppPath & "\XML\~tmpMachineStationConfig.xml"
                If cPLCCom.ReadStructDataFromPLCToFile(varStrings(0), varStrings(varStrings.Count - 1), xmlReadPath) Then
                    Dim datReader As XmlNodeList = selectXMLNodes(xmlReadPath, xmlStationPath, 5)
                    If Not IsNothing(datReader) Then
                        getStationConfig = initGrid(datReader)
                    End If
                End If
            End If
        Catch
            'do nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads one station's status structure into its own temporary file named after the variable,
    ''' then merges the first matching node into row rowIndex of Tables(0). No msgID is passed, so
    ''' polling never opens dialogs.
    ''' </summary>
    Private Function getStationState(ByVal plcVar As String, ByVal plcSubVar As String, ByVal rowIndex As Integer) As Boolean
        getStationState = False
        Try
            Dim xmlReadPath As String = ""
            Dim xmlStationPath As String = ""
            Dim varStrings() As String = getPlcVarArr(plcVar, plcSubVar, xmlStationPath)
            If varStrings.Count > 0 Then
                ' The file name uses varStrings(0), so each station gets its own file.
                xmlReadPath = aktAppPath & "\XML\~" & varStrings(0) & ".xml"
                If cPLCCom.ReadStructDataFromPLCToFile(varStrings(0), varStrings(varStrings.Count - 1), xmlReadPath) Then
                    Dim datReader As XmlNode = selectXMLNode(xmlReadPath, xmlStationPath)
                    If Not IsNothing(datReader) Then
                        getStationState = readStationStateData(datReader, rowIndex)
                    End If
                End If
            End If
        Catch

        End Try
    End Function

#End Region
#End Region

#Region "Grid handling"
    ''' <summary>
    ''' Falls back to "BAZStatusResMsgID: " plus the number if the resource lookup throws.
    ''' </summary>
    Private Function getResText(ByVal resTextID As Integer, Optional ByVal killPlural As String = Nothing) As String
        Try
            getResText = MyResource_GetText(cBase, Local_Text, resTextID, killPlural, Me.Text)
        Catch
            getResText = FRMRES_NAME & "ResMsgID: " & CStr(resTextID) & " "
        End Try
    End Function
    ''' <summary>
    ''' Full rebuild from XML nodes. It disables the grid (the timer and view toggle skip it
    ''' meanwhile), replaces dsStationen, reads the rows, binds the IDENT-sorted view, puts the
    ''' line-number column first, sets alignment and locks, and re-enables the grid. It returns the
    ''' result of readStationConfigData.
    ''' </summary>
    Private Function initGrid(ByVal xmlNodes As XmlNodeList, Optional ByVal readMode As Integer = 0, Optional ByVal fullpath As String = "") As Boolean
        initGrid = False
        Try
            Dim disCol As C1DisplayColumn
            If Not resG Is Nothing Then
                resG.close()
                resG = Nothing
            End If
            With gridStationen
                .Enabled = False
                .DataSource = Nothing
                If Not dsStationen Is Nothing Then
                    dsStationen.Clear()
                End If
                dsStationen = New System.Data.DataSet
                Dim readBaseMach = readMode
                initGrid = readStationConfigData(xmlNodes)
                ' If no structure was read, no table was added, so this line throws; the outer
                ' handler shows the message and the grid stays disabled and unbound.
                dsStationen.Tables(0).DefaultView.Sort = "IDENT ASC"
                .DataSource = dsStationen.Tables(0).DefaultView
                .DataMember = "AnlageStationen"
                .Rebind(False)
                .Caption = getResText(LOCAL_TEXTID.HEADER_MNU)
                Try
                    ' The shared rowLNr column is inserted and its display column moved to the
                    ' first position, so the line number comes before the data columns.
                    .Columns.Insert(0, rowLNr)
                    rowLNr.Caption = "#LNo."
                    rowLNr.Tag = "#LNo"
                    disCol = .Splits(0).DisplayColumns.Item("#LNo.")
                    .Splits(0).DisplayColumns.RemoveAt(.Splits(0).DisplayColumns.IndexOf(disCol))
                    .Splits(0).DisplayColumns.Insert(0, disCol)
                    disCol.Visible = True
                    disCol.Locked = True
                    .Rebind(True)
                    Call saveGridResourcen()
                    Grid_LockedSettings(gridStationen, False, False, True, stationMultiSelect, False, 0)

                    For Each disCol In gridStationen.Splits(0).DisplayColumns
                        ' Alignment is chosen from the first row's text: numeric text such as
                        ' IDENT "3" aligns right, the AKTIV column centers, everything else aligns
                        ' left.
                        If IsNumeric(gridStationen.Columns(disCol.DataColumn.DataField).CellText(0)) Then
                            disCol.Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
                        ElseIf disCol.DataColumn.DataField.ToUpper = "AKTIV" Then
                            disCol.Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
                        Else
                            disCol.Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near
                        End If
                        disCol.Style.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
                        ' Every column is locked here; setDisplayColFilter afterwards unlocks the
                        ' type 1 and 2 columns in extended view, so it must come after this loop.
                        disCol.Style.Locked = True
                    Next
                    Call setDisplayColFilter(mnuShowPLCVar.Checked)

                    .Enabled = True

                Catch
                    'do nothing
                End Try
            End With
        Catch ex As Exception
            cBase.msgBoxComm(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Rebinds the existing dsStationen without reading anything. readStationStateData calls it
    ''' after adding status columns so that they appear in the grid.
    ''' </summary>
    Private Function initGrid() As Boolean
        initGrid = False
        Try
            Dim disCol As C1DisplayColumn
            If Not resG Is Nothing Then
                resG.close()
                resG = Nothing
            End If
            With gridStationen
                .Enabled = False
                .DataSource = Nothing
                .DataSource = dsStationen.Tables(0).DefaultView
                .DataMember = "AnlageStationen"
                .Caption = getResText(LOCAL_TEXTID.HEADER_MNU)
                Try
                    .Columns.Insert(0, rowLNr)
                    rowLNr.Caption = "#LNo."
                    rowLNr.Tag = "#LNo"
                    disCol = .Splits(0).DisplayColumns.Item("#LNo.")
                    .Splits(0).DisplayColumns.RemoveAt(.Splits(0).DisplayColumns.IndexOf(disCol))
                    .Splits(0).DisplayColumns.Insert(0, disCol)
                    disCol.Visible = True
                    disCol.Locked = True
                    .Rebind(True)
                    Call saveGridResourcen()
                    Grid_LockedSettings(gridStationen, False, False, True, stationMultiSelect, False, 0)

                    For Each disCol In gridStationen.Splits(0).DisplayColumns
                        If IsNumeric(gridStationen.Columns(disCol.DataColumn.DataField).CellText(0)) Then
                            disCol.Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
                        ElseIf disCol.DataColumn.DataField.ToUpper = "AKTIV" Then
                            disCol.Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
                        Else
                            disCol.Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near
                        End If
                        disCol.Style.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
                        disCol.Style.Locked = True
                    Next
                    Call setDisplayColFilter(mnuShowPLCVar.Checked)

                    .Enabled = True

                Catch
                    'do nothing
                End Try
            End With
        Catch ex As Exception
            cBase.msgBoxComm(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Each XML node gives at most one row: its first element is taken as the structure name, and
    ''' the child elements are read until the reader returns to that name. Columns are created on
    ''' first sight: IDENT Int32 (0) plus PLCMODULNAME, AKTIV Boolean (False), and all others String
    ''' (""). BEZEICHNUNG gets PLCVarType 2, all others 1. Returns True if the table was added.
    ''' </summary>
    Private Function readStationConfigData(ByVal xmlNodes As XmlNodeList) As Boolean
        Dim nodeReader As XmlNodeReader = Nothing
        Dim datStructName As String
        Dim datVarName As String
        Dim dtCol As Object
        Dim structInitOk As Boolean = False
        readStationConfigData = False
        Dim dtStructValues As DataTable = New DataTable()
        Dim drRow As System.Data.DataRow
        Try
            Try
                Dim xmlIdx As Integer
                For xmlIdx = 0 To xmlNodes.Count - 1
                    nodeReader = New XmlNodeReader(xmlNodes(xmlIdx))
                    With nodeReader
                        structInitOk = False
                        ' structInitOk becomes True with the first stored value, so the outer loop
                        ' stops after one structure per node.
                        Do While .Read() AndAlso Not structInitOk
                            If .NodeType = XmlNodeType.Element Then
                                datStructName = .Name.ToUpper
                                .Read()
                                drRow = dtStructValues.NewRow
                                Do
                                    If .NodeType = XmlNodeType.Element Then
                                        datVarName = .Name.ToUpper
                                        Try
                                            ' Columns(name) returns Nothing for an unknown column,
                                            ' so GetType throws and the Catch creates it; Finally
                                            ' stores the value in both cases.
                                            dtCol = dtStructValues.Columns(datVarName).GetType
                                        Catch
                                            If datVarName = "IDENT" Then
                                                dtStructValues.Columns.Add(datVarName, Type.GetType("System.Int32"))
                                                dtStructValues.Columns(datVarName).ExtendedProperties.Add("PLCVarType", 1)
                                                dtStructValues.Columns(datVarName).DefaultValue = 0
                                                Try
                                                    ' Makes sure PLCMODULNAME exists next to IDENT, so
                                                    ' the empty-name fill below always has a column.
                                                    dtCol = dtStructValues.Columns("PLCMODULNAME").GetType
                                                Catch vEx As Exception
                                                    dtStructValues.Columns.Add("PLCMODULNAME", Type.GetType("System.String"))
                                                    dtStructValues.Columns("PLCMODULNAME").ExtendedProperties.Add("PLCVarType", 1)
                                                    dtStructValues.Columns("PLCMODULNAME").DefaultValue = ""
                                                End Try
                                            ElseIf datVarName = "AKTIV" Then
                                                dtStructValues.Columns.Add(datVarName, Type.GetType("System.Boolean"))
                                                dtStructValues.Columns(datVarName).ExtendedProperties.Add("PLCVarType", 1)
                                                dtStructValues.Columns(datVarName).DefaultValue = False
                                            Else
                                                dtStructValues.Columns.Add(datVarName, Type.GetType("System.String"))
                                                If datVarName = "BEZEICHNUNG" Then
                                                    dtStructValues.Columns(datVarName).ExtendedProperties.Add("PLCVarType", 2)
                                                Else
                                                    dtStructValues.Columns(datVarName).ExtendedProperties.Add("PLCVarType", 1)
                                                End If
                                                dtStructValues.Columns(datVarName).DefaultValue = ""
                                            End If
                                        Finally
                                            If datVarName = "IDENT" Then
                                                ' The ReadElementContentAs calls move the reader
                                                ' past the element, which is why only non-element
                                                ' nodes call Read.
                                                drRow(datVarName) = .ReadElementContentAsInt
                                            ElseIf datVarName = "AKTIV" Then
                                                drRow(datVarName) = CBool(.ReadElementContentAsString)
                                            Else
                                                drRow(datVarName) = .ReadElementContentAsString
                                            End If
                                            structInitOk = True
                                        End Try
                                    Else
                                        .Read()
                                    End If
                                Loop While .Name.ToUpper <> datStructName
                                If structInitOk Then
                                    ' A station without a module name gets one built from its
                                    ' description, e.g. prefix plus "Station3".
                                    If drRow("PLCMODULNAME").ToString.Length = 0 Then
                                        drRow("PLCMODULNAME") = getPlcVarName(drRow("BEZEICHNUNG").ToString)
                                    End If
                                    dtStructValues.Rows.Add(drRow)
                                End If
                            End If
                        Loop
                    End With
                Next
                ' The flag reflects the last node, so the table is added only if that node
                ' produced a row.
                If structInitOk Then dsStationen.Tables.Add(dtStructValues)
            Catch ex As Exception
                Call cBase.msgBoxComm(ex, "AST:30")
            Finally
                If Not IsNothing(nodeReader) Then nodeReader.Close()
            End Try
            readStationConfigData = structInitOk
        Catch ex As Exception
            'do nothing
        End Try
    End Function
    ''' <summary>
    ''' Merges one status structure into row rowIndex. Element names are used as column names
    ''' unchanged (not uppercased), and values are stored as strings. Unknown names become String
    ''' columns without PLCVarType, so they stay visible and saveMachineConfiguration drops them.
    ''' Returns True once one structure was processed.
    ''' </summary>
    Private Function readStationStateData(ByVal xmlNode As XmlNode, ByVal rowIndex As Integer) As Boolean
        Dim nodeReader As XmlNodeReader = Nothing
        Dim datRowName As String
        Dim datColName As String
        Dim tblAdd As Boolean
        Dim tblStrValue As String = ""
        Dim dsDataInitOk As Boolean = False
        readStationStateData = False


        Try

            Try
                nodeReader = New XmlNodeReader(xmlNode)
                With nodeReader
                    dsDataInitOk = False
                    Do While .Read() AndAlso Not dsDataInitOk
                        If .NodeType = XmlNodeType.Element Then
                            datRowName = .Name.ToUpper
                            .Read()
                            Do
                                If .NodeType = XmlNodeType.Element Then
                                    datColName = .Name
                                    Try
                                        ' Same probe as in readStationConfigData: a missing column
                                        ' throws, and the Catch adds it and reads the value.
                                        Dim dtCol As Object = dsStationen.Tables(0).Columns(datColName).GetType
                                        tblStrValue = .ReadElementContentAsString
                                    Catch
                                        dsStationen.Tables(0).Columns.Add(datColName, Type.GetType("System.String"))
                                        tblStrValue = .ReadElementContentAsString
                                        tblAdd = True
                                    Finally
                                        ' "#L" becomes LF and then "#N" becomes CRLF; for example
                                        ' "A#NB" is stored as A, CRLF, B.
                                        tblStrValue = tblStrValue.Replace("#L", vbLf)
                                        dsStationen.Tables(0).Rows(rowIndex).Item(datColName) = tblStrValue.Replace("#N", vbCrLf)
                                    End Try
                                Else
                                    .Read()
                                End If
                            Loop While .Name.ToUpper <> datRowName
                            ' Rebinds the grid only when this call added a column, so ordinary
                            ' polls only need a Refresh.
                            If tblAdd Then initGrid()
                            dsDataInitOk = True
                        End If
                    Loop
                End With
            Catch
                'do nothing
            Finally
                If Not IsNothing(nodeReader) Then nodeReader.Close()
            End Try
            readStationStateData = dsDataInitOk
        Catch

        End Try
    End Function

    ''' <summary>
    ''' XmlResolver is Nothing, so external references in the file are not resolved while loading.
    ''' With msgID &gt;= 0, no match shows the hint and returns Nothing, which callers test for;
    ''' load or XPath errors return Nothing and show a message only when msgID is given.
    ''' </summary>
    Private Function selectXMLNodes(ByVal fullPath As String, ByVal xPath As String, Optional ByVal msgID As Integer = -1) As XmlNodeList
        Try
            Dim xmlDoc As XmlDocument = New XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(fullPath)
            Dim xmlNodes As XmlNodeList = xmlDoc.SelectNodes(xPath)
            If msgID >= 0 AndAlso (IsNothing(xmlNodes) OrElse xmlNodes.Count = 0) Then
                modABTools.ShowHintMsgBox(getResText(msgID), Nothing, getResText(LOCAL_TEXTID.HEADER_MNU), Me, "$1000$", 20)
                xmlNodes = Nothing
            End If
            selectXMLNodes = xmlNodes
        Catch ex As Exception
            If msgID >= 0 Then cBase.msgBoxComm(getResText(LOCAL_TEXTID.HEADER_MNU) & vbCrLf & vbCrLf & getResText(msgID))

            selectXMLNodes = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Single-node version of selectXMLNodes; SelectSingleNode already gives Nothing when nothing
    ''' matches.
    ''' </summary>
    Private Function selectXMLNode(ByVal fullPath As String, ByVal xPath As String, Optional ByVal msgID As Integer = -1) As XmlNode
        Try
            Dim xmlDoc As XmlDocument = New XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(fullPath)
            Dim xmlNode As XmlNode = xmlDoc.SelectSingleNode(xPath)
            If msgID >= 0 AndAlso IsNothing(xmlNode) Then
                modABTools.ShowHintMsgBox(getResText(msgID), Nothing, getResText(LOCAL_TEXTID.HEADER_MNU), Me, "$1000$", 20)
            End If
            selectXMLNode = xmlNode
        Catch ex As Exception
            If msgID >= 0 Then cBase.msgBoxComm(getResText(LOCAL_TEXTID.HEADER_MNU) & vbCrLf & vbCrLf & getResText(msgID))
            selectXMLNode = Nothing
        End Try
    End Function
#End Region

#Region "Function call"
    ''' <summary>
    ''' funcData takes precedence over funcPath. The text is split on any of ; , - # ~ and the first
    ''' two parts become function number and parameter, so "3;7" calls function 3 with 7 for every
    ''' selected row that is active and has a module name. A non-numeric part makes CInt throw,
    ''' which ends the call.
    ''' </summary>
    Private Sub callStationFunction(ByVal funcPath As String, ByVal funcData As String)
        If gridStationen.SelectedRows.Count > 0 Then
            Dim actFunction As String = ""
            Dim splitSign As Char() = {";"c, ","c, "-"c, "#"c, "~"c}
            If Not funcPath Is Nothing AndAlso funcPath.Trim.Length > 0 Then actFunction = funcPath.Trim
            If Not funcData Is Nothing AndAlso funcData.Trim.Length > 0 Then actFunction = funcData.Trim

            If actFunction.Length > 0 Then
                Try
                    Dim actVars() As String = actFunction.Split(splitSign)
                    If actVars.Count > 1 Then
                        Dim actSelPLCVar As String = ""
                        If gridStationen.SelectedRows.Count <> 0 Then
                            Try
                                For Each rownr As Integer In gridStationen.SelectedRows
                                    actSelPLCVar = gridStationen.Columns("PLCMODULNAME").CellText(rownr)
                                    If CBool(gridStationen.Columns("Aktiv").CellText(rownr)) AndAlso actSelPLCVar.Length > 0 Then
                                        callStationFunctionOnPLC(actSelPLCVar, CInt(actVars(0)), CInt(actVars(1)))
                                    End If
                                Next
                            Catch

                            End Try
                        End If
                    End If
                Catch
                    'do nothing
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes only when a module name exists and funcNo &gt; 0. The target is the module name plus
    ''' the StatusVarToPLC setting, written as a DBFunc/Data0 fragment at "/dataentry".
    ''' </summary>
    Private Sub callStationFunctionOnPLC(ByVal plcVar As String, ByVal funcNo As Integer, ByVal funcParam As Integer)
        Try
            If plcVar.Length > 0 AndAlso funcNo > 0 Then
                Dim varStrings() As String = getPlcVarArr(plcVar, FormSettings.item(FRMRES_PLCSTATUSVAR_HMI))
                cPLCCom.WriteStructDataToPLC(varStrings(0), cVBStatus.GetXMLDataSrvFuncString(funcNo, funcParam), "/dataentry", False)
            End If
        Catch
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes control flag bit 0 for the polled station. It is 1 when that view row is among the
    ''' selected rows or, with no selection, is the current row; otherwise 0. The tick calls this
    ''' after each successful poll, so the flag is refreshed for each active station in turn.
    ''' </summary>
    Private Sub writeVBStatusInformation(ByVal plcVar As String, ByVal actRow As Integer)
        Try
            Dim serverHasControl As Integer = 0
            Dim varStrings() As String = getPlcVarArr(plcVar, FormSettings.item(FRMRES_PLCSTATUSVAR_HMI))
            If gridStationen.SelectedRows.Count <> 0 Then
                Try
                    For Each rownr As Integer In gridStationen.SelectedRows
                        If rownr = actRow Then
                            serverHasControl = 1
                            Exit For
                        End If
                    Next
                Catch

                End Try
            Else
                If gridStationen.Row = actRow Then
                    serverHasControl = 1
                End If
            End If
            cPLCCom.WriteStructDataToPLC(varStrings(0), cVBStatus.GetXMLDataSrvVBStatusString(0, serverHasControl), "/dataentry", False)

        Catch
            'do nothing
        End Try
    End Sub
#End Region

End Class
