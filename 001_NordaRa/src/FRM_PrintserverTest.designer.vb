<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_PrintserverTest
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_PrintserverTest))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BTN_Drucken = New System.Windows.Forms.Button()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.BTN_Close = New System.Windows.Forms.Button()
        Me.TB_Druckdaten = New System.Windows.Forms.TextBox()
        Me.BTN_SucheDatei = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NUD_X1 = New System.Windows.Forms.NumericUpDown()
        Me.NUD_Y1 = New System.Windows.Forms.NumericUpDown()
        Me.NUD_Y2 = New System.Windows.Forms.NumericUpDown()
        Me.NUD_X2 = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CB_Frame = New System.Windows.Forms.CheckBox()
        Me.BTN_Vorschau = New System.Windows.Forms.Button()
        Me.TB_Response = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.SL_LTS = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SL_Count = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SL_IP = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SL_LTS2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SL_LTS1 = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.NUD_X1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_Y1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_Y2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_X2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Losname"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Teilenummer"
        '
        'BTN_Drucken
        '
        Me.BTN_Drucken.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTN_Drucken.Image = CType(resources.GetObject("BTN_Drucken.Image"), System.Drawing.Image)
        Me.BTN_Drucken.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BTN_Drucken.Location = New System.Drawing.Point(15, 330)
        Me.BTN_Drucken.Name = "BTN_Drucken"
        Me.BTN_Drucken.Size = New System.Drawing.Size(428, 44)
        Me.BTN_Drucken.TabIndex = 4
        Me.BTN_Drucken.Text = "Drucker testen"
        Me.BTN_Drucken.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(15, 25)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(428, 21)
        Me.ComboBox1.TabIndex = 5
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(15, 64)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(428, 21)
        Me.ComboBox2.TabIndex = 6
        '
        'BTN_Close
        '
        Me.BTN_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTN_Close.Image = CType(resources.GetObject("BTN_Close.Image"), System.Drawing.Image)
        Me.BTN_Close.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BTN_Close.Location = New System.Drawing.Point(15, 380)
        Me.BTN_Close.Name = "BTN_Close"
        Me.BTN_Close.Size = New System.Drawing.Size(428, 44)
        Me.BTN_Close.TabIndex = 8
        Me.BTN_Close.Text = "Fenster schließen"
        Me.BTN_Close.UseVisualStyleBackColor = True
        '
        'TB_Druckdaten
        '
        Me.TB_Druckdaten.Location = New System.Drawing.Point(15, 91)
        Me.TB_Druckdaten.Multiline = True
        Me.TB_Druckdaten.Name = "TB_Druckdaten"
        Me.TB_Druckdaten.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TB_Druckdaten.Size = New System.Drawing.Size(371, 52)
        Me.TB_Druckdaten.TabIndex = 9
        '
        'BTN_SucheDatei
        '
        Me.BTN_SucheDatei.Location = New System.Drawing.Point(392, 91)
        Me.BTN_SucheDatei.Name = "BTN_SucheDatei"
        Me.BTN_SucheDatei.Size = New System.Drawing.Size(51, 52)
        Me.BTN_SucheDatei.TabIndex = 10
        Me.BTN_SucheDatei.Text = "..."
        Me.BTN_SucheDatei.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 146)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Startposition Label:"
        '
        'NUD_X1
        '
        Me.NUD_X1.Location = New System.Drawing.Point(15, 162)
        Me.NUD_X1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NUD_X1.Name = "NUD_X1"
        Me.NUD_X1.Size = New System.Drawing.Size(185, 20)
        Me.NUD_X1.TabIndex = 12
        '
        'NUD_Y1
        '
        Me.NUD_Y1.Location = New System.Drawing.Point(206, 162)
        Me.NUD_Y1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NUD_Y1.Name = "NUD_Y1"
        Me.NUD_Y1.Size = New System.Drawing.Size(180, 20)
        Me.NUD_Y1.TabIndex = 13
        '
        'NUD_Y2
        '
        Me.NUD_Y2.Location = New System.Drawing.Point(206, 201)
        Me.NUD_Y2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NUD_Y2.Name = "NUD_Y2"
        Me.NUD_Y2.Size = New System.Drawing.Size(180, 20)
        Me.NUD_Y2.TabIndex = 16
        '
        'NUD_X2
        '
        Me.NUD_X2.Location = New System.Drawing.Point(15, 201)
        Me.NUD_X2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NUD_X2.Name = "NUD_X2"
        Me.NUD_X2.Size = New System.Drawing.Size(185, 20)
        Me.NUD_X2.TabIndex = 15
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 185)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Dimmension Label:"
        '
        'CB_Frame
        '
        Me.CB_Frame.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CB_Frame.AutoSize = True
        Me.CB_Frame.Location = New System.Drawing.Point(15, 257)
        Me.CB_Frame.Name = "CB_Frame"
        Me.CB_Frame.Size = New System.Drawing.Size(81, 17)
        Me.CB_Frame.TabIndex = 17
        Me.CB_Frame.Text = "CheckBox1"
        Me.CB_Frame.UseVisualStyleBackColor = True
        '
        'BTN_Vorschau
        '
        Me.BTN_Vorschau.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTN_Vorschau.Image = CType(resources.GetObject("BTN_Vorschau.Image"), System.Drawing.Image)
        Me.BTN_Vorschau.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BTN_Vorschau.Location = New System.Drawing.Point(15, 280)
        Me.BTN_Vorschau.Name = "BTN_Vorschau"
        Me.BTN_Vorschau.Size = New System.Drawing.Size(428, 44)
        Me.BTN_Vorschau.TabIndex = 18
        Me.BTN_Vorschau.Text = "Vorschau"
        Me.BTN_Vorschau.UseVisualStyleBackColor = True
        '
        'TB_Response
        '
        Me.TB_Response.Location = New System.Drawing.Point(392, 161)
        Me.TB_Response.Multiline = True
        Me.TB_Response.Name = "TB_Response"
        Me.TB_Response.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TB_Response.Size = New System.Drawing.Size(51, 52)
        Me.TB_Response.TabIndex = 19
        '
        'Timer1
        '
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SL_LTS, Me.SL_LTS1, Me.SL_LTS2, Me.SL_Count, Me.SL_IP})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 425)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(455, 24)
        Me.StatusStrip1.TabIndex = 20
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'SL_LTS
        '
        Me.SL_LTS.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.SL_LTS.Name = "SL_LTS"
        Me.SL_LTS.Size = New System.Drawing.Size(30, 19)
        Me.SL_LTS.Text = "LTS"
        '
        'SL_Count
        '
        Me.SL_Count.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.SL_Count.Name = "SL_Count"
        Me.SL_Count.Size = New System.Drawing.Size(57, 19)
        Me.SL_Count.Text = "Buffer=0"
        '
        'SL_IP
        '
        Me.SL_IP.Name = "SL_IP"
        Me.SL_IP.Size = New System.Drawing.Size(0, 19)
        '
        'SL_LTS2
        '
        Me.SL_LTS2.AutoSize = False
        Me.SL_LTS2.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.SL_LTS2.Name = "SL_LTS2"
        Me.SL_LTS2.Size = New System.Drawing.Size(19, 19)
        '
        'SL_LTS1
        '
        Me.SL_LTS1.AutoSize = False
        Me.SL_LTS1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.SL_LTS1.Name = "SL_LTS1"
        Me.SL_LTS1.Size = New System.Drawing.Size(19, 19)
        '
        'FRM_PrintserverTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(455, 449)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.TB_Response)
        Me.Controls.Add(Me.BTN_Vorschau)
        Me.Controls.Add(Me.NUD_Y2)
        Me.Controls.Add(Me.NUD_X2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.NUD_Y1)
        Me.Controls.Add(Me.NUD_X1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.BTN_SucheDatei)
        Me.Controls.Add(Me.TB_Druckdaten)
        Me.Controls.Add(Me.BTN_Close)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.BTN_Drucken)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CB_Frame)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FRM_PrintserverTest"
        Me.Text = "Drucker testen"
        CType(Me.NUD_X1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_Y1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_Y2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_X2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BTN_Drucken As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents BTN_Close As System.Windows.Forms.Button
    Friend WithEvents TB_Druckdaten As System.Windows.Forms.TextBox
    Friend WithEvents BTN_SucheDatei As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NUD_X1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NUD_Y1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NUD_Y2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NUD_X2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CB_Frame As System.Windows.Forms.CheckBox
    Friend WithEvents BTN_Vorschau As System.Windows.Forms.Button
    Friend WithEvents TB_Response As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents SL_LTS As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SL_Count As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SL_IP As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SL_LTS1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SL_LTS2 As System.Windows.Forms.ToolStripStatusLabel

End Class
