' Edits label print formats that are stored as XML files in the application's SYSTEM\LABELFORMAT
' folder, and sends format requests to a controller variable. A grid lists the prefixed XML files
' in that folder. Picking a row loads the file into the editor fields. Saving rebuilds XML from
' those fields through the nested request class, writes the file and then asks the controller to
' reload. Test print and download build the same request with a function flag and write it through
' cPLCCom. Imports pull format text from production XML files, line-based files, plain text or an
' .mdb table. aktFilename and flagDataHasChanged are shared state, and most actions call
' checkDataChange first so unsaved edits can be stored before they are replaced.
Imports ProjNetMain
Imports projStyleIcons

Friend Class frmPrintformat

#Region "Klassendefinition"
    ''' <summary>
    ''' Holds one label format request and turns it into two XML shapes: a file form that carries
    ''' DisplayText, and a controller form that carries an iFunctionCall flag instead. The form
    ''' keeps one long-lived instance, cLabelReq, for controller writes. getXMLStringForFile creates
    ''' a short-lived instance for each save.
    ''' </summary>
    Public Class clsLabelReq
        ''' <summary>
        ''' These element names are shared by both serializers and by loadFormatDataFile, which
        ''' matches them in lower case ("labelformat", "ident", "typ", "style", "text",
        ''' "displaytext", "comment"). Renaming one changes the file format, and files already
        ''' stored would no longer load that field.
        ''' </summary>
        Const SE_LABELMAIN As String = "LabelFormat"
        Const SE_LABELID As String = "Ident"
        Const SE_LABELFORMAT_TXT As String = "Text"
        Const SE_LABELFORMAT_TYP As String = "Typ"
        Const SE_LABELSTYLE As String = "Style"
        Const SE_LABELCOMMENT As String = "Comment"
        Const SE_LABELDISPLAY_TXT As String = "DisplayText"
        Const SE_LABELFUNC As String = "iFunctionCall"

        Public LabelFormatTxt As String
        Public LabelFormatTyp As String
        ''' <summary>
        ''' Index of the style combo box: 0 to 3 in the order that setDropDownFields builds, or -1
        ''' when nothing is selected.
        ''' </summary>
        Public LabelStyle As Integer
        Public LabelIdent As Integer
        Public LabelComment As String
        Public LabelDisplayTxt As String
        ''' <summary>
        ''' Set only by GetXMLDataSrvFuncString, to "/dataentry/LabelFormat".
        ''' callPLC_LabelformatFunction reads it in the same statement that builds the string. VB
        ''' evaluates arguments left to right, so it is already set when it is read.
        ''' </summary>
        Public xmlPath As String
        ''' <summary>
        ''' Name of the controller variable that WriteStructDataToPLC writes. It defaults to
        ''' ".LabelFormat" and is updated in formSettings_SettingsSaved when the setting changes.
        ''' </summary>
        Public plcVarName As String

        ''' <summary>
        ''' Starts with ident 0, style 0 and empty texts; only the controller variable name comes
        ''' from the caller. File requests pass ".tmp" because they are never written to the
        ''' controller.
        ''' </summary>
        Public Sub New(plc_VarName As String)

            LabelIdent = 0
            LabelFormatTxt = ""
            LabelFormatTyp = ""
            LabelStyle = 0
            LabelComment = ""
            LabelDisplayTxt = ""
            plcVarName = plc_VarName
        End Sub

        ''' <summary>
        ''' File form of the request: it carries DisplayText, the raw editor text, but no function
        ''' code. Returns "" on any exception.
        ''' </summary>
        Public Function GetXMLDataSrvFileString() As String
            Try
                GetXMLDataSrvFileString = ""
                ' The text fields are wrapped in CDATA, so format text containing "<" or "&" is
                ' stored as typed. Ident and style are written as bare numbers.
                GetXMLDataSrvFileString += "<dataentry>" + vbCrLf
                GetXMLDataSrvFileString += "<" + SE_LABELMAIN + ">" + vbCrLf
                GetXMLDataSrvFileString += "<" + SE_LABELID + ">" & LabelIdent & "</" + SE_LABELID + ">" + vbCrLf
                GetXMLDataSrvFileString += "<" + SE_LABELSTYLE + ">" & LabelStyle & "</" + SE_LABELSTYLE + ">" + vbCrLf
                GetXMLDataSrvFileString += "<" + SE_LABELFORMAT_TYP + "><![CDATA[" + LabelFormatTyp + "]]></" + SE_LABELFORMAT_TYP + ">" + vbCrLf
                GetXMLDataSrvFileString += "<" + SE_LABELFORMAT_TXT + "><![CDATA[" + LabelFormatTxt + "]]></" + SE_LABELFORMAT_TXT + ">" + vbCrLf

                GetXMLDataSrvFileString += "<" + SE_LABELDISPLAY_TXT + "><![CDATA[" + LabelDisplayTxt + "]]></" + SE_LABELDISPLAY_TXT + ">" + vbCrLf
                GetXMLDataSrvFileString += "<" + SE_LABELCOMMENT + "><![CDATA[" + LabelComment + "]]></" + SE_LABELCOMMENT + ">" + vbCrLf
                GetXMLDataSrvFileString += "</" + SE_LABELMAIN + ">" + vbCrLf
                GetXMLDataSrvFileString += "</dataentry>" + vbCrLf
            Catch ex As Exception
                GetXMLDataSrvFileString = ""
            End Try
        End Function
        ''' <summary>
        ''' Builds the controller form and derives iFunctionCall from switches in functionCall: "/T"
        ''' adds 1, "/D" adds 2 and "/R" adds 4. "/A" replaces the sum with 255, and "/P:" then adds
        ''' the number after it. Examples: "/T" gives 1; "/T/P:16" gives 1+16=17; "/P:8/D" gives 2
        ''' and then Val("8/D")=8, so 10. InStr compares case-sensitively here, so the caller
        ''' upper-cases the switches. Returns "" on any exception.
        ''' </summary>
        Public Function GetXMLDataSrvFuncString(functionCall As String) As String
            Try
                Dim flagval As Integer


                flagval = 0
                If InStr(functionCall, "/T") <> 0 Then
                    flagval += 1
                End If
                If InStr(functionCall, "/D") <> 0 Then
                    flagval += 2
                End If
                If InStr(functionCall, "/R") <> 0 Then
                    flagval += 4
                End If
                If InStr(functionCall, "/A") <> 0 Then
                    flagval = 255
                End If
                If InStr(functionCall, "/P:") <> 0 Then
                    ' Val reads digits only until the first non-numeric character, so any text
                    ' after the number is ignored.
                    flagval += Val(Mid(functionCall, InStr(functionCall, "/P:") + 3))
                End If

                GetXMLDataSrvFuncString = ""
                GetXMLDataSrvFuncString += "<dataentry>" + vbCrLf
                GetXMLDataSrvFuncString += "<" + SE_LABELMAIN + ">" + vbCrLf
                GetXMLDataSrvFuncString += "<" + SE_LABELID + ">" & LabelIdent & "</" + SE_LABELID + ">" + vbCrLf
                GetXMLDataSrvFuncString += "<" + SE_LABELSTYLE + ">" & LabelStyle & "</" + SE_LABELSTYLE + ">" + vbCrLf
                GetXMLDataSrvFuncString += "<" + SE_LABELFORMAT_TYP + "><![CDATA[" + LabelFormatTyp + "]]></" + SE_LABELFORMAT_TYP + ">" + vbCrLf
                GetXMLDataSrvFuncString += "<" + SE_LABELFORMAT_TXT + "><![CDATA[" + LabelFormatTxt + "]]></" + SE_LABELFORMAT_TXT + ">" + vbCrLf
                ' Unlike the file form, DisplayText is left out here and iFunctionCall follows
                ' Comment.
                GetXMLDataSrvFuncString += "<" + SE_LABELCOMMENT + "><![CDATA[" + LabelComment + "]]></" + SE_LABELCOMMENT + ">" + vbCrLf
                GetXMLDataSrvFuncString += "<" + SE_LABELFUNC + ">" & flagval & "</" + SE_LABELFUNC + ">" + vbCrLf
                GetXMLDataSrvFuncString += "</" + SE_LABELMAIN + ">" + vbCrLf
                GetXMLDataSrvFuncString += "</dataentry>" + vbCrLf
                ' The element path passed to the controller write together with the XML string.
                xmlPath = "/dataentry" + "/" + SE_LABELMAIN
            Catch ex As Exception
                GetXMLDataSrvFuncString = ""
            End Try
        End Function

    End Class

#End Region

#Region "frmShow Declarations"
    Private Const FRM_VERSION As String = "1.0.0.4"
    '
    Private cBase As clsAppData
    ''' <summary>
    ''' WithEvents lets the settings objects raise SettingsSaved and ResF raise errLine, evUserFkt
    ''' and refreshForm into the handlers below.
    ''' </summary>
    Private WithEvents FormSettings As clsMySettings
    Private WithEvents ProjSettings As clsMySettings
    Private WithEvents ResF As clsFormRes

    ''' <summary>
    ''' Root folder for the label folder. LBLFORMAT_DATAFOLDER starts with a backslash, so this path
    ''' is joined without a trailing one.
    ''' </summary>
    Private aktAppPath As String = ""
    ''' <summary>
    ''' File name without folder of the format shown in the editor. "" means a new, unsaved format,
    ''' and it forces the save dialog.
    ''' </summary>
    Private aktFilename As String = ""
    Private aktColSize() As String
    Private aktSortingColumn As Integer


    ''' <summary>
    ''' One connection object for the form's whole life; CloseForm closes it.
    ''' </summary>
    Private cPLCCom As New clsCommWithPLC("")
    Private cLabelReq As clsLabelReq
    Private bApplRunOnMachine As Boolean
    ''' <summary>
    ''' Stays false until setMnuVisible first shows the form. setBeckhoffStyle uses it to load the
    ''' help icon on that first display.
    ''' </summary>
    Private bFirstDisplayDone As Boolean
    ''' <summary>
    ''' File name prefix, "#FMT_" by default. It is the file list filter, the default save name, and
    ''' the prefix that importFormatDataFile adds to imported names.
    ''' </summary>
    Private sFormatfilePREcode As String
    ''' <summary>
    ''' Comment marker, "REM" by default. getFormatStrFromDisplayStr strips it from each line, and
    ''' imports write it in front of section header lines.
    ''' </summary>
    Private sFormatRemark As String


    ''' <summary>
    ''' True after the ident, type or format text changes while the format text is non-empty.
    ''' Loading, saving and resetting clear it. checkDataChange asks the user only when it is set.
    ''' </summary>
    Private flagDataHasChanged As Boolean
    Private flag_LockSizing As Boolean
    Private flag_BeckhoffStyle As Boolean

    Private colorSchemaData As clsColorSchema
    Private frmSchemaName As String

    ''' <summary>
    ''' Created in initFileList and bound to the grid through its DefaultView; fillFormatFileList
    ''' clears and refills it.
    ''' </summary>
    Private dtFileList As DataTable
