' Shows a list of parts read from the program's .mdb database over OleDb, displays the stored
' label and print data (text or picture) for the selected row, and sends a reprint request for
' that part to a PLC. The constructor reads settings through initForm and leaves the form hidden;
' ShowReprintMenue opens the connection, reads the picture path settings, fills the grid and shows
' the form. Row changes run showLabelInfo, showLabelData, the setLabeldataToDisplay overloads and
' checkLabelPicture, which decide what each tab page shows. Menus, the context menu and function
' keys routed through ResF all end in callPLC_ReprintLabel, which reprints the part held in aktLos
' and aktTeileNr. A user close only hides the form, so one instance serves every later
' ShowReprintMenue call.
Imports ProjNetMain
Imports projStyleIcons

Partial Friend Class frmPrinting

#Region "Constants, Enums, variables"
    ''' <summary>
    ''' Shown in the version menu entry by setFixFieldText.
    ''' </summary>
    Private Const FRM_VERSION As String = "1.0.0.5"
    'History: 1.0.0.5   09.09.14    small bug fix    
    'History: 1.0.0.4   02.09.14    take out old code and heal some bugs: format tab headers, setting control paths    
    'History: 1.0.0.3   30.06.14    Vers in VB6 Style converted, Res.Text from ProjSettings,
    'History: 1.0.0.1   11.02.13    work with pic paths
    'History: 1.0.0.0   21.11.12    1. VB6 Release


    Public Enum LOCAL_TEXTID As Integer
        ''' <summary>
        ''' Each member's value is the index of its default text in Local_Text, so this enum and
        ''' that array must keep the same order. MAX matches the trailing empty entry of the array.
        ''' </summary>
        MNU_HEADER
        TXT_HEADER
        TXT_LABELDATA
        NODATA
        INTERNALPRINTDATA
        LASTPRINTED
        PRINTERINUSE
        SENDTOCLIPBOARD
        PRINTTARG_MACHINE
        PRINTTARG_DESKTOP
        HINT_INTERNALERR
        MAX
    End Enum

    ''' <summary>
    ''' Page indexes as returned by TabLabelData.GetIndexTabPage, in the same order as
    ''' TABPAGELabelDataHeader. callPLC_ReprintLabel sends the page index plus one as print ident,
    ''' and checkLabelPicture uses the index as the picture file suffix. MAX (5) bounds the page
    ''' loops.
    ''' </summary>
    Public Enum TABPAGELabelDataIndex As Integer
        TABP_ETKDATA
        TABP_INKDATA
        TABP_PRNDATA1
        TABP_PRNDATA2
        TABP_PRNDATA3
        MAX
    End Enum

    ''' <summary>
    ''' Holds one reprint request. callPLC_ReprintLabel fills its public fields, and
    ''' GetXMLDataSrvString turns them into the XML block handed to WriteStructDataToPLC.
    ''' </summary>
    Public Class clsLabelReq
        ''' <summary>
        ''' Element names matching the tags that GetXMLDataSrvString writes out literally.
        ''' </summary>
        Private Const SE_LOS As String = "LOSNAME"
        Private Const SE_TNR As String = "TEILENR"
        Private Const SE_ID As String = "PRINTIDENT"
        Private Const SE_TRG As String = "PRINTTARGET"


        Public LosName As String = ""
        Public TeileNr As Integer = 0
        Public PrintIdent As Integer = 0
        ''' <summary>
        ''' 0 for the machine printer, 1 for the desktop printer, matching TRGREPRINT and
        ''' iMode_PrintTarget.
        ''' </summary>
        Public PrintTarget As Integer
        ''' <summary>
        ''' When set, callPLC_ReprintLabel uses the fixed ".Etikett" structure with a separate start
        ''' flag instead of plcVarName. getExternalSettings refreshes it from the machine settings
        ''' each time the form is shown.
        ''' </summary>
        Public bWithVB6Format As Boolean

        ''' <summary>
        ''' PLC structure path for the request, DEF_PLCVARNAME unless the form settings give
        ''' another. Its ".bReq" member is read to see whether a request is still pending.
        ''' </summary>
        Public plcVarName As String

        Public Sub New(ByVal plc_VarName As String, Optional ByVal bSetWithVB6Fmt As Boolean = False)
            plcVarName = plc_VarName
            bWithVB6Format = bSetWithVB6Fmt

        End Sub

        ''' <summary>
        ''' For LosName "A1", TeileNr 12, PrintTarget 0 and PrintIdent 1 the result is a dataentry
        ''' element holding four children, each on its own CRLF-terminated line, with the values
        ''' "A1", "12", "0" and "1". LosName sits in a CDATA section, so characters such as &lt; or
        ''' &amp; in a lot name do not break the XML. The numbers go through CStr. Any exception
        ''' yields an empty string.
        ''' </summary>
        Public Function GetXMLDataSrvString() As String
            Dim rtn As String

            Try

                rtn = ""
                rtn &= "<dataentry>" & vbCrLf
                rtn &= "<LOSNAME><![CDATA[" & LosName & "]]></LOSNAME>" & vbCrLf
                rtn &= "<TEILENR>" & CStr(TeileNr) & "</TEILENR>" & vbCrLf
                rtn &= "<PRINTTARGET>" & CStr(PrintTarget) & "</PRINTTARGET>" & vbCrLf
                rtn &= "<PRINTIDENT>" & CStr(PrintIdent) & "</PRINTIDENT>" & vbCrLf
                rtn &= "</dataentry>" & vbCrLf

            Catch ex As Exception
                rtn = ""

            End Try

            Return rtn
        End Function
    End Class

    ''' <summary>
    ''' MACHINE = 0 and OFFICE = 1, the same two values setTargetPrinter uses for machine and
    ''' desktop.
    ''' </summary>
    Private Enum TRGREPRINT As Integer
        MACHINE
        OFFICE
    End Enum

    ''' <summary>
    ''' Application data object created in the constructor. It supplies the application path,
    ''' settings groups, resource texts, icons and message boxes.
    ''' </summary>
    Private cBase As clsAppData
    ''' <summary>
    ''' Settings of this form, stored under FRMRES_NAME. It is WithEvents so that a save re-applies
    ''' the changed values in formSettings_SettingsSaved.
    ''' </summary>
    Private WithEvents FormSettings As clsMySettings
    ''' <summary>
    ''' Project-wide settings. After a save, the grid look is refreshed only if BaseGridDisplFormat
    ''' reports a change for this module.
    ''' </summary>
    Private WithEvents ProjSettings As clsMySettings
    ''' <summary>
    ''' Function-key and resource handler. Its evUserFkt, errLine and refreshForm events drive much
    ''' of the form.
    ''' </summary>
    Private WithEvents ResF As clsFormRes

    Private aktAppPath As String
    ''' <summary>
    ''' The only connection used by the grid and the label lookup. It is reopened on each
    ''' ShowReprintMenue, closed in FormClosing, and set to Nothing when initGrid fails.
    ''' </summary>
    Private aktConn As OleDb.OleDbConnection
    ''' <summary>
    ''' Lot of the part last looked up without error. It is sent as LosName in the reprint request.
    ''' </summary>
    Private aktLos As String
    ''' <summary>
    ''' Part number paired with aktLos. Zero means no part is selected, and callPLC_ReprintLabel
    ''' then refuses to send anything.
    ''' </summary>
    Private aktTeileNr As Long

    ''' <summary>
    ''' Set on the first setMnuVisible. Until then setBeckhoffStyle always reloads the info icon.
    ''' </summary>
    Private bFirstDisplayDone As Boolean

    ''' <summary>
    ''' Holds the one table filled by initGrid under dsPieceTabName. Its DefaultView is the grid
    ''' source, so the filter bar works through its RowFilter.
    ''' </summary>
    Private dsPieces As DataSet
    Private dsPieceTabName As String = "LabelRePrintTab"
    Private adapPieces As OleDb.OleDbDataAdapter
    ''' <summary>
    ''' PLC communication object. CloseForm closes its connection.
    ''' </summary>
    Private cPLCCom As New clsCommWithPLC("")
    Private cLabelReq As clsLabelReq


    ''' <summary>
    ''' Selects the grid query in initGrid. The setting is checked against "0#3" and defaults to 0.
    ''' </summary>
    Private iMode_DataBaseQuery As Integer
    ''' <summary>
    ''' Current print target, 0 (machine) or 1 (desktop). It is kept in step with lblTargetPrinter
    ''' by setTargetPrinter.
    ''' </summary>
    Private iMode_PrintTarget As Integer

    ''' <summary>
    ''' Picture file extension. After getExternalSettings it always starts with a dot.
    ''' </summary>
    Private labelPicExtension As String
    ''' <summary>
    ''' Picture folder. After getExternalSettings it always ends with a backslash.
    ''' </summary>
    Private labelPicPath As String


    ''' <summary>
    ''' Replaced by setFrmColorSchema. Read by initGrid, the caption paint handler and the editor
    ''' colouring.
    ''' </summary>
    Private colorSchemaData As clsColorSchema
    Private frmSchemaName As String
    ''' <summary>
    ''' Setting text. A value that parses to a non-zero number turns alternating grid rows on.
    ''' </summary>
    Private gridAltRowColorSetting As String

    ''' <summary>
    ''' TextBox created in code rather than by the designer. It is handed to the grid helpers as the
    ''' internal editor and filter-bar editor, and its back colour follows the cell-select colour of
    ''' the schema.
    ''' </summary>
    Private txtEditor As System.Windows.Forms.TextBox

    ''' <summary>
    ''' DataField names of hidden grid columns, each prefixed with "#", for example
    ''' "#LosName#TeileNr". It is kept in FormSettings under FRMRES_GRIDNOTVISIBLECOLS.
    ''' </summary>
    Private colNamesNotVisble As String

    ''' <summary>
    ''' When no label data is found for a row, the first page shows the INTERNALPRINTDATA text
    ''' instead of NODATA.
    ''' </summary>
    Private flag_SendAlwaysLabelSelection As Boolean
    Private flag_LockSizing As Boolean
    Private flag_BeckhoffStyle As Boolean
    ''' <summary>
    ''' Enables the picture lookup in checkLabelPicture. Without it, pictures are never shown.
    ''' </summary>
    Private flag_WorkWithPics As Boolean
    ''' <summary>
    ''' Reset by clearDataInDisplay and set by the setLabeldataToDisplay overloads once any page
    ''' received text or a picture. showLabelData tests it to decide on the placeholder text.
    ''' </summary>
    Private flag_LabeldataFound As Boolean

    ''' <summary>
    ''' Keys into FormSettings. FRMRES_NAME is also the settings, schema and display-format module
    ''' name.
    ''' </summary>
    Private Const FRMRES_NAME As String = "LabelRePrint"
    Private Const FRMRES_PRINTTARG As String = "PrintTarget"
    Private Const FRMRES_DBQUERY As String = "DataQuery"
    Private Const FRMRES_WORKWITHPICS As String = "WorkWithPics"
    Private Const FRMRES_ALWAYSSENDLSEL As String = "SendAlwaysLabelSelection"
    Private Const FRMRES_PLCREQVAR As String = "PLCStructureNameRePrint"
    Private Const FRMRES_GRIDFONTSIZE As String = "GridFontSize"
    Private Const FRMRES_GRIDNOTVISIBLECOLS As String = "GridNotVisibleCols"
    Private Const FRMRES_FONTTABPAGE As String = "TabPage-FontSize"
    Private Const FRMRES_DISPLSCHEMA As String = "DisplColorSchema"
    Private Const FRMRES_GRIDALTERNATING As String = "GridAlternatingRowColor"

    ''' <summary>
    ''' Both function keys carry the same value, and evUserFkt accepts either one.
    ''' </summary>
    Private Const FRMRESFKEYS_MAIN As String = "LabelRePrint"
    Private Const FRMRESFKEYS_LOC As String = "LabelRePrint"
    Private Const FRMRESFKEY_SHOW As String = "Show"
    ''' <summary>
    ''' Sub-function names that ResF delivers in evUserFkt. setFixProperties registers them with
    ''' their icons.
    ''' </summary>
    Private Const LOCFRMRESFKEY_PRINT As String = "RePrintLabel"
    Private Const LOCFRMRESFKEY_PRINTTODESKTOP As String = "RePrintLabelOnDesktopPrinter"
    Private Const LOCFRMRESFKEY_PRINTTOMACHINE As String = "RePrintLabelOnMachinePrinter"
    Private Const LOCFRMRESFKEY_DELFILTER As String = "DelFilter"
    Private Const LOCFRMRESFKEY_REFRESHFRM As String = "RefreshForm"
    Private Const LOCFRMRESFKEY_EXIT As String = "Exit"

    ''' <summary>
    ''' Default PLC structure for the reprint request when the setting is empty.
    ''' </summary>
    Private Const DEF_PLCVARNAME As String = ".RePrint"

    ''' <summary>
    ''' Default texts indexed by LOCAL_TEXTID. They are handed to MyResource_SetText and
    ''' MyResource_GetText, which look up the displayed text from them. The last, empty entry stands
    ''' at index MAX.
    ''' </summary>
    Private Local_Text() As String = _
        { _
"Etikettennachdruck" _
, "Teile mit Etiketten" _
, "Druckdatenvorgaben" _
, "Keine Daten gefunden!" _
, "Interne Druckvorgabe!" _
, "Letzter Nachdruck" _
, "Der Druckkanal ist noch belegt!" _
, "Druckdaten in Zwischenablage kopiert" _
, "Maschine" _
, "Desktop" _
, "Interner Fehler / Funktion nicht möglich! (siehe Details)" _
, "" _
}
    ''' <summary>
    ''' Default header per tab page, indexed by TABPAGELabelDataIndex. setLanguage passes each entry
    ''' through cBase.resStr.
    ''' </summary>
    Private TABPAGELabelDataHeader() As String = _
        { _
"Etikettendaten" _
, "Tintendruckdaten" _
, "Druckdaten 1" _
, "Druckdaten 2" _
, "Druckdaten 3" _
}

