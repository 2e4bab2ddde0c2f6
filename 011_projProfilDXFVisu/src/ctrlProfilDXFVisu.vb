' Lays out a user control that shows a drawing in a picture box beside a panel of data fields and
' zoom buttons, and declares its settings and state fields. InitializeComponent builds an outer
' panel that fills the control and carries the context menu. Inside it are a fixed-size framed
' picture panel on the left and a group box on the right holding coordinate labels, parameter
' controls and zoom buttons. Both timers and the context menu are created with the components
' container, so Dispose releases them along with it before freeing the loaded drawings.
Imports ProjNetMain

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ctrlProfilDXFVisu
    Inherits System.Windows.Forms.UserControl

    Public Event VisuDataChanged As VisuDataChangedEventHandler


    Private Const CFGFILE_TOOLS As String = "DxfToolCfg"
    Private Const CFGFILE_SPEZIAL As String = "DxfSpzCfg"
    Private Const CFGFILE_MODULE As String = "DxfToolMdl"

    Private Const PC_FIXFILEKENNUNG As String = "PC"

    ''' <summary>
    ''' Both canvas constants are 500, so the two dimensions they give are equal.
    ''' </summary>
    Private Const CNV_PICHEIGHT As Integer = 500
    Private Const CNV_PICWIDTH As Integer = 500

    'Message Language Dependent Constants

    Private iConfigDataSelection As Integer
    Private sMachineProjectCode As String

    Private cAppData As clsAppData

    'Manage Settings
    Private cAppSettings As clsMySettings
    Private cPrfSettings As clsMySettings

    Private bDisableNCRegisterID As Boolean

    Private bSettingsLoaded As Boolean
    Private bUseProperties As Boolean
    Private bShowAddDatafields As Boolean



    Private actLoading As visualingData

    Private mousePoint As mousePointInPic

    Private lSettingsLastWrite As Long
    Private flagRefreshRuns As Boolean
    Private flagTimerEventCalled As Boolean

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
                ' Runs only on an explicit Dispose with components set, so the finalizer path
                ' never touches the loaded drawings.
                Call VisuPics_Dispose()
            End If
        Finally
            ' Kept in Finally so the base control is disposed even if freeing the components or
            ' the drawings throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend WithEvents cmbParameter As System.Windows.Forms.ComboBox
    Friend WithEvents lblProfil As System.Windows.Forms.Label
    ''' <summary>
    ''' With DockStyle.Top the buttons stack by add order, not by name. From the top they are
    ''' btnZoom0 (Zoom Start), btnZoom2 (Zoom ++), btnZoom1 (Zoom --).
    ''' </summary>
    Friend WithEvents btnZoom0 As System.Windows.Forms.Button
    Friend WithEvents btnZoom2 As System.Windows.Forms.Button
    Friend WithEvents btnZoom1 As System.Windows.Forms.Button
    Friend WithEvents pnlData As System.Windows.Forms.Panel
    ''' <summary>
    ''' Holds the three zoom buttons, each docked to its top. At 63 pixels high it fits exactly
    ''' their three 21-pixel rows.
    ''' </summary>
    Friend WithEvents pnlKeys As System.Windows.Forms.Panel
    ''' <summary>
    ''' Items show in AddRange order, so cMnuToggleSafetyArea, though created last, is the third
    ''' entry. The strip is owned by components and is disposed with it.
    ''' </summary>
    Friend WithEvents cntMnuProfilVisuDxf As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuToggleAddData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuRefresh As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Enabled at design time with a 250 ms interval, so ticks start as soon as the control has a
    ''' message loop.
    ''' </summary>
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    ''' <summary>
    ''' Fixed at 190 by 144 with no dock or anchor, so it keeps that size when the control is
    ''' resized. picVisuDxf fills it, and lblMousePos lies over its bottom-right corner.
    ''' </summary>
    Friend WithEvents pnlVisuDxf As System.Windows.Forms.Panel
    ''' <summary>
    ''' Docked to fill pnlVisuDxf and shows a cross cursor. SizeMode is left at Normal, so an image
    ''' is drawn unscaled from the top-left corner.
    ''' </summary>
    Friend WithEvents picVisuDxf As System.Windows.Forms.PictureBox
    Friend WithEvents cMnuToggleGrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuToggleView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuZoomPlus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuZoomMinus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuZoomStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblKoordinaten As System.Windows.Forms.Label
    Friend WithEvents lblBNrData As System.Windows.Forms.Label
    Friend WithEvents cMnuConvertDxf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuScanConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuScanSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuScanAllDxfs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuCenterToMouse As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Hidden at start and placed to the right of lblKoordinaten, at x 152 in grpAddData.
    ''' </summary>
    Friend WithEvents lblAddKoordinaten As System.Windows.Forms.Label
    ''' <summary>
    ''' Not enabled at design time. Its 2 ms interval is below the Windows Forms timer resolution,
    ''' so ticks arrive at the system timer rate instead.
    ''' </summary>
    Friend WithEvents tmrMoveOnVisuArea As System.Windows.Forms.Timer
    ''' <summary>
    ''' Added to pnlVisuDxf before picVisuDxf, so it sits in front of the picture. It is anchored
    ''' bottom-right and hidden at start.
    ''' </summary>
    Friend WithEvents lblMousePos As System.Windows.Forms.Label
    Friend WithEvents cMnuToggleSafetyArea As System.Windows.Forms.ToolStripMenuItem

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlProfilDXFVisu))
        Me.pnlProfilDxfVisu = New System.Windows.Forms.Panel()
        Me.cntMnuProfilVisuDxf = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMnuToggleAddData = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToggleGrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToggleView = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuConvertDxf = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuScanAllDxfs = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuScanConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuScanSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuCenterToMouse = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuZoomStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuZoomPlus = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuZoomMinus = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlVisuDxf = New System.Windows.Forms.Panel()
        Me.lblMousePos = New System.Windows.Forms.Label()
        Me.picVisuDxf = New System.Windows.Forms.PictureBox()
        Me.grpAddData = New System.Windows.Forms.GroupBox()
        Me.lblAddKoordinaten = New System.Windows.Forms.Label()
        Me.lblKoordinaten = New System.Windows.Forms.Label()
        Me.pnlData = New System.Windows.Forms.Panel()
        Me.lblBNrData = New System.Windows.Forms.Label()
        Me.lblProfil = New System.Windows.Forms.Label()
        Me.lblParameterVal = New System.Windows.Forms.Label()
        Me.cmbParameter = New System.Windows.Forms.ComboBox()
        Me.pnlKeys = New System.Windows.Forms.Panel()
        Me.btnZoom1 = New System.Windows.Forms.Button()
        Me.btnZoom2 = New System.Windows.Forms.Button()
        Me.btnZoom0 = New System.Windows.Forms.Button()
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.tmrMoveOnVisuArea = New System.Windows.Forms.Timer(Me.components)
        Me.cMnuToggleSafetyArea = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlProfilDxfVisu.SuspendLayout()
        Me.cntMnuProfilVisuDxf.SuspendLayout()
        Me.pnlVisuDxf.SuspendLayout()
        CType(Me.picVisuDxf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAddData.SuspendLayout()
        Me.pnlData.SuspendLayout()
        Me.pnlKeys.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlProfilDxfVisu
        '
        Me.pnlProfilDxfVisu.BackColor = System.Drawing.Color.Transparent
        Me.pnlProfilDxfVisu.ContextMenuStrip = Me.cntMnuProfilVisuDxf
        Me.pnlProfilDxfVisu.Controls.Add(Me.pnlVisuDxf)
        Me.pnlProfilDxfVisu.Controls.Add(Me.grpAddData)
        Me.pnlProfilDxfVisu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProfilDxfVisu.Location = New System.Drawing.Point(0, 0)
        Me.pnlProfilDxfVisu.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlProfilDxfVisu.Name = "pnlProfilDxfVisu"
        Me.pnlProfilDxfVisu.Size = New System.Drawing.Size(477, 398)
        Me.pnlProfilDxfVisu.TabIndex = 4
        '
        'cntMnuProfilVisuDxf
        '
        Me.cntMnuProfilVisuDxf.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuToggleAddData, Me.cMnuToggleGrid, Me.cMnuToggleSafetyArea, Me.cMnuToggleView, Me.cMnuConvertDxf, Me.cMnuScanAllDxfs, Me.cMnuScanConfig, Me.cMnuScanSettings, Me.cMnuRefresh, Me.cMnuCenterToMouse, Me.cMnuZoomStart, Me.cMnuZoomPlus, Me.cMnuZoomMinus})
        Me.cntMnuProfilVisuDxf.Name = "cntMnuProfilVisuDxf"
        Me.cntMnuProfilVisuDxf.Size = New System.Drawing.Size(243, 312)
        '
        'cMnuToggleAddData
        '
        Me.cMnuToggleAddData.Name = "cMnuToggleAddData"
        Me.cMnuToggleAddData.Size = New System.Drawing.Size(242, 22)
        Me.cMnuToggleAddData.Text = "Wechsele Datenanzeige"
        '
        'cMnuToggleGrid
        '
        Me.cMnuToggleGrid.Name = "cMnuToggleGrid"
        Me.cMnuToggleGrid.Size = New System.Drawing.Size(242, 22)
        Me.cMnuToggleGrid.Text = "Wechsele Gridanzeige"
        '
        'cMnuToggleView
        '
        Me.cMnuToggleView.Name = "cMnuToggleView"
        Me.cMnuToggleView.Size = New System.Drawing.Size(242, 22)
        Me.cMnuToggleView.Text = "Spiegele Bildanzeige"
        '
        'cMnuConvertDxf
        '
        Me.cMnuConvertDxf.Name = "cMnuConvertDxf"
        Me.cMnuConvertDxf.Size = New System.Drawing.Size(242, 22)
        Me.cMnuConvertDxf.Text = "Konvertiere zu BMP"
        '
        'cMnuScanAllDxfs
        '
        Me.cMnuScanAllDxfs.Name = "cMnuScanAllDxfs"
        Me.cMnuScanAllDxfs.Size = New System.Drawing.Size(242, 22)
        Me.cMnuScanAllDxfs.Text = "Lade alle Dxf's "
        '
        'cMnuScanConfig
        '
        Me.cMnuScanConfig.Name = "cMnuScanConfig"
        Me.cMnuScanConfig.Size = New System.Drawing.Size(242, 22)
        Me.cMnuScanConfig.Text = "Scan Konfiguration"
        '
        'cMnuScanSettings
        '
        Me.cMnuScanSettings.Name = "cMnuScanSettings"
        Me.cMnuScanSettings.Size = New System.Drawing.Size(242, 22)
        Me.cMnuScanSettings.Text = "Scan Profilsettings"
        '
        'cMnuRefresh
        '
        Me.cMnuRefresh.Name = "cMnuRefresh"
        Me.cMnuRefresh.Size = New System.Drawing.Size(242, 22)
        Me.cMnuRefresh.Text = "Aktualisieren"
        '
        'cMnuCenterToMouse
        '
        Me.cMnuCenterToMouse.Name = "cMnuCenterToMouse"
        Me.cMnuCenterToMouse.Size = New System.Drawing.Size(242, 22)
        Me.cMnuCenterToMouse.Text = "Zentriere auf Maus"
        '
        'cMnuZoomStart
        '
        Me.cMnuZoomStart.Name = "cMnuZoomStart"
        Me.cMnuZoomStart.Size = New System.Drawing.Size(242, 22)
        Me.cMnuZoomStart.Text = "Zoom Start"
        '
        'cMnuZoomPlus
        '
        Me.cMnuZoomPlus.Name = "cMnuZoomPlus"
        Me.cMnuZoomPlus.Size = New System.Drawing.Size(242, 22)
        Me.cMnuZoomPlus.Text = "Zoom ++"
        '
        'cMnuZoomMinus
        '
        Me.cMnuZoomMinus.Name = "cMnuZoomMinus"
        Me.cMnuZoomMinus.Size = New System.Drawing.Size(242, 22)
        Me.cMnuZoomMinus.Text = "Zoom --"
        '
        'pnlVisuDxf
        '
        Me.pnlVisuDxf.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlVisuDxf.Controls.Add(Me.lblMousePos)
        Me.pnlVisuDxf.Controls.Add(Me.picVisuDxf)
        Me.pnlVisuDxf.Location = New System.Drawing.Point(3, 3)
        Me.pnlVisuDxf.Name = "pnlVisuDxf"
        Me.pnlVisuDxf.Size = New System.Drawing.Size(190, 144)
        Me.pnlVisuDxf.TabIndex = 10
        '
        'lblMousePos
        '
        Me.lblMousePos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMousePos.BackColor = System.Drawing.Color.White
        Me.lblMousePos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMousePos.ForeColor = System.Drawing.Color.Red
        Me.lblMousePos.Location = New System.Drawing.Point(75, 128)
        Me.lblMousePos.Name = "lblMousePos"
        Me.lblMousePos.Size = New System.Drawing.Size(120, 14)
        Me.lblMousePos.TabIndex = 11
        Me.lblMousePos.Text = "Y/Z"
        Me.lblMousePos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblMousePos.Visible = False
        '
        'picVisuDxf
        '
        Me.picVisuDxf.BackColor = System.Drawing.Color.White
        Me.picVisuDxf.Cursor = System.Windows.Forms.Cursors.Cross
        Me.picVisuDxf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picVisuDxf.InitialImage = CType(resources.GetObject("picVisuDxf.InitialImage"), System.Drawing.Image)
        Me.picVisuDxf.Location = New System.Drawing.Point(0, 0)
        Me.picVisuDxf.Margin = New System.Windows.Forms.Padding(0)
        Me.picVisuDxf.Name = "picVisuDxf"
        Me.picVisuDxf.Size = New System.Drawing.Size(188, 142)
        Me.picVisuDxf.TabIndex = 10
        Me.picVisuDxf.TabStop = False
        '
        'grpAddData
        '
        Me.grpAddData.Controls.Add(Me.lblAddKoordinaten)
        Me.grpAddData.Controls.Add(Me.lblKoordinaten)
        Me.grpAddData.Controls.Add(Me.pnlData)
        Me.grpAddData.Controls.Add(Me.pnlKeys)
        Me.grpAddData.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.grpAddData.Location = New System.Drawing.Point(199, 3)
        Me.grpAddData.Name = "grpAddData"
        Me.grpAddData.Size = New System.Drawing.Size(258, 392)
        Me.grpAddData.TabIndex = 7
        Me.grpAddData.TabStop = False
        '
        'lblAddKoordinaten
        '
        Me.lblAddKoordinaten.BackColor = System.Drawing.SystemColors.Info
        Me.lblAddKoordinaten.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAddKoordinaten.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddKoordinaten.Location = New System.Drawing.Point(152, 16)
        Me.lblAddKoordinaten.Name = "lblAddKoordinaten"
        Me.lblAddKoordinaten.Size = New System.Drawing.Size(83, 60)
        Me.lblAddKoordinaten.TabIndex = 11
        Me.lblAddKoordinaten.Text = "Koordinaten"
        Me.lblAddKoordinaten.Visible = False
        '
        'lblKoordinaten
        '
        Me.lblKoordinaten.BackColor = System.Drawing.SystemColors.Info
        Me.lblKoordinaten.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblKoordinaten.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKoordinaten.Location = New System.Drawing.Point(24, 16)
        Me.lblKoordinaten.Name = "lblKoordinaten"
        Me.lblKoordinaten.Size = New System.Drawing.Size(100, 20)
        Me.lblKoordinaten.TabIndex = 3
        Me.lblKoordinaten.Text = "Koordinaten"
        '
        'pnlData
        '
        Me.pnlData.Controls.Add(Me.lblBNrData)
        Me.pnlData.Controls.Add(Me.lblProfil)
        Me.pnlData.Controls.Add(Me.lblParameterVal)
        Me.pnlData.Controls.Add(Me.cmbParameter)
        Me.pnlData.Location = New System.Drawing.Point(24, 39)
        Me.pnlData.Name = "pnlData"
        Me.pnlData.Size = New System.Drawing.Size(211, 160)
        Me.pnlData.TabIndex = 10
        '
        'lblBNrData
        '
        Me.lblBNrData.Location = New System.Drawing.Point(3, 92)
        Me.lblBNrData.Name = "lblBNrData"
        Me.lblBNrData.Size = New System.Drawing.Size(89, 38)
        Me.lblBNrData.TabIndex = 3
        Me.lblBNrData.Text = "BNrData"
        '
        'lblProfil
        '
        Me.lblProfil.AutoSize = True
        Me.lblProfil.Location = New System.Drawing.Point(3, 10)
        Me.lblProfil.Name = "lblProfil"
        Me.lblProfil.Size = New System.Drawing.Size(28, 13)
        Me.lblProfil.TabIndex = 0
        Me.lblProfil.Text = "Tool"
        Me.lblProfil.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblParameterVal
        '
        Me.lblParameterVal.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.lblParameterVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblParameterVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblParameterVal.Location = New System.Drawing.Point(6, 59)
        Me.lblParameterVal.Name = "lblParameterVal"
        Me.lblParameterVal.Size = New System.Drawing.Size(116, 23)
        Me.lblParameterVal.TabIndex = 2
        Me.lblParameterVal.Text = "ParamVal"
        Me.lblParameterVal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbParameter
        '
        Me.cmbParameter.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbParameter.FormattingEnabled = True
        Me.cmbParameter.Location = New System.Drawing.Point(6, 32)
        Me.cmbParameter.Name = "cmbParameter"
        Me.cmbParameter.Size = New System.Drawing.Size(116, 24)
        Me.cmbParameter.TabIndex = 1
        '
        'pnlKeys
        '
        Me.pnlKeys.Controls.Add(Me.btnZoom1)
        Me.pnlKeys.Controls.Add(Me.btnZoom2)
        Me.pnlKeys.Controls.Add(Me.btnZoom0)
        Me.pnlKeys.Location = New System.Drawing.Point(24, 273)
        Me.pnlKeys.Name = "pnlKeys"
        Me.pnlKeys.Size = New System.Drawing.Size(217, 63)
        Me.pnlKeys.TabIndex = 9
        '
        'btnZoom1
        '
        Me.btnZoom1.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnZoom1.Location = New System.Drawing.Point(0, 42)
        Me.btnZoom1.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.btnZoom1.Name = "btnZoom1"
        Me.btnZoom1.Size = New System.Drawing.Size(217, 21)
        Me.btnZoom1.TabIndex = 6
        Me.btnZoom1.Text = "Zoom --"
        Me.btnZoom1.UseVisualStyleBackColor = True
        '
        'btnZoom2
        '
        Me.btnZoom2.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnZoom2.Location = New System.Drawing.Point(0, 21)
        Me.btnZoom2.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.btnZoom2.Name = "btnZoom2"
        Me.btnZoom2.Size = New System.Drawing.Size(217, 21)
        Me.btnZoom2.TabIndex = 7
        Me.btnZoom2.Text = "Zoom ++"
        Me.btnZoom2.UseVisualStyleBackColor = True
        '
        'btnZoom0
        '
        Me.btnZoom0.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnZoom0.Location = New System.Drawing.Point(0, 0)
        Me.btnZoom0.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.btnZoom0.Name = "btnZoom0"
        Me.btnZoom0.Size = New System.Drawing.Size(217, 21)
        Me.btnZoom0.TabIndex = 5
        Me.btnZoom0.Text = "Zoom Start"
        Me.btnZoom0.UseVisualStyleBackColor = True
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Enabled = True
        Me.tmrRefresh.Interval = 250
        '
        'tmrMoveOnVisuArea
        '
        Me.tmrMoveOnVisuArea.Interval = 2
        '
        'cMnuToggleSafetyArea
        '
        Me.cMnuToggleSafetyArea.Name = "cMnuToggleSafetyArea"
        Me.cMnuToggleSafetyArea.Size = New System.Drawing.Size(242, 22)
        Me.cMnuToggleSafetyArea.Text = "Wechsle Sicherheitskreisanzeige"
        '
        'ctrlProfilDXFVisu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.Controls.Add(Me.pnlProfilDxfVisu)
        Me.Name = "ctrlProfilDXFVisu"
        Me.Size = New System.Drawing.Size(477, 398)
        Me.pnlProfilDxfVisu.ResumeLayout(False)
        Me.cntMnuProfilVisuDxf.ResumeLayout(False)
        Me.pnlVisuDxf.ResumeLayout(False)
        CType(Me.picVisuDxf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAddData.ResumeLayout(False)
        Me.pnlData.ResumeLayout(False)
        Me.pnlData.PerformLayout()
        Me.pnlKeys.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Docked to fill the control, so it takes the control's 477 by 398 size, and it carries
    ''' cntMnuProfilVisuDxf.
    ''' </summary>
    Friend WithEvents pnlProfilDxfVisu As System.Windows.Forms.Panel
    ''' <summary>
    ''' Starts at x 199, just right of pnlVisuDxf, and holds lblKoordinaten, lblAddKoordinaten,
    ''' pnlData and pnlKeys.
    ''' </summary>
    Friend WithEvents grpAddData As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Shown under cmbParameter in pnlData, at the same width of 116.
    ''' </summary>
    Friend WithEvents lblParameterVal As System.Windows.Forms.Label

End Class
