' Builds a runtime design surface for configurable controls inside a supplied panel and prepares
' the menus used to edit it. The constructor stores the host form, function panel and construction
' type, docks a panel holding a stretched background picture into the given picture panel, and
' records that picture's size as the reference for later scaling. It then adds an end button,
' loads saved settings and assembles the system and control context menus. showNewCtrlPos scales a
' row's stored position and size to the current picture size and uses getToolTip for the hover
' text. getSettingsName maps construction type and form name to a settings name and file path, and
' insNewCtrl turns a type name and row into the matching control wrapper.
Imports System.Windows.Forms
Imports System.Drawing
Imports C1.Win.C1TrueDBGrid
Imports System.Data
Imports Microsoft
Imports ProjNetMain

Partial Class clsHandleRuntimeControls
    Private stopWork As Boolean = False
    ''' <summary>
    ''' picAnlage is the drawing surface: every wrapper created by insNewCtrl receives it as a
    ''' constructor argument, and the system context menu is attached to it.
    ''' </summary>
    Private WithEvents picAnlage As New PictureBox
    ''' <summary>
    ''' panAnlage fills the caller's picture panel and is the parent of both picAnlage and the end
    ''' button.
    ''' </summary>
    Private WithEvents panAnlage As New Panel
    Private cAdsProp As New clsADSPropertys
    Friend colConnect As New Microsoft.VisualBasic.Collection
    Friend colControlConnect As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Interaction state starts cleared: no mouse button held, no edge selected (EdgeEnum.None) and
    ''' no outline drawn.
    ''' </summary>
    Private mMouseDown As Boolean = False
    Private mEdge As EdgeEnum = clsHandleRuntimeControls.EdgeEnum.None
    Private mWidth As Integer = 4
    Private mOutlineDrawn As Boolean = False
    ''' <summary>
    ''' tooltips is the component showNewCtrlPos uses to show a control's stored position and size.
    ''' </summary>
    Friend WithEvents tooltips As New ToolTip
    Friend WithEvents tooltipRun As New ToolTip
    Dim checkTast As String = ""
    Dim checkTastId As Integer = 0


    ''' <summary>
    ''' frmMain may be Nothing when the surface is hosted without a form; the constructor then skips
    ''' the caption, the window geometry capture and the function-button insert entry.
    ''' </summary>
    Dim WithEvents frmMain As Form
    Private WithEvents panFkt As Panel
    Dim WithEvents mnuSystemRuntimeControls As New myToolStripMenuItem
    Dim WithEvents mnuVerschiebungOnOff As New myToolStripMenuItem
    Dim WithEvents mnuSaveSettings As New myToolStripMenuItem
    Dim WithEvents mnuFormOrg As New myToolStripMenuItem
    Dim WithEvents mnuCopyForm As New myToolStripMenuItem
    Dim WithEvents mnuNewForm As New myToolStripMenuItem
    Dim WithEvents mnuRenameForm As New myToolStripMenuItem
    Dim WithEvents mnuInsertForm As New myToolStripMenuItem
    Dim WithEvents mnuForm As New myToolStripMenuItem
    Dim WithEvents mnuSelectImage As New myToolStripMenuItem
    Dim WithEvents mnuDelImage As New myToolStripMenuItem
    Dim WithEvents mnuInsert As New myToolStripMenuItem
    Dim WithEvents mnuInsButton As New myToolStripMenuItem
    Dim WithEvents mnuInsCheckBox As New myToolStripMenuItem
    Dim WithEvents mnuInsComboBox As New myToolStripMenuItem
    Dim WithEvents mnuInsGrid As New myToolStripMenuItem
    Dim WithEvents mnuInsGroupBox As New myToolStripMenuItem
    Dim WithEvents mnuInsFktButton As New myToolStripMenuItem
    Dim WithEvents mnuInsTextBox As New myToolStripMenuItem
    Dim WithEvents mnuInsPicture As New myToolStripMenuItem
    Dim WithEvents mnuInsLabel As New myToolStripMenuItem
    Dim WithEvents mnuInsEllipse As New myToolStripMenuItem
    Dim WithEvents mnuSettingListe As New myToolStripMenuItem
    Dim WithEvents mnuSetBase As New myToolStripMenuItem
    Dim WithEvents mnuSetBase1 As New myToolStripMenuItem
    Dim WithEvents mnuSetBase2 As New myToolStripMenuItem
    Dim WithEvents mnuSetBase3 As New myToolStripMenuItem
    Dim WithEvents mnuSetBase4 As New myToolStripMenuItem
    Private WithEvents mnuSystemContext As New ContextMenuStrip
    ''' <summary>
    ''' mnuCtrlContext is filled in the constructor but not attached to any control there; being
    ''' Friend, it is reachable from outside this class.
    ''' </summary>
    Friend WithEvents mnuCtrlContext As New ContextMenuStrip
    Dim WithEvents mnuCtrlSetConnect As New myToolStripMenuItem
    Dim WithEvents mnuCtrlSetProp As New myToolStripMenuItem
    Dim WithEvents mnuCtrlDelete As New myToolStripMenuItem
    Dim WithEvents mnuCopyCtrl As New myToolStripMenuItem
    Dim WithEvents mnuCtrlForeground As New myToolStripMenuItem
    Dim WithEvents mnuCtrlBackground As New myToolStripMenuItem
    ''' <summary>
    ''' A settings list form instance is created together with each instance of this class.
    ''' </summary>
    Dim fSettings As New frmRuntimeControlsList

    ''' <summary>
    ''' Each setup step runs in its own Try block, so a failure in one step is swallowed and the
    ''' later steps still run. The order matters: panAnlage must be docked before picAnlage copies
    ''' its size, xBase/yBase are read after that sizing, and frmName must be set before
    ''' loadDataSetSetting uses it.
    ''' </summary>
    Public Sub New(ByVal frm As Form, ByVal panelFkt As Panel, ByVal panelPicture As Panel, ByVal formName As String, constructType As clsPanelConstruction.enumConstructType)


        Try

        Catch ex As Exception

        End Try
        ' flagInit is raised at the start of construction, and the function-button flag starts
        ' off.
        flagInit = True
        flagFktButton = False

        constType = constructType
        baseFormName = formName

        ' Language id and resource refresh value come from the application; if reading them
        ' throws, the previous values stay.
        Try
            aktLang = cApp.getCurrendLangId
            aktRefresh = aktResourceRefresh
        Catch ex As Exception

        End Try

        Try

            If Not frm Is Nothing Then
                frm.Text = formName
                ' When regOk is false, a demo and registration notice is appended to the caption
                ' after the form name.
                If Not regOk Then
                    frm.Text = formName & "  Demo Version Contoso Controls !   Registration not found !"
                End If
                ' KeyPreview lets the form receive key events before the focused control does.
                frm.KeyPreview = True
            End If
        Catch ex As Exception

        End Try
        Try
            frmMain = frm
            frmName = formName
            panFkt = panelFkt
        Catch ex As Exception
        End Try

        Try
            ' Docking with Fill sizes panAnlage to panelPicture; that size is what picAnlage
            ' copies below.
            panAnlage.Visible = True
            panelPicture.Controls.Add(panAnlage)
            panAnlage.Dock = DockStyle.Fill
        Catch ex As Exception

        End Try
        Try
            picAnlage.Visible = True
            picAnlage.Left = 0
            picAnlage.Top = 0
            ' picAnlage is neither docked nor anchored here, so it takes panAnlage's size only
            ' once; StretchImage scales any background image to this box.
            picAnlage.Height = panAnlage.Height
            picAnlage.Width = panAnlage.Width
            picAnlage.SizeMode = PictureBoxSizeMode.StretchImage
            panAnlage.Controls.Add(picAnlage)
        Catch ex As Exception

        End Try
        Try
            ' xBase/yBase are the reference size for scaling. Example: with xBase 800, a later
            ' picture width of 1200 gives a factor of 1.5 in showNewCtrlPos.
            xBase = picAnlage.Width
            yBase = picAnlage.Height
            If Not frmMain Is Nothing Then
                ' The window's size and position are stored only when a host form exists.
                myWidth = frmMain.Width
                myHeight = frmMain.Height
                myTop = frmMain.Top
                myLeft = frmMain.Left
            End If
        Catch ex As Exception

        End Try

        Try
            btnEnde = New myEndeButton
            btnEnde.Name = "btnEnde"
            btnEnde.TextImageRelation = TextImageRelation.TextAboveImage
            btnEnde.Image = My.Resources.exit1
            btnEnde.Visible = True
            btnEnde.Text = "Ende"
            ' The bottom-right anchor keeps the button in that corner when panAnlage resizes.
            ' Example: a panel of 800x600 gives Left 740 and Top 550, flush with the corner.
            btnEnde.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            btnEnde.Height = 50
            btnEnde.Width = 60
            btnEnde.Top = panAnlage.Height - btnEnde.Height
            btnEnde.Left = panAnlage.Width - btnEnde.Width
            panAnlage.Controls.Add(btnEnde)
        Catch ex As Exception

        End Try
        Try
            ' Loads the saved settings into ds under frmName, which was assigned above.
            loadDataSetSetting(ds, frmName, False)
        Catch ex As Exception

        End Try
        Try

            ' Every menu item gets the same 213x22 size; Name identifies the item in code and Text
            ' is what the user sees.
            With mnuVerschiebungOnOff
                .Name = "mnuVerschiebungOnOff"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Verschiebung On/Off"
                .Visible = True
            End With
            With mnuForm

                .Name = "mnuForm"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Hauptfenster"
                .Visible = True
            End With
            With mnuFormOrg

                .Name = "mnuFormOrg"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Settings"
                .Visible = True
            End With
            With mnuNewForm
                .Name = "mnuNewForm"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "New Empty configuration"
                .Visible = True
            End With
            With mnuCopyForm
                .Name = "mnuCopyForm"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Copy current configuration"
                .Visible = True
            End With
            With mnuRenameForm
                .Name = "mnuRenameForm"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Rename current configuration"
                .Visible = True
            End With
            With mnuInsertForm
                .Name = "mnuInsertForm"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Insert into current configuration"
                .Visible = True
            End With
            With mnuInsert
                .Name = "mnuInsert"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Insert"
                .Visible = True
            End With

            With mnuSelectImage
                .Name = "mnuSelectImage"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Set Background Image"
                .Visible = True
            End With
            With mnuDelImage
                .Name = "mnuDelImage"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Delete Background Image"
                .Visible = True

            End With

            With mnuSetBase
                .Name = "mnuSetBase"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Set Window Size"
                .Visible = True
            End With

            With mnuSetBase1
                .Name = "mnuSetBase1"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Set Window Size (1920x1080)"
                .Visible = True
            End With
            With mnuSetBase2
                .Name = "mnuSetBase2"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Set Window Size (1280x1024)"
                .Visible = True
            End With
            With mnuSetBase3
                .Name = "mnuSetBas3e"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Set Window Size (1024x768)"
                .Visible = True
            End With
            With mnuSetBase4
                .Name = "mnuSetBase4"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Set Window Size (800x600)"
                .Visible = True
            End With

            With mnuInsTextBox
                .Name = "mnuInsTextBox"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Textbox"
                .Visible = True
            End With
            With mnuInsButton
                .Name = "mnuInsButton"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Button"
                .Visible = True
            End With
            With mnuInsCheckBox
                .Name = "mnuInsCheckBox"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "CheckBox"
                .Visible = True
            End With
            With mnuInsFktButton
                .Name = "mnuInsFktButton"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "12 Funktions-Button"
                .Visible = True

            End With
            With mnuInsLabel
                .Name = "mnuInsLabel"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Label"
                .Visible = True
            End With
            With mnuInsEllipse
                .Name = "mnuInsEllipse"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Ellipse"
                .Visible = True

            End With
            With mnuInsPicture
                .Name = "mnuInsPicture"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Picture"
                .Visible = True
            End With

            With mnuInsComboBox
                .Name = "mnuInsComboBox"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "ComboBox"
                .Visible = True
            End With
            With mnuInsGroupBox
                .Name = "mnuInsGroupBox"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "GroupBox"
                .Visible = True
            End With
            With mnuInsGrid
                .Name = "mnuInsGrid"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Grid"
                .Visible = True
            End With
            With mnuSaveSettings
                .Name = "mnuSaveSettings"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Save Settings"
                .Visible = True
            End With

            With mnuSettingListe
                .Name = "mnuSettingListe"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "SettingListe"
                .Visible = True
            End With

            With mnuCtrlSetProp
                .Name = "mnuCtrlSetProp"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Propertys"
                .Visible = True
            End With
            With mnuCtrlSetConnect
                .Name = "mnuCtrlSetConnect"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Set Connect"
                .Visible = True
            End With
            With mnuCopyCtrl
                .Name = "mnuCopyCtrl"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Copy Control"
                .Visible = True
            End With
            With mnuCtrlDelete
                .Name = "mnuCtrlDelete"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Remove Control"
                .Visible = True
            End With
            With mnuCtrlForeground
                .Name = "mnuCtrlForeground"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Send to Foreground"
                .Visible = True
            End With
            With mnuCtrlBackground
                .Name = "mnuCtrlBackground"
                .Size = New System.Drawing.Size(213, 22)
                .Text = "Send to Background"
                .Visible = True
            End With
        Catch ex As Exception

        End Try

        Try
            ' Right-clicking the background picture opens this menu, which has four top-level
            ' entries: move toggle, window, settings and insert.
            mnuSystemContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {mnuVerschiebungOnOff, mnuForm, mnuFormOrg, mnuInsert})
            mnuSystemContext.Name = "SystemContextMenuStrip1"
            mnuSystemContext.Size = New System.Drawing.Size(209, 92)
            picAnlage.ContextMenuStrip = mnuSystemContext
        Catch ex As Exception

        End Try

        Try
            mnuForm.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuSelectImage, mnuDelImage, mnuSetBase})
            If Not frmMain Is Nothing Then
                mnuForm.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuSelectImage, mnuDelImage, mnuSetBase})
            End If
        Catch ex As Exception

        End Try

        Try

            ' The settings submenu always offers save, list, new, copy and insert; rename is added
            ' only for the Form construction type.
            mnuFormOrg.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuSaveSettings, mnuSettingListe, mnuNewForm, mnuCopyForm, mnuInsertForm})

            If constType = clsPanelConstruction.enumConstructType.Form Then
                mnuFormOrg.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuRenameForm})
            End If

        Catch ex As Exception

        End Try

        Try

            ' The insert submenu lists nine control types; the function-button entry is added only
            ' when a host form exists.
            mnuInsert.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuInsTextBox, mnuInsLabel, mnuInsButton, mnuInsCheckBox, mnuInsPicture, mnuInsEllipse, mnuInsComboBox, mnuInsGroupBox, mnuInsGrid})
            If Not frmMain Is Nothing Then
                mnuInsert.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuInsFktButton})
            End If
        Catch ex As Exception

        End Try

        Try

            ' The control menu offers properties, copy, remove and z-order moves to the front or
            ' back.
            mnuCtrlContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {mnuCtrlSetProp, mnuCopyCtrl, mnuCtrlDelete, mnuCtrlForeground, mnuCtrlBackground})

            mnuCtrlContext.Name = "CtrlContextMenuStrip1"
            mnuCtrlContext.Size = New System.Drawing.Size(209, 92)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Builds two lines of tooltip text from the row's stored, unscaled values. Example: Xpos 10,
    ''' Ypos 20, Width 80, Height 25 gives "  XPos:10  YPos:20" and "  Width:80  Height:25". Any
    ''' exception, such as a missing column, yields an empty string.
    ''' </summary>
    Private Function getToolTip(r As DataRow) As String
        Dim ret As String = ""
        Try
            ret = "  XPos:" & r.Item("Xpos") & "  YPos:" & r.Item("Ypos") & vbCrLf &
                "  Width:" & r.Item("Width") & "  Height:" & r.Item("Height")

        Catch ex As Exception

        End Try
        Return ret

    End Function
    ''' <summary>
    ''' Places control c according to row r, scaling the stored coordinates by the ratio of the
    ''' current picture size to the reference size from the constructor.
    ''' </summary>
    Private Sub showNewCtrlPos(c As Control, r As DataRow)
        Try
            Dim xFakt, yFakt As Double
            ' Example: xBase 800 and a current width of 1200 give xFakt 1.5, so Xpos 100 becomes
            ' Left 150 and Width 40 becomes 60. A zero reference size gives an infinite or
            ' undefined factor; the conversion to whole pixels then throws and is caught before
            ' Location changes.
            xFakt = (1 * picAnlage.Width) / xBase
            yFakt = (1 * picAnlage.Height) / yBase
            c.Location = New Point(r.Item("Xpos") * xFakt, r.Item("Ypos") * yFakt)
            c.Width = r.Item("Width") * xFakt
            c.Height = r.Item("Height") * yFakt
            ' flagSave is raised only after location and size have been applied; if an earlier
            ' step throws, it stays as it was.
            flagSave = True
            Dim ttxt As String = getToolTip(r)
            ' The tooltip shows the row's stored values, not the scaled pixel values now on
            ' screen.
            tooltips.SetToolTip(c, ttxt)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets frmName, settingName and dbName for the current construction type.
    ''' flagSurpressFktButton is reset first and then raised for every type except Form. If
    ''' constType matches no case, settingName and dbName keep their previous values.
    ''' </summary>
    Private Sub getSettingsName(formName As String, loadSubForm As Boolean)
        frmName = formName
        flagSurpressFktButton = False
        Try


            Select Case constType
                Case clsPanelConstruction.enumConstructType.Form
                    ' Example: formName "Main" gives settingName "FormConstruction-Main" and the
                    ' file appPath\LangRes\Form\FormConstruction\FormConstruction-Main.xcon.
                    settingName = "FormConstruction-" & formName
                    dbName = appPath & "\LangRes\Form\" + "FormConstruction" + "\" & settingName & ".xcon"

                Case clsPanelConstruction.enumConstructType.Panel
                    ' With loadSubForm set, a Panel construction reads a form's configuration
                    ' name. Both prefixes are stored in the FormConstruction folder.
                    If loadSubForm Then
                        settingName = "FormConstruction-" & formName
                    Else
                        settingName = "PanelConstruction-" & formName
                    End If
                    dbName = appPath & "\LangRes\Form\" + "FormConstruction" + "\" & settingName & ".xcon"
                    flagSurpressFktButton = True
                Case clsPanelConstruction.enumConstructType.Manual
                    settingName = "ManualConstruction-" & formName
                    dbName = appPath & "\LangRes\Form\" + "ManualConstruction" + "\" & settingName & ".xcon"
                    flagSurpressFktButton = True
                Case clsPanelConstruction.enumConstructType.Maschdat
                    settingName = "MaschdatConstruction-" & formName
                    dbName = appPath & "\LangRes\Form\" + "MaschdatConstruction" + "\" & settingName & ".xcon"
                    flagSurpressFktButton = True
                Case clsPanelConstruction.enumConstructType.Maschkonst
                    settingName = "MaschkonstConstruction-" & formName
                    dbName = appPath & "\LangRes\Form\" + "MaschkonstConstruction" + "\" & settingName & ".xcon"
                    flagSurpressFktButton = True

            End Select
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Maps a type name to a new wrapper control built from this instance, the settings row and
    ''' picAnlage. Matching is by exact string, and the nine names mirror the entries of the insert
    ''' menu.
    ''' </summary>
    Private Function insNewCtrl(typName As String, ByRef r As DataRow) As Object

        Dim ret As Object = Nothing
        Try
            Select Case typName

                Case Is = "TextBox"
                    ret = New myTextBox(Me, r, picAnlage)
                Case Is = "PictureBox"
                    ret = New myPictureBox(Me, r, picAnlage)
                Case Is = "Label"
                    ret = New myLabel(Me, r, picAnlage)
                Case Is = "Button"
                    ret = New myButton(Me, r, picAnlage)
                Case Is = "CheckBox"
                    ret = New myCheckBox(Me, r, picAnlage)
                Case Is = "Ellipse"
                    ret = New myEllipse(Me, r, picAnlage)
                Case Is = "ComboBox"
                    ret = New myComboBox(Me, r, picAnlage)
                Case Is = "GroupBox"
                    ret = New myGroupBox(Me, r, picAnlage)
                Case Is = "Grid"
                    ret = New myGrid(Me, r, picAnlage)
            End Select

        Catch ex As Exception

        End Try
        ' The result is Nothing when typName matches no case or the wrapper constructor throws, so
        ' callers have to check for it before using it.
        Return ret
    End Function

End Class