#End Region

#Region "user functions"
    ''' <summary>
    ''' Leaves the form fully set up but hidden. No database connection exists until
    ''' ShowReprintMenue runs.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        cBase = New clsAppData()
        ' Must run after cBase exists, because initForm reads all settings and resources through
        ' it.
        initForm(cBase.appPath)
    End Sub

    ''' <summary>
    ''' Each call opens a new connection. With applPath Nothing it uses cBase.appPath. The grid is
    ''' filled before the form is shown, so the first row's label data is ready on display. A
    ''' failure reports an internal error tagged LPRN:10, and the cursor is still reset because the
    ''' Catch does not rethrow.
    ''' </summary>
    Public Sub ShowReprintMenue(Optional ByVal applPath As String = Nothing, Optional ByVal comPLCWithVB6Fmt As Boolean = False)
        Me.Cursor = Cursors.WaitCursor

        Try
            If applPath Is Nothing Then
                aktAppPath = cBase.appPath
            Else
                aktAppPath = applPath
            End If
            ' Closes any earlier connection, so repeated shows do not leave connections open.
            If aktConn IsNot Nothing Then
                aktConn.Close()
            End If
            aktConn = New OleDb.OleDbConnection()
            ' The database is always system\prog.mdb below the application path.
            aktConn.ConnectionString = DB_GetConString(aktAppPath & "\system\prog.mdb")

            aktConn.Open()

            ' Runs before initGrid because binding the grid can fire RowColChange, and the picture
            ' lookup then needs labelPicPath, labelPicExtension and the VB6 format flag.
            getExternalSettings()
            initGrid(aktConn)

            setMnuVisible()

            setFieldSizingLocked(cBase.LockResize)


        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) & " <LPRN:10>")

        End Try
        Me.Cursor = Cursors.Default


    End Sub

    Public Declare Function GetFocus Lib "user32.dll" () As Long


    ''' <summary>
    ''' Closes the PLC connection and ResF, ignoring errors. Visible is set to False before Close,
    ''' so the UserClosing branch in FormClosing, which tests Visible, lets the form really close
    ''' instead of only hiding it.
    ''' </summary>
    Public Sub CloseForm()
        Try
            Me.cPLCCom.Close_Connection()

            If ResF IsNot Nothing Then
                ResF.close()
            End If

        Catch

        End Try
        Me.Visible = False
        Me.Close()
    End Sub

#End Region