#End Region

    ''' <summary>
    ''' Has a leading and a trailing backslash, so aktAppPath + folder + file name gives a full
    ''' path.
    ''' </summary>
    Private Const LBLFORMAT_DATAFOLDER As String = "\SYSTEM\LABELFORMAT\"
    Private Const DEF_PLCVARNAME As String = ".LabelFormat"

    ''' <summary>
    ''' Used as the resource name, settings section, grid display module, color schema key and data
    ''' table name.
    ''' </summary>
    Private Const FRMRES_NAME As String = "LabelFormat"
    Private Const FRMRES_LBLFILE_PRE As String = "Formatfile-PREcode"
    Private Const FRMRES_LBL_REMARK As String = "Formatdata-Remark"
    Private Const FRMRES_PLCREQVAR As String = "PLCStructureNameLabelFormat"
    '
    Private Const FRMRES_DISPLSCHEMA As String = "DisplColorSchema"
    Private Const FRMRES_GRIDFONTSIZE As String = "GridFontSize"

    ''' <summary>
    ''' MAIN and LOC have the same value, so the first Case in resF_evUserFkt covers both groups in
    ''' one test.
    ''' </summary>
    Private Const FRMRESFKEYS_MAIN As String = "LabelFormat"
    Private Const FRMRESFKEY_SHOW As String = "Show"

    Private Const FRMRESFKEYS_LOC As String = "LabelFormat"
    Private Const LOCFRMRESFKEY_SAVE As String = "Save"
    Private Const LOCFRMRESFKEY_REFRESHFRM As String = "RefreshForm"
    Private Const LOCFRMRESFKEY_FUNC As String = "FunctionCall"
    Private Const LOCFRMRESFKEY_EXIT As String = "Exit"

    ''' <summary>
    ''' Indexes into Local_Text; the enum order must match the array order. MAX is 26, the index of
    ''' the trailing empty string.
    ''' </summary>
    Public Enum LOCAL_TEXTID
        HEADER_MSG = 0
        LVCOLFILE = 1
        LVCOLCREATE = 2
        LVHEADERTXT = 3
        LBLIDENT = 4
        LBLSTYLE = 5
        LBLTYPE = 6
        LBLCOMMENT = 7
        DONE_SAVE = 8
        QUEST_DEL = 9
        QUEST_SAVECHANGE = 10
        SEL_CHGDATASAVE = 11
        SEL_CHGDATACANCEL = 12
        LAST_STORED = 13
        LAST_DOWNLOADED = 14
        HINT_WRONGDATA = 15
        HINT_NODATA = 16
        GET_PIECENO = 17
        FLD_JOBNAME = 18
        FLD_PIECENO = 19
        DONE_DEL = 20
        HINT_INTERNALERR = 21
        TXT_STYLEGOOD = 22
        TXT_STYLEREST = 23
        TXT_STYLEWASTE = 24
        TXT_STYLESPECIAL = 25

        MAX
    End Enum
    ''' <summary>
    ''' Default texts, handed to MyResource_SetText and MyResource_GetText. The grid column names
    ''' are read from this array directly and not through getResText, so the table columns keep
    ''' fixed names in every language. Callers replace "%s" with a file name wrapped in line breaks,
    ''' and that replacement supplies the spacing in QUEST_DEL.
    ''' </summary>
    Private Local_Text() As String = {
        "Druckformatvorlagen",
        "Datei",
        "... letzte Änderung",
        "Formatdateien",
        "Ident",
        "Art",
        "Type",
        "Kommentar",
        "Die Datei: %s wurde gesichert!",
        "Möchten Sie die folgende(n) Datei(en) %swirklich löschen?",
        "Vorgaben in %s haben sich geändert!",
        "Änderung sichern?",
        "Änderung verwerfen!",
        "Zuletzt gespeichert",
        "Zuletzt gedownloaded",
        "Bitte gültige Vorgaben auswählen!",
        "Keine Daten gefunden.",
        "Teileanwahl des zu importierenden Etikettenformats",
        "Losname",
        "Teilenummer",
        "Datei(en) gelöscht:",
        "Interner Fehler / Funktion nicht möglich! (siehe Details)",
        "Gutteil",
        "Restteil",
        "Abfallteil",
        "Sonderteil",
        ""}

    ''' <summary>
    ''' Builds the whole form (resources, settings, grid) without showing it; ShowPrintformatMenue
    ''' shows it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        cBase = New clsAppData()
        bApplRunOnMachine = Not cBase.ConnBuilder().setOfficeVers
        initForm(cBase.appPath())
    End Sub

    ''' <summary>
    ''' Entry point for showing the form. Without a path it uses the application path. It refills
    ''' the file list with aktFilename selected and then shows the form. A failure is reported with
    ''' code PFMT:10.
    ''' </summary>
    Public Sub ShowPrintformatMenue(Optional ByVal applPath As String = Nothing)
        Me.Cursor = Cursors.WaitCursor
        Try
            If applPath Is Nothing Then
                aktAppPath = cBase.appPath()
            Else
                aktAppPath = applPath
            End If
            fillFormatFileList(aktAppPath, aktFilename)
            setMnuVisible()
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <PFMT:10>")
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Visible is set to false before Close. The FormClosing handler cancels only while the form is
    ''' visible, so this close goes through instead of merely hiding the form.
    ''' </summary>
    Public Sub CloseForm()
        Try
            cPLCCom.Close_Connection()
            If Not ResF Is Nothing Then
                ResF.close()
            End If
        Catch ex As Exception
        End Try
        Me.Visible = False
        Close()
    End Sub

#Region "Form (Sub-)Functions"


