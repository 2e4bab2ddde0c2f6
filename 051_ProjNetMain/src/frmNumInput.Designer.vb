<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNumInput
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNumInput))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.inputOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.ABCInput = New System.Windows.Forms.ToolStripMenuItem()
        Me.bDelete = New System.Windows.Forms.Button()
        Me.bBackspace = New System.Windows.Forms.Button()
        Me.bRight = New System.Windows.Forms.Button()
        Me.bLeft = New System.Windows.Forms.Button()
        Me.bdot = New System.Windows.Forms.Button()
        Me.b0 = New System.Windows.Forms.Button()
        Me.b3 = New System.Windows.Forms.Button()
        Me.b2 = New System.Windows.Forms.Button()
        Me.b1 = New System.Windows.Forms.Button()
        Me.b6 = New System.Windows.Forms.Button()
        Me.b5 = New System.Windows.Forms.Button()
        Me.b4 = New System.Windows.Forms.Button()
        Me.b9 = New System.Windows.Forms.Button()
        Me.b8 = New System.Windows.Forms.Button()
        Me.b7 = New System.Windows.Forms.Button()
        Me.bESC = New System.Windows.Forms.Button()
        Me.bEnter = New System.Windows.Forms.Button()
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.bA = New System.Windows.Forms.Button()
        Me.bB = New System.Windows.Forms.Button()
        Me.bC = New System.Windows.Forms.Button()
        Me.bD = New System.Windows.Forms.Button()
        Me.bE = New System.Windows.Forms.Button()
        Me.bF = New System.Windows.Forms.Button()
        Me.bG = New System.Windows.Forms.Button()
        Me.bH = New System.Windows.Forms.Button()
        Me.bI = New System.Windows.Forms.Button()
        Me.bR = New System.Windows.Forms.Button()
        Me.bQ = New System.Windows.Forms.Button()
        Me.bP = New System.Windows.Forms.Button()
        Me.bO = New System.Windows.Forms.Button()
        Me.BN = New System.Windows.Forms.Button()
        Me.BM = New System.Windows.Forms.Button()
        Me.bL = New System.Windows.Forms.Button()
        Me.bK = New System.Windows.Forms.Button()
        Me.bJ = New System.Windows.Forms.Button()
        Me.BZ = New System.Windows.Forms.Button()
        Me.bY = New System.Windows.Forms.Button()
        Me.bX = New System.Windows.Forms.Button()
        Me.bW = New System.Windows.Forms.Button()
        Me.bV = New System.Windows.Forms.Button()
        Me.bU = New System.Windows.Forms.Button()
        Me.bT = New System.Windows.Forms.Button()
        Me.bS = New System.Windows.Forms.Button()
        Me.bDoppel = New System.Windows.Forms.Button()
        Me.bDoller = New System.Windows.Forms.Button()
        Me.bStrich = New System.Windows.Forms.Button()
        Me.bGaense = New System.Windows.Forms.Button()
        Me.bAusr = New System.Windows.Forms.Button()
        Me.bFrage = New System.Windows.Forms.Button()
        Me.bÜ = New System.Windows.Forms.Button()
        Me.bÖ = New System.Windows.Forms.Button()
        Me.bÄ = New System.Windows.Forms.Button()
        Me.bCapsLock = New System.Windows.Forms.Button()
        Me.bSpace = New System.Windows.Forms.Button()
        Me.bPunkt = New System.Windows.Forms.Button()
        Me.bKomma = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.inputOff, Me.ABCInput})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(956, 28)
        Me.MenuStrip1.TabIndex = 21
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'inputOff
        '
        Me.inputOff.Name = "inputOff"
        Me.inputOff.Size = New System.Drawing.Size(80, 24)
        Me.inputOff.Text = "Input Off"
        '
        'ABCInput
        '
        Me.ABCInput.Name = "ABCInput"
        Me.ABCInput.Size = New System.Drawing.Size(137, 24)
        Me.ABCInput.Text = "ABC Input On/Off"
        '
        'bDelete
        '
        Me.bDelete.Location = New System.Drawing.Point(296, 94)
        Me.bDelete.Name = "bDelete"
        Me.bDelete.Size = New System.Drawing.Size(101, 50)
        Me.bDelete.TabIndex = 39
        Me.bDelete.Text = "Delete"
        Me.bDelete.UseVisualStyleBackColor = True
        '
        'bBackspace
        '
        Me.bBackspace.Location = New System.Drawing.Point(296, 38)
        Me.bBackspace.Name = "bBackspace"
        Me.bBackspace.Size = New System.Drawing.Size(101, 50)
        Me.bBackspace.TabIndex = 38
        Me.bBackspace.Text = "Backspace"
        Me.bBackspace.UseVisualStyleBackColor = True
        '
        'bRight
        '
        Me.bRight.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bRight.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bRight.FlatAppearance.BorderSize = 3
        Me.bRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bRight.Image = CType(resources.GetObject("bRight.Image"), System.Drawing.Image)
        Me.bRight.Location = New System.Drawing.Point(240, 94)
        Me.bRight.Name = "bRight"
        Me.bRight.Size = New System.Drawing.Size(50, 50)
        Me.bRight.TabIndex = 37
        Me.bRight.UseVisualStyleBackColor = False
        '
        'bLeft
        '
        Me.bLeft.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bLeft.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bLeft.FlatAppearance.BorderSize = 3
        Me.bLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bLeft.Image = CType(resources.GetObject("bLeft.Image"), System.Drawing.Image)
        Me.bLeft.Location = New System.Drawing.Point(184, 94)
        Me.bLeft.Name = "bLeft"
        Me.bLeft.Size = New System.Drawing.Size(50, 50)
        Me.bLeft.TabIndex = 36
        Me.bLeft.UseVisualStyleBackColor = False
        '
        'bdot
        '
        Me.bdot.BackColor = System.Drawing.Color.Gray
        Me.bdot.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bdot.FlatAppearance.BorderSize = 3
        Me.bdot.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bdot.Location = New System.Drawing.Point(128, 262)
        Me.bdot.Name = "bdot"
        Me.bdot.Size = New System.Drawing.Size(50, 50)
        Me.bdot.TabIndex = 35
        Me.bdot.Text = "."
        Me.bdot.UseVisualStyleBackColor = False
        '
        'b0
        '
        Me.b0.BackColor = System.Drawing.Color.Gray
        Me.b0.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.b0.FlatAppearance.BorderSize = 3
        Me.b0.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b0.Location = New System.Drawing.Point(16, 262)
        Me.b0.Name = "b0"
        Me.b0.Size = New System.Drawing.Size(106, 50)
        Me.b0.TabIndex = 34
        Me.b0.Text = "0"
        Me.b0.UseVisualStyleBackColor = False
        '
        'b3
        '
        Me.b3.BackColor = System.Drawing.Color.Gray
        Me.b3.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.b3.FlatAppearance.BorderSize = 3
        Me.b3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b3.Location = New System.Drawing.Point(128, 206)
        Me.b3.Name = "b3"
        Me.b3.Size = New System.Drawing.Size(50, 50)
        Me.b3.TabIndex = 33
        Me.b3.Text = "3"
        Me.b3.UseVisualStyleBackColor = False
        '
        'b2
        '
        Me.b2.BackColor = System.Drawing.Color.Gray
        Me.b2.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.b2.FlatAppearance.BorderSize = 3
        Me.b2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b2.Location = New System.Drawing.Point(72, 206)
        Me.b2.Name = "b2"
        Me.b2.Size = New System.Drawing.Size(50, 50)
        Me.b2.TabIndex = 32
        Me.b2.Text = "2"
        Me.b2.UseVisualStyleBackColor = False
        '
        'b1
        '
        Me.b1.BackColor = System.Drawing.Color.Gray
        Me.b1.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.b1.FlatAppearance.BorderSize = 3
        Me.b1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b1.Location = New System.Drawing.Point(16, 206)
        Me.b1.Name = "b1"
        Me.b1.Size = New System.Drawing.Size(50, 50)
        Me.b1.TabIndex = 31
        Me.b1.Text = "1"
        Me.b1.UseVisualStyleBackColor = False
        '
        'b6
        '
        Me.b6.BackColor = System.Drawing.Color.Gray
        Me.b6.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.b6.FlatAppearance.BorderSize = 3
        Me.b6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b6.Location = New System.Drawing.Point(128, 150)
        Me.b6.Name = "b6"
        Me.b6.Size = New System.Drawing.Size(50, 50)
        Me.b6.TabIndex = 30
        Me.b6.Text = "6"
        Me.b6.UseVisualStyleBackColor = False
        '
        'b5
        '
        Me.b5.BackColor = System.Drawing.Color.Gray
        Me.b5.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.b5.FlatAppearance.BorderSize = 3
        Me.b5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b5.Location = New System.Drawing.Point(72, 150)
        Me.b5.Name = "b5"
        Me.b5.Size = New System.Drawing.Size(50, 50)
        Me.b5.TabIndex = 29
        Me.b5.Text = "5"
        Me.b5.UseVisualStyleBackColor = False
        '
        'b4
        '
        Me.b4.BackColor = System.Drawing.Color.Gray
        Me.b4.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.b4.FlatAppearance.BorderSize = 3
        Me.b4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b4.Location = New System.Drawing.Point(16, 150)
        Me.b4.Name = "b4"
        Me.b4.Size = New System.Drawing.Size(50, 50)
        Me.b4.TabIndex = 28
        Me.b4.Text = "4"
        Me.b4.UseVisualStyleBackColor = False
        '
        'b9
        '
        Me.b9.BackColor = System.Drawing.Color.Gray
        Me.b9.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.b9.FlatAppearance.BorderSize = 3
        Me.b9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b9.Location = New System.Drawing.Point(128, 94)
        Me.b9.Name = "b9"
        Me.b9.Size = New System.Drawing.Size(50, 50)
        Me.b9.TabIndex = 27
        Me.b9.Text = "9"
        Me.b9.UseVisualStyleBackColor = False
        '
        'b8
        '
        Me.b8.BackColor = System.Drawing.Color.Gray
        Me.b8.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.b8.FlatAppearance.BorderSize = 3
        Me.b8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b8.Location = New System.Drawing.Point(72, 94)
        Me.b8.Name = "b8"
        Me.b8.Size = New System.Drawing.Size(50, 50)
        Me.b8.TabIndex = 26
        Me.b8.Text = "8"
        Me.b8.UseVisualStyleBackColor = False
        '
        'b7
        '
        Me.b7.BackColor = System.Drawing.Color.Gray
        Me.b7.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.b7.FlatAppearance.BorderSize = 3
        Me.b7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b7.Location = New System.Drawing.Point(16, 94)
        Me.b7.Name = "b7"
        Me.b7.Size = New System.Drawing.Size(50, 50)
        Me.b7.TabIndex = 25
        Me.b7.Text = "7"
        Me.b7.UseVisualStyleBackColor = False
        '
        'bESC
        '
        Me.bESC.Location = New System.Drawing.Point(296, 150)
        Me.bESC.Name = "bESC"
        Me.bESC.Size = New System.Drawing.Size(101, 50)
        Me.bESC.TabIndex = 24
        Me.bESC.Text = "ESC"
        Me.bESC.UseVisualStyleBackColor = True
        '
        'bEnter
        '
        Me.bEnter.Location = New System.Drawing.Point(282, 265)
        Me.bEnter.Name = "bEnter"
        Me.bEnter.Size = New System.Drawing.Size(115, 50)
        Me.bEnter.TabIndex = 23
        Me.bEnter.Text = "Enter"
        Me.bEnter.UseVisualStyleBackColor = True
        '
        'txtInput
        '
        Me.txtInput.Location = New System.Drawing.Point(34, 46)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Size = New System.Drawing.Size(236, 22)
        Me.txtInput.TabIndex = 22
        '
        'bA
        '
        Me.bA.BackColor = System.Drawing.Color.Gray
        Me.bA.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bA.FlatAppearance.BorderSize = 3
        Me.bA.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bA.Location = New System.Drawing.Point(442, 38)
        Me.bA.Name = "bA"
        Me.bA.Size = New System.Drawing.Size(50, 50)
        Me.bA.TabIndex = 40
        Me.bA.Text = "A"
        Me.bA.UseVisualStyleBackColor = False
        '
        'bB
        '
        Me.bB.BackColor = System.Drawing.Color.Gray
        Me.bB.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bB.FlatAppearance.BorderSize = 3
        Me.bB.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bB.Location = New System.Drawing.Point(498, 38)
        Me.bB.Name = "bB"
        Me.bB.Size = New System.Drawing.Size(50, 50)
        Me.bB.TabIndex = 41
        Me.bB.Text = "B"
        Me.bB.UseVisualStyleBackColor = False
        '
        'bC
        '
        Me.bC.BackColor = System.Drawing.Color.Gray
        Me.bC.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bC.FlatAppearance.BorderSize = 3
        Me.bC.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bC.Location = New System.Drawing.Point(554, 38)
        Me.bC.Name = "bC"
        Me.bC.Size = New System.Drawing.Size(50, 50)
        Me.bC.TabIndex = 42
        Me.bC.Text = "C"
        Me.bC.UseVisualStyleBackColor = False
        '
        'bD
        '
        Me.bD.BackColor = System.Drawing.Color.Gray
        Me.bD.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bD.FlatAppearance.BorderSize = 3
        Me.bD.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bD.Location = New System.Drawing.Point(610, 38)
        Me.bD.Name = "bD"
        Me.bD.Size = New System.Drawing.Size(50, 50)
        Me.bD.TabIndex = 43
        Me.bD.Text = "D"
        Me.bD.UseVisualStyleBackColor = False
        '
        'bE
        '
        Me.bE.BackColor = System.Drawing.Color.Gray
        Me.bE.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bE.FlatAppearance.BorderSize = 3
        Me.bE.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bE.Location = New System.Drawing.Point(666, 38)
        Me.bE.Name = "bE"
        Me.bE.Size = New System.Drawing.Size(50, 50)
        Me.bE.TabIndex = 44
        Me.bE.Text = "E"
        Me.bE.UseVisualStyleBackColor = False
        '
        'bF
        '
        Me.bF.BackColor = System.Drawing.Color.Gray
        Me.bF.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bF.FlatAppearance.BorderSize = 3
        Me.bF.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bF.Location = New System.Drawing.Point(722, 38)
        Me.bF.Name = "bF"
        Me.bF.Size = New System.Drawing.Size(50, 50)
        Me.bF.TabIndex = 45
        Me.bF.Text = "F"
        Me.bF.UseVisualStyleBackColor = False
        '
        'bG
        '
        Me.bG.BackColor = System.Drawing.Color.Gray
        Me.bG.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bG.FlatAppearance.BorderSize = 3
        Me.bG.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bG.Location = New System.Drawing.Point(778, 38)
        Me.bG.Name = "bG"
        Me.bG.Size = New System.Drawing.Size(50, 50)
        Me.bG.TabIndex = 46
        Me.bG.Text = "G"
        Me.bG.UseVisualStyleBackColor = False
        '
        'bH
        '
        Me.bH.BackColor = System.Drawing.Color.Gray
        Me.bH.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bH.FlatAppearance.BorderSize = 3
        Me.bH.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bH.Location = New System.Drawing.Point(834, 38)
        Me.bH.Name = "bH"
        Me.bH.Size = New System.Drawing.Size(50, 50)
        Me.bH.TabIndex = 47
        Me.bH.Text = "H"
        Me.bH.UseVisualStyleBackColor = False
        '
        'bI
        '
        Me.bI.BackColor = System.Drawing.Color.Gray
        Me.bI.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bI.FlatAppearance.BorderSize = 3
        Me.bI.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bI.Location = New System.Drawing.Point(890, 38)
        Me.bI.Name = "bI"
        Me.bI.Size = New System.Drawing.Size(50, 50)
        Me.bI.TabIndex = 48
        Me.bI.Text = "I"
        Me.bI.UseVisualStyleBackColor = False
        '
        'bR
        '
        Me.bR.BackColor = System.Drawing.Color.Gray
        Me.bR.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bR.FlatAppearance.BorderSize = 3
        Me.bR.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bR.Location = New System.Drawing.Point(890, 94)
        Me.bR.Name = "bR"
        Me.bR.Size = New System.Drawing.Size(50, 50)
        Me.bR.TabIndex = 57
        Me.bR.Text = "R"
        Me.bR.UseVisualStyleBackColor = False
        '
        'bQ
        '
        Me.bQ.BackColor = System.Drawing.Color.Gray
        Me.bQ.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bQ.FlatAppearance.BorderSize = 3
        Me.bQ.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bQ.Location = New System.Drawing.Point(834, 94)
        Me.bQ.Name = "bQ"
        Me.bQ.Size = New System.Drawing.Size(50, 50)
        Me.bQ.TabIndex = 56
        Me.bQ.Text = "Q"
        Me.bQ.UseVisualStyleBackColor = False
        '
        'bP
        '
        Me.bP.BackColor = System.Drawing.Color.Gray
        Me.bP.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bP.FlatAppearance.BorderSize = 3
        Me.bP.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bP.Location = New System.Drawing.Point(778, 94)
        Me.bP.Name = "bP"
        Me.bP.Size = New System.Drawing.Size(50, 50)
        Me.bP.TabIndex = 55
        Me.bP.Text = "P"
        Me.bP.UseVisualStyleBackColor = False
        '
        'bO
        '
        Me.bO.BackColor = System.Drawing.Color.Gray
        Me.bO.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bO.FlatAppearance.BorderSize = 3
        Me.bO.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bO.Location = New System.Drawing.Point(722, 94)
        Me.bO.Name = "bO"
        Me.bO.Size = New System.Drawing.Size(50, 50)
        Me.bO.TabIndex = 54
        Me.bO.Text = "O"
        Me.bO.UseVisualStyleBackColor = False
        '
        'BN
        '
        Me.BN.BackColor = System.Drawing.Color.Gray
        Me.BN.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.BN.FlatAppearance.BorderSize = 3
        Me.BN.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BN.Location = New System.Drawing.Point(666, 94)
        Me.BN.Name = "BN"
        Me.BN.Size = New System.Drawing.Size(50, 50)
        Me.BN.TabIndex = 53
        Me.BN.Text = "N"
        Me.BN.UseVisualStyleBackColor = False
        '
        'BM
        '
        Me.BM.BackColor = System.Drawing.Color.Gray
        Me.BM.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.BM.FlatAppearance.BorderSize = 3
        Me.BM.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BM.Location = New System.Drawing.Point(610, 94)
        Me.BM.Name = "BM"
        Me.BM.Size = New System.Drawing.Size(50, 50)
        Me.BM.TabIndex = 52
        Me.BM.Text = "M"
        Me.BM.UseVisualStyleBackColor = False
        '
        'bL
        '
        Me.bL.BackColor = System.Drawing.Color.Gray
        Me.bL.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bL.FlatAppearance.BorderSize = 3
        Me.bL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bL.Location = New System.Drawing.Point(554, 94)
        Me.bL.Name = "bL"
        Me.bL.Size = New System.Drawing.Size(50, 50)
        Me.bL.TabIndex = 51
        Me.bL.Text = "L"
        Me.bL.UseVisualStyleBackColor = False
        '
        'bK
        '
        Me.bK.BackColor = System.Drawing.Color.Gray
        Me.bK.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bK.FlatAppearance.BorderSize = 3
        Me.bK.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bK.Location = New System.Drawing.Point(498, 94)
        Me.bK.Name = "bK"
        Me.bK.Size = New System.Drawing.Size(50, 50)
        Me.bK.TabIndex = 50
        Me.bK.Text = "K"
        Me.bK.UseVisualStyleBackColor = False
        '
        'bJ
        '
        Me.bJ.BackColor = System.Drawing.Color.Gray
        Me.bJ.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bJ.FlatAppearance.BorderSize = 3
        Me.bJ.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bJ.Location = New System.Drawing.Point(442, 94)
        Me.bJ.Name = "bJ"
        Me.bJ.Size = New System.Drawing.Size(50, 50)
        Me.bJ.TabIndex = 49
        Me.bJ.Text = "J"
        Me.bJ.UseVisualStyleBackColor = False
        '
        'BZ
        '
        Me.BZ.BackColor = System.Drawing.Color.Gray
        Me.BZ.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.BZ.FlatAppearance.BorderSize = 3
        Me.BZ.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BZ.Location = New System.Drawing.Point(834, 150)
        Me.BZ.Name = "BZ"
        Me.BZ.Size = New System.Drawing.Size(50, 50)
        Me.BZ.TabIndex = 65
        Me.BZ.Text = "Z"
        Me.BZ.UseVisualStyleBackColor = False
        '
        'bY
        '
        Me.bY.BackColor = System.Drawing.Color.Gray
        Me.bY.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bY.FlatAppearance.BorderSize = 3
        Me.bY.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bY.Location = New System.Drawing.Point(778, 150)
        Me.bY.Name = "bY"
        Me.bY.Size = New System.Drawing.Size(50, 50)
        Me.bY.TabIndex = 64
        Me.bY.Text = "Y"
        Me.bY.UseVisualStyleBackColor = False
        '
        'bX
        '
        Me.bX.BackColor = System.Drawing.Color.Gray
        Me.bX.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bX.FlatAppearance.BorderSize = 3
        Me.bX.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bX.Location = New System.Drawing.Point(722, 150)
        Me.bX.Name = "bX"
        Me.bX.Size = New System.Drawing.Size(50, 50)
        Me.bX.TabIndex = 63
        Me.bX.Text = "X"
        Me.bX.UseVisualStyleBackColor = False
        '
        'bW
        '
        Me.bW.BackColor = System.Drawing.Color.Gray
        Me.bW.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bW.FlatAppearance.BorderSize = 3
        Me.bW.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bW.Location = New System.Drawing.Point(666, 150)
        Me.bW.Name = "bW"
        Me.bW.Size = New System.Drawing.Size(50, 50)
        Me.bW.TabIndex = 62
        Me.bW.Text = "W"
        Me.bW.UseVisualStyleBackColor = False
        '
        'bV
        '
        Me.bV.BackColor = System.Drawing.Color.Gray
        Me.bV.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bV.FlatAppearance.BorderSize = 3
        Me.bV.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bV.Location = New System.Drawing.Point(610, 150)
        Me.bV.Name = "bV"
        Me.bV.Size = New System.Drawing.Size(50, 50)
        Me.bV.TabIndex = 61
        Me.bV.Text = "V"
        Me.bV.UseVisualStyleBackColor = False
        '
        'bU
        '
        Me.bU.BackColor = System.Drawing.Color.Gray
        Me.bU.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bU.FlatAppearance.BorderSize = 3
        Me.bU.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bU.Location = New System.Drawing.Point(554, 150)
        Me.bU.Name = "bU"
        Me.bU.Size = New System.Drawing.Size(50, 50)
        Me.bU.TabIndex = 60
        Me.bU.Text = "U"
        Me.bU.UseVisualStyleBackColor = False
        '
        'bT
        '
        Me.bT.BackColor = System.Drawing.Color.Gray
        Me.bT.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bT.FlatAppearance.BorderSize = 3
        Me.bT.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bT.Location = New System.Drawing.Point(498, 150)
        Me.bT.Name = "bT"
        Me.bT.Size = New System.Drawing.Size(50, 50)
        Me.bT.TabIndex = 59
        Me.bT.Text = "T"
        Me.bT.UseVisualStyleBackColor = False
        '
        'bS
        '
        Me.bS.BackColor = System.Drawing.Color.Gray
        Me.bS.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bS.FlatAppearance.BorderSize = 3
        Me.bS.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bS.Location = New System.Drawing.Point(442, 150)
        Me.bS.Name = "bS"
        Me.bS.Size = New System.Drawing.Size(50, 50)
        Me.bS.TabIndex = 58
        Me.bS.Text = "S"
        Me.bS.UseVisualStyleBackColor = False
        '
        'bDoppel
        '
        Me.bDoppel.BackColor = System.Drawing.Color.Gray
        Me.bDoppel.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bDoppel.FlatAppearance.BorderSize = 3
        Me.bDoppel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDoppel.Location = New System.Drawing.Point(834, 210)
        Me.bDoppel.Name = "bDoppel"
        Me.bDoppel.Size = New System.Drawing.Size(50, 50)
        Me.bDoppel.TabIndex = 75
        Me.bDoppel.Text = "#"
        Me.bDoppel.UseVisualStyleBackColor = False
        '
        'bDoller
        '
        Me.bDoller.BackColor = System.Drawing.Color.Gray
        Me.bDoller.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bDoller.FlatAppearance.BorderSize = 3
        Me.bDoller.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDoller.Location = New System.Drawing.Point(778, 210)
        Me.bDoller.Name = "bDoller"
        Me.bDoller.Size = New System.Drawing.Size(50, 50)
        Me.bDoller.TabIndex = 74
        Me.bDoller.Text = "$"
        Me.bDoller.UseVisualStyleBackColor = False
        '
        'bStrich
        '
        Me.bStrich.BackColor = System.Drawing.Color.Gray
        Me.bStrich.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bStrich.FlatAppearance.BorderSize = 3
        Me.bStrich.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bStrich.Location = New System.Drawing.Point(184, 262)
        Me.bStrich.Name = "bStrich"
        Me.bStrich.Size = New System.Drawing.Size(50, 50)
        Me.bStrich.TabIndex = 73
        Me.bStrich.Text = "-"
        Me.bStrich.UseVisualStyleBackColor = False
        '
        'bGaense
        '
        Me.bGaense.BackColor = System.Drawing.Color.Gray
        Me.bGaense.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bGaense.FlatAppearance.BorderSize = 3
        Me.bGaense.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bGaense.Location = New System.Drawing.Point(722, 210)
        Me.bGaense.Name = "bGaense"
        Me.bGaense.Size = New System.Drawing.Size(50, 50)
        Me.bGaense.TabIndex = 72
        Me.bGaense.Text = """"
        Me.bGaense.UseVisualStyleBackColor = False
        '
        'bAusr
        '
        Me.bAusr.BackColor = System.Drawing.Color.Gray
        Me.bAusr.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bAusr.FlatAppearance.BorderSize = 3
        Me.bAusr.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bAusr.Location = New System.Drawing.Point(666, 210)
        Me.bAusr.Name = "bAusr"
        Me.bAusr.Size = New System.Drawing.Size(50, 50)
        Me.bAusr.TabIndex = 71
        Me.bAusr.Text = "!"
        Me.bAusr.UseVisualStyleBackColor = False
        '
        'bFrage
        '
        Me.bFrage.BackColor = System.Drawing.Color.Gray
        Me.bFrage.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bFrage.FlatAppearance.BorderSize = 3
        Me.bFrage.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bFrage.Location = New System.Drawing.Point(610, 210)
        Me.bFrage.Name = "bFrage"
        Me.bFrage.Size = New System.Drawing.Size(50, 50)
        Me.bFrage.TabIndex = 70
        Me.bFrage.Text = "?"
        Me.bFrage.UseVisualStyleBackColor = False
        '
        'bÜ
        '
        Me.bÜ.BackColor = System.Drawing.Color.Gray
        Me.bÜ.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bÜ.FlatAppearance.BorderSize = 3
        Me.bÜ.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bÜ.Location = New System.Drawing.Point(554, 210)
        Me.bÜ.Name = "bÜ"
        Me.bÜ.Size = New System.Drawing.Size(50, 50)
        Me.bÜ.TabIndex = 69
        Me.bÜ.Text = "Ü"
        Me.bÜ.UseVisualStyleBackColor = False
        '
        'bÖ
        '
        Me.bÖ.BackColor = System.Drawing.Color.Gray
        Me.bÖ.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bÖ.FlatAppearance.BorderSize = 3
        Me.bÖ.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bÖ.Location = New System.Drawing.Point(498, 210)
        Me.bÖ.Name = "bÖ"
        Me.bÖ.Size = New System.Drawing.Size(50, 50)
        Me.bÖ.TabIndex = 68
        Me.bÖ.Text = "Ö"
        Me.bÖ.UseVisualStyleBackColor = False
        '
        'bÄ
        '
        Me.bÄ.BackColor = System.Drawing.Color.Gray
        Me.bÄ.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bÄ.FlatAppearance.BorderSize = 3
        Me.bÄ.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bÄ.Location = New System.Drawing.Point(442, 210)
        Me.bÄ.Name = "bÄ"
        Me.bÄ.Size = New System.Drawing.Size(50, 50)
        Me.bÄ.TabIndex = 67
        Me.bÄ.Text = "Ä"
        Me.bÄ.UseVisualStyleBackColor = False
        '
        'bCapsLock
        '
        Me.bCapsLock.BackColor = System.Drawing.Color.Lavender
        Me.bCapsLock.Location = New System.Drawing.Point(442, 266)
        Me.bCapsLock.Name = "bCapsLock"
        Me.bCapsLock.Size = New System.Drawing.Size(101, 50)
        Me.bCapsLock.TabIndex = 76
        Me.bCapsLock.Text = "Caps Lock"
        Me.bCapsLock.UseVisualStyleBackColor = False
        '
        'bSpace
        '
        Me.bSpace.BackColor = System.Drawing.Color.Lavender
        Me.bSpace.Location = New System.Drawing.Point(554, 266)
        Me.bSpace.Name = "bSpace"
        Me.bSpace.Size = New System.Drawing.Size(101, 50)
        Me.bSpace.TabIndex = 77
        Me.bSpace.Text = "Space"
        Me.bSpace.UseVisualStyleBackColor = False
        '
        'bPunkt
        '
        Me.bPunkt.BackColor = System.Drawing.Color.Gray
        Me.bPunkt.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bPunkt.FlatAppearance.BorderSize = 3
        Me.bPunkt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bPunkt.Location = New System.Drawing.Point(722, 266)
        Me.bPunkt.Name = "bPunkt"
        Me.bPunkt.Size = New System.Drawing.Size(50, 50)
        Me.bPunkt.TabIndex = 78
        Me.bPunkt.Text = "."
        Me.bPunkt.UseVisualStyleBackColor = False
        '
        'bKomma
        '
        Me.bKomma.BackColor = System.Drawing.Color.Gray
        Me.bKomma.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.bKomma.FlatAppearance.BorderSize = 3
        Me.bKomma.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bKomma.Location = New System.Drawing.Point(778, 266)
        Me.bKomma.Name = "bKomma"
        Me.bKomma.Size = New System.Drawing.Size(50, 50)
        Me.bKomma.TabIndex = 79
        Me.bKomma.Text = ","
        Me.bKomma.UseVisualStyleBackColor = False
        '
        'frmNumInput
        '
        Me.AcceptButton = Me.bEnter
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(956, 328)
        Me.Controls.Add(Me.bKomma)
        Me.Controls.Add(Me.bPunkt)
        Me.Controls.Add(Me.bSpace)
        Me.Controls.Add(Me.bCapsLock)
        Me.Controls.Add(Me.bDoppel)
        Me.Controls.Add(Me.bDoller)
        Me.Controls.Add(Me.bStrich)
        Me.Controls.Add(Me.bGaense)
        Me.Controls.Add(Me.bAusr)
        Me.Controls.Add(Me.bFrage)
        Me.Controls.Add(Me.bÜ)
        Me.Controls.Add(Me.bÖ)
        Me.Controls.Add(Me.bÄ)
        Me.Controls.Add(Me.BZ)
        Me.Controls.Add(Me.bY)
        Me.Controls.Add(Me.bX)
        Me.Controls.Add(Me.bW)
        Me.Controls.Add(Me.bV)
        Me.Controls.Add(Me.bU)
        Me.Controls.Add(Me.bT)
        Me.Controls.Add(Me.bS)
        Me.Controls.Add(Me.bR)
        Me.Controls.Add(Me.bQ)
        Me.Controls.Add(Me.bP)
        Me.Controls.Add(Me.bO)
        Me.Controls.Add(Me.BN)
        Me.Controls.Add(Me.BM)
        Me.Controls.Add(Me.bL)
        Me.Controls.Add(Me.bK)
        Me.Controls.Add(Me.bJ)
        Me.Controls.Add(Me.bI)
        Me.Controls.Add(Me.bH)
        Me.Controls.Add(Me.bG)
        Me.Controls.Add(Me.bF)
        Me.Controls.Add(Me.bE)
        Me.Controls.Add(Me.bD)
        Me.Controls.Add(Me.bC)
        Me.Controls.Add(Me.bB)
        Me.Controls.Add(Me.bA)
        Me.Controls.Add(Me.bDelete)
        Me.Controls.Add(Me.bBackspace)
        Me.Controls.Add(Me.bRight)
        Me.Controls.Add(Me.bLeft)
        Me.Controls.Add(Me.bdot)
        Me.Controls.Add(Me.b0)
        Me.Controls.Add(Me.b3)
        Me.Controls.Add(Me.b2)
        Me.Controls.Add(Me.b1)
        Me.Controls.Add(Me.b6)
        Me.Controls.Add(Me.b5)
        Me.Controls.Add(Me.b4)
        Me.Controls.Add(Me.b9)
        Me.Controls.Add(Me.b8)
        Me.Controls.Add(Me.b7)
        Me.Controls.Add(Me.bESC)
        Me.Controls.Add(Me.bEnter)
        Me.Controls.Add(Me.txtInput)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNumInput"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Number Input"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents inputOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bDelete As System.Windows.Forms.Button
    Friend WithEvents bBackspace As System.Windows.Forms.Button
    Friend WithEvents bRight As System.Windows.Forms.Button
    Friend WithEvents bLeft As System.Windows.Forms.Button
    Friend WithEvents bdot As System.Windows.Forms.Button
    Friend WithEvents b0 As System.Windows.Forms.Button
    Friend WithEvents b3 As System.Windows.Forms.Button
    Friend WithEvents b2 As System.Windows.Forms.Button
    Friend WithEvents b1 As System.Windows.Forms.Button
    Friend WithEvents b6 As System.Windows.Forms.Button
    Friend WithEvents b5 As System.Windows.Forms.Button
    Friend WithEvents b4 As System.Windows.Forms.Button
    Friend WithEvents b9 As System.Windows.Forms.Button
    Friend WithEvents b8 As System.Windows.Forms.Button
    Friend WithEvents b7 As System.Windows.Forms.Button
    Friend WithEvents bESC As System.Windows.Forms.Button
    Friend WithEvents bEnter As System.Windows.Forms.Button
    Friend WithEvents txtInput As System.Windows.Forms.TextBox
    Friend WithEvents ABCInput As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bA As System.Windows.Forms.Button
    Friend WithEvents bB As System.Windows.Forms.Button
    Friend WithEvents bC As System.Windows.Forms.Button
    Friend WithEvents bD As System.Windows.Forms.Button
    Friend WithEvents bE As System.Windows.Forms.Button
    Friend WithEvents bF As System.Windows.Forms.Button
    Friend WithEvents bG As System.Windows.Forms.Button
    Friend WithEvents bH As System.Windows.Forms.Button
    Friend WithEvents bI As System.Windows.Forms.Button
    Friend WithEvents bR As System.Windows.Forms.Button
    Friend WithEvents bQ As System.Windows.Forms.Button
    Friend WithEvents bP As System.Windows.Forms.Button
    Friend WithEvents bO As System.Windows.Forms.Button
    Friend WithEvents BN As System.Windows.Forms.Button
    Friend WithEvents BM As System.Windows.Forms.Button
    Friend WithEvents bL As System.Windows.Forms.Button
    Friend WithEvents bK As System.Windows.Forms.Button
    Friend WithEvents bJ As System.Windows.Forms.Button
    Friend WithEvents BZ As System.Windows.Forms.Button
    Friend WithEvents bY As System.Windows.Forms.Button
    Friend WithEvents bX As System.Windows.Forms.Button
    Friend WithEvents bW As System.Windows.Forms.Button
    Friend WithEvents bV As System.Windows.Forms.Button
    Friend WithEvents bU As System.Windows.Forms.Button
    Friend WithEvents bT As System.Windows.Forms.Button
    Friend WithEvents bS As System.Windows.Forms.Button
    Friend WithEvents bDoppel As System.Windows.Forms.Button
    Friend WithEvents bDoller As System.Windows.Forms.Button
    Friend WithEvents bStrich As System.Windows.Forms.Button
    Friend WithEvents bGaense As System.Windows.Forms.Button
    Friend WithEvents bAusr As System.Windows.Forms.Button
    Friend WithEvents bFrage As System.Windows.Forms.Button
    Friend WithEvents bÜ As System.Windows.Forms.Button
    Friend WithEvents bÖ As System.Windows.Forms.Button
    Friend WithEvents bÄ As System.Windows.Forms.Button
    Friend WithEvents bCapsLock As System.Windows.Forms.Button
    Friend WithEvents bSpace As System.Windows.Forms.Button
    Friend WithEvents bPunkt As System.Windows.Forms.Button
    Friend WithEvents bKomma As System.Windows.Forms.Button
End Class