#Region "Control Eventhandler"

    ''' <summary>
    ''' -1 toggles between the machine and desktop targets.
    ''' </summary>
    Private Sub mnuTrgReprint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrgReprint.Click
        setTargetPrinter(-1)
    End Sub

    ''' <summary>
    ''' Shared by the main menu and the grid context menu.
    ''' </summary>
    Private Sub mnuDelFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelFilter.Click, cMnuDelFilter.Click
        delTabfilter()

    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        refreshForm()
    End Sub

    ''' <summary>
    ''' While the form is visible, FormClosing turns this Close into a Hide.
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try

            Me.Close()

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Stores the currently hidden grid columns in the form settings.
    ''' </summary>
    Private Sub cMnuSaveVisbleColumns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuSaveVisbleColumns.Click
        gridPieces_GetColsNotVisible()

    End Sub


#End Region

#Region "Form Eventhandler"

    ''' <summary>
    ''' The connection is closed even when the close is turned into a hide; ShowReprintMenue opens a
    ''' new one.
    ''' </summary>
    Private Sub frmPrinting_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If aktConn IsNot Nothing Then
                aktConn.Close()
            End If
            ' A user close of the visible form is cancelled and the form hidden, so the instance
            ' and its state survive. A close after CloseForm has hidden the form goes through.
            If e.CloseReason = CloseReason.UserClosing AndAlso Me.Visible Then
                e.Cancel = True
                Me.Hide()
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Uses the current target. The print ident comes from the selected tab page, because no ident
    ''' is passed.
    ''' </summary>
    Private Sub printThisLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuPrintThisLabel.Click
        Try
            callPLC_ReprintLabel(iMode_PrintTarget)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the text of the selected page's text box. That is the label data or, in picture-only
    ''' mode, the picture path. The page is chosen by its page index, not by tab position.
    ''' </summary>
    Private Sub copyThisLabelFormat_Click(sender As System.Object, e As System.EventArgs) Handles cMnuCopyThisEtkLabelFormat.Click
        Try
            Dim labelText As String = ""

            Select Case TabLabelData.GetIndexTabPage(TabLabelData.SelectedIndex)
                Case TABPAGELabelDataIndex.TABP_ETKDATA
                    If txtEtkLabel.Text.Length > 0 Then
                        labelText = txtEtkLabel.Text
                    End If
                Case TABPAGELabelDataIndex.TABP_INKDATA
                    If txtInkLabel.Text.Length > 0 Then
                        labelText = txtInkLabel.Text
                    End If
                Case TABPAGELabelDataIndex.TABP_PRNDATA1
                    If txtPrnData1.Text.Length > 0 Then
                        labelText = txtPrnData1.Text
                    End If
                Case TABPAGELabelDataIndex.TABP_PRNDATA2
                    If txtPrnData2.Text.Length > 0 Then
                        labelText = txtPrnData2.Text
                    End If
                Case TABPAGELabelDataIndex.TABP_PRNDATA3
                    If txtPrnData3.Text.Length > 0 Then
                        labelText = txtPrnData3.Text
                    End If
            End Select

            ' An empty text copies nothing and shows no hint. Clipboard.SetText also rejects an
            ' empty string.
            If labelText.Length > 0 Then
                System.Windows.Forms.Clipboard.Clear()
                System.Windows.Forms.Clipboard.SetText(labelText)
                ShowHintMsgBox(getResText(LOCAL_TEXTID.SENDTOCLIPBOARD), Nothing, getResText(LOCAL_TEXTID.MNU_HEADER), Me, "$1000$", 20)
            End If


        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Sizes every grid column to its content; errors are ignored.
    ''' </summary>
    Private Sub mnuOptiGridSize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuOptiGridSize.Click
        Try

            Grid_ColAutoSize(gridPieces)

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Paints the caption with a gradient or a solid fill, depending on GradientMode, and draws the
    ''' text centered in the label. A text 200 px wide on a label 768 px wide starts at x = 284.
    ''' </summary>
    Private Sub lblLabelData_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblLabelData.Paint
        Try
            Dim rectTitle As Rectangle
            Dim ltOrientationBrush As Brush

            'Graphic-Fläche erzeugen (entspricht jeweils dem gp-Rechteck!!)
            rectTitle = New Rectangle(0, 0, lblLabelData.ClientRectangle.Width, lblLabelData.ClientRectangle.Height)

            ' Start and end caption colours come from the schema, with the display-format defaults
            ' as fallback.
            Dim colorCapFrom As Color = CType(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR, False, 0, BaseGridDisplFormat.DefaultGridSplitCaptionColor), Color)
            Dim colorCapTo As Color = CType(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR2, False, 0, BaseGridDisplFormat.DefaultGridSplitCaptionColor2), Color)

            ' A non-zero GradientMode gives a vertical gradient from colorCapFrom to colorCapTo; 0
            ' fills with colorCapFrom only.
            If BaseGridDisplFormat.GradientMode <> 0 Then
                ltOrientationBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rectTitle, colorCapFrom, colorCapTo, Drawing2D.LinearGradientMode.Vertical)
            Else
                ltOrientationBrush = New SolidBrush(colorCapFrom)
            End If


            Try
                e.Graphics.FillRectangle(ltOrientationBrush, rectTitle)

            Catch

            End Try
            ' Brushes and the font are created and disposed on every paint.
            ltOrientationBrush.Dispose()

            Dim drawFont As Font
            Dim drawBrush As SolidBrush = New SolidBrush(Drawing.Color.Black)


            drawFont = New Font(lblLabelData.Font.Name, 10)
            ' The size is measured with the label's own font, while the drawing uses a 10-point
            ' font of the same name, so the centring follows the label font. Vertically, a 16 px
            ' text in a 24 px label starts at y = 4.
            Dim tsize As SizeF = GetTextSize(lblLabelData.Text, lblLabelData)

            Dim gp As New Point(CInt((rectTitle.Width - tsize.Width) / 2), CInt((rectTitle.Height - tsize.Height) / 2))
            Try
                e.Graphics.DrawString(lblLabelData.Text, drawFont, drawBrush, gp)
            Catch

            End Try
            drawBrush.Dispose()
            drawFont.Dispose()



        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Setting ReturnValue to False suppresses the browser's own context menu.
    ''' setLabeldataToBrowser attaches this handler to each picture browser.
    ''' </summary>
    Private Sub WebContextMenuShowing(sender As System.Object, e As System.Windows.Forms.HtmlElementEventArgs)
        e.ReturnValue = False
    End Sub


#End Region

#Region "clsFormRes Eventhandler"

    ''' <summary>
    ''' Error lines are shown in lblSPS only while the form is visible.
    ''' </summary>
    Private Sub resF_errLine(e As clsFormRes.evErrLineArgs) Handles ResF.errLine
        Try

            If Me.Visible Then
                ShowErrorInLine(e, lblSPS, Me.BackColor)
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Acts only on key or button release (buttonUp True). FRMRESFKEY_SHOW works even while the
    ''' form is hidden; every other sub-function runs only while the form is visible and is
    ''' otherwise marked handled without acting.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles ResF.evUserFkt
        Try
            If e.buttonUp = False Then Exit Sub
        Catch

        End Try
        Try
            If e.fktName = FRMRESFKEYS_MAIN OrElse e.fktName = FRMRESFKEYS_LOC Then

                Select Case e.subFktName

                    Case FRMRESFKEY_SHOW
                        Call ShowReprintMenue(aktAppPath)
                        e.handled = True

                    Case Else
                        If Me.Visible Then
                            Select Case e.subFktName

                                Case LOCFRMRESFKEY_PRINT
                                    ' e.parameter becomes the print ident; see
                                    ' callPLC_ReprintLabel for how it is checked.
                                    callPLC_ReprintLabel(iMode_PrintTarget, e.parameter)
                                    e.handled = True

                                Case LOCFRMRESFKEY_PRINTTOMACHINE
                                    ' Forces the machine target (0) whatever iMode_PrintTarget
                                    ' holds; the desktop case below forces 1.
                                    callPLC_ReprintLabel(TRGREPRINT.MACHINE, e.parameter)
                                    e.handled = True

                                Case LOCFRMRESFKEY_PRINTTODESKTOP
                                    callPLC_ReprintLabel(TRGREPRINT.OFFICE, e.parameter)
                                    e.handled = True

                                Case LOCFRMRESFKEY_DELFILTER
                                    delTabFilter()
                                    e.handled = True

                                Case LOCFRMRESFKEY_REFRESHFRM
                                    Me.refreshForm()
                                    e.handled = True

                                Case LOCFRMRESFKEY_EXIT
                                    Me.Close()
                                    e.handled = True

                            End Select

                        Else
                            e.handled = True

                        End If
                End Select

            End If


        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Reapplies the splitter lock, all texts and the label panel of the current row. The grid data
    ''' and the colour schema are left as they are.
    ''' </summary>
    Private Sub resF_refreshForm() Handles ResF.refreshForm

        setFieldSizingLocked(cBase.LockResize)

        setLanguage()
        showLabelInfo()

    End Sub

#End Region


#Region "Eventhandler inherited settings class"

    ''' <summary>
    ''' Value 2 sets bit &amp;B10 in refreshForm, which reloads the colour schema and refreshes ResF
    ''' as well as the grid.
    ''' </summary>
    Private Sub projSettings_SettingsSaved() Handles ProjSettings.SettingsSaved

        Try

            If BaseGridDisplFormat.HasChanged("LabelRePrint") Then
                refreshForm(2)
            End If

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' The hidden-column list is written back into the settings first. A changed query mode
    ''' rebuilds the grid. A changed schema name or alternating-row setting sets setData to 2, so
    ''' the schema is reloaded; otherwise setFrmColorSchema(0) only reapplies the grid font.
    ''' </summary>
    Private Sub formSettings_SettingsSaved() Handles FormSettings.SettingsSaved
        Try
            FormSettings.item(FRMRES_GRIDNOTVISIBLECOLS) = colNamesNotVisble

            If GetChangedSettingParameter(FormSettings.item(FRMRES_DBQUERY), 0, iMode_DataBaseQuery, "0#3") Then
                If aktConn IsNot Nothing Then
                    Call initGrid(aktConn)
                End If
            End If

            If cLabelReq IsNot Nothing Then
                ' Changes the PLC structure used by later reprint requests.
                GetChangedSettingParameter(FormSettings.item(FRMRES_PLCREQVAR), DEF_PLCVARNAME, cLabelReq.plcVarName)
            End If

            Dim setData As Integer = 0
            If GetChangedSettingParameter(FormSettings.item(FRMRES_DISPLSCHEMA), "Base", frmSchemaName) Then
                setData = 2
            End If

            If GetChangedSettingParameter(FormSettings.item(FRMRES_GRIDALTERNATING), "", gridAltRowColorSetting) Then
                setData = 2
            End If

            setFrmColorSchema(setData)

            GetChangedSettingParameter(FormSettings.item(FRMRES_ALWAYSSENDLSEL), False, flag_SendAlwaysLabelSelection)
            GetChangedSettingParameter(FormSettings.item(FRMRES_WORKWITHPICS), False, flag_WorkWithPics)

            ' The tab font size is checked against "8#30" with 10 as the default.
            TabLabelData.SetFontSize(GetCheckedSettingParameter(FormSettings.item(FRMRES_FONTTABPAGE), 10.0F, "8#30"))

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) & " <LPRN: 90>")
        End Try

    End Sub