#Region "frmShow ToolBar / MenueItems / Events"
    ''' <summary>
    ''' Clears the editor and aktFilename without calling checkDataChange, so the next Save opens
    ''' the file dialog.
    ''' </summary>
    Private Sub mnuNew_Click(sender As Object, e As EventArgs) Handles mnuNew.Click
        Try
            resetInputFields()
            gridFormatFiles.SelectedRows.Clear()
            txtFormat.Select()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuImportFormat_Click(sender As Object, e As EventArgs) Handles mnuImportFormat.Click
        importFormatDataFile()
    End Sub
    ''' <summary>
    ''' importLabelFormat case 1 reads a file, and case 2 reads from the database.
    ''' </summary>
    Private Sub mnuImportFromProdFile_Click(sender As Object, e As EventArgs) Handles mnuImportFromProdFile.Click
        importLabelFormat(1)
    End Sub
    Private Sub mnuImportFroDB_Click(sender As Object, e As EventArgs) Handles mnuImportFromDB.Click
        importLabelFormat(2)
    End Sub
    ''' <summary>
    ''' Saves under the current name without a dialog. saveFormatDataFile still forces the dialog
    ''' when there is no current file or the file no longer exists.
    ''' </summary>
    Private Sub mnuSave_Click(sender As Object, e As EventArgs) Handles mnuSave.Click
        saveFormatDataFile(False, False)
    End Sub
    ''' <summary>
    ''' Always shows the dialog and rebuilds the list afterwards.
    ''' </summary>
    Private Sub mnuSaveAs_Click(sender As Object, e As EventArgs) Handles mnuSaveAs.Click
        saveFormatDataFile(True, True)
    End Sub
    Private Sub mnuDelete_Click(sender As Object, e As EventArgs) Handles mnuDelete.Click, cMnuDelete.Click
        deleteFormatDataFile()
    End Sub
    ''' <summary>
    ''' "/T" and "/D" become flags 1 and 2 in GetXMLDataSrvFuncString.
    ''' </summary>
    Private Sub mnuTestPrint_Click(sender As Object, e As EventArgs) Handles mnuTestPrint.Click
        callPLC_LabelformatFunction("/T")
    End Sub
    Private Sub mnuDownload_Click(sender As Object, e As EventArgs) Handles mnuDownload.Click
        callPLC_LabelformatFunction("/D")
    End Sub
    Private Sub mnuRefresh_Click(sender As Object, e As EventArgs) Handles mnuRefresh.Click
        refreshForm()
    End Sub
    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Try
            Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' When the user closes the visible form, the close is cancelled and the form is only hidden.
    ''' Its state is kept for the next ShowPrintformatMenue.
    ''' </summary>
    Private Sub frmPrinting_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing And Me.Visible Then
                e.Cancel = True
                Me.Visible = False
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Form-Initialization / Form-Language-Initialization"
    ''' <summary>
    ''' Error lines from ResF are shown only while the form is visible.
    ''' </summary>
    Private Sub resF_errLine(e As clsFormRes.evErrLineArgs) Handles ResF.errLine
        Try
            If Me.Visible Then
                ShowErrorInLine(e, lblSPS, BackColor)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Acts only on button-up; a button-down returns at once. "Show" works even while the form is
    ''' hidden. The other subfunctions run only when the form is visible, and while it is hidden
    ''' they are marked handled without doing anything. FunctionCall passes e.parameter straight on,
    ''' so its text picks the flag, for example "/T" for a test print.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles ResF.evUserFkt
        Try
            If Not e.buttonUp Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            Select Case e.fktName
                Case FRMRESFKEYS_MAIN, FRMRESFKEYS_LOC
                    Select Case e.subFktName
                        Case FRMRESFKEY_SHOW
                            ShowPrintformatMenue()
                            e.handled = True
                        Case Else
                            If Me.Visible Then
                                Select Case e.subFktName
                                    Case LOCFRMRESFKEY_FUNC
                                        callPLC_LabelformatFunction(e.parameter)
                                        e.handled = True
                                    Case LOCFRMRESFKEY_REFRESHFRM
                                        refreshForm()
                                        e.handled = True
                                    Case LOCFRMRESFKEY_SAVE
                                        saveFormatDataFile(False, False)
                                        e.handled = True
                                    Case LOCFRMRESFKEY_EXIT
                                        Close()
                                        e.handled = True
                                End Select
                            Else
                                e.handled = True
                            End If
                    End Select
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reapplies the sizing lock from LockResize, the texts and the info line.
    ''' </summary>
    Private Sub resF_refreshForm() Handles ResF.refreshForm
        setFieldSizingLocked(cBase.LockResize <> 0)
        setLanguage()
        setInfoText()
    End Sub
    ''' <summary>
    ''' When the grid display format changed, the form reloads with bit 2: a new color schema and a
    ''' ResF refresh.
    ''' </summary>
    Private Sub projSettings_SettingsSaved() Handles ProjSettings.SettingsSaved
        Try
            If BaseGridDisplFormat.HasChanged(FRMRES_NAME) Then
                refreshForm(2)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' A changed file prefix refreshes the form so the list shows the files with the new prefix. A
    ''' changed remark marker goes through setFormatRemark so an empty value falls back to "REM".
    ''' </summary>
    Private Sub formSettings_SettingsSaved() Handles FormSettings.SettingsSaved
        Try
            If GetChangedSettingParameter(FormSettings(FRMRES_LBLFILE_PRE), "", sFormatfilePREcode) Then
                refreshForm()
            End If
            If GetChangedSettingParameter(FormSettings(FRMRES_LBL_REMARK), "REM", sFormatRemark) Then
                setFormatRemark(sFormatRemark)
            End If
            '
            If Not (cLabelReq Is Nothing) Then
                GetChangedSettingParameter(FormSettings(FRMRES_PLCREQVAR), DEF_PLCVARNAME, cLabelReq.plcVarName)
            End If
            setFrmColorSchema()
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <PFMT:90>")
        End Try
    End Sub
    ''' <summary>
    ''' Order matters here. User functions are registered in setFixProperties before ResF is
    ''' created. Each setting is added with its default before it is read. cLabelReq is built once
    ''' the controller variable setting exists. setFrmColorSchema(1) creates colorSchemaData, which
    ''' later calls without bit 1 depend on. Errors are logged with code PFMT:3.
    ''' </summary>
    Private Sub initForm(applPath As String)
        Try
            ' fix properties may be fix
            setFixProperties()
            ' grid text from resource
            MyResource_SetText(cBase, Local_Text)
            ResF = New clsFormRes(Me, FRMRES_NAME, FRMRESFKEYS_MAIN, Panel1, Nothing, False, Nothing, "", True, 0)
            ResF.setFktButtonText(Keys.F11, 0, LOCFRMRESFKEY_SAVE, FRMRESFKEYS_LOC, LOCFRMRESFKEY_SAVE, False)
            ResF.setFktButtonText(Keys.F12, 0, LOCFRMRESFKEY_EXIT, FRMRESFKEYS_LOC, LOCFRMRESFKEY_EXIT, False)

            FormSettings = New clsMySettings(FRMRES_NAME)
            ProjSettings = cBase.getSettings("ProjectSettings")
            ' The same default is passed when the setting is registered and when it is read back.
            sFormatfilePREcode = GetCheckedSettingParameter(FormSettings.add(FRMRES_LBLFILE_PRE, "#FMT_"), "#FMT_")
            setFormatRemark(GetCheckedSettingParameter(FormSettings.add(FRMRES_LBL_REMARK, "REM"), "REM"))


            cLabelReq = New clsLabelReq(GetCheckedSettingParameter(FormSettings.add(FRMRES_PLCREQVAR, DEF_PLCVARNAME), DEF_PLCVARNAME))

            BaseGridDisplFormat.AddModul(FRMRES_NAME)

            frmSchemaName = GetCheckedSettingParameter(FormSettings.add(FRMRES_DISPLSCHEMA, "Base"), "Base")
            FormSettings.add(FRMRES_GRIDFONTSIZE, "")

            setFrmColorSchema(1)

            aktAppPath = applPath

            initFileList()

            'label text
            setInfoText()

            ' combobox item'
            setDropDownFields()
        Catch ex As System.Exception
            cBase.msgBoxComm(ex.Message & " <PFMT:3>", clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, True)
        End Try
    End Sub
#End Region

#Region "frmShow Actions to SQL-DB"

#End Region

