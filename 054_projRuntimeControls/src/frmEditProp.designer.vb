<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditProp
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditProp))
        Me.grpView = New System.Windows.Forms.GroupBox()
        Me.btnSetTranslation = New System.Windows.Forms.Button()
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.txtTranslate = New System.Windows.Forms.TextBox()
        Me.lblTextTranslate = New System.Windows.Forms.Label()
        Me.lblHelp = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblHeight = New System.Windows.Forms.Label()
        Me.lblWidth = New System.Windows.Forms.Label()
        Me.txtHeight = New System.Windows.Forms.TextBox()
        Me.txtWidth = New System.Windows.Forms.TextBox()
        Me.btnResize = New System.Windows.Forms.Button()
        Me.btnDefPicSize = New System.Windows.Forms.CheckBox()
        Me.btnTransparent = New System.Windows.Forms.CheckBox()
        Me.btnDelPicture = New System.Windows.Forms.Button()
        Me.txtText = New System.Windows.Forms.TextBox()
        Me.lblText = New System.Windows.Forms.Label()
        Me.txtFontSize = New System.Windows.Forms.TextBox()
        Me.lblFont = New System.Windows.Forms.Label()
        Me.picture = New System.Windows.Forms.PictureBox()
        Me.btnSelectPicture = New System.Windows.Forms.Button()
        Me.btnChangeForeColor = New System.Windows.Forms.Button()
        Me.btnChangeBackColor = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grpConnect = New System.Windows.Forms.GroupBox()
        Me.grpADS = New System.Windows.Forms.GroupBox()
        Me.lblAdsNetId = New System.Windows.Forms.Label()
        Me.txtAdsNetId = New System.Windows.Forms.TextBox()
        Me.lblAdsRuntime = New System.Windows.Forms.Label()
        Me.txtAdsRuntime = New System.Windows.Forms.TextBox()
        Me.txtPLCWriteValue = New System.Windows.Forms.TextBox()
        Me.lblPLCWriteValue = New System.Windows.Forms.Label()
        Me.txtPLCReadValue = New System.Windows.Forms.TextBox()
        Me.lblPLCReadValue = New System.Windows.Forms.Label()
        Me.lblResponseShow = New System.Windows.Forms.Label()
        Me.txtResponseShow = New System.Windows.Forms.TextBox()
        Me.lblRequestShow = New System.Windows.Forms.Label()
        Me.txtRequestShow = New System.Windows.Forms.TextBox()
        Me.lblShowWindow = New System.Windows.Forms.Label()
        Me.txtPLCBorderColor = New System.Windows.Forms.TextBox()
        Me.lblPLCBorderColor = New System.Windows.Forms.Label()
        Me.txtPLCVisible = New System.Windows.Forms.TextBox()
        Me.lblPLCVisible = New System.Windows.Forms.Label()
        Me.txtPLCBase = New System.Windows.Forms.TextBox()
        Me.lblPlcBase = New System.Windows.Forms.Label()
        Me.txtPLCPicture = New System.Windows.Forms.TextBox()
        Me.lblPLCPicture = New System.Windows.Forms.Label()
        Me.txtMDBWriteText = New System.Windows.Forms.TextBox()
        Me.lblMDBWriteText = New System.Windows.Forms.Label()
        Me.btnTastRast = New System.Windows.Forms.CheckBox()
        Me.txtPLCWriteText = New System.Windows.Forms.TextBox()
        Me.lblPLCWriteText = New System.Windows.Forms.Label()
        Me.txtPLCReadText = New System.Windows.Forms.TextBox()
        Me.txtPLCBackColor = New System.Windows.Forms.TextBox()
        Me.lblPLCReadText = New System.Windows.Forms.Label()
        Me.lblBackColor = New System.Windows.Forms.Label()
        Me.cboClickPara = New System.Windows.Forms.ComboBox()
        Me.cboClick = New System.Windows.Forms.ComboBox()
        Me.lblShow = New System.Windows.Forms.Label()
        Me.grpADSGlobal = New System.Windows.Forms.GroupBox()
        Me.lblADSGlobalNetId = New System.Windows.Forms.Label()
        Me.txtADSGlobalNetId = New System.Windows.Forms.TextBox()
        Me.lblADSGlobalRuntime = New System.Windows.Forms.Label()
        Me.txtADSGlobalRuntime = New System.Windows.Forms.TextBox()
        Me.grpView.SuspendLayout()
        CType(Me.picture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpConnect.SuspendLayout()
        Me.grpADS.SuspendLayout()
        Me.grpADSGlobal.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpView
        '
        Me.grpView.Controls.Add(Me.btnSetTranslation)
        Me.grpView.Controls.Add(Me.cboLanguage)
        Me.grpView.Controls.Add(Me.txtTranslate)
        Me.grpView.Controls.Add(Me.lblTextTranslate)
        Me.grpView.Controls.Add(Me.lblHelp)
        Me.grpView.Controls.Add(Me.txtName)
        Me.grpView.Controls.Add(Me.lblName)
        Me.grpView.Controls.Add(Me.lblHeight)
        Me.grpView.Controls.Add(Me.lblWidth)
        Me.grpView.Controls.Add(Me.txtHeight)
        Me.grpView.Controls.Add(Me.txtWidth)
        Me.grpView.Controls.Add(Me.btnResize)
        Me.grpView.Controls.Add(Me.btnDefPicSize)
        Me.grpView.Controls.Add(Me.btnTransparent)
        Me.grpView.Controls.Add(Me.btnDelPicture)
        Me.grpView.Controls.Add(Me.txtText)
        Me.grpView.Controls.Add(Me.lblText)
        Me.grpView.Controls.Add(Me.txtFontSize)
        Me.grpView.Controls.Add(Me.lblFont)
        Me.grpView.Controls.Add(Me.picture)
        Me.grpView.Controls.Add(Me.btnSelectPicture)
        Me.grpView.Controls.Add(Me.btnChangeForeColor)
        Me.grpView.Controls.Add(Me.btnChangeBackColor)
        Me.grpView.Location = New System.Drawing.Point(12, 12)
        Me.grpView.Name = "grpView"
        Me.grpView.Size = New System.Drawing.Size(937, 373)
        Me.grpView.TabIndex = 21
        Me.grpView.TabStop = False
        Me.grpView.Text = "Viewing"
        '
        'btnSetTranslation
        '
        Me.btnSetTranslation.Location = New System.Drawing.Point(703, 334)
        Me.btnSetTranslation.Name = "btnSetTranslation"
        Me.btnSetTranslation.Size = New System.Drawing.Size(76, 33)
        Me.btnSetTranslation.TabIndex = 43
        Me.btnSetTranslation.Text = "Set"
        Me.btnSetTranslation.UseVisualStyleBackColor = True
        '
        'cboLanguage
        '
        Me.cboLanguage.FormattingEnabled = True
        Me.cboLanguage.Location = New System.Drawing.Point(101, 339)
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.Size = New System.Drawing.Size(142, 24)
        Me.cboLanguage.TabIndex = 42
        '
        'txtTranslate
        '
        Me.txtTranslate.Location = New System.Drawing.Point(249, 339)
        Me.txtTranslate.Name = "txtTranslate"
        Me.txtTranslate.Size = New System.Drawing.Size(433, 22)
        Me.txtTranslate.TabIndex = 41
        '
        'lblTextTranslate
        '
        Me.lblTextTranslate.AutoSize = True
        Me.lblTextTranslate.Location = New System.Drawing.Point(16, 342)
        Me.lblTextTranslate.Name = "lblTextTranslate"
        Me.lblTextTranslate.Size = New System.Drawing.Size(72, 17)
        Me.lblTextTranslate.TabIndex = 40
        Me.lblTextTranslate.Text = "Translate:"
        '
        'lblHelp
        '
        Me.lblHelp.AutoSize = True
        Me.lblHelp.Location = New System.Drawing.Point(246, 122)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(394, 68)
        Me.lblHelp.TabIndex = 39
        Me.lblHelp.Text = resources.GetString("lblHelp.Text")
        Me.lblHelp.Visible = False
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(86, 19)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(463, 22)
        Me.txtName.TabIndex = 38
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(39, 19)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(49, 17)
        Me.lblName.TabIndex = 37
        Me.lblName.Text = "Name:"
        '
        'lblHeight
        '
        Me.lblHeight.AutoSize = True
        Me.lblHeight.Location = New System.Drawing.Point(629, 49)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(53, 17)
        Me.lblHeight.TabIndex = 36
        Me.lblHeight.Text = "Height:"
        Me.lblHeight.Visible = False
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.Location = New System.Drawing.Point(634, 24)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(48, 17)
        Me.lblWidth.TabIndex = 35
        Me.lblWidth.Text = "Width:"
        Me.lblWidth.Visible = False
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(691, 49)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(85, 22)
        Me.txtHeight.TabIndex = 34
        Me.txtHeight.Visible = False
        '
        'txtWidth
        '
        Me.txtWidth.Location = New System.Drawing.Point(691, 21)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(85, 22)
        Me.txtWidth.TabIndex = 33
        Me.txtWidth.Visible = False
        '
        'btnResize
        '
        Me.btnResize.Location = New System.Drawing.Point(806, 21)
        Me.btnResize.Name = "btnResize"
        Me.btnResize.Size = New System.Drawing.Size(99, 57)
        Me.btnResize.TabIndex = 32
        Me.btnResize.Text = "Resize Picture"
        Me.btnResize.UseVisualStyleBackColor = True
        Me.btnResize.Visible = False
        '
        'btnDefPicSize
        '
        Me.btnDefPicSize.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnDefPicSize.Image = My.Resources.Resources.size_both_32
        Me.btnDefPicSize.Location = New System.Drawing.Point(703, 247)
        Me.btnDefPicSize.Name = "btnDefPicSize"
        Me.btnDefPicSize.Size = New System.Drawing.Size(174, 71)
        Me.btnDefPicSize.TabIndex = 31
        Me.btnDefPicSize.Text = "Default Picture Size"
        Me.btnDefPicSize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDefPicSize.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnDefPicSize.UseVisualStyleBackColor = True
        '
        'btnTransparent
        '
        Me.btnTransparent.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnTransparent.Image = My.Resources.Resources.layer_transparent
        Me.btnTransparent.Location = New System.Drawing.Point(703, 90)
        Me.btnTransparent.Name = "btnTransparent"
        Me.btnTransparent.Size = New System.Drawing.Size(174, 78)
        Me.btnTransparent.TabIndex = 30
        Me.btnTransparent.Text = "Transparent BackColor"
        Me.btnTransparent.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnTransparent.UseVisualStyleBackColor = True
        '
        'btnDelPicture
        '
        Me.btnDelPicture.Image = My.Resources.Resources.edit_delete
        Me.btnDelPicture.Location = New System.Drawing.Point(703, 174)
        Me.btnDelPicture.Name = "btnDelPicture"
        Me.btnDelPicture.Size = New System.Drawing.Size(174, 67)
        Me.btnDelPicture.TabIndex = 29
        Me.btnDelPicture.Text = "Delete Picture"
        Me.btnDelPicture.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnDelPicture.UseVisualStyleBackColor = True
        '
        'txtText
        '
        Me.txtText.Location = New System.Drawing.Point(101, 308)
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(581, 22)
        Me.txtText.TabIndex = 28
        '
        'lblText
        '
        Me.lblText.AutoSize = True
        Me.lblText.Location = New System.Drawing.Point(54, 308)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(39, 17)
        Me.lblText.TabIndex = 27
        Me.lblText.Text = "Text:"
        '
        'txtFontSize
        '
        Me.txtFontSize.Location = New System.Drawing.Point(101, 271)
        Me.txtFontSize.Name = "txtFontSize"
        Me.txtFontSize.Size = New System.Drawing.Size(73, 22)
        Me.txtFontSize.TabIndex = 26
        '
        'lblFont
        '
        Me.lblFont.AutoSize = True
        Me.lblFont.Location = New System.Drawing.Point(22, 274)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(71, 17)
        Me.lblFont.TabIndex = 25
        Me.lblFont.Text = "Font Size:"
        '
        'picture
        '
        Me.picture.Location = New System.Drawing.Point(249, 51)
        Me.picture.Name = "picture"
        Me.picture.Size = New System.Drawing.Size(359, 232)
        Me.picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picture.TabIndex = 24
        Me.picture.TabStop = False
        '
        'btnSelectPicture
        '
        Me.btnSelectPicture.Image = My.Resources.Resources.folder_blue_windows
        Me.btnSelectPicture.Location = New System.Drawing.Point(15, 190)
        Me.btnSelectPicture.Name = "btnSelectPicture"
        Me.btnSelectPicture.Size = New System.Drawing.Size(174, 67)
        Me.btnSelectPicture.TabIndex = 23
        Me.btnSelectPicture.Text = "Select Picture"
        Me.btnSelectPicture.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnSelectPicture.UseVisualStyleBackColor = True
        '
        'btnChangeForeColor
        '
        Me.btnChangeForeColor.Image = My.Resources.Resources.color
        Me.btnChangeForeColor.Location = New System.Drawing.Point(15, 122)
        Me.btnChangeForeColor.Name = "btnChangeForeColor"
        Me.btnChangeForeColor.Size = New System.Drawing.Size(174, 62)
        Me.btnChangeForeColor.TabIndex = 22
        Me.btnChangeForeColor.Text = "Change ForeColor"
        Me.btnChangeForeColor.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnChangeForeColor.UseVisualStyleBackColor = True
        '
        'btnChangeBackColor
        '
        Me.btnChangeBackColor.Image = My.Resources.Resources.paint
        Me.btnChangeBackColor.Location = New System.Drawing.Point(15, 51)
        Me.btnChangeBackColor.Name = "btnChangeBackColor"
        Me.btnChangeBackColor.Size = New System.Drawing.Size(174, 65)
        Me.btnChangeBackColor.TabIndex = 21
        Me.btnChangeBackColor.Text = "Change BackColor"
        Me.btnChangeBackColor.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnChangeBackColor.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.Location = New System.Drawing.Point(861, 445)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 59)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Image = My.Resources.Resources.OK
        Me.btnOK.Location = New System.Drawing.Point(861, 529)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 59)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "OK"
        Me.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'grpConnect
        '
        Me.grpConnect.Controls.Add(Me.grpADSGlobal)
        Me.grpConnect.Controls.Add(Me.grpADS)
        Me.grpConnect.Controls.Add(Me.txtPLCWriteValue)
        Me.grpConnect.Controls.Add(Me.lblPLCWriteValue)
        Me.grpConnect.Controls.Add(Me.txtPLCReadValue)
        Me.grpConnect.Controls.Add(Me.lblPLCReadValue)
        Me.grpConnect.Controls.Add(Me.lblResponseShow)
        Me.grpConnect.Controls.Add(Me.txtResponseShow)
        Me.grpConnect.Controls.Add(Me.lblRequestShow)
        Me.grpConnect.Controls.Add(Me.txtRequestShow)
        Me.grpConnect.Controls.Add(Me.lblShowWindow)
        Me.grpConnect.Controls.Add(Me.txtPLCBorderColor)
        Me.grpConnect.Controls.Add(Me.lblPLCBorderColor)
        Me.grpConnect.Controls.Add(Me.txtPLCVisible)
        Me.grpConnect.Controls.Add(Me.lblPLCVisible)
        Me.grpConnect.Controls.Add(Me.txtPLCBase)
        Me.grpConnect.Controls.Add(Me.lblPlcBase)
        Me.grpConnect.Controls.Add(Me.txtPLCPicture)
        Me.grpConnect.Controls.Add(Me.lblPLCPicture)
        Me.grpConnect.Controls.Add(Me.txtMDBWriteText)
        Me.grpConnect.Controls.Add(Me.lblMDBWriteText)
        Me.grpConnect.Controls.Add(Me.btnTastRast)
        Me.grpConnect.Controls.Add(Me.txtPLCWriteText)
        Me.grpConnect.Controls.Add(Me.lblPLCWriteText)
        Me.grpConnect.Controls.Add(Me.txtPLCReadText)
        Me.grpConnect.Controls.Add(Me.txtPLCBackColor)
        Me.grpConnect.Controls.Add(Me.lblPLCReadText)
        Me.grpConnect.Controls.Add(Me.lblBackColor)
        Me.grpConnect.Controls.Add(Me.cboClickPara)
        Me.grpConnect.Controls.Add(Me.cboClick)
        Me.grpConnect.Controls.Add(Me.lblShow)
        Me.grpConnect.Location = New System.Drawing.Point(12, 391)
        Me.grpConnect.Name = "grpConnect"
        Me.grpConnect.Size = New System.Drawing.Size(831, 311)
        Me.grpConnect.TabIndex = 22
        Me.grpConnect.TabStop = False
        Me.grpConnect.Text = "Connection"
        '
        'grpADS
        '
        Me.grpADS.Controls.Add(Me.lblAdsNetId)
        Me.grpADS.Controls.Add(Me.txtAdsNetId)
        Me.grpADS.Controls.Add(Me.lblAdsRuntime)
        Me.grpADS.Controls.Add(Me.txtAdsRuntime)
        Me.grpADS.Location = New System.Drawing.Point(447, 164)
        Me.grpADS.Name = "grpADS"
        Me.grpADS.Size = New System.Drawing.Size(268, 69)
        Me.grpADS.TabIndex = 67
        Me.grpADS.TabStop = False
        Me.grpADS.Text = "ADS"
        '
        'lblAdsNetId
        '
        Me.lblAdsNetId.AutoSize = True
        Me.lblAdsNetId.Location = New System.Drawing.Point(35, 44)
        Me.lblAdsNetId.Name = "lblAdsNetId"
        Me.lblAdsNetId.Size = New System.Drawing.Size(45, 17)
        Me.lblAdsNetId.TabIndex = 70
        Me.lblAdsNetId.Text = "NetId:"
        '
        'txtAdsNetId
        '
        Me.txtAdsNetId.Location = New System.Drawing.Point(88, 41)
        Me.txtAdsNetId.Name = "txtAdsNetId"
        Me.txtAdsNetId.Size = New System.Drawing.Size(162, 22)
        Me.txtAdsNetId.TabIndex = 69
        '
        'lblAdsRuntime
        '
        Me.lblAdsRuntime.AutoSize = True
        Me.lblAdsRuntime.Location = New System.Drawing.Point(16, 16)
        Me.lblAdsRuntime.Name = "lblAdsRuntime"
        Me.lblAdsRuntime.Size = New System.Drawing.Size(64, 17)
        Me.lblAdsRuntime.TabIndex = 68
        Me.lblAdsRuntime.Text = "Runtime:"
        '
        'txtAdsRuntime
        '
        Me.txtAdsRuntime.Location = New System.Drawing.Point(88, 13)
        Me.txtAdsRuntime.Name = "txtAdsRuntime"
        Me.txtAdsRuntime.Size = New System.Drawing.Size(56, 22)
        Me.txtAdsRuntime.TabIndex = 67
        '
        'txtPLCWriteValue
        '
        Me.txtPLCWriteValue.Location = New System.Drawing.Point(180, 275)
        Me.txtPLCWriteValue.Name = "txtPLCWriteValue"
        Me.txtPLCWriteValue.Size = New System.Drawing.Size(252, 22)
        Me.txtPLCWriteValue.TabIndex = 56
        '
        'lblPLCWriteValue
        '
        Me.lblPLCWriteValue.AutoSize = True
        Me.lblPLCWriteValue.Location = New System.Drawing.Point(43, 280)
        Me.lblPLCWriteValue.Name = "lblPLCWriteValue"
        Me.lblPLCWriteValue.Size = New System.Drawing.Size(115, 17)
        Me.lblPLCWriteValue.TabIndex = 55
        Me.lblPLCWriteValue.Text = "PLC Write Value:"
        '
        'txtPLCReadValue
        '
        Me.txtPLCReadValue.Location = New System.Drawing.Point(180, 247)
        Me.txtPLCReadValue.Name = "txtPLCReadValue"
        Me.txtPLCReadValue.Size = New System.Drawing.Size(252, 22)
        Me.txtPLCReadValue.TabIndex = 54
        '
        'lblPLCReadValue
        '
        Me.lblPLCReadValue.AutoSize = True
        Me.lblPLCReadValue.Location = New System.Drawing.Point(43, 252)
        Me.lblPLCReadValue.Name = "lblPLCReadValue"
        Me.lblPLCReadValue.Size = New System.Drawing.Size(116, 17)
        Me.lblPLCReadValue.TabIndex = 53
        Me.lblPLCReadValue.Text = "PLC Read Value:"
        '
        'lblResponseShow
        '
        Me.lblResponseShow.AutoSize = True
        Me.lblResponseShow.Location = New System.Drawing.Point(444, 52)
        Me.lblResponseShow.Name = "lblResponseShow"
        Me.lblResponseShow.Size = New System.Drawing.Size(76, 17)
        Me.lblResponseShow.TabIndex = 52
        Me.lblResponseShow.Text = "Response:"
        '
        'txtResponseShow
        '
        Me.txtResponseShow.Location = New System.Drawing.Point(526, 49)
        Me.txtResponseShow.Name = "txtResponseShow"
        Me.txtResponseShow.Size = New System.Drawing.Size(175, 22)
        Me.txtResponseShow.TabIndex = 51
        '
        'lblRequestShow
        '
        Me.lblRequestShow.AutoSize = True
        Me.lblRequestShow.Location = New System.Drawing.Point(183, 52)
        Me.lblRequestShow.Name = "lblRequestShow"
        Me.lblRequestShow.Size = New System.Drawing.Size(65, 17)
        Me.lblRequestShow.TabIndex = 50
        Me.lblRequestShow.Text = "Request:"
        '
        'txtRequestShow
        '
        Me.txtRequestShow.Location = New System.Drawing.Point(249, 49)
        Me.txtRequestShow.Name = "txtRequestShow"
        Me.txtRequestShow.Size = New System.Drawing.Size(175, 22)
        Me.txtRequestShow.TabIndex = 49
        '
        'lblShowWindow
        '
        Me.lblShowWindow.AutoSize = True
        Me.lblShowWindow.Location = New System.Drawing.Point(33, 52)
        Me.lblShowWindow.Name = "lblShowWindow"
        Me.lblShowWindow.Size = New System.Drawing.Size(129, 17)
        Me.lblShowWindow.TabIndex = 48
        Me.lblShowWindow.Text = "PLC Show Window:"
        '
        'txtPLCBorderColor
        '
        Me.txtPLCBorderColor.Location = New System.Drawing.Point(562, 133)
        Me.txtPLCBorderColor.Name = "txtPLCBorderColor"
        Me.txtPLCBorderColor.Size = New System.Drawing.Size(252, 22)
        Me.txtPLCBorderColor.TabIndex = 47
        '
        'lblPLCBorderColor
        '
        Me.lblPLCBorderColor.AutoSize = True
        Me.lblPLCBorderColor.Location = New System.Drawing.Point(443, 136)
        Me.lblPLCBorderColor.Name = "lblPLCBorderColor"
        Me.lblPLCBorderColor.Size = New System.Drawing.Size(118, 17)
        Me.lblPLCBorderColor.TabIndex = 46
        Me.lblPLCBorderColor.Text = "PLC BorderColor:"
        '
        'txtPLCVisible
        '
        Me.txtPLCVisible.Location = New System.Drawing.Point(180, 187)
        Me.txtPLCVisible.Name = "txtPLCVisible"
        Me.txtPLCVisible.Size = New System.Drawing.Size(252, 22)
        Me.txtPLCVisible.TabIndex = 45
        '
        'lblPLCVisible
        '
        Me.lblPLCVisible.AutoSize = True
        Me.lblPLCVisible.Location = New System.Drawing.Point(43, 192)
        Me.lblPLCVisible.Name = "lblPLCVisible"
        Me.lblPLCVisible.Size = New System.Drawing.Size(83, 17)
        Me.lblPLCVisible.TabIndex = 44
        Me.lblPLCVisible.Text = "PLC Visible:"
        '
        'txtPLCBase
        '
        Me.txtPLCBase.Location = New System.Drawing.Point(180, 21)
        Me.txtPLCBase.Name = "txtPLCBase"
        Me.txtPLCBase.Size = New System.Drawing.Size(521, 22)
        Me.txtPLCBase.TabIndex = 43
        '
        'lblPlcBase
        '
        Me.lblPlcBase.AutoSize = True
        Me.lblPlcBase.Location = New System.Drawing.Point(33, 26)
        Me.lblPlcBase.Name = "lblPlcBase"
        Me.lblPlcBase.Size = New System.Drawing.Size(130, 17)
        Me.lblPlcBase.TabIndex = 42
        Me.lblPlcBase.Text = "PLC Base Variable:"
        '
        'txtPLCPicture
        '
        Me.txtPLCPicture.Location = New System.Drawing.Point(180, 159)
        Me.txtPLCPicture.Name = "txtPLCPicture"
        Me.txtPLCPicture.Size = New System.Drawing.Size(252, 22)
        Me.txtPLCPicture.TabIndex = 41
        '
        'lblPLCPicture
        '
        Me.lblPLCPicture.AutoSize = True
        Me.lblPLCPicture.Location = New System.Drawing.Point(43, 164)
        Me.lblPLCPicture.Name = "lblPLCPicture"
        Me.lblPLCPicture.Size = New System.Drawing.Size(86, 17)
        Me.lblPLCPicture.TabIndex = 40
        Me.lblPLCPicture.Text = "PLC Picture:"
        '
        'txtMDBWriteText
        '
        Me.txtMDBWriteText.Location = New System.Drawing.Point(180, 275)
        Me.txtMDBWriteText.Name = "txtMDBWriteText"
        Me.txtMDBWriteText.Size = New System.Drawing.Size(252, 22)
        Me.txtMDBWriteText.TabIndex = 39
        '
        'lblMDBWriteText
        '
        Me.lblMDBWriteText.AutoSize = True
        Me.lblMDBWriteText.Location = New System.Drawing.Point(43, 280)
        Me.lblMDBWriteText.Name = "lblMDBWriteText"
        Me.lblMDBWriteText.Size = New System.Drawing.Size(110, 17)
        Me.lblMDBWriteText.TabIndex = 38
        Me.lblMDBWriteText.Text = "MDB Write Text:"
        '
        'btnTastRast
        '
        Me.btnTastRast.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnTastRast.AutoCheck = False
        Me.btnTastRast.Image = My.Resources.Resources.Rastend
        Me.btnTastRast.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnTastRast.Location = New System.Drawing.Point(737, 224)
        Me.btnTastRast.Name = "btnTastRast"
        Me.btnTastRast.Size = New System.Drawing.Size(88, 81)
        Me.btnTastRast.TabIndex = 37
        Me.btnTastRast.Text = "Tast/Rast"
        Me.btnTastRast.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnTastRast.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnTastRast.UseVisualStyleBackColor = True
        '
        'txtPLCWriteText
        '
        Me.txtPLCWriteText.Location = New System.Drawing.Point(180, 247)
        Me.txtPLCWriteText.Name = "txtPLCWriteText"
        Me.txtPLCWriteText.Size = New System.Drawing.Size(252, 22)
        Me.txtPLCWriteText.TabIndex = 36
        '
        'lblPLCWriteText
        '
        Me.lblPLCWriteText.AutoSize = True
        Me.lblPLCWriteText.Location = New System.Drawing.Point(43, 252)
        Me.lblPLCWriteText.Name = "lblPLCWriteText"
        Me.lblPLCWriteText.Size = New System.Drawing.Size(106, 17)
        Me.lblPLCWriteText.TabIndex = 35
        Me.lblPLCWriteText.Text = "PLC Write Text:"
        '
        'txtPLCReadText
        '
        Me.txtPLCReadText.Location = New System.Drawing.Point(180, 219)
        Me.txtPLCReadText.Name = "txtPLCReadText"
        Me.txtPLCReadText.Size = New System.Drawing.Size(252, 22)
        Me.txtPLCReadText.TabIndex = 34
        '
        'txtPLCBackColor
        '
        Me.txtPLCBackColor.Location = New System.Drawing.Point(180, 131)
        Me.txtPLCBackColor.Name = "txtPLCBackColor"
        Me.txtPLCBackColor.Size = New System.Drawing.Size(252, 22)
        Me.txtPLCBackColor.TabIndex = 33
        '
        'lblPLCReadText
        '
        Me.lblPLCReadText.AutoSize = True
        Me.lblPLCReadText.Location = New System.Drawing.Point(43, 224)
        Me.lblPLCReadText.Name = "lblPLCReadText"
        Me.lblPLCReadText.Size = New System.Drawing.Size(107, 17)
        Me.lblPLCReadText.TabIndex = 32
        Me.lblPLCReadText.Text = "PLC Read Text:"
        '
        'lblBackColor
        '
        Me.lblBackColor.AutoSize = True
        Me.lblBackColor.Location = New System.Drawing.Point(43, 136)
        Me.lblBackColor.Name = "lblBackColor"
        Me.lblBackColor.Size = New System.Drawing.Size(106, 17)
        Me.lblBackColor.TabIndex = 31
        Me.lblBackColor.Text = "PLC BackColor:"
        '
        'cboClickPara
        '
        Me.cboClickPara.FormattingEnabled = True
        Me.cboClickPara.Items.AddRange(New Object() {"Form", "Query", "Help", "Error", "Maschdat"})
        Me.cboClickPara.Location = New System.Drawing.Point(468, 96)
        Me.cboClickPara.Name = "cboClickPara"
        Me.cboClickPara.Size = New System.Drawing.Size(346, 24)
        Me.cboClickPara.TabIndex = 30
        Me.cboClickPara.Visible = False
        '
        'cboClick
        '
        Me.cboClick.FormattingEnabled = True
        Me.cboClick.Items.AddRange(New Object() {"Form", "Query", "Help", "Error", "Maschdat"})
        Me.cboClick.Location = New System.Drawing.Point(180, 96)
        Me.cboClick.Name = "cboClick"
        Me.cboClick.Size = New System.Drawing.Size(252, 24)
        Me.cboClick.TabIndex = 29
        '
        'lblShow
        '
        Me.lblShow.AutoSize = True
        Me.lblShow.Location = New System.Drawing.Point(25, 103)
        Me.lblShow.Name = "lblShow"
        Me.lblShow.Size = New System.Drawing.Size(138, 17)
        Me.lblShow.TabIndex = 28
        Me.lblShow.Text = "OnClick Event Show:"
        '
        'grpADSGlobal
        '
        Me.grpADSGlobal.Controls.Add(Me.lblADSGlobalNetId)
        Me.grpADSGlobal.Controls.Add(Me.txtADSGlobalNetId)
        Me.grpADSGlobal.Controls.Add(Me.lblADSGlobalRuntime)
        Me.grpADSGlobal.Controls.Add(Me.txtADSGlobalRuntime)
        Me.grpADSGlobal.Location = New System.Drawing.Point(446, 242)
        Me.grpADSGlobal.Name = "grpADSGlobal"
        Me.grpADSGlobal.Size = New System.Drawing.Size(268, 69)
        Me.grpADSGlobal.TabIndex = 68
        Me.grpADSGlobal.TabStop = False
        Me.grpADSGlobal.Text = "ADS Global"
        '
        'lblADSGlobalNetId
        '
        Me.lblADSGlobalNetId.AutoSize = True
        Me.lblADSGlobalNetId.Location = New System.Drawing.Point(35, 44)
        Me.lblADSGlobalNetId.Name = "lblADSGlobalNetId"
        Me.lblADSGlobalNetId.Size = New System.Drawing.Size(45, 17)
        Me.lblADSGlobalNetId.TabIndex = 70
        Me.lblADSGlobalNetId.Text = "NetId:"
        '
        'txtADSGlobalNetId
        '
        Me.txtADSGlobalNetId.Location = New System.Drawing.Point(88, 41)
        Me.txtADSGlobalNetId.Name = "txtADSGlobalNetId"
        Me.txtADSGlobalNetId.Size = New System.Drawing.Size(162, 22)
        Me.txtADSGlobalNetId.TabIndex = 69
        '
        'lblADSGlobalRuntime
        '
        Me.lblADSGlobalRuntime.AutoSize = True
        Me.lblADSGlobalRuntime.Location = New System.Drawing.Point(16, 16)
        Me.lblADSGlobalRuntime.Name = "lblADSGlobalRuntime"
        Me.lblADSGlobalRuntime.Size = New System.Drawing.Size(64, 17)
        Me.lblADSGlobalRuntime.TabIndex = 68
        Me.lblADSGlobalRuntime.Text = "Runtime:"
        '
        'txtADSGlobalRuntime
        '
        Me.txtADSGlobalRuntime.Location = New System.Drawing.Point(88, 13)
        Me.txtADSGlobalRuntime.Name = "txtADSGlobalRuntime"
        Me.txtADSGlobalRuntime.Size = New System.Drawing.Size(56, 22)
        Me.txtADSGlobalRuntime.TabIndex = 67
        '
        'frmEditProp
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(961, 714)
        Me.Controls.Add(Me.grpConnect)
        Me.Controls.Add(Me.grpView)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmEditProp"
        Me.Text = "Edit Propertys"
        Me.grpView.ResumeLayout(False)
        Me.grpView.PerformLayout()
        CType(Me.picture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpConnect.ResumeLayout(False)
        Me.grpConnect.PerformLayout()
        Me.grpADS.ResumeLayout(False)
        Me.grpADS.PerformLayout()
        Me.grpADSGlobal.ResumeLayout(False)
        Me.grpADSGlobal.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpView As System.Windows.Forms.GroupBox
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents btnResize As System.Windows.Forms.Button
    Friend WithEvents btnDefPicSize As System.Windows.Forms.CheckBox
    Friend WithEvents btnTransparent As System.Windows.Forms.CheckBox
    Friend WithEvents btnDelPicture As System.Windows.Forms.Button
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents txtFontSize As System.Windows.Forms.TextBox
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents picture As System.Windows.Forms.PictureBox
    Friend WithEvents btnSelectPicture As System.Windows.Forms.Button
    Friend WithEvents btnChangeForeColor As System.Windows.Forms.Button
    Friend WithEvents btnChangeBackColor As System.Windows.Forms.Button
    Friend WithEvents grpConnect As System.Windows.Forms.GroupBox
    Friend WithEvents txtMDBWriteText As System.Windows.Forms.TextBox
    Friend WithEvents lblMDBWriteText As System.Windows.Forms.Label
    Friend WithEvents btnTastRast As System.Windows.Forms.CheckBox
    Friend WithEvents txtPLCWriteText As System.Windows.Forms.TextBox
    Friend WithEvents lblPLCWriteText As System.Windows.Forms.Label
    Friend WithEvents txtPLCReadText As System.Windows.Forms.TextBox
    Friend WithEvents txtPLCBackColor As System.Windows.Forms.TextBox
    Friend WithEvents lblPLCReadText As System.Windows.Forms.Label
    Friend WithEvents lblBackColor As System.Windows.Forms.Label
    Friend WithEvents cboClickPara As System.Windows.Forms.ComboBox
    Friend WithEvents cboClick As System.Windows.Forms.ComboBox
    Friend WithEvents lblShow As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtPLCPicture As System.Windows.Forms.TextBox
    Friend WithEvents lblPLCPicture As System.Windows.Forms.Label
    Friend WithEvents txtPLCBase As System.Windows.Forms.TextBox
    Friend WithEvents lblPlcBase As System.Windows.Forms.Label
    Friend WithEvents lblHelp As System.Windows.Forms.Label
    Friend WithEvents txtPLCVisible As System.Windows.Forms.TextBox
    Friend WithEvents lblPLCVisible As System.Windows.Forms.Label
    Friend WithEvents txtPLCBorderColor As System.Windows.Forms.TextBox
    Friend WithEvents lblPLCBorderColor As System.Windows.Forms.Label
    Friend WithEvents txtRequestShow As System.Windows.Forms.TextBox
    Friend WithEvents lblShowWindow As System.Windows.Forms.Label
    Friend WithEvents lblResponseShow As System.Windows.Forms.Label
    Friend WithEvents txtResponseShow As System.Windows.Forms.TextBox
    Friend WithEvents lblRequestShow As System.Windows.Forms.Label
    Friend WithEvents txtTranslate As System.Windows.Forms.TextBox
    Friend WithEvents lblTextTranslate As System.Windows.Forms.Label
    Friend WithEvents btnSetTranslation As System.Windows.Forms.Button
    Friend WithEvents cboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents txtPLCWriteValue As System.Windows.Forms.TextBox
    Friend WithEvents lblPLCWriteValue As System.Windows.Forms.Label
    Friend WithEvents txtPLCReadValue As System.Windows.Forms.TextBox
    Friend WithEvents lblPLCReadValue As System.Windows.Forms.Label
    Friend WithEvents grpADS As System.Windows.Forms.GroupBox
    Friend WithEvents lblAdsNetId As System.Windows.Forms.Label
    Friend WithEvents txtAdsNetId As System.Windows.Forms.TextBox
    Friend WithEvents lblAdsRuntime As System.Windows.Forms.Label
    Friend WithEvents txtAdsRuntime As System.Windows.Forms.TextBox
    Friend WithEvents grpADSGlobal As System.Windows.Forms.GroupBox
    Friend WithEvents lblADSGlobalNetId As System.Windows.Forms.Label
    Friend WithEvents txtADSGlobalNetId As System.Windows.Forms.TextBox
    Friend WithEvents lblADSGlobalRuntime As System.Windows.Forms.Label
    Friend WithEvents txtADSGlobalRuntime As System.Windows.Forms.TextBox
End Class