#End Region

#Region "Eventhandler Work-Grid "

    ''' <summary>
    ''' Rebuilds the data set from the query chosen by iMode_DataBaseQuery. The grid stays disabled
    ''' while it is rebound, so gridPieces_RowColChange, which checks Enabled, does not load label
    ''' data halfway through. If the chosen query fails, the plain Druckdaten query is tried; if
    ''' that fails too, the error is reported and aktConn becomes Nothing.
    ''' </summary>
    Private Sub initGrid(ByVal conn As OleDb.OleDbConnection)
        Dim sqlQuery As String

        Try

            If conn IsNot Nothing Then
                gridPieces.Enabled = False
                gridPieces.DataSource = Nothing

                If dsPieces IsNot Nothing Then
                    ' The previous data set is emptied before a new one replaces it.
                    dsPieces.Clear()
                End If
                dsPieces = New DataSet()


                ' 1 and 2 read whole tables; 0, 3 and any other value read only LosName and
                ' TeileNr from Druckdaten.
                Select Case iMode_DataBaseQuery
                    Case 0
                        sqlQuery = "SELECT LosName, TeileNr FROM Druckdaten"
                    Case 1
                        sqlQuery = "SELECT * FROM NachfertigungsListe"
                    Case 2
                        sqlQuery = "SELECT * FROM Etikettennachdruck"
                    Case Else
                        sqlQuery = "SELECT LosName, TeileNr FROM Druckdaten"
                End Select
                adapPieces = New OleDb.OleDbDataAdapter(sqlQuery, conn)
                adapPieces.AcceptChangesDuringUpdate = True
                adapPieces.AcceptChangesDuringFill = True

                adapPieces = New OleDb.OleDbDataAdapter(sqlQuery, conn)
                adapPieces.AcceptChangesDuringUpdate = True
                adapPieces.AcceptChangesDuringFill = True

                Try

                    ' Fill creates the table dsPieceTabName in dsPieces, the name later used for
                    ' binding and filtering.
                    adapPieces.Fill(dsPieces, dsPieceTabName)
                Catch ex As Exception
                    ' Fallback to the same query as mode 0. An error here reaches the outer Catch.
                    sqlQuery = "SELECT LosName, TeileNr FROM Druckdaten"
                    adapPieces = New OleDb.OleDbDataAdapter(sqlQuery, conn)
                    adapPieces.AcceptChangesDuringUpdate = True
                    adapPieces.AcceptChangesDuringFill = True

                    adapPieces.Fill(dsPieces, dsPieceTabName)
                End Try

                gridPieces.Enabled = False
                ' Binding to DefaultView is what makes the RowFilter set in
                ' gridPieces_FilterChange take effect.
                gridPieces.DataSource = dsPieces.Tables(dsPieceTabName).DefaultView
                gridPieces.DataMember = dsPieceTabName

                gridPieces.Rebind(False)
                gridPieces.Caption = getResText(LOCAL_TEXTID.TXT_HEADER)
                Grid_SetToColorSchema(gridPieces, colorSchemaData, False)

                Grid_GetColumnsText(gridPieces, cBase)
                ' Hides the columns named in colNamesNotVisble.
                Grid_SetColNotVisible(gridPieces, colNamesNotVisble)
                ' Alternating rows are on when gridAltRowColorSetting parses to a non-zero value.
                Grid_LockedSettings(gridPieces, True, False, (GetCheckedSettingParameter(gridAltRowColorSetting, 0, "") <> 0), False, False)

                Grid_SetInternalEditor(gridPieces, txtEditor)


                ' From here on, row changes update the label panel.
                gridPieces.Enabled = True

                ' Keeps the field on the connection this grid was loaded from, which showLabelData
                ' later uses.
                aktConn = conn

            End If

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) & " <LPRN:11>")
            aktConn = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Loads the label data of the new row only while the grid is enabled. The static flag stops a
    ''' nested call if showLabelInfo itself causes another row change.
    ''' </summary>
    Private Sub gridPieces_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles gridPieces.RowColChange
        Static bInProcess As Boolean = False

        If gridPieces.Enabled Then
            If Not bInProcess Then
                bInProcess = True
                showLabelInfo()
                bInProcess = False

            End If
        End If

    End Sub

    ''' <summary>
    ''' Reapplies the display font after a row resize.
    ''' </summary>
    Private Sub gridPieces_RowResize(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles gridPieces.RowResize
        Try
            Grid_SetDiplayFont(gridPieces)
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Builds a DataView RowFilter from every filter bar cell, joined with AND. Text columns match
    ''' anywhere, for example "LosName LIKE '%A1%'". Int32 and Double columns match as a string
    ''' prefix, so "12" finds 12, 120 and 1234. Columns of any other type are ignored. Single quotes
    ''' are doubled.
    ''' </summary>
    Private Sub gridPieces_FilterChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridPieces.FilterChange
        Dim filterString As System.Text.StringBuilder

        Dim col As C1.Win.C1TrueDBGrid.C1DataColumn

        Try

            filterString = New System.Text.StringBuilder

            For Each col In gridPieces.Columns

                ' Columns with empty filter text are skipped, so an empty filter bar yields an
                ' empty RowFilter and shows all rows.
                If col.FilterText.Length > 0 AndAlso (col.DataType Is GetType(String) OrElse col.DataType Is GetType(Int32) OrElse col.DataType Is GetType(Double)) Then
                    'Aufbau des Filterstring gemäss Sql-Abfrage-Syntax
                    If filterString.Length > 0 Then filterString.Append(" AND ")

                    If col.DataType Is GetType(String) Then
                        filterString.Append(col.DataField + " LIKE " + "'" + "%" + col.FilterText.Replace("'", "''") + "%" + "'")
                    ElseIf col.DataType Is GetType(Int32) Then
                        ' Converting the number to text is what lets LIKE work on it; the trailing
                        ' * makes the filter text a prefix.
                        filterString.Append("Convert(" + col.DataField + ", 'System.String') LIKE " + "'" + col.FilterText.Replace("'", "''") + "*" + "'")
                    ElseIf col.DataType Is GetType(Double) Then
                        filterString.Append("Convert(" + col.DataField + ", 'System.String') LIKE " + "'" + col.FilterText.Replace("'", "''") + "*" + "'")
                    End If

                End If

            Next

            Try
                ' A filter expression the DataView rejects throws here and is ignored, leaving the
                ' previous filter in place.
                dsPieces.Tables(dsPieceTabName).DefaultView.RowFilter = filterString.ToString

            Catch ex As Exception

            End Try

            ' Filtering can move the current row, so the label panel is reloaded.
            showLabelInfo()
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Reads visibility from the first split only. For example, hidden LosName and TeileNr columns
    ''' give "#LosName#TeileNr". The list is stored at once, and formSettings_SettingsSaved writes
    ''' it again on every save.
    ''' </summary>
    Private Sub gridPieces_GetColsNotVisible()
        Try
            colNamesNotVisble = ""
            For Each col As Object In gridPieces.Splits.Item(0).DisplayColumns
                If Not col.Visible Then colNamesNotVisble &= "#" & col.DataColumn.DataField
            Next

            FormSettings.item(FRMRES_GRIDNOTVISIBLECOLS) = colNamesNotVisble

        Catch
        End Try

    End Sub

#End Region