#Region "Language and property setting / changing functions"
    ''' <summary>
    ''' On an exception it returns a marker with the ID, for example "PrintFormatResMsgID: 15 ", so
    ''' a missing text shows up on screen instead of failing.
    ''' </summary>
    Private Function getResText(ByVal resTextID As Integer, Optional ByVal killPlural As String = Nothing) As String
        Try
            getResText = MyResource_GetText(cBase, Local_Text, resTextID, killPlural, Me.Text)
        Catch ex As Exception
            getResText = "PrintFormatResMsgID: " & resTextID & " "
        End Try
    End Function

    ''' <summary>
    ''' Reloads the texts and asks about unsaved edits before the list is rebuilt. reLoadRes is a
    ''' bit set passed on to setFrmColorSchema: 1 applies the full grid style and 2 forces a new
    ''' schema. Bit 2 also refreshes ResF.
    ''' </summary>
    Private Sub refreshForm(Optional reLoadRes As Integer = 0)
        'label text
        setLanguage()
        checkDataChange()
        setFrmColorSchema(reLoadRes)
        reloadFormatFileList(aktFilename)
        ' The Integer And is used as a condition: any non-zero result counts as true, for example
        ' 3 And 2 = 2.
        If reLoadRes And 2 Then
            ResF.refresh()
        End If
    End Sub
    ''' <summary>
    ''' With bit 1 set it always builds a new schema and applies the full grid style, including the
    ''' font size setting. Otherwise a new schema is built only when bit 2 is set or the schema name
    ''' setting changed, and the font is reapplied every time. The toolbar and help box colors are
    ''' then taken from colorSchemaData. Errors are ignored.
    ''' </summary>
    Private Sub setFrmColorSchema(Optional ByVal funcCall As Integer = 0)
        Try
            'ProjectSettings
            If funcCall And 1 Then
                colorSchemaData = New clsColorSchema(cBase.appPath(), FRMRES_NAME, frmSchemaName)
                Grid_SetToColorSchema(gridFormatFiles, colorSchemaData, True, , 0, False, FormSettings(FRMRES_GRIDFONTSIZE), 0)
            Else
                ' And binds tighter than OrElse. When bit 2 is set, OrElse skips the setting
                ' check, so frmSchemaName is not read again in that call.
                If funcCall And 2 OrElse GetChangedSettingParameter(FormSettings(FRMRES_DISPLSCHEMA), "Base", frmSchemaName) Then
                    colorSchemaData = New clsColorSchema(cBase.appPath(), FRMRES_NAME, frmSchemaName)
                    Grid_SetToColorSchema(gridFormatFiles, colorSchemaData)
                End If
                Grid_SetDiplayFont(gridFormatFiles, FormSettings(FRMRES_GRIDFONTSIZE))
            End If

            ToolStrip3.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR)
            txtFormatHelp.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.INFOTEXTCOLOR)

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "frmShow Handles to Form Fields / Field-Event Functions"
    ''' <summary>
    ''' Reapplies the display font with its default arguments after a row resize.
    ''' </summary>
    Private Sub gridFormatFiles_RowResize(sender As Object, e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles gridFormatFiles.RowResize
        Try
            Grid_SetDiplayFont(gridFormatFiles)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads only when the current row holds a file other than aktFilename. Moving between columns,
    ''' or the reselection after a list reload, therefore does not reload the file and wipe edits.
    ''' </summary>
    Private Sub gridFormatFiles_RowColChange(sender As Object, e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles gridFormatFiles.RowColChange
        Try
            With gridFormatFiles
                If .Columns(Local_Text(LOCAL_TEXTID.LVCOLFILE)).CellText(.Row) <> aktFilename Then
                    loadSelectedFormatDatafile()
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Return reloads the current row even when it is the same file, after asking about unsaved
    ''' edits. Delete removes the row's file.
    ''' </summary>
    Private Sub gridFormatFiles__KeyUp(sender As Object, e As KeyEventArgs) Handles gridFormatFiles.KeyUp
        Select Case e.KeyCode
            Case Keys.Return
                loadSelectedFormatDatafile()
            Case Keys.Delete
                deleteFormatDataFile()
        End Select
    End Sub
    ''' <summary>
    ''' Counts as a change only while the format text is non-empty. Example: setting the ident to
    ''' "5" with an empty editor leaves the flag false. Loading a file also raises this event, and
    ''' loadFormatDataFile clears the flag afterwards.
    ''' </summary>
    Private Sub txtFormatdata_Changed(sender As Object, e As EventArgs) Handles txtFormatIdent.TextChanged, txtFormat.TextChanged
        flagDataHasChanged = txtFormat.Text.Length <> 0
    End Sub
    ''' <summary>
    ''' Each type change, including the ones made by resetInputFields and by loading a file, reloads
    ''' the help text for that type.
    ''' </summary>
    Private Sub cmbFormatTyp_TextChanged(sender As Object, e As EventArgs) Handles cmbFormatTyp.TextChanged
        openFormatHelpFile(aktAppPath, cmbFormatTyp.Text, txtFormatHelp)
        flagDataHasChanged = txtFormat.Text.Length <> 0
    End Sub
#End Region

#Region "frmShow Form-Dataset-Actions"
    Private Sub setFieldSizingLocked(value As Boolean)
        flag_LockSizing = value
        SplitContainer1.IsSplitterFixed = flag_LockSizing
    End Sub
    ''' <summary>
    ''' An empty marker is replaced by "REM" and written back to the setting, so the remark
    ''' stripping never receives an empty marker from here.
    ''' </summary>
    Private Sub setFormatRemark(s As String)
        If s.Length = 0 Then
            sFormatRemark = "REM"
            FormSettings(FRMRES_LBL_REMARK) = sFormatRemark
        Else
            sFormatRemark = s
        End If
    End Sub

    ''' <summary>
    ''' Sets the version menu text and the help icon, then rebuilds the style list in the current
    ''' language.
    ''' </summary>
    Private Sub setFixFieldText()
        Try
            mnuSubVersion.Text = Me.ProductName + vbNewLine + Me.Name + " / V " + FRM_VERSION
            setBeckhoffStyle()
            ' combobox item'
            setDropDownFields()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Registers the ResF user functions with their icons; FunctionCall gets none. Then it tags
    ''' each menu item with its icon information.
    ''' </summary>
    Private Sub setFixProperties()
        Try
            cBase.resAddUserFkt(FRMRESFKEYS_MAIN, FRMRESFKEY_SHOW, StyleIcons.DefIconNames.Barcode24)
            cBase.resAddUserFkt(FRMRESFKEYS_LOC, LOCFRMRESFKEY_SAVE, StyleIcons.DefIconNames.SaveCurr28)
            cBase.resAddUserFkt(FRMRESFKEYS_LOC, LOCFRMRESFKEY_REFRESHFRM, StyleIcons.DefIconNames.Reload25)
            cBase.resAddUserFkt(FRMRESFKEYS_LOC, LOCFRMRESFKEY_FUNC)
            cBase.resAddUserFkt(FRMRESFKEYS_LOC, LOCFRMRESFKEY_EXIT, StyleIcons.DefIconNames.CancelGrayRed32)

            cBase.WriteStyleIconInfoToCtrlTag(mnuData, StyleIcons.DefIconNames.MainForm24, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuExit, StyleIcons.DefIconNames.CancelGrayRed32, -1)

            cBase.WriteStyleIconInfoToCtrlTag(mnuNew, StyleIcons.DefIconNames.FileTyp257, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuImport, StyleIcons.DefIconNames.Import, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuSave, StyleIcons.DefIconNames.SaveCurr28, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuSaveAs, StyleIcons.DefIconNames.SaveAs32, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuDelete, StyleIcons.DefIconNames.Delete, -1)

            cBase.WriteStyleIconInfoToCtrlTag(mnuTestPrint, StyleIcons.DefIconNames.Printer, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuDownload, StyleIcons.DefIconNames.Player_Play2_24, -1)

            cBase.WriteStyleIconInfoToCtrlTag(mnuImportFromDB, StyleIcons.DefIconNames.SQL16, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuImportFromProdFile, StyleIcons.DefIconNames.FolderOpen, -1)

            cBase.WriteStyleIconInfoToCtrlTag(mnuImportFormat, StyleIcons.DefIconNames.FolderImport24, -1)

            cBase.WriteStyleIconInfoToCtrlTag(mnuRefresh, StyleIcons.DefIconNames.Reload25, -1)

            cBase.WriteStyleIconInfoToCtrlTag(mnuVersion, StyleIcons.DefIconNames.Label_2_16, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuSubVersion, StyleIcons.DefIconNames.Label_2_16, -1)

            cBase.WriteStyleIconInfoToCtrlTag(cMnuDelete, StyleIcons.DefIconNames.Delete, -1)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The help icon is reloaded only when the style query result differs from the cached flag, or
    ''' before the first display.
    ''' </summary>
    Private Sub setBeckhoffStyle()
        Try

            If (flag_BeckhoffStyle <> VisuInBeckhoffstyle(cBase, -1) OrElse Not bFirstDisplayDone) Then
                flag_BeckhoffStyle = VisuInBeckhoffstyle(cBase, -1)
                lblInfo.Image = cBase.GetImageFromStyleImageList(StyleIcons.DefIconNames.Help, 16)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Column headings come from resources with the "~Column" key. lblFormatTyp takes LBLTYPE and
    ''' lblFormatArt takes LBLSTYLE.
    ''' </summary>
    Private Sub setLanguage()
        Try
            Grid_GetColumnsText(gridFormatFiles, cBase, "~Column")

            lblFormatFile.Text = getResText(LOCAL_TEXTID.LVHEADERTXT)
            lblFormatIdent.Text = getResText(LOCAL_TEXTID.LBLIDENT)
            lblFormatTyp.Text = getResText(LOCAL_TEXTID.LBLTYPE)
            lblComment.Text = getResText(LOCAL_TEXTID.LBLCOMMENT)
            lblFormatArt.Text = getResText(LOCAL_TEXTID.LBLSTYLE)

            setFixFieldText()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The window state is set to Normal only on the first display; later displays keep whatever
    ''' state the user left.
    ''' </summary>
    Private Sub setMnuVisible()
        setLanguage()

        If Not bFirstDisplayDone Then
            bFirstDisplayDone = True
            Me.WindowState = FormWindowState.Normal
        End If
        cBase.showFrm(Me, "")
        gridFormatFiles.Focus()
    End Sub

    ''' <summary>
    ''' The item order is the style value. SelectedIndex is stored as Style and sent to the
    ''' controller: 0 good, 1 rest, 2 waste, 3 special. The list is cleared first because
    ''' setLanguage calls this again; the selected style is kept. An empty resource text falls
    ''' back to Local_Text.
    ''' </summary>
    Private Sub setDropDownFields()
        Try
            Dim txtItem As String
            ' The current selection is kept so that rebuilding the list in another language does
            ' not change the style; -1 restores to no selection.
            Dim iSel As Integer = cmbFormatArt.SelectedIndex

            cmbFormatArt.Items.Clear()
            txtItem = getResText(LOCAL_TEXTID.TXT_STYLEGOOD)
            If txtItem.Length > 0 Then
                cmbFormatArt.Items.Add(txtItem)
            Else
                cmbFormatArt.Items.Add(Local_Text(LOCAL_TEXTID.TXT_STYLEGOOD))
            End If
            txtItem = getResText(LOCAL_TEXTID.TXT_STYLEREST)
            If txtItem.Length > 0 Then
                cmbFormatArt.Items.Add(txtItem)
            Else
                cmbFormatArt.Items.Add(Local_Text(LOCAL_TEXTID.TXT_STYLEREST))
            End If
            txtItem = getResText(LOCAL_TEXTID.TXT_STYLEWASTE)
            If txtItem.Length > 0 Then
                cmbFormatArt.Items.Add(txtItem)
            Else
                cmbFormatArt.Items.Add(Local_Text(LOCAL_TEXTID.TXT_STYLEWASTE))
            End If
            txtItem = getResText(LOCAL_TEXTID.TXT_STYLESPECIAL)
            If txtItem.Length > 0 Then
                cmbFormatArt.Items.Add(txtItem)
            Else
                cmbFormatArt.Items.Add(Local_Text(LOCAL_TEXTID.TXT_STYLESPECIAL))
            End If
            cmbFormatArt.SelectedIndex = iSel

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the table from the matching files, each with its name and last write time. It then
    ''' selects selFile if it is listed and autosizes the columns. GetFiles does not promise an
    ''' order; the grid allows sorting.
    ''' </summary>
    Private Sub fillFormatFileList(applPath As String, Optional ByVal selFile As String = "")

        Try
            Dim dirInfo As New System.IO.DirectoryInfo(applPath + LBLFORMAT_DATAFOLDER)
            Dim files As System.IO.FileInfo()
            Dim iIdx As Integer

            dtFileList.Clear()
            ' Lists only files that start with the prefix, for example "#FMT_*.xml" with the
            ' default. A missing folder throws after the table was cleared, leaving the list
            ' empty.
            files = dirInfo.GetFiles(sFormatfilePREcode + "*.xml")
            ' With no matching files the loop is skipped and the grid stays empty.
            If files.Count > 0 Then
                For iIdx = 0 To files.Count - 1
                    grid_AddRowToFileListTable(files(iIdx))
                Next
            End If
            ' Sets the current row back to selFile. RowColChange then sees the same file as
            ' aktFilename and does not reload it.
            grid_FileSelectDeselect(selFile)
            Grid_ColAutoSize(gridFormatFiles)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clears the grid selection before the refill, so no stale selection survives.
    ''' </summary>
    Private Sub reloadFormatFileList(Optional ByVal selFile As String = "")

        Try
            gridFormatFiles.SelectedRows.Clear()
            fillFormatFileList(aktAppPath, selFile)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clears aktFilename, so the next save opens the dialog. The type goes to index 1, which
    ''' getFormatStrFromDisplayStr treats specially, and the style goes to 0. Setting these fields
    ''' raises the change events, so the flag is cleared last.
    ''' </summary>
    Private Sub resetInputFields()
        aktFilename = ""

        txtFormatIdent.Text = "0"
        cmbFormatTyp.SelectedIndex = 1 ' emin default
        cmbFormatArt.SelectedIndex = 0
        txtComment.Text = ""
        txtFormat.Clear()

        flagDataHasChanged = False

    End Sub
    ''' <summary>
    ''' Shows the chosen text with the current file name, for example "Zuletzt gespeichert:
    ''' #FMT_A.xml", or ": none" when no file is current.
    ''' </summary>
    Private Sub setInfoText(Optional ByVal msgId As LOCAL_TEXTID = LOCAL_TEXTID.LAST_STORED)
        Try
            Dim txt As String

            txt = ""
            txt = getResText(msgId)

            If IsNothing(aktFilename) OrElse aktFilename.Length = 0 Then
                txt = txt + ": none"
            Else
                txt = txt + ": " + aktFilename
            End If
            lblInfo.Text = txt
        Catch ex As Exception
        End Try
    End Sub

#Region "xml elastare file "
    ''' <summary>
    ''' Looks for the help text of a format type in this order: type-languagestring.TXT,
    ''' type-languageid.TXT, then type.TXT, all in the label folder. The first one that exists is
    ''' read. The box is cleared first, so when none is found it stays empty. Read errors are
    ''' ignored.
    ''' </summary>
    Private Sub openFormatHelpFile(applPath As String, txtfile As String, txtbox As TextBox)
        Try
            Dim fullpath As String
            Dim weiter As Boolean

            txtbox.Clear()
            'format-html file / TXT für Help
            fullpath = applPath + LBLFORMAT_DATAFOLDER + txtfile + "-" + cBase.getCurrendLangString() + ".TXT"
            weiter = IO.File.Exists(fullpath)
            If Not weiter Then
                fullpath = applPath & LBLFORMAT_DATAFOLDER & txtfile & "-" & cBase.getCurrendLangId() & ".TXT"
                weiter = IO.File.Exists(fullpath)
                If Not weiter Then
                    fullpath = applPath + LBLFORMAT_DATAFOLDER + txtfile + ".TXT"
                    weiter = IO.File.Exists(fullpath)
                End If
            End If

            If weiter Then
                Try
                    txtbox.Text = IO.File.ReadAllText(fullpath)
                Catch
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Fills the input dialog mask: the header comes from HEADER_MSG, and the caller supplies the
    ''' caption and labels. When btnText is Nothing, the two buttons get the resource texts for OK
    ''' and cancel.
    ''' </summary>
    Private Sub preSetMyInputBox(ByRef inpBox As MyDataInputBox, ByVal caption As String, Optional ByVal lbl() As String = Nothing, Optional ByVal inpText() As String = Nothing, Optional ByVal btnText() As String = Nothing, Optional ByVal showSelBox As Boolean = False)
        Try
            Dim box As New MyDataInputBox.labeltext

            With box
                .DialogHeader = getResText(LOCAL_TEXTID.HEADER_MSG)
                .DialogCaption = caption
                .Label = lbl
                .inpText = inpText
                .showSelectBox = showSelBox
                'set the bottum button text
                If btnText Is Nothing Then
                    .ButtonText(0) = cBase.resStr("OK")
                    .ButtonText(1) = cBase.resStr("Abbruch")
                End If
            End With
            inpBox.SetInputMask(box)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads one format file into the editor. An empty name does nothing. Otherwise the fields are
    ''' reset first, so a file without a LabelFormat element leaves an empty editor with aktFilename
    ''' "". Message ID 16 makes selectXMLNode show the HINT_NODATA hint in that case. A parse error
    ''' is reported with PFMT:10; other errors use PFMT:12.
    ''' </summary>
    Private Sub loadFormatDataFile(ByVal path As String, ByVal filename As String)

        Dim nodeR As Xml.XmlNodeReader
        Dim bDone As Boolean

        bDone = False
        Try
            If filename.Length > 0 Then
                resetInputFields()
                Dim xNode As Xml.XmlNode

                xNode = selectXMLNode(path + filename, "//dataentry/LabelFormat", 16)
                If Not IsNothing(xNode) Then
                    nodeR = Nothing
                    Try
                        '\main schleife\
                        nodeR = New Xml.XmlNodeReader(xNode)

                        With nodeR
                            ' The outer loop only finds the LabelFormat start element; bDone ends
                            ' it after the single pass through the children.
                            While .Read() AndAlso Not bDone
                                If .NodeType = Xml.XmlNodeType.Element Then
                                    'get abreibtype in releation to the article
                                    .Read()
                                    ' ReadElementString and ReadElementContentAsInt move the
                                    ' reader past the element they read. Every other node is
                                    ' skipped with Read, so each turn moves forward until the
                                    ' LabelFormat end tag is reached.
                                    Do
                                        If .NodeType = Xml.XmlNodeType.Element Then
                                            Select Case .Name.ToLower
                                                Case "comment"
                                                    txtComment.Text = .ReadElementString
                                                Case "ident"
                                                    txtFormatIdent.Text = .ReadElementString
                                                Case "typ"
                                                    ' The type is matched against the combo items
                                                    ' without regard to case. With no match the index
                                                    ' stays at 1 from the reset.
                                                    Dim labelTxt As String = .ReadElementString().ToLower()
                                                    Dim i As Integer

                                                    For i = 0 To cmbFormatTyp.Items.Count - 1
                                                        If cmbFormatTyp.Items(i).ToString.ToLower = labelTxt Then
                                                            cmbFormatTyp.SelectedIndex = i
                                                            Exit For
                                                        End If
                                                    Next
                                                Case "style"
                                                    ' Style values at or above the item count are
                                                    ' ignored, which keeps style 0 from the reset.
                                                    Dim iVal As Integer = .ReadElementContentAsInt

                                                    If (iVal < cmbFormatArt.Items.Count) Then
                                                        cmbFormatArt.SelectedIndex = iVal
                                                    End If
                                                ' DisplayText overwrites whatever Text put into the
                                                ' editor. Text is used only while the editor is
                                                ' still empty, so files without DisplayText still
                                                ' load; a Text after DisplayText, or a second Text,
                                                ' is passed over.
                                                Case "displaytext"
                                                    txtFormat.Text = .ReadElementString
                                                Case "text"
                                                    If txtFormat.Text.Length = 0 Then
                                                        txtFormat.Text = .ReadElementString
                                                    Else
                                                        .Read()
                                                    End If
                                                Case Else
                                                    .Read()
                                            End Select
                                        Else
                                            .Read()
                                        End If
                                        'abort the search if the end operation-node is reached
                                    Loop Until .Name.ToLower = "labelformat"

                                    ' aktFilename is set only after the children were read. The
                                    ' flag is cleared after that, because filling the text fields
                                    ' raised the change events.
                                    bDone = True
                                    aktFilename = filename
                                    flagDataHasChanged = False
                                End If
                            End While
                        End With
                    Catch ex As Exception
                        cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <PFMT:10>")
                    Finally
                        If Not IsNothing(nodeR) Then
                            nodeR.Close()
                        End If
                    End Try

                End If
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <PFMT:12>")
        End Try

    End Sub
    ''' <summary>
    ''' withQuestion shows the save dialog, and withReloadFileList rebuilds the list and shows a
    ''' success hint. Both are forced on when there is no current file or it has vanished. Steps:
    ''' make sure the folder exists, build the XML, optionally ask for a name, write the file as
    ''' UTF-8, send the reload request to the controller, clear the flag and update the info line.
    ''' </summary>
    Private Sub saveFormatDataFile(Optional withQuestion As Boolean = True, Optional withReloadFileList As Boolean = True)
        Try
            Dim dlgRes As DialogResult
            Dim lpath As String
            Dim sXMLData As String

            'programm-folder
            If Not IO.Directory.Exists(aktAppPath + LBLFORMAT_DATAFOLDER) Then
                IO.Directory.CreateDirectory(aktAppPath + LBLFORMAT_DATAFOLDER)
            End If

            If (aktFilename.Length = 0) OrElse Not IO.File.Exists(aktAppPath + LBLFORMAT_DATAFOLDER + aktFilename) Then
                withQuestion = True
                withReloadFileList = True
            End If

            lpath = aktAppPath + LBLFORMAT_DATAFOLDER
            ' Built from the editor before the dialog opens. It is "" when building fails, for
            ' example on a non-numeric ident; then nothing is saved.
            sXMLData = getXMLStringForFile()
            If sXMLData.Length = 0 Then Exit Sub
            If withQuestion Then
                Using fileNamedlg As New SaveFileDialog()
                    With fileNamedlg
                        .Title = getResText(LOCAL_TEXTID.HEADER_MSG)
                        .DefaultExt = "xml"
                        .Filter = "Labelformat (*.xml)|*.xml"
                        .FilterIndex = 1
                        .InitialDirectory = lpath 'initail value will be overwrite
                        .OverwritePrompt = True
                        If (aktFilename.Length > 0) Then
                            'recall
                            .FileName = aktFilename
                        Else
                            .FileName = sFormatfilePREcode + "Unknown.xml"
                        End If

                    End With
                    ' On cancel dlgRes is not OK, so nothing is written and aktFilename stays as
                    ' it was.
                    dlgRes = fileNamedlg.ShowDialog()
                    If dlgRes = DialogResult.OK Then
                        aktFilename = System.IO.Path.GetFileName(fileNamedlg.FileName)
                        ' lpath comes from InitialDirectory and not from the chosen file's folder,
                        ' so only the chosen name is used. Example: picking D:\x\#FMT_A.xml writes
                        ' aktAppPath\SYSTEM\LABELFORMAT\#FMT_A.xml.
                        lpath = fileNamedlg.InitialDirectory
                    End If
                End Using
            Else
                dlgRes = DialogResult.OK
            End If

            If (dlgRes = DialogResult.OK) Then
                Try
                    System.IO.File.WriteAllText(lpath + aktFilename, sXMLData, System.Text.Encoding.UTF8)
                    ' call reload
                    callPLC_LabelformatFunction("/R")
                    flagDataHasChanged = False
                    setInfoText(LOCAL_TEXTID.LAST_STORED)
                    If (withReloadFileList) Then
                        reloadFormatFileList(aktFilename)
                        Dim msg As String = getResText(LOCAL_TEXTID.DONE_SAVE)
                        msg = msg.Replace("%s", aktFilename)
                        ShowHintMsgBox(msg, , getResText(LOCAL_TEXTID.HEADER_MSG), Me, "$1000$", 20)
                    End If
                Catch ex As Exception
                    cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <PFMT:20>")
                End Try

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Asks only while flagDataHasChanged is set. The message names the current file, or "???.xml"
    ''' for an unsaved one. On Yes it saves without a dialog, although saveFormatDataFile still asks
    ''' for a name when there is no file. Any other answer leaves the flag set; the caller then
    ''' usually loads or resets, which clears it.
    ''' </summary>
    Private Sub checkDataChange()
        If flagDataHasChanged Then
            Dim Msg As String = getResText(LOCAL_TEXTID.QUEST_SAVECHANGE)
            Dim dlgRes As DialogResult

            If aktFilename.Length = 0 Then
                Msg = Msg.Replace("%s", vbCrLf + vbCrLf + Space(5) + "???.xml" + vbCrLf + vbCrLf)
            Else
                Msg = Msg.Replace("%s", vbCrLf + vbCrLf + Space(5) + aktFilename + vbCrLf + vbCrLf)
            End If
            Try
                dlgRes = questionAndAnswer(cBase, Msg, , getResText(LOCAL_TEXTID.HEADER_MSG), getResText(LOCAL_TEXTID.SEL_CHGDATASAVE), getResText(LOCAL_TEXTID.SEL_CHGDATACANCEL))
                If (dlgRes = DialogResult.Yes) Then
                    saveFormatDataFile(False, False)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

#Region "import from other file / table"
    ''' <summary>
    ''' Deletes the file in the grid's current row after asking. It goes to the recycle bin, and a
    ''' cancelled delete throws and is ignored. On success the deletion goes to the user log, the
    ''' list is rebuilt without a selection and the editor is reset, even when the deleted file was
    ''' not the one being edited.
    ''' </summary>
    Private Sub deleteFormatDataFile()
        Try
            ' delete file
            If gridFormatFiles.RowCount > 0 Then
                Dim sFile As String = gridFormatFiles.Columns(Local_Text(LOCAL_TEXTID.LVCOLFILE)).CellText(gridFormatFiles.Row)
                If sFile.Length > 0 Then
                    Dim Msg As String = getResText(LOCAL_TEXTID.QUEST_DEL)

                    Msg = Msg.Replace("%s", vbCrLf + vbCrLf + Space(5) + sFile + vbCrLf + vbCrLf)
                    Dim dlgres As DialogResult = questionAndAnswer(cBase, Msg, , getResText(LOCAL_TEXTID.HEADER_MSG))

                    If (dlgres = DialogResult.Yes) Then
                        My.Computer.FileSystem.DeleteFile(aktAppPath + LBLFORMAT_DATAFOLDER + sFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)
                        cBase.msgBoxComm(getResText(LOCAL_TEXTID.DONE_DEL) + " " + sFile, clsConnBuilder.enumLogEntry.UserLog, EventLogEntryType.Information, False)
                        reloadFormatFileList()
                        resetInputFields()
                    End If

                End If
            End If
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Asks about unsaved edits before loading the file in the current row over them.
    ''' </summary>
    Private Sub loadSelectedFormatDatafile()
        Try
            With gridFormatFiles
                If .RowCount > 0 Then
                    checkDataChange()
                    loadFormatDataFile(aktAppPath + LBLFORMAT_DATAFOLDER, .Columns(Local_Text(LOCAL_TEXTID.LVCOLFILE)).CellText(.Row))
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

#Region "import file or from other file / table"
    ''' <summary>
    ''' Copies an outside XML file into the label folder and opens the copy. A file without a
    ''' LabelFormat element shows the HINT_NODATA hint and is not copied. The prefix is added when
    ''' the name lacks it, for example "Box.xml" becomes "#FMT_Box.xml" with the default prefix.
    ''' </summary>
    Private Sub importFormatDataFile()
        Try
            checkDataChange()
            Dim dlgRes As DialogResult
            Using openfile As New OpenFileDialog()
                With openfile
                    .Title = getResText(LOCAL_TEXTID.HEADER_MSG)
                    .DefaultExt = "xml"
                    .Filter = "Labelformat (*.xml)|*.xml"
                    .FilterIndex = 1
                    .InitialDirectory = "C:\" 'initail value will be overwrite
                End With
                dlgRes = openfile.ShowDialog()
                If dlgRes = DialogResult.OK Then
                    Dim xNode As Xml.XmlNode = selectXMLNode(openfile.FileName, "//dataentry/LabelFormat", 16)

                    If Not IsNothing(xNode) Then
                        Dim prevFilename As String = aktFilename
                        aktFilename = System.IO.Path.GetFileName(openfile.FileName)
                        If aktFilename.Substring(0, sFormatfilePREcode.Length) <> sFormatfilePREcode Then
                            aktFilename = sFormatfilePREcode + aktFilename
                        End If
                        Try
                            ' CopyFile does not overwrite; an existing target name throws, and the
                            ' current name, the editor and the list stay as they were. The copy is
                            ' loaded, so the editor holds the file that the current name points to.
                            My.Computer.FileSystem.CopyFile(openfile.FileName, aktAppPath + LBLFORMAT_DATAFOLDER + aktFilename)
                            loadFormatDataFile(aktAppPath + LBLFORMAT_DATAFOLDER, aktFilename)
                            reloadFormatFileList(aktFilename)
                        Catch
                            aktFilename = prevFilename
                        End Try
                    End If
                End If
            End Using
        Catch

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Imports format text into a cleared editor. Case 1 reads a file chosen by filter: 1 is a
    ''' production XML file, 2 a line-based $ET file, 3 plain text. The first two ask for a piece
    ''' number. Case 2 asks for a job name and a piece number and reads the database. The fields are
    ''' reset right after the choice, so cancelling the piece number prompt leaves an empty editor.
    ''' </summary>
    Private Sub importLabelFormat(fromCase As Integer)
        Try
            Dim boxlbel() As String = {"", ""}

            checkDataChange()
            Select Case fromCase
                Case 1
                    Dim dlgRes As DialogResult
                    Using openfile As New OpenFileDialog()
                        With openfile
                            .Title = getResText(LOCAL_TEXTID.HEADER_MSG)
                            .DefaultExt = "xml"
                            .Filter = "XML-Format (*.xml)|*.xml|$ET-Format (*.$ET)|*.$ET|TXT-Format (*.txt)|*.txt"
                            .FilterIndex = 1
                            .InitialDirectory = "C:\" 'initail value will be overwrite
                        End With
                        dlgRes = openfile.ShowDialog()
                        If dlgRes = DialogResult.OK Then
                            resetInputFields()
                            Select Case openfile.FilterIndex
                                Case 1, 2 ' typ $ET or XML Productdata from control
                                    Using piecenoBox As New MyDataInputBox
                                        boxlbel(0) = getResText(LOCAL_TEXTID.FLD_PIECENO) + ":"
                                        preSetMyInputBox(piecenoBox, getResText(LOCAL_TEXTID.GET_PIECENO), boxlbel)
                                        piecenoBox.ShowDialog()
                                        If piecenoBox.DialogResult = DialogResult.OK Then
                                            ' The piece number must be numeric and above 0.
                                            ' Non-numeric input makes CInt throw, and the outer
                                            ' Catch ends the import silently.
                                            If Trim(piecenoBox.cmbLabel0.Text).Length > 0 AndAlso CInt(piecenoBox.cmbLabel0.Text) > 0 Then
                                                Select Case openfile.FilterIndex
                                                    Case 1
                                                        importFromXMLProdfile(openfile.FileName, CInt(piecenoBox.cmbLabel0.Text))
                                                    Case 2
                                                        importFromOLDProdfile(openfile.FileName, CInt(piecenoBox.cmbLabel0.Text))
                                                End Select
                                            End If
                                        End If
                                    End Using
                                Case 3 ' typ txt easy format
                                    importFromTXTFormatFile(openfile.FileName)
                            End Select
                        End If
                    End Using
                Case 2
                    resetInputFields()
                    boxlbel(0) = getResText(LOCAL_TEXTID.FLD_JOBNAME) + ":"
                    boxlbel(1) = getResText(LOCAL_TEXTID.FLD_PIECENO) + ":"
                    Using setJobnameIdentBox As New MyDataInputBox
                        preSetMyInputBox(setJobnameIdentBox, getResText(LOCAL_TEXTID.GET_PIECENO), boxlbel)
                        setJobnameIdentBox.ShowDialog()
                        If setJobnameIdentBox.DialogResult = DialogResult.OK Then
                            If Trim(setJobnameIdentBox.cmbLabel0.Text).Length > 0 Then
                                If Trim(setJobnameIdentBox.cmbLabel1.Text).Length > 0 AndAlso CInt(setJobnameIdentBox.cmbLabel1.Text) > 0 Then
                                    importFromDBTable(setJobnameIdentBox.cmbLabel0.Text, setJobnameIdentBox.cmbLabel1.Text)
                                End If
                            End If
                        End If
                    End Using
            End Select

        Catch ex As Exception
        End Try
    End Sub

    Private Sub importFromXMLProdfile(fullpath As String, teileNr As Integer)
        Try
            Dim xpath As String
            Dim xNode As Xml.XmlNode
            Dim sbFormatText As System.Text.StringBuilder

            xpath = "(//Etikettendaten[@TeileNr=" & teileNr & "])" _
                & " | (//LabelPrintData[@PieceNo=" & teileNr & "])"
            xNode = selectXMLNode(fullpath, xpath, 16)

            If Not IsNothing(xNode) Then
                sbFormatText = New System.Text.StringBuilder
                Dim nodeR As New Xml.XmlNodeReader(xNode)
                Try
                    With nodeR
                        .Read()
                        Do
                            If .NodeType = Xml.XmlNodeType.Element Then
                                Select Case .Name.ToLower
                                    Case "druckdaten",
                                         "printdata"
                                        ' Example with marker "REM": a Druckdaten element holding
                                        ' "ABC" adds "REM Druckdaten", a line break, "ABC" and
                                        ' another line break.
                                        sbFormatText.Append(sFormatRemark + " " + .Name + vbCrLf)
                                        sbFormatText.Append(.ReadElementContentAsString())
                                        sbFormatText.Append(vbCrLf)
                                    Case "tintendruckdaten",
                                         "inkjetprintdata"
                                        sbFormatText.Append(sFormatRemark + " " + .Name + vbCrLf)
                                        sbFormatText.Append(.ReadElementContentAsString())
                                        sbFormatText.Append(vbCrLf)
                                    Case Else
                                        .Read()
                                End Select
                            Else
                                .Read()
                            End If
                            'abort the search if the end operation-node is reached
                        Loop Until .Name.ToLower = "etikettendaten" OrElse .Name.ToLower = "labelprintdata"
                    End With
                Catch
                Finally
                    If Not IsNothing(nodeR) Then
                        nodeR.Close()
                    End If
                End Try
                ' When no section was found, the editor keeps the empty fields from the reset.
                If sbFormatText.Length > 0 Then
                    txtFormat.Text = sbFormatText.ToString
                    txtComment.Text = "From: " + System.IO.Path.GetFileName(fullpath) & " / PieceNo: " & teileNr
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the first row for the job name and piece number from prog.mdb under the system folder.
    ''' OleDb binds "?" placeholders by position, so the parameters must be added in the order of
    ''' the WHERE clause. CInt on the piece number throws for non-numeric text. The reader and the
    ''' connection are closed in Finally.
    ''' </summary>
    Private Sub importFromDBTable(losname As String, teileNr As String)
        Try
            If losname.Length > 0 AndAlso teileNr.Length > 0 Then
                Dim PRODBCon As New OleDb.OleDbConnection
                Dim PRODBCmd As New OleDb.OleDbCommand
                Dim PRODBReader As OleDb.OleDbDataReader = Nothing
                Dim sbFormatText As New System.Text.StringBuilder

                PRODBCon.ConnectionString = DB_GetConString(aktAppPath + "\system\prog.mdb", False)

                'Daten aus der DB holen
                PRODBCon.Open()
                PRODBCmd.CommandText = "SELECT Etikettendaten, Tintendruckdaten" + " FROM Druckdaten" + " WHERE (LosName=? AND TeileNr=?);"
                PRODBCmd.Parameters.AddWithValue("@LosName", losname)
                PRODBCmd.Parameters.AddWithValue("@TeileNr", CInt(teileNr))
                PRODBCmd.Connection = PRODBCon
                Try

                    PRODBReader = PRODBCmd.ExecuteReader()
                    ' The result of Read is not checked. When there is no row, the column access
                    ' below throws into the inner Catch, which shows the no-data hint.
                    PRODBReader.Read()
                    'Set label text
                    Try
                        If PRODBReader("Etikettendaten").ToString.Length > 0 Then
                            sbFormatText.Append(sFormatRemark + " Druckdaten" + vbCrLf)
                            sbFormatText.Append(PRODBReader("Etikettendaten").ToString())
                            sbFormatText.Append(vbCrLf)
                        End If
                        If PRODBReader("Tintendruckdaten").ToString.Length > 0 Then
                            sbFormatText.Append(sFormatRemark + " TintenDruckdaten" + vbCrLf)
                            sbFormatText.Append(PRODBReader("Tintendruckdaten").ToString())
                            sbFormatText.Append(vbCrLf)
                        End If
                    Catch
                        ShowHintMsgBox(getResText(LOCAL_TEXTID.HINT_NODATA), , getResText(LOCAL_TEXTID.HEADER_MSG), Me, "$1000$", 20)
                    End Try
                    If sbFormatText.Length > 0 Then
                        txtFormat.Text = sbFormatText.ToString
                        txtComment.Text = "From: Job:" + losname + " / PieceNo: " + teileNr
                    End If
                Catch ex As Exception
                    cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <PFMT:22>")
                Finally
                    If Not IsNothing(PRODBReader) Then
                        PRODBReader.Close()
                    End If
                    PRODBCon.Close()
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "File- and Data-Functions"
    ''' <summary>
    ''' Reads the whole text file into the editor and notes its name in the comment.
    ''' </summary>
    Private Sub importFromTXTFormatFile(fullpath As String)
        Try
            If IO.File.Exists(fullpath) Then
                Try
                    txtFormat.Text = IO.File.ReadAllText(fullpath)
                    txtComment.Text = "From: " + System.IO.Path.GetFileName(fullpath)
                Catch

                End Try
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads a line-based production file whose first line must start with "EDN". Each line whose
    ''' first eight characters equal "EDN", the piece number in four digits and "T" adds the rest of
    ''' that line. For piece 7 the key is "EDN0007T", and the line "EDN0007TABC" adds "ABC".
    ''' Collecting stops at the first non-matching line after a match, so only the first block of
    ''' lines is taken.
    ''' </summary>
    Private Sub importFromOLDProdfile(fullpath As String, teileNr As Integer)
        Try
            If IO.File.Exists(fullpath) Then ' prod-file

                Dim cFreadline As New IO.StreamReader(fullpath)
                Dim testString As String
                Dim readline As String = ""
                Dim sbFormatText As New System.Text.StringBuilder

                testString = "EDN" + Format(teileNr, "0000") + "T"
                Try
                    ' reaquest the type of a artikle
                    readline = cFreadline.ReadLine()
                    If readline.Substring(0, 3) = "EDN" Then
                        Do While Not (readline Is Nothing)
                            If readline.Substring(0, 8) = testString Then
                                sbFormatText.Append(readline.Substring(8) + vbCrLf)
                            ElseIf sbFormatText.Length > 0 Then
                                Exit Do
                            End If
                            'abort the search if the end operation-node is reached
                            readline = cFreadline.ReadLine()
                        Loop

                        If sbFormatText.ToString.Length > 0 Then
                            txtFormat.Text = sbFormatText.ToString
                            txtComment.Text = "From: Job:" + System.IO.Path.GetFileName(fullpath) & " / PieceNo: " & teileNr
                        End If
                    Else
                        ShowHintMsgBox(getResText(LOCAL_TEXTID.HINT_NODATA), , getResText(LOCAL_TEXTID.HEADER_MSG), Me, "$1000$", 20)
                    End If
                Catch

                Finally
                    If Not IsNothing(cFreadline) Then
                        cFreadline.Close()
                    End If
                End Try
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region
    ''' <summary>
    ''' Loads the whole document and returns the first node that matches, or Nothing. When msgID is
    ''' 0 or more, a miss shows that message as a hint, and a load or parse error shows it together
    ''' with the error text. Callers here pass 16, HINT_NODATA.
    ''' </summary>
    Private Function selectXMLNode(fullPath As String, xPath As String, Optional msgID As Integer = -1) As Xml.XmlNode

        Try
            Dim objDoc As Xml.XmlDocument = New Xml.XmlDocument()
            Dim xmlNode As Xml.XmlNode

            objDoc.Load(fullPath)
            xmlNode = objDoc.SelectSingleNode(xPath)
            If msgID >= 0 Then
                If IsNothing(xmlNode) Then
                    ShowHintMsgBox(getResText(msgID), , getResText(LOCAL_TEXTID.HEADER_MSG), Me, "$1000$", 20)
                End If
            End If
            selectXMLNode = xmlNode
        Catch ex As Exception
            If msgID >= 0 Then
                cBase.msgBoxComm(getResText(LOCAL_TEXTID.HEADER_MSG) + vbCrLf + vbCrLf +
                            getResText(msgID) + vbCrLf + vbCrLf + ex.Message)
            End If
            selectXMLNode = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Turns the editor text into the format text for the controller. It works on txtFormat.Text:
    ''' each line is trimmed, the remark part is cut off, and empty lines are dropped. For type
    ''' index 1, a line ending in ":" is joined to the next line without a break, so "A:" and "B"
    ''' give "A:B". Returns "" and reports PFMT:23 on an error.
    ''' </summary>
    Private Function getFormatStrFromDisplayStr(displStr As String) As String

        getFormatStrFromDisplayStr = ""
        Try
            Dim sbOutput As New System.Text.StringBuilder
            Dim strings() As String
            Dim s As String
            Dim remIdx As Integer

            s = txtFormat.Text.Replace(vbCrLf, vbCr)
            strings = s.Split(vbCr)
            For idx As Integer = 0 To strings.Count - 1
                s = Trim(strings(idx))

                If s.Length > 0 Then
                    ' remIdx is 1-based and the search ignores case. A marker at the start of a
                    ' line always blanks the whole line, for example "REMOTE" is dropped.
                    remIdx = InStr(s, sFormatRemark, CompareMethod.Text)
                    ' Traces with "REM": "PRINT REMARK" has 'A' after the marker, so remIdx
                    ' becomes 0 and the line is kept. "PRINT REM x" has a space after it and is
                    ' cut to "PRINT". "ABREMX" fails the length test and is cut to "AB". The
                    ' second Substring reads the marker's own first character.
                    If (remIdx + sFormatRemark.Length) < s.Length Then
                        If remIdx > 1 Then
                            If (s.Substring(remIdx + sFormatRemark.Length - 1, 1) <> " " AndAlso
                                s.Substring(remIdx - 1, 1) <> " ") Then
                                remIdx = 0
                            End If
                        End If
                    End If
                    'cut the comment to check the end line
                    If remIdx > 0 Then
                        s = s.Substring(0, remIdx - 1)
                        s = s.Trim
                    End If
                End If
                If (s.Length > 0) Then
                    Select Case cmbFormatTyp.SelectedIndex
                        Case 1
                            If s.Substring(s.Length - 1, 1) <> ":" Then
                                sbOutput.Append(s + vbCrLf)
                            Else
                                sbOutput.Append(s)
                            End If
                        Case Else
                            sbOutput.Append(s + vbCrLf)
                    End Select
                End If
            Next
            getFormatStrFromDisplayStr = sbOutput.ToString
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <PFMT:23>")
        End Try

    End Function
    ''' <summary>
    ''' Uses a separate request object, so building the file form leaves cLabelReq as it is.
    ''' </summary>
    Private Function getXMLStringForFile() As String
        getXMLStringForFile = ""
        Try
            Dim labelDataReq As New clsLabelReq(".tmp")

            labelDataReq.LabelComment = txtComment.Text
            labelDataReq.LabelIdent = CInt(txtFormatIdent.Text)
            labelDataReq.LabelFormatTyp = cmbFormatTyp.Text
            labelDataReq.LabelStyle = cmbFormatArt.SelectedIndex
            labelDataReq.LabelDisplayTxt = txtFormat.Text
            labelDataReq.LabelFormatTxt = getFormatStrFromDisplayStr(txtFormat.Text)
            getXMLStringForFile = labelDataReq.GetXMLDataSrvFileString()
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <PFMT:24>")
        End Try
    End Function


    ''' <summary>
    ''' Sends the editor contents, or for "/R" a blank "Call Reload" request, to the controller
    ''' variable. A current file name and non-empty format text are required, so an unsaved new
    ''' format cannot be sent. When they are missing, "/R" is skipped silently and the other
    ''' switches show HINT_WRONGDATA. Errors such as a non-numeric ident are ignored, and the info
    ''' line is then not updated.
    ''' </summary>
    Private Sub callPLC_LabelformatFunction(ByVal param As String)
        Try
            If aktFilename.Length <> 0 AndAlso txtFormat.Text.Length <> 0 Then

                If Not (param = "/R") Then
                    cLabelReq.LabelComment = txtComment.Text
                    cLabelReq.LabelIdent = CInt(txtFormatIdent.Text)
                    cLabelReq.LabelStyle = cmbFormatArt.SelectedIndex
                    cLabelReq.LabelFormatTyp = cmbFormatTyp.Text
                    cLabelReq.LabelDisplayTxt = txtFormat.Text
                    cLabelReq.LabelFormatTxt = getFormatStrFromDisplayStr(txtFormat.Text)
                Else
                    cLabelReq.LabelComment = "Call Reload"
                    cLabelReq.LabelIdent = 0
                    cLabelReq.LabelStyle = 0
                    cLabelReq.LabelFormatTyp = ""
                    cLabelReq.LabelDisplayTxt = ""
                    cLabelReq.LabelFormatTxt = ""
                End If
                ' The switches are upper-cased here because GetXMLDataSrvFuncString matches them
                ' case-sensitively.
                cPLCCom.WriteStructDataToPLC(cLabelReq.plcVarName, cLabelReq.GetXMLDataSrvFuncString(param.ToUpper), cLabelReq.xmlPath, True)
                setInfoText(LOCAL_TEXTID.LAST_DOWNLOADED)
            Else
                If Not (param = "/R") Then
                    ShowHintMsgBox(getResText(LOCAL_TEXTID.HINT_WRONGDATA), , getResText(LOCAL_TEXTID.HEADER_MSG), Me, "$1000$", 20)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "BASE-Grid functions "
    ''' <summary>
    ''' Creates the table with two string columns named from Local_Text. The grid lookups elsewhere
    ''' use the same names. All grid columns are locked against editing. The date column is
    ''' left-aligned, the first other column is left-aligned, and b sends any further columns to the
    ''' right.
    ''' </summary>
    Private Sub initFileList()
        Try
            dtFileList = New DataTable
            dtFileList.TableName = FRMRES_NAME

            'Add collums to the datatabel
            dtFileList.Columns.Add(Local_Text(LOCAL_TEXTID.LVCOLFILE), GetType(String))
            dtFileList.Columns.Add(Local_Text(LOCAL_TEXTID.LVCOLCREATE), GetType(String))

            'Setup grid properties
            Try
                Dim b As Boolean = True

                With gridFormatFiles
                    .MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
                    .FilterBar = False
                    .AllowSort = True
                    .Caption = ""
                    .DataSource = dtFileList.DefaultView
                    .EmptyRows = True
                    .ExtendRightColumn = True
                    .ClearCellStyle(C1.Win.C1TrueDBGrid.CellStyleFlag.AllCells)

                    .Columns(Local_Text(LOCAL_TEXTID.LVCOLCREATE)).NumberFormat = "dd.MM.yy HH:mm"
                End With

                Grid_GetColumnsText(gridFormatFiles, cBase, "~Column")
                With gridFormatFiles
                    For Each column As C1.Win.C1TrueDBGrid.C1DisplayColumn In .Splits(0).DisplayColumns
                        column.HeadingStyle.ResetWrapText()
                        column.HeadingStyle.Trimming = StringTrimming.EllipsisCharacter
                        column.Locked = True
                        column.Style.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
                        Select Case column.DataColumn.DataField
                            Case Local_Text(LOCAL_TEXTID.LVCOLCREATE)
                                column.HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near
                                column.Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near
                            Case Else
                                If b Then
                                    column.Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near
                                    b = False
                                Else
                                    column.Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
                                End If
                        End Select

                        column.Style.Trimming = StringTrimming.EllipsisCharacter

                    Next

                End With
            Catch

            End Try

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Adds one row with the file name and its last write time. The time is stored in the string
    ''' column.
    ''' </summary>
    Private Sub grid_AddRowToFileListTable(ByVal file As System.IO.FileInfo)
        Try
            Dim rowBuffer As DataRow = dtFileList.NewRow()

            With rowBuffer
                .Item(Local_Text(LOCAL_TEXTID.LVCOLFILE)) = file.Name.ToString
                .Item(Local_Text(LOCAL_TEXTID.LVCOLCREATE)) = file.LastWriteTime
            End With
            dtFileList.Rows.Add(rowBuffer)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' With a name, it moves the current row to the first row holding that file; with no match the
    ''' row stays and only the selection is cleared. With an empty name it just clears the
    ''' selection. Moving the row raises RowColChange, which does not reload when the name equals
    ''' aktFilename.
    ''' </summary>
    Private Sub grid_FileSelectDeselect(Optional ByVal file As String = "")
        Try
            Dim rowCount As Integer
            Dim iIdx As Integer

            With gridFormatFiles
                rowCount = .RowCount
                If rowCount > 0 Then
                    If file.Length > 0 Then
                        Dim col As String = Local_Text(LOCAL_TEXTID.LVCOLFILE)

                        .SelectedRows.Clear()
                        For iIdx = 0 To rowCount - 1
                            If .Columns(col).CellText(iIdx) = file Then
                                .Row = iIdx
                                Exit For
                            End If
                        Next
                    Else
                        .SelectedRows.Clear()
                    End If
                    gridFormatFiles.Refresh()
                End If
            End With
        Catch ex As Exception
        End Try

    End Sub

#End Region

#End Region

End Class