#Region "private functions"
    ''' <summary>
    ''' Reads every form setting, registering missing ones with their defaults through
    ''' FormSettings.add, whose result is used as the current value. setFixProperties runs before
    ''' ResF is created, so the user functions and icons are registered before ResF uses them. A
    ''' failure is logged to the application event log with tag LPRN:3.
    ''' </summary>
    Private Sub initForm(ByVal applPath As String)

        Try
            txtEditor = New System.Windows.Forms.TextBox()

            setFixProperties()

            MyResource_SetText(cBase, Local_Text)

            'Resource-Handling
            ResF = New clsFormRes(Me, FRMRESFKEYS_MAIN, FRMRESFKEYS_LOC, Panel1, Nothing, False, Nothing, "", True)
            ' F5 triggers the reprint with the current target, and F12 closes the form, which in
            ' practice hides it.
            ResF.setFktButtonText(System.Windows.Forms.Keys.F5, 0, "RePrint", FRMRESFKEYS_LOC, LOCFRMRESFKEY_PRINT)
            ResF.setFktButtonText(System.Windows.Forms.Keys.F12, 0, LOCFRMRESFKEY_EXIT, FRMRESFKEYS_LOC, LOCFRMRESFKEY_EXIT)

            FormSettings = New clsMySettings(FRMRES_NAME)
            ProjSettings = cBase.getSettings("ProjectSettings")
            ' Query mode is limited by "0#3" and defaults to 0.
            iMode_DataBaseQuery = GetCheckedSettingParameter(FormSettings.add(FRMRES_DBQUERY, "0"), 0, "0#3")
            flag_SendAlwaysLabelSelection = GetCheckedSettingParameter(FormSettings.add(FRMRES_ALWAYSSENDLSEL, "0"), False)

            ' The stored target is checked against "0#9". setTargetPrinter treats every value but
            ' 1 as the machine.
            setTargetPrinter(GetCheckedSettingParameter(FormSettings.add(FRMRES_PRINTTARG, CStr(TRGREPRINT.MACHINE)), 0, "0#9"))

            flag_WorkWithPics = GetCheckedSettingParameter(FormSettings.add(FRMRES_WORKWITHPICS, "0"), False)

            ' Registers this module, so that BaseGridDisplFormat.HasChanged("LabelRePrint") can
            ' report changes later.
            BaseGridDisplFormat.AddModul(FRMRES_NAME)
            frmSchemaName = GetCheckedSettingParameter(FormSettings.add(FRMRES_DISPLSCHEMA, "Base"), "Base")
            gridAltRowColorSetting = GetCheckedSettingParameter(FormSettings.add(FRMRES_GRIDALTERNATING, ""), "")

            FormSettings.add(FRMRES_GRIDFONTSIZE, "")

            colNamesNotVisble = FormSettings.add(FRMRES_GRIDNOTVISIBLECOLS, "")

            FormSettings.add(FRMRES_FONTTABPAGE, "10")
            TabLabelData.SetFontSize(GetCheckedSettingParameter(FormSettings.item(FRMRES_FONTTABPAGE), 10.0F, "8#30"))

            ' Bit 1: loads the schema and applies grid colours, grid font size and alternating
            ' rows from the settings.
            setFrmColorSchema(1)

            ' Stays hidden until ShowReprintMenue shows it.
            Me.Visible = False

            ' The request object exists from here on. getExternalSettings and
            ' formSettings_SettingsSaved only update it when it is not Nothing.
            cLabelReq = New clsLabelReq(GetCheckedSettingParameter(FormSettings.add(FRMRES_PLCREQVAR, DEF_PLCVARNAME), DEF_PLCVARNAME), False)

            aktConn = Nothing
            aktLos = ""
            aktTeileNr = 0
            aktAppPath = applPath

            TabLabelData.SetBasePages()

            setLabeldataToDisplay()

            ' aktTeileNr is still 0 here, so the info line reads "none".
            setInfoText()


        Catch ex As Exception
            cBase.msgBoxComm(ex.Message + " <LPRN:3>", ProjNetMain.clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, True)
        End Try

    End Sub

    ''' <summary>
    ''' reLoadRes is a bit set for setFrmColorSchema: 1 loads the schema with font and alternating
    ''' rows from the settings, 2 reloads the schema from the current fields, and 0 only reapplies
    ''' the grid font. Bit 2 also refreshes ResF; for example 2 And &amp;B10 is non-zero, so
    ''' ResF.refresh runs.
    ''' </summary>
    Private Sub refreshForm(Optional ByVal reLoadRes As Integer = 0)

        initGrid(aktConn)

        setLanguage()

        setFrmColorSchema(reLoadRes)

        ' The Integer result of And is used as a Boolean; any non-zero value counts as True.
        If reLoadRes And &B10 Then
            ResF.refresh()
        End If

    End Sub

    ''' <summary>
    ''' Returns the resource text for resTextID, with Local_Text as defaults and the form title
    ''' passed along. If the lookup throws, the result is a marker such as "PrintingMsgID: 6 " for
    ''' PRINTERINUSE.
    ''' </summary>
    Private Function getResText(ByVal resTextID As Integer, Optional ByVal killPlural As String = Nothing) As String
        Dim rKey As String

        Try
            rKey = MyResource_GetText(cBase, Local_Text, resTextID, killPlural, Me.Text)

        Catch
            rKey = "PrintingMsgID: " & CStr(resTextID) & " "

        End Try

        Return rKey

    End Function

    ''' <summary>
    ''' Reads the picture folder and extension from the "Nachfertigung" settings and the data format
    ''' from the machine settings. The folder gets a trailing backslash, so "C:\Labels" becomes
    ''' "C:\Labels\". The extension gets a leading dot, so "wmf" becomes ".wmf". An empty or
    ''' unreadable value falls back to appPath\Prod\Images\ and ".wmf".
    ''' </summary>
    Private Sub getExternalSettings()

        Try

            Try
                labelPicPath = GetCheckedSettingParameter(cBase.getSettings("Nachfertigung").item("CAD-PrintPath"), "")

                If labelPicPath.Length > 0 Then
                    If Not labelPicPath.EndsWith("\") Then
                        labelPicPath &= "\"
                    End If

                Else
                    labelPicPath = aktAppPath & "\Prod\Images\"

                End If
            Catch
                labelPicPath = aktAppPath & "\Prod\Images\"
            End Try


            Try
                labelPicExtension = GetCheckedSettingParameter(cBase.getSettings("Nachfertigung").item("CAD-PrintExtension"), "")

                If labelPicExtension.Length > 0 Then
                    If Not labelPicExtension.StartsWith(".") Then
                        labelPicExtension = "." & labelPicExtension
                    End If

                Else
                    labelPicExtension = ".wmf"

                End If

            Catch
                labelPicExtension = ".wmf"

            End Try

            ' Only updated once initForm has created cLabelReq.
            If cLabelReq IsNot Nothing Then
                cLabelReq.bWithVB6Format = GetCheckedSettingParameter(cBase.getSettings("MachineSettings").item("VB6-Dataformat"), False)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A negative mode toggles: 0 becomes 1 and 1 becomes 0. Mode 1 selects the desktop, and every
    ''' other value the machine. The label shows the current target, while the menu icon shows the
    ''' other target, the one a click on the menu switches to.
    ''' </summary>
    Private Sub setTargetPrinter(ByVal mode As Integer)

        Dim iconSize As Integer
        Try
            VisuInBeckhoffstyle(iconSize)

            If mode < 0 Then

                If iMode_PrintTarget = 0 Then
                    mode = 1
                Else
                    mode = 0
                End If
            End If

            Select Case mode

                Case 1
                    iMode_PrintTarget = 1

                    lblTargetPrinter.Text = getResText(LOCAL_TEXTID.PRINTTARG_DESKTOP)
                    lblTargetPrinter.Image = cBase.GetImageFromStyleImageList(StyleIcons.DefIconNames.DESKTOP, 16)
                    mnuTrgReprint.Image = cBase.ConnBuilder.StyleIcons.ImageScalToSize(flag_BeckhoffStyle, StyleIcons.DefIconNames.FACTORY, iconSize, iconSize)

                Case Else
                    iMode_PrintTarget = 0

                    lblTargetPrinter.Text = getResText(LOCAL_TEXTID.PRINTTARG_MACHINE)
                    lblTargetPrinter.Image = cBase.GetImageFromStyleImageList(StyleIcons.DefIconNames.FACTORY, 16)
                    mnuTrgReprint.Image = cBase.ConnBuilder.StyleIcons.ImageScalToSize(flag_BeckhoffStyle, StyleIcons.DefIconNames.DESKTOP, iconSize, iconSize)
            End Select

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Bit 1 takes precedence, so funcCall 3 acts like 1. Only in the other branch is the grid font
    ''' reapplied from the settings, with or without a schema reload for bit 2. The text editor
    ''' colour is always updated. With funcCall 0 the schema object is kept and only the font and
    ''' editor colour are applied.
    ''' </summary>
    Private Sub setFrmColorSchema(Optional ByVal funcCall As Integer = 0)
        Try

            If funcCall And &B1 Then
                colorSchemaData = New clsColorSchema(cBase.appPath, FRMRES_NAME, frmSchemaName)
                Grid_SetToColorSchema(gridPieces, colorSchemaData, True, "", 0, False, FormSettings.item(FRMRES_GRIDFONTSIZE), GetCheckedSettingParameter(FormSettings.item(FRMRES_GRIDALTERNATING), 0, ""))
                lblLabelData.BackColor = CType(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR), Color)

            Else
                If funcCall And &B10 Then
                    colorSchemaData = New clsColorSchema(cBase.appPath, FRMRES_NAME, frmSchemaName)
                    Grid_SetToColorSchema(gridPieces, colorSchemaData, False, "", 0, False, "", GetCheckedSettingParameter(gridAltRowColorSetting, 0, ""))
                    ' Alternating rows follow the stored setting text, so a change applies without
                    ' reloading from FormSettings.
                    gridPieces.AlternatingRows = (GetCheckedSettingParameter(gridAltRowColorSetting, 0, "") <> 0)

                    lblLabelData.BackColor = CType(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR), Color)
                End If

                Grid_SetDiplayFont(gridPieces, FormSettings.item(FRMRES_GRIDFONTSIZE))

            End If


            If txtEditor IsNot Nothing Then
                txtEditor.BackColor = CType(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CELLSELECTCOLOR, False, 25, BaseGridDisplFormat.DefaultGridSelectedCellColor), Color)
            End If
        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Builds the version entry as the product name, a line break, then the form Name followed by "
    ''' / V " and FRM_VERSION. It then updates the style-dependent icon.
    ''' </summary>
    Private Sub setFixFieldText()

        Try
            mnuSubVersion.Text = Me.ProductName & vbCrLf & Me.Name & " / V " & FRM_VERSION
            setBeckhoffStyle()
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Registers each user function under FRMRESFKEYS_MAIN with its icon, so that ResF can offer
    ''' it, and stores the icon info in the Tag of each menu entry.
    ''' </summary>
    Private Sub setFixProperties()
        Try
            cBase.resAddUserFkt(FRMRESFKEYS_MAIN, FRMRESFKEY_SHOW, StyleIcons.DefIconNames.RUNNING)
            cBase.resAddUserFkt(FRMRESFKEYS_MAIN, LOCFRMRESFKEY_PRINT, StyleIcons.DefIconNames.RUNNING)
            cBase.resAddUserFkt(FRMRESFKEYS_MAIN, LOCFRMRESFKEY_PRINTTOMACHINE, StyleIcons.DefIconNames.FACTORY)
            cBase.resAddUserFkt(FRMRESFKEYS_MAIN, LOCFRMRESFKEY_PRINTTODESKTOP, StyleIcons.DefIconNames.DESKTOP)
            cBase.resAddUserFkt(FRMRESFKEYS_MAIN, LOCFRMRESFKEY_DELFILTER, StyleIcons.DefIconNames.RESET)

            cBase.resAddUserFkt(FRMRESFKEYS_MAIN, LOCFRMRESFKEY_REFRESHFRM, StyleIcons.DefIconNames.Refresh)

            cBase.resAddUserFkt(FRMRESFKEYS_MAIN, LOCFRMRESFKEY_EXIT, StyleIcons.DefIconNames.EXITAPPL)


            cBase.WriteStyleIconInfoToCtrlTag(mnuData, StyleIcons.DefIconNames.DBTABLE)
            cBase.WriteStyleIconInfoToCtrlTag(mnuExit, StyleIcons.DefIconNames.EXITAPPL)
            cBase.WriteStyleIconInfoToCtrlTag(mnuDelFilter, StyleIcons.DefIconNames.RESET)
            cBase.WriteStyleIconInfoToCtrlTag(mnuRefresh, StyleIcons.DefIconNames.Refresh)
            cBase.WriteStyleIconInfoToCtrlTag(mnuVersion, StyleIcons.DefIconNames.VERSION)
            cBase.WriteStyleIconInfoToCtrlTag(mnuSubVersion, StyleIcons.DefIconNames.VERSION)

            cBase.WriteStyleIconInfoToCtrlTag(cMnuPrintThisLabel, StyleIcons.DefIconNames.RUNNING)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuCopyThisEtkLabelFormat, StyleIcons.DefIconNames.EDIT)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuDelFilter, StyleIcons.DefIconNames.RESET)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuOptiGridSize, StyleIcons.DefIconNames.AUTOSIZECOL)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuSaveVisbleColumns, StyleIcons.DefIconNames.SETTOFACTORYSETTING)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The info icon is reloaded only when the style flag changed or before the first display.
    ''' </summary>
    Private Sub setBeckhoffStyle()
        Try
            If flag_BeckhoffStyle <> VisuInBeckhoffstyle(cBase) OrElse Not bFirstDisplayDone Then
                flag_BeckhoffStyle = VisuInBeckhoffstyle(cBase)

                lblInfo.Image = cBase.GetImageFromStyleImageList(StyleIcons.DefIconNames.INFO, 16)

            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Index 0 (MNU_HEADER) is the window title. Each tab header is set in its own Try, so one
    ''' failing page does not stop the rest. Grid captions and the version text follow.
    ''' </summary>
    Private Sub setLanguage()
        Dim iLng As Integer

        Try
            Me.Text = getResText(0)

            With TabLabelData
                For iLng = 0 To TABPAGELabelDataHeader.GetUpperBound(0)
                    Try
                        .WriteNameTabPage(iLng, cBase.resStr(TABPAGELabelDataHeader(iLng)))

                    Catch

                    End Try
                Next
            End With

            If gridPieces IsNot Nothing Then
                Grid_GetColumnsText(gridPieces, cBase)
            End If

            setFixFieldText()

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' The first show forces the Normal window state; later shows keep the window state. The grid
    ''' gets the focus so that keyboard use starts there.
    ''' </summary>
    Private Sub setMnuVisible()
        setLanguage()

        If Not bFirstDisplayDone Then
            bFirstDisplayDone = True
            Me.WindowState = FormWindowState.Normal
        End If

        cBase.showFrm(Me)

        gridPieces.Focus()

    End Sub

    ''' <summary>
    ''' Locks or frees the splitter between the grid and the label panel.
    ''' </summary>
    Private Sub setFieldSizingLocked(ByVal value As Boolean)
        Me.flag_LockSizing = value

        SplitContainer1.IsSplitterFixed = Me.flag_LockSizing

    End Sub

    ''' <summary>
    ''' Reads LosName and TeileNr of the current row. Queries that return joined tables name the
    ''' columns "Druckdaten.LosName" and "Druckdaten.TeileNr", hence the second try. The caption
    ''' becomes, for example, the TXT_LABELDATA text followed by ": A1 / 12". A failure, such as an
    ''' empty grid, resets aktTeileNr so no reprint can be sent, and clears the panel.
    ''' </summary>
    Private Sub showLabelInfo()
        Dim sInfo As String
        Dim sLosName As String = ""
        Dim sTeileNr As String = ""
        Try


            Try
                sLosName = gridPieces(gridPieces.Row, "LosName").ToString
            Catch
                sLosName = gridPieces(gridPieces.Row, "Druckdaten.LosName").ToString
            End Try

            Try
                sTeileNr = gridPieces(gridPieces.Row, "TeileNr").ToString
            Catch
                sTeileNr = gridPieces(gridPieces.Row, "Druckdaten.TeileNr").ToString
            End Try

            sInfo = ": " & sLosName & " / " & sTeileNr

            lblLabelData.Text = getResText(LOCAL_TEXTID.TXT_LABELDATA) & sInfo

            showLabelData(sLosName, sTeileNr)

        Catch ex As Exception
            aktTeileNr = 0
            lblLabelData.Text = getResText(LOCAL_TEXTID.TXT_LABELDATA)
            clearDataInDisplay()

        End Try

    End Sub

    ''' <summary>
    ''' Always clears the display first. With both values non-empty, it looks up the Druckdaten row
    ''' of the part. A found row fills pages 0 and 1 from the reader. With no row and pictures
    ''' enabled, all five pages are filled from picture files. If nothing was found either way, page
    ''' 0 shows NODATA or INTERNALPRINTDATA.
    ''' </summary>
    Private Sub showLabelData(ByVal losname As String, ByVal teileNr As String)
        Dim readCMD As OleDb.OleDbCommand
        Dim labelReader As OleDb.OleDbDataReader
        Dim i As Integer

        Try

            clearDataInDisplay()

            Dim iRow As Integer = gridPieces.Row
            If losname.Length > 0 AndAlso teileNr.Length > 0 Then

                readCMD = New OleDb.OleDbCommand()
                ' OleDb parameters are positional, so they must be added in the order of the ?
                ' marks: lot name, then part number.
                readCMD.CommandText = "SELECT * FROM Druckdaten WHERE (LosName=? AND TeileNr=?);"
                readCMD.Connection = aktConn

                Try
                    readCMD.Parameters.AddWithValue("@LosName", losname)
                    readCMD.Parameters.AddWithValue("@TeileNr", CLng(teileNr))
                    ' Cleared before the read, so an error during the lookup leaves no part to
                    ' reprint.
                    aktTeileNr = 0
                    labelReader = readCMD.ExecuteReader()
                    ' Moves to the first record before the columns are read.
                    labelReader.Read()

                    Try

                        If labelReader.HasRows = True Then
                            Dim schemaTable As DataTable = labelReader.GetSchemaTable()
                            ' In this loop only indexes 0 (label data) and 1 (ink data) reach
                            ' setLabeldataToDisplay.
                            For i = 0 To 4
                                If i > 1 Then
                                    If schemaTable.Columns.Contains("Druckdaten" & CStr(i - 1)) Then

                                    End If

                                Else
                                    setLabeldataToDisplay(i, labelReader, losname, teileNr)
                                End If
                            Next

                        Else
                            ' No database row: the five pages are filled from picture files only,
                            ' the paths shown as text.
                            If flag_WorkWithPics Then
                                For i = 0 To 4
                                    setLabeldataToDisplay(i, losname, teileNr)


                                Next
                            End If
                        End If

                        ' Reached whether or not a row was found, so any selected part can be sent
                        ' for reprint once the lookup ran without an exception.
                        aktLos = losname
                        aktTeileNr = CLng(teileNr)


                    Catch

                    End Try

                    ' The reader is closed before the connection is used again.
                    labelReader.Close()

                    ' The placeholder text always goes into page 0.
                    If Not flag_LabeldataFound Then
                        If flag_SendAlwaysLabelSelection Then
                            setLabeldataToDisplay(0, getResText(LOCAL_TEXTID.INTERNALPRINTDATA))
                        Else

                            setLabeldataToDisplay(0, getResText(LOCAL_TEXTID.NODATA))
                        End If
                    End If


                Catch
                    setLabeldataToDisplay(0, getResText(LOCAL_TEXTID.NODATA))

                End Try

            End If


        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Empties the five text boxes, collapses the five picture panels and resets
    ''' flag_LabeldataFound. The browsers keep their last page, but they are hidden with their
    ''' panels.
    ''' </summary>
    Private Sub clearDataInDisplay()
        Try
            txtEtkLabel.Clear()
            tabEtkDataSplitContainer.Panel2Collapsed = True

            txtInkLabel.Clear()
            tabInkDataSplitContainer.Panel2Collapsed = True


            txtPrnData1.Clear()
            tabPrnData1SplitContainer.Panel2Collapsed = True

            txtPrnData2.Clear()
            tabPrnData2SplitContainer.Panel2Collapsed = True

            txtPrnData3.Clear()
            tabPrnData3SplitContainer.Panel2Collapsed = True

            flag_LabeldataFound = False

        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Fills one page from the reader: the text from that page's column, then the picture panel
    ''' through checkLabelPicture. A missing column leaves the text empty, since the display was
    ''' already cleared. The page counts as found if it has text or a visible picture panel.
    ''' </summary>
    Private Sub setLabeldataToDisplay(ByVal trgTab As Integer, ByVal reader As OleDb.OleDbDataReader, ByVal losName As String, ByVal teileNr As Long)
        Dim fullPicPath As String

        Try
            fullPicPath = ""

            Select Case trgTab
                Case TABPAGELabelDataIndex.TABP_ETKDATA
                    Try
                        txtEtkLabel.Text = reader("Etikettendaten").ToString
                    Catch

                    End Try

                    Try

                        ' checkLabelPicture also loads the found file into the page's browser.
                        If checkLabelPicture(trgTab, losName, teileNr, fullPicPath) Then
                            tabEtkDataSplitContainer.Panel2Collapsed = False

                        Else

                            tabEtkDataSplitContainer.Panel2Collapsed = True
                        End If
                    Catch

                    End Try


                    If txtEtkLabel.Text.Length > 0 OrElse Not tabEtkDataSplitContainer.Panel2Collapsed Then
                        flag_LabeldataFound = True
                    End If

                Case TABPAGELabelDataIndex.TABP_PRNDATA1
                    Try
                        txtPrnData1.Text = reader("Druckdaten1").ToString
                    Catch ex As Exception

                    End Try
                    Try
                        If checkLabelPicture(trgTab, losName, teileNr, fullPicPath) Then
                            tabPrnData1SplitContainer.Panel2Collapsed = False

                        Else

                            tabPrnData1SplitContainer.Panel2Collapsed = True
                        End If
                    Catch

                    End Try


                    If txtPrnData1.Text.Length > 0 OrElse Not tabPrnData1SplitContainer.Panel2Collapsed Then
                        flag_LabeldataFound = True
                    End If

                Case TABPAGELabelDataIndex.TABP_PRNDATA2
                    Try
                        txtPrnData2.Text = reader("Druckdaten2").ToString
                    Catch

                    End Try
                    Try

                        If checkLabelPicture(trgTab, losName, teileNr, fullPicPath) Then
                            tabPrnData2SplitContainer.Panel2Collapsed = False

                        Else

                            tabPrnData2SplitContainer.Panel2Collapsed = True
                        End If
                    Catch

                    End Try


                    If txtPrnData2.Text.Length > 0 OrElse Not tabPrnData2SplitContainer.Panel2Collapsed Then
                        flag_LabeldataFound = True
                    End If

                Case TABPAGELabelDataIndex.TABP_PRNDATA3
                    Try
                        txtPrnData3.Text = reader("Druckdaten3").ToString
                    Catch

                    End Try
                    Try

                        If checkLabelPicture(trgTab, losName, teileNr, fullPicPath) Then
                            tabPrnData3SplitContainer.Panel2Collapsed = False

                        Else

                            tabPrnData3SplitContainer.Panel2Collapsed = True
                        End If
                    Catch

                    End Try


                    If txtPrnData3.Text.Length > 0 OrElse Not tabPrnData3SplitContainer.Panel2Collapsed Then
                        flag_LabeldataFound = True
                    End If

                Case TABPAGELabelDataIndex.TABP_INKDATA
                    Try
                        txtInkLabel.Text = reader("Tintendruckdaten").ToString
                    Catch

                    End Try
                    Try

                        If checkLabelPicture(trgTab, losName, teileNr, fullPicPath) Then
                            tabInkDataSplitContainer.Panel2Collapsed = False

                        Else

                            tabInkDataSplitContainer.Panel2Collapsed = True
                        End If
                    Catch

                    End Try


                    If txtInkLabel.Text.Length > 0 OrElse Not tabInkDataSplitContainer.Panel2Collapsed Then
                        flag_LabeldataFound = True
                    End If


            End Select

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Picture-only variant. The found file path is written into the text box, so the copy menu
    ''' copies the path, and the page counts as found only when its picture panel is shown.
    ''' </summary>
    Private Sub setLabeldataToDisplay(ByVal trgTab As Integer, ByVal losName As String, ByVal teileNr As Long)
        Dim fullPicPath As String
        Try

            fullPicPath = ""

            Select Case trgTab
                Case TABPAGELabelDataIndex.TABP_ETKDATA
                    Try

                        If checkLabelPicture(trgTab, losName, teileNr, fullPicPath) Then
                            txtEtkLabel.Text = fullPicPath
                            tabEtkDataSplitContainer.Panel2Collapsed = False

                        Else

                            tabEtkDataSplitContainer.Panel2Collapsed = True
                        End If
                    Catch

                    End Try

                    If Not tabEtkDataSplitContainer.Panel2Collapsed Then
                        flag_LabeldataFound = True
                    End If

                Case TABPAGELabelDataIndex.TABP_PRNDATA1
                    Try

                        If checkLabelPicture(trgTab, losName, teileNr, fullPicPath) Then
                            txtPrnData1.Text = fullPicPath
                            tabPrnData1SplitContainer.Panel2Collapsed = False

                        Else

                            tabPrnData1SplitContainer.Panel2Collapsed = True
                        End If
                    Catch

                    End Try

                    If Not tabPrnData1SplitContainer.Panel2Collapsed Then
                        flag_LabeldataFound = True
                    End If

                Case TABPAGELabelDataIndex.TABP_PRNDATA2
                    Try

                        If checkLabelPicture(trgTab, losName, teileNr, fullPicPath) Then
                            txtPrnData2.Text = fullPicPath
                            tabPrnData2SplitContainer.Panel2Collapsed = False

                        Else

                            tabPrnData2SplitContainer.Panel2Collapsed = True
                        End If
                    Catch

                    End Try

                    If Not tabPrnData2SplitContainer.Panel2Collapsed Then
                        flag_LabeldataFound = True
                    End If

                Case TABPAGELabelDataIndex.TABP_PRNDATA3
                    Try

                        If checkLabelPicture(trgTab, losName, teileNr, fullPicPath) Then
                            txtPrnData3.Text = fullPicPath
                            tabPrnData3SplitContainer.Panel2Collapsed = False

                        Else

                            tabPrnData3SplitContainer.Panel2Collapsed = True
                        End If
                    Catch

                    End Try

                    If Not tabPrnData3SplitContainer.Panel2Collapsed Then
                        flag_LabeldataFound = True
                    End If

                Case TABPAGELabelDataIndex.TABP_INKDATA
                    Try

                        If checkLabelPicture(trgTab, losName, teileNr, fullPicPath) Then
                            txtInkLabel.Text = fullPicPath
                            tabInkDataSplitContainer.Panel2Collapsed = False

                        Else

                            tabInkDataSplitContainer.Panel2Collapsed = True
                        End If
                    Catch

                    End Try

                    If Not tabInkDataSplitContainer.Panel2Collapsed Then
                        flag_LabeldataFound = True
                    End If


            End Select

        Catch

        End Try

    End Sub


    ''' <summary>
    ''' Writes text into the one page whose index equals trgTab; an index outside 0 to 4 writes
    ''' nothing. Panels and flag_LabeldataFound are left unchanged.
    ''' </summary>
    Private Sub setLabeldataToDisplay(ByVal trgTab As Integer, ByVal text As String)
        Try
            For iPg As Integer = 0 To TABPAGELabelDataIndex.MAX - 1
                Select Case iPg

                    Case TABPAGELabelDataIndex.TABP_ETKDATA
                        If iPg = trgTab Then
                            txtEtkLabel.Text = text
                        End If

                    Case TABPAGELabelDataIndex.TABP_PRNDATA1
                        If iPg = trgTab Then
                            txtPrnData1.Text = text
                        End If

                    Case TABPAGELabelDataIndex.TABP_PRNDATA2
                        If iPg = trgTab Then
                            txtPrnData2.Text = text
                        End If

                    Case TABPAGELabelDataIndex.TABP_PRNDATA3
                        If iPg = trgTab Then
                            txtPrnData3.Text = text
                        End If

                    Case TABPAGELabelDataIndex.TABP_INKDATA
                        If iPg = trgTab Then
                            txtInkLabel.Text = text
                        End If

                End Select
            Next

        Catch

        End Try

    End Sub

    Private Sub setLabeldataToDisplay()
        Try

            For iPg As Integer = 0 To TABPAGELabelDataIndex.MAX - 1
                Select Case iPg
                    Case TABPAGELabelDataIndex.TABP_ETKDATA


                    Case TABPAGELabelDataIndex.TABP_PRNDATA1

                    Case TABPAGELabelDataIndex.TABP_PRNDATA2

                    Case TABPAGELabelDataIndex.TABP_PRNDATA3

                    Case TABPAGELabelDataIndex.TABP_INKDATA


                End Select
            Next

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Loads the picture file into the browser of the given page. The context-menu suppressor is
    ''' attached only while the browser has no document yet, which avoids adding it again on later
    ''' loads.
    ''' </summary>
    Private Sub setLabeldataToBrowser(ByVal trgTab As Integer, ByVal picFilePath As String)
        Try
            Select Case trgTab
                Case TABPAGELabelDataIndex.TABP_ETKDATA
                    Try
                        If webEtkLabel.Document Is Nothing Then
                            webEtkLabel.Navigate(picFilePath)
                            AddHandler webEtkLabel.Document.ContextMenuShowing, AddressOf WebContextMenuShowing
                        Else
                            webEtkLabel.Navigate(picFilePath)

                        End If

                    Catch ex As Exception

                    End Try

                Case TABPAGELabelDataIndex.TABP_PRNDATA1
                    Try
                        If webPrnData1.Document Is Nothing Then
                            webPrnData1.Navigate(picFilePath)
                            AddHandler webPrnData1.Document.ContextMenuShowing, AddressOf WebContextMenuShowing

                        Else
                            webPrnData1.Navigate(picFilePath)

                        End If

                    Catch ex As Exception

                    End Try

                Case TABPAGELabelDataIndex.TABP_PRNDATA2
                    Try
                        If webPrnData2.Document Is Nothing Then
                            webPrnData2.Navigate(picFilePath)
                            AddHandler webPrnData2.Document.ContextMenuShowing, AddressOf WebContextMenuShowing

                        Else
                            webPrnData2.Navigate(picFilePath)

                        End If

                    Catch ex As Exception

                    End Try

                Case TABPAGELabelDataIndex.TABP_PRNDATA3
                    Try
                        If webPrnData3.Document Is Nothing Then
                            webPrnData3.Navigate(picFilePath)
                            AddHandler webPrnData3.Document.ContextMenuShowing, AddressOf WebContextMenuShowing

                        Else
                            webPrnData3.Navigate(picFilePath)

                        End If

                    Catch ex As Exception

                    End Try


                Case TABPAGELabelDataIndex.TABP_INKDATA
                    Try
                        If webInkLabel.Document Is Nothing Then
                            webInkLabel.Navigate(picFilePath)
                            AddHandler webInkLabel.Document.ContextMenuShowing, AddressOf WebContextMenuShowing

                        Else
                            webInkLabel.Navigate(picFilePath)

                        End If

                    Catch ex As Exception

                    End Try


            End Select

        Catch

        End Try

    End Sub


    ''' <summary>
    ''' Shows the last requested reprint. For example aktLos "A1" and aktTeileNr 12 give the
    ''' LASTPRINTED text followed by ": A1 / 12"; while aktTeileNr is 0 it ends in ": none".
    ''' </summary>
    Private Sub setInfoText()
        Try
            Dim rs As String = getResText(LOCAL_TEXTID.LASTPRINTED)

            If aktTeileNr = 0 Then
                rs &= ": none"
            Else
                rs &= ": " & aktLos & " / " & CStr(aktTeileNr)

            End If

            lblInfo.Text = rs
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Returns False without looking when pictures are disabled. Page 0 first tries the plain part
    ''' number, then the number with "-0". Every other page uses "-" plus the page index, so lot
    ''' "A1", part 12 and page 3 look for ident "12-3". A found file is loaded into the page's
    ''' browser, and its path comes back through picFilePath.
    ''' </summary>
    Private Function checkLabelPicture(ByVal printIdent As Integer, ByVal losName As String, ByVal teileNr As Long, ByRef picFilePath As String) As Boolean
        Dim bFound As Boolean

        Try
            bFound = False

            If flag_WorkWithPics Then
                If printIdent = 0 Then
                    bFound = existPictureFile(losName, CStr(teileNr), picFilePath)
                    If Not bFound Then
                        bFound = existPictureFile(losName, CStr(teileNr) & "-" & CStr(printIdent), picFilePath)
                    End If
                Else

                    bFound = existPictureFile(losName, CStr(teileNr) & "-" & CStr(printIdent), picFilePath)
                End If

                If bFound Then
                    setLabeldataToBrowser(printIdent, picFilePath)
                End If
            End If

        Catch

        End Try

        Return bFound

    End Function

    ''' <summary>
    ''' First tries a flat file named lot, "#" and ident, for example labelPicPath &amp;
    ''' "A1#12-3.wmf". It then tries a subfolder named after the lot holding a file named after the
    ''' ident. filePath is changed only when a file exists.
    ''' </summary>
    Private Function existPictureFile(ByVal losName As String, ByVal labelIdent As String, ByRef filePath As String) As Boolean
        Dim bFound As Boolean
        Dim tryPath As String

        Try
            bFound = False

            tryPath = labelPicPath & losName & "#" & labelIdent & labelPicExtension

            Try
                If Not System.IO.File.Exists(tryPath) Then
                    tryPath = labelPicPath & "\" & losName & "\" & labelIdent & labelPicExtension
                    Try
                        If System.IO.File.Exists(tryPath) Then
                            filePath = tryPath
                            bFound = True
                        End If
                    Catch

                    End Try

                Else
                    filePath = tryPath
                    bFound = True
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        Return bFound

    End Function


    ''' <summary>
    ''' Clears the grid filter bar through the grid helper, also resetting the text editor.
    ''' </summary>
    Private Sub delTabfilter()

        Try

            Grid_DelTabFilterbar(gridPieces, "-", txtEditor)

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Needs a looked-up part (aktTeileNr &gt; 0); otherwise it shows the NODATA hint. A passed
    ''' ident is parsed, and text that is not a number or lies outside 0 to MAX becomes 0. Without
    ''' an ident, the selected page plus one is used: label data 1, ink data 2, print data 1 gives
    ''' 3. A request is written only when the PLC shows no pending one; otherwise a "printer in use"
    ''' hint appears.
    ''' </summary>
    Private Sub callPLC_ReprintLabel(ByVal printTarget As Integer, Optional ByVal ident As String = "")
        Dim bOK As Boolean
        Dim PrintIdent As Integer

        Try
            If aktTeileNr > 0 Then
                If ident IsNot Nothing AndAlso ident.Trim.Length > 0 Then
                    Try
                        PrintIdent = CInt(ident.Trim)
                    Catch
                        PrintIdent = 0
                    End Try

                    If PrintIdent > TABPAGELabelDataIndex.MAX OrElse PrintIdent < 0 Then
                        PrintIdent = 0
                    End If

                Else
                    PrintIdent = TabLabelData.GetIndexTabPage(TabLabelData.SelectedIndex) + 1

                End If

                cLabelReq.LosName = aktLos
                ' A part number beyond the Integer range throws here; the outer Catch then ends
                ' the call without sending anything.
                cLabelReq.TeileNr = CInt(aktTeileNr)
                cLabelReq.PrintIdent = PrintIdent
                cLabelReq.PrintTarget = printTarget


                If cLabelReq.bWithVB6Format Then
                    ' VB6 format: the request goes into ".Etikett". druckStart is set to True only
                    ' when writing the structure succeeded, and a set druckStart is treated as a
                    ' print still running.
                    cPLCCom.ReadVarFromPLC(".Etikett.druckStart", bOK)
                    If Not bOK Then
                        If cPLCCom.WriteStructDataToPLC(".Etikett", cLabelReq.GetXMLDataSrvString, "/dataentry", False) Then
                            cPLCCom.WriteVarToPLC(".Etikett.druckStart", True, False, "Err: %ld")
                        End If
                    Else
                        ShowHintMsgBox(getResText(LOCAL_TEXTID.PRINTERINUSE), Nothing, getResText(LOCAL_TEXTID.MNU_HEADER), Me, "$1000$", 20)

                    End If

                Else
                    ' Standard format: a set ".bReq" in the configured structure means the
                    ' previous request is still pending.
                    cPLCCom.ReadVarFromPLC(cLabelReq.plcVarName & ".bReq", bOK)
                    If Not bOK Then
                        cPLCCom.WriteStructDataToPLC(cLabelReq.plcVarName, cLabelReq.GetXMLDataSrvString, "/dataentry", True)

                    Else
                        ShowHintMsgBox(getResText(LOCAL_TEXTID.PRINTERINUSE), Nothing, getResText(LOCAL_TEXTID.MNU_HEADER), Me, "$1000$", 20)
                    End If

                End If
                ' Runs whether or not the request was written.
                setInfoText()

            Else
                ShowHintMsgBox(getResText(LOCAL_TEXTID.NODATA), dsPieceTabName, getResText(LOCAL_TEXTID.MNU_HEADER), Me, "$1000$", 20)
            End If

        Catch

        End Try

    End Sub

#End Region


End Class
