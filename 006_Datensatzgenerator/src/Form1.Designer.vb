Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuexit = New System.Windows.Forms.ToolStripMenuItem()
        Me.XMLErzeugenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XML2ProdToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdProfildatenbankLaden = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SetStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetSpeichernUnterMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetLadenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetLeeren = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.KonfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PfadangabenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProfildatenbankToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DatensatzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjektpfadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DruckerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuIntermec = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLaser = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSatoauto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSatoPuffer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBluhmauto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuZebraAutomatisch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuZebraPuffer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImaje = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToshiba = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOhneDrucker = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImaje2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuIntermec2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLaser2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSatoauto2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSatoPuffer2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBluhmauto2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuZebraAutomatisch2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuZebraPuffer2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOhneDrucker2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SortiererToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtWagenNr = New System.Windows.Forms.ToolStripTextBox()
        Me.StartFachNrToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtFachNr = New System.Windows.Forms.ToolStripTextBox()
        Me.MaxFächerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtMaxFächer = New System.Windows.Forms.ToolStripTextBox()
        Me.FachnummernTypToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkNummernTyp1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkNummernTyp11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkWagenIndex = New System.Windows.Forms.ToolStripMenuItem()
        Me.WagenNr0ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmbStahl = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToDo = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KeyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FKTeiledatenBearbeitungenBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TeiledatenBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.StabdatenBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DataSet1 = New Datensatzgenerator.DataSet1()
        Me.BearbeitungenBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DirectorySearcher1 = New System.DirectoryServices.DirectorySearcher()
        Me.DataSet2 = New Datensatzgenerator.DataSet2()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.StahldatenBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.chkdateinameprofilname = New System.Windows.Forms.CheckBox()
        Me.DataSet31 = New Datensatzgenerator.DataSet3()
        Me.ClickTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.txtDateiname = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdGenXML = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.txtInfoUeberschlag = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel()
        Me.txtInfoBreite = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.txtInfoHöhe = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.txtInfoProfilname = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel7 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel6 = New System.Windows.Forms.ToolStripLabel()
        Me.cmbRohlaengeStahl = New System.Windows.Forms.ToolStripComboBox()
        Me.NotizBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ToDoBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.GroupBoxSpecial2 = New Datensatzgenerator.GroupBoxSpecial()
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.grpQuamevex = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel12 = New System.Windows.Forms.TableLayoutPanel()
        Me.dgvStabdaten = New System.Windows.Forms.DataGridView()
        Me.StabIDDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StabOrder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ProfilnameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RohlaengeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RestlaengeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Bezeichnung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel13 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.BezeichnungTextBox = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel14 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdstabhinzufügen = New System.Windows.Forms.Button()
        Me.cmdStabUp = New System.Windows.Forms.Button()
        Me.cmdStabKopieren = New System.Windows.Forms.Button()
        Me.cmdStabDown = New System.Windows.Forms.Button()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.lstrohlänge = New System.Windows.Forms.ComboBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lststabeinfügen = New System.Windows.Forms.ComboBox()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.dgvTeiledaten = New System.Windows.Forms.DataGridView()
        Me.TeileNr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LaengeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OnCutIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OffCutIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AnGehrungDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AbGehrungDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.KappHoeheAnschnittDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.KappHoeheAbschnittDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TeilOrder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StabIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TeilIDDataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.grpAnfang = New System.Windows.Forms.GroupBox()
        Me.txtBabposAnfang = New System.Windows.Forms.TextBox()
        Me.grpEnde = New System.Windows.Forms.GroupBox()
        Me.txtBabposEnde = New System.Windows.Forms.TextBox()
        Me.chkAnfangEndeKoppeln = New System.Windows.Forms.CheckBox()
        Me.grpFormel = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel()
        Me.optBabposKeine = New System.Windows.Forms.RadioButton()
        Me.optQuamevexPosAnzahl = New System.Windows.Forms.RadioButton()
        Me.txtQuamevexAnzahl = New System.Windows.Forms.TextBox()
        Me.optQuamevexPosAnzahlSymetrisch = New System.Windows.Forms.RadioButton()
        Me.optQuamevexPosAbstand = New System.Windows.Forms.RadioButton()
        Me.txtQuamevexSchritte = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtQuamevex = New System.Windows.Forms.ComboBox()
        Me.grpXPos = New System.Windows.Forms.GroupBox()
        Me.txtXpos = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdQuamevexStahl = New System.Windows.Forms.Button()
        Me.cmdRange = New System.Windows.Forms.Button()
        Me.cmdQuamevexKopieren = New System.Windows.Forms.Button()
        Me.cmdQuamevexAnAnlegen = New System.Windows.Forms.Button()
        Me.cmdQuamevexAbAnlegen = New System.Windows.Forms.Button()
        Me.cmdQuamevexMitte = New System.Windows.Forms.Button()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel15 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdUpdateTeil = New System.Windows.Forms.Button()
        Me.cmdTeilDown = New System.Windows.Forms.Button()
        Me.cmdTeilKopieren = New System.Windows.Forms.Button()
        Me.cmdUpdateStahl = New System.Windows.Forms.Button()
        Me.cmdTeilUp = New System.Windows.Forms.Button()
        Me.cmdteilhinzufuegen = New System.Windows.Forms.Button()
        Me.TableLayoutPanel16 = New System.Windows.Forms.TableLayoutPanel()
        Me.grpkapphöheab = New System.Windows.Forms.GroupBox()
        Me.txtkappab = New System.Windows.Forms.TextBox()
        Me.grpkapphöhean = New System.Windows.Forms.GroupBox()
        Me.txtkappan = New System.Windows.Forms.TextBox()
        Me.grpAnGehrung = New System.Windows.Forms.GroupBox()
        Me.lstAnGehrung = New System.Windows.Forms.ComboBox()
        Me.grpZwischenwinkelAb = New System.Windows.Forms.GroupBox()
        Me.txtZwischenwinkelAb = New System.Windows.Forms.TextBox()
        Me.grpAbGehrung = New System.Windows.Forms.GroupBox()
        Me.lstAbGehrung = New System.Windows.Forms.ComboBox()
        Me.grpZwischenwinkelAn = New System.Windows.Forms.GroupBox()
        Me.txtZwischenwinkelAn = New System.Windows.Forms.TextBox()
        Me.cmdWinkel_ID = New System.Windows.Forms.Button()
        Me.TableLayoutPanel17 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtteilelaenge = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel18 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel19 = New System.Windows.Forms.TableLayoutPanel()
        Me.grpKorrTiefe = New System.Windows.Forms.GroupBox()
        Me.txtKorrTiefe = New System.Windows.Forms.TextBox()
        Me.grpEinschubtiefe = New System.Windows.Forms.GroupBox()
        Me.txtStahleinschubtiefe = New System.Windows.Forms.TextBox()
        Me.grpStahllänge = New System.Windows.Forms.GroupBox()
        Me.txtStahllaenge = New System.Windows.Forms.TextBox()
        Me.grpStahlname = New System.Windows.Forms.GroupBox()
        Me.cmbStahlNr = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel20 = New System.Windows.Forms.TableLayoutPanel()
        Me.optStahlManCalc = New System.Windows.Forms.RadioButton()
        Me.lstStahl = New System.Windows.Forms.ComboBox()
        Me.optStahlAutoCalc = New System.Windows.Forms.RadioButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.dgvBearbeitungen = New System.Windows.Forms.DataGridView()
        Me.TeilIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QuamevexIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QuamevexNrDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.XPosDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.YPosDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ZPosDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Laenge = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel()
        Me.grpDraw = New System.Windows.Forms.GroupBox()
        Me.panZeichen = New System.Windows.Forms.Panel()
        Me.txtmouse = New System.Windows.Forms.TextBox()
        Me.panDraw = New System.Windows.Forms.Panel()
        Me.GrafikElementeDataSet = New Datensatzgenerator.GrafikElementeDataSet()
        Me.LayerBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.LinienBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ProfilBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DefaultValues = New Datensatzgenerator.DefaultValues()
        Me.ZustaendigkeitBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DefaultErrorBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.KategorieBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.MenuStrip1.SuspendLayout()
        CType(Me.FKTeiledatenBearbeitungenBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TeiledatenBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StabdatenBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BearbeitungenBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataSet2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StahldatenBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataSet31, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.NotizBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToDoBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxSpecial2.SuspendLayout()
        Me.TableLayoutPanel8.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.grpQuamevex.SuspendLayout()
        Me.TableLayoutPanel12.SuspendLayout()
        CType(Me.dgvStabdaten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel13.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.TableLayoutPanel14.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgvTeiledaten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.grpAnfang.SuspendLayout()
        Me.grpEnde.SuspendLayout()
        Me.grpFormel.SuspendLayout()
        Me.TableLayoutPanel9.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.grpXPos.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.TableLayoutPanel15.SuspendLayout()
        Me.TableLayoutPanel16.SuspendLayout()
        Me.grpkapphöheab.SuspendLayout()
        Me.grpkapphöhean.SuspendLayout()
        Me.grpAnGehrung.SuspendLayout()
        Me.grpZwischenwinkelAb.SuspendLayout()
        Me.grpAbGehrung.SuspendLayout()
        Me.grpZwischenwinkelAn.SuspendLayout()
        Me.TableLayoutPanel17.SuspendLayout()
        Me.TableLayoutPanel18.SuspendLayout()
        Me.TableLayoutPanel19.SuspendLayout()
        Me.grpKorrTiefe.SuspendLayout()
        Me.grpEinschubtiefe.SuspendLayout()
        Me.grpStahllänge.SuspendLayout()
        Me.grpStahlname.SuspendLayout()
        Me.TableLayoutPanel20.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.dgvBearbeitungen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel10.SuspendLayout()
        Me.grpDraw.SuspendLayout()
        Me.panZeichen.SuspendLayout()
        CType(Me.GrafikElementeDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayerBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LinienBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProfilBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DefaultValues, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ZustaendigkeitBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DefaultErrorBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KategorieBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuexit, Me.PfadangabenToolStripMenuItem, Me.DruckerToolStripMenuItem, Me.mnuImaje2, Me.SortiererToolStripMenuItem, Me.cmbStahl, Me.mnuToDo, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(12, 4, 0, 4)
        Me.MenuStrip1.Size = New System.Drawing.Size(2016, 44)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuexit
        '
        Me.mnuexit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XMLErzeugenToolStripMenuItem, Me.XML2ProdToolStripMenuItem, Me.cmdProfildatenbankLaden, Me.ToolStripSeparator2, Me.SetStripMenuItem, Me.ToolStripSeparator1, Me.KonfigurationToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.mnuexit.Name = "mnuexit"
        Me.mnuexit.Size = New System.Drawing.Size(83, 36)
        Me.mnuexit.Text = "Datei"
        '
        'XMLErzeugenToolStripMenuItem
        '
        Me.XMLErzeugenToolStripMenuItem.Name = "XMLErzeugenToolStripMenuItem"
        Me.XMLErzeugenToolStripMenuItem.Size = New System.Drawing.Size(293, 38)
        Me.XMLErzeugenToolStripMenuItem.Text = "XML erzeugen"
        '
        'XML2ProdToolStripMenuItem
        '
        Me.XML2ProdToolStripMenuItem.Name = "XML2ProdToolStripMenuItem"
        Me.XML2ProdToolStripMenuItem.Size = New System.Drawing.Size(293, 38)
        Me.XML2ProdToolStripMenuItem.Text = "XML 2 Prod"
        '
        'cmdProfildatenbankLaden
        '
        Me.cmdProfildatenbankLaden.Name = "cmdProfildatenbankLaden"
        Me.cmdProfildatenbankLaden.Size = New System.Drawing.Size(293, 38)
        Me.cmdProfildatenbankLaden.Text = "Datenbank lesen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(290, 6)
        '
        'SetStripMenuItem
        '
        Me.SetStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetSpeichernUnterMenuItem, Me.SetLadenToolStripMenuItem, Me.SetLeeren})
        Me.SetStripMenuItem.Name = "SetStripMenuItem"
        Me.SetStripMenuItem.Size = New System.Drawing.Size(293, 38)
        Me.SetStripMenuItem.Text = "Set"
        '
        'SetSpeichernUnterMenuItem
        '
        Me.SetSpeichernUnterMenuItem.Name = "SetSpeichernUnterMenuItem"
        Me.SetSpeichernUnterMenuItem.Size = New System.Drawing.Size(258, 38)
        Me.SetSpeichernUnterMenuItem.Text = "Set speichern"
        '
        'SetLadenToolStripMenuItem
        '
        Me.SetLadenToolStripMenuItem.Name = "SetLadenToolStripMenuItem"
        Me.SetLadenToolStripMenuItem.Size = New System.Drawing.Size(258, 38)
        Me.SetLadenToolStripMenuItem.Text = "Set laden"
        '
        'SetLeeren
        '
        Me.SetLeeren.ForeColor = System.Drawing.Color.DarkRed
        Me.SetLeeren.Name = "SetLeeren"
        Me.SetLeeren.Size = New System.Drawing.Size(258, 38)
        Me.SetLeeren.Text = "Set leeren"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(290, 6)
        '
        'KonfigurationToolStripMenuItem
        '
        Me.KonfigurationToolStripMenuItem.Name = "KonfigurationToolStripMenuItem"
        Me.KonfigurationToolStripMenuItem.Size = New System.Drawing.Size(293, 38)
        Me.KonfigurationToolStripMenuItem.Text = "Konfiguration"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(293, 38)
        Me.ExitToolStripMenuItem.Text = "exit"
        '
        'PfadangabenToolStripMenuItem
        '
        Me.PfadangabenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProfildatenbankToolStripMenuItem, Me.DatensatzToolStripMenuItem, Me.ScanToolStripMenuItem, Me.ProjektpfadToolStripMenuItem})
        Me.PfadangabenToolStripMenuItem.Name = "PfadangabenToolStripMenuItem"
        Me.PfadangabenToolStripMenuItem.Size = New System.Drawing.Size(167, 36)
        Me.PfadangabenToolStripMenuItem.Text = "Pfadangaben"
        '
        'ProfildatenbankToolStripMenuItem
        '
        Me.ProfildatenbankToolStripMenuItem.Name = "ProfildatenbankToolStripMenuItem"
        Me.ProfildatenbankToolStripMenuItem.Size = New System.Drawing.Size(282, 38)
        Me.ProfildatenbankToolStripMenuItem.Text = "Profildatenbank"
        '
        'DatensatzToolStripMenuItem
        '
        Me.DatensatzToolStripMenuItem.Name = "DatensatzToolStripMenuItem"
        Me.DatensatzToolStripMenuItem.Size = New System.Drawing.Size(282, 38)
        Me.DatensatzToolStripMenuItem.Text = "01_Datensatz"
        '
        'ScanToolStripMenuItem
        '
        Me.ScanToolStripMenuItem.Name = "ScanToolStripMenuItem"
        Me.ScanToolStripMenuItem.Size = New System.Drawing.Size(282, 38)
        Me.ScanToolStripMenuItem.Text = "Scan"
        '
        'ProjektpfadToolStripMenuItem
        '
        Me.ProjektpfadToolStripMenuItem.Name = "ProjektpfadToolStripMenuItem"
        Me.ProjektpfadToolStripMenuItem.Size = New System.Drawing.Size(282, 38)
        Me.ProjektpfadToolStripMenuItem.Text = "Projektpfad"
        '
        'DruckerToolStripMenuItem
        '
        Me.DruckerToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuIntermec, Me.mnuLaser, Me.mnuSatoauto, Me.mnuSatoPuffer, Me.mnuBluhmauto, Me.mnuZebraAutomatisch, Me.mnuZebraPuffer, Me.mnuImaje, Me.mnuToshiba, Me.mnuOhneDrucker})
        Me.DruckerToolStripMenuItem.Name = "DruckerToolStripMenuItem"
        Me.DruckerToolStripMenuItem.Size = New System.Drawing.Size(123, 36)
        Me.DruckerToolStripMenuItem.Text = "Drucker1"
        '
        'mnuIntermec
        '
        Me.mnuIntermec.Name = "mnuIntermec"
        Me.mnuIntermec.Size = New System.Drawing.Size(320, 38)
        Me.mnuIntermec.Text = "Intermec"
        '
        'mnuLaser
        '
        Me.mnuLaser.Name = "mnuLaser"
        Me.mnuLaser.Size = New System.Drawing.Size(320, 38)
        Me.mnuLaser.Text = "Laser"
        '
        'mnuSatoauto
        '
        Me.mnuSatoauto.Name = "mnuSatoauto"
        Me.mnuSatoauto.Size = New System.Drawing.Size(320, 38)
        Me.mnuSatoauto.Text = "Sato automatisch"
        '
        'mnuSatoPuffer
        '
        Me.mnuSatoPuffer.Name = "mnuSatoPuffer"
        Me.mnuSatoPuffer.Size = New System.Drawing.Size(320, 38)
        Me.mnuSatoPuffer.Text = "Sato Puffer"
        '
        'mnuBluhmauto
        '
        Me.mnuBluhmauto.Name = "mnuBluhmauto"
        Me.mnuBluhmauto.Size = New System.Drawing.Size(320, 38)
        Me.mnuBluhmauto.Text = "Bluhm automatisch"
        '
        'mnuZebraAutomatisch
        '
        Me.mnuZebraAutomatisch.Name = "mnuZebraAutomatisch"
        Me.mnuZebraAutomatisch.Size = New System.Drawing.Size(320, 38)
        Me.mnuZebraAutomatisch.Text = "Zebra automatisch"
        '
        'mnuZebraPuffer
        '
        Me.mnuZebraPuffer.Name = "mnuZebraPuffer"
        Me.mnuZebraPuffer.Size = New System.Drawing.Size(320, 38)
        Me.mnuZebraPuffer.Text = "Zebra Puffer"
        '
        'mnuImaje
        '
        Me.mnuImaje.Name = "mnuImaje"
        Me.mnuImaje.Size = New System.Drawing.Size(320, 38)
        Me.mnuImaje.Text = "Imaje"
        '
        'mnuToshiba
        '
        Me.mnuToshiba.Name = "mnuToshiba"
        Me.mnuToshiba.Size = New System.Drawing.Size(320, 38)
        Me.mnuToshiba.Text = "Toshiba"
        '
        'mnuOhneDrucker
        '
        Me.mnuOhneDrucker.Checked = True
        Me.mnuOhneDrucker.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuOhneDrucker.Name = "mnuOhneDrucker"
        Me.mnuOhneDrucker.Size = New System.Drawing.Size(320, 38)
        Me.mnuOhneDrucker.Text = "Ohne"
        '
        'mnuImaje2
        '
        Me.mnuImaje2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuIntermec2, Me.mnuLaser2, Me.mnuSatoauto2, Me.mnuSatoPuffer2, Me.mnuBluhmauto2, Me.mnuZebraAutomatisch2, Me.mnuZebraPuffer2, Me.ToolStripMenuItem10, Me.mnuOhneDrucker2})
        Me.mnuImaje2.Name = "mnuImaje2"
        Me.mnuImaje2.Size = New System.Drawing.Size(123, 36)
        Me.mnuImaje2.Text = "Drucker2"
        Me.mnuImaje2.Visible = False
        '
        'mnuIntermec2
        '
        Me.mnuIntermec2.Name = "mnuIntermec2"
        Me.mnuIntermec2.Size = New System.Drawing.Size(320, 38)
        Me.mnuIntermec2.Text = "Intermec"
        '
        'mnuLaser2
        '
        Me.mnuLaser2.Name = "mnuLaser2"
        Me.mnuLaser2.Size = New System.Drawing.Size(320, 38)
        Me.mnuLaser2.Text = "Laser"
        '
        'mnuSatoauto2
        '
        Me.mnuSatoauto2.Name = "mnuSatoauto2"
        Me.mnuSatoauto2.Size = New System.Drawing.Size(320, 38)
        Me.mnuSatoauto2.Text = "Sato automatisch"
        '
        'mnuSatoPuffer2
        '
        Me.mnuSatoPuffer2.Name = "mnuSatoPuffer2"
        Me.mnuSatoPuffer2.Size = New System.Drawing.Size(320, 38)
        Me.mnuSatoPuffer2.Text = "Sato Puffer"
        '
        'mnuBluhmauto2
        '
        Me.mnuBluhmauto2.Name = "mnuBluhmauto2"
        Me.mnuBluhmauto2.Size = New System.Drawing.Size(320, 38)
        Me.mnuBluhmauto2.Text = "Bluhm automatisch"
        '
        'mnuZebraAutomatisch2
        '
        Me.mnuZebraAutomatisch2.Name = "mnuZebraAutomatisch2"
        Me.mnuZebraAutomatisch2.Size = New System.Drawing.Size(320, 38)
        Me.mnuZebraAutomatisch2.Text = "Zebra automatisch"
        '
        'mnuZebraPuffer2
        '
        Me.mnuZebraPuffer2.Name = "mnuZebraPuffer2"
        Me.mnuZebraPuffer2.Size = New System.Drawing.Size(320, 38)
        Me.mnuZebraPuffer2.Text = "Zebra Puffer"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(320, 38)
        Me.ToolStripMenuItem10.Text = "Imaje"
        '
        'mnuOhneDrucker2
        '
        Me.mnuOhneDrucker2.Checked = True
        Me.mnuOhneDrucker2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuOhneDrucker2.Name = "mnuOhneDrucker2"
        Me.mnuOhneDrucker2.Size = New System.Drawing.Size(320, 38)
        Me.mnuOhneDrucker2.Text = "Ohne"
        '
        'SortiererToolStripMenuItem
        '
        Me.SortiererToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.txtWagenNr, Me.StartFachNrToolStripMenuItem, Me.txtFachNr, Me.MaxFächerToolStripMenuItem, Me.txtMaxFächer, Me.FachnummernTypToolStripMenuItem, Me.WagenNr0ToolStripMenuItem})
        Me.SortiererToolStripMenuItem.Name = "SortiererToolStripMenuItem"
        Me.SortiererToolStripMenuItem.Size = New System.Drawing.Size(118, 36)
        Me.SortiererToolStripMenuItem.Text = "Sortierer"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(305, 38)
        Me.ToolStripMenuItem1.Text = "Start WagenNr"
        '
        'txtWagenNr
        '
        Me.txtWagenNr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWagenNr.Name = "txtWagenNr"
        Me.txtWagenNr.Size = New System.Drawing.Size(100, 39)
        Me.txtWagenNr.Text = "1"
        '
        'StartFachNrToolStripMenuItem
        '
        Me.StartFachNrToolStripMenuItem.Name = "StartFachNrToolStripMenuItem"
        Me.StartFachNrToolStripMenuItem.Size = New System.Drawing.Size(305, 38)
        Me.StartFachNrToolStripMenuItem.Text = "Start FachNr"
        '
        'txtFachNr
        '
        Me.txtFachNr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFachNr.Name = "txtFachNr"
        Me.txtFachNr.Size = New System.Drawing.Size(100, 39)
        Me.txtFachNr.Text = "1"
        '
        'MaxFächerToolStripMenuItem
        '
        Me.MaxFächerToolStripMenuItem.Name = "MaxFächerToolStripMenuItem"
        Me.MaxFächerToolStripMenuItem.Size = New System.Drawing.Size(305, 38)
        Me.MaxFächerToolStripMenuItem.Text = "Max Fächer"
        '
        'txtMaxFächer
        '
        Me.txtMaxFächer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMaxFächer.Name = "txtMaxFächer"
        Me.txtMaxFächer.Size = New System.Drawing.Size(100, 39)
        Me.txtMaxFächer.Text = "120"
        '
        'FachnummernTypToolStripMenuItem
        '
        Me.FachnummernTypToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.chkNummernTyp1, Me.chkNummernTyp11, Me.chkWagenIndex})
        Me.FachnummernTypToolStripMenuItem.Name = "FachnummernTypToolStripMenuItem"
        Me.FachnummernTypToolStripMenuItem.Size = New System.Drawing.Size(305, 38)
        Me.FachnummernTypToolStripMenuItem.Text = "FachnummernTyp"
        '
        'chkNummernTyp1
        '
        Me.chkNummernTyp1.Checked = True
        Me.chkNummernTyp1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNummernTyp1.Name = "chkNummernTyp1"
        Me.chkNummernTyp1.Size = New System.Drawing.Size(246, 38)
        Me.chkNummernTyp1.Text = "1,2,3,4"
        '
        'chkNummernTyp11
        '
        Me.chkNummernTyp11.Name = "chkNummernTyp11"
        Me.chkNummernTyp11.Size = New System.Drawing.Size(246, 38)
        Me.chkNummernTyp11.Text = "11,12,13,14"
        '
        'chkWagenIndex
        '
        Me.chkWagenIndex.Name = "chkWagenIndex"
        Me.chkWagenIndex.Size = New System.Drawing.Size(246, 38)
        Me.chkWagenIndex.Text = "WagenIndex"
        '
        'WagenNr0ToolStripMenuItem
        '
        Me.WagenNr0ToolStripMenuItem.Name = "WagenNr0ToolStripMenuItem"
        Me.WagenNr0ToolStripMenuItem.Size = New System.Drawing.Size(305, 38)
        Me.WagenNr0ToolStripMenuItem.Text = "WagenNr 0"
        '
        'cmbStahl
        '
        Me.cmbStahl.Name = "cmbStahl"
        Me.cmbStahl.Size = New System.Drawing.Size(151, 36)
        Me.cmbStahl.Text = "Stahltabelle"
        '
        'mnuToDo
        '
        Me.mnuToDo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuToDo.Name = "mnuToDo"
        Me.mnuToDo.Size = New System.Drawing.Size(83, 36)
        Me.mnuToDo.Text = "ToDo"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KeyToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(77, 36)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'KeyToolStripMenuItem
        '
        Me.KeyToolStripMenuItem.Name = "KeyToolStripMenuItem"
        Me.KeyToolStripMenuItem.Size = New System.Drawing.Size(153, 38)
        Me.KeyToolStripMenuItem.Text = "Key"
        '
        'FKTeiledatenBearbeitungenBindingSource
        '
        Me.FKTeiledatenBearbeitungenBindingSource.DataMember = "FK_Teiledaten_Bearbeitungen"
        Me.FKTeiledatenBearbeitungenBindingSource.DataSource = Me.TeiledatenBindingSource
        '
        'TeiledatenBindingSource
        '
        Me.TeiledatenBindingSource.DataMember = "FK_Stabdaten_Teiledaten"
        Me.TeiledatenBindingSource.DataSource = Me.StabdatenBindingSource
        '
        'StabdatenBindingSource
        '
        Me.StabdatenBindingSource.DataMember = "Stabdaten"
        Me.StabdatenBindingSource.DataSource = Me.DataSet1
        '
        'DataSet1
        '
        Me.DataSet1.DataSetName = "DataSet1"
        Me.DataSet1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'BearbeitungenBindingSource
        '
        Me.BearbeitungenBindingSource.DataMember = "Bearbeitungen"
        Me.BearbeitungenBindingSource.DataSource = Me.DataSet1
        '
        'DirectorySearcher1
        '
        Me.DirectorySearcher1.ClientTimeout = System.TimeSpan.Parse("-00:00:01")
        Me.DirectorySearcher1.ServerPageTimeLimit = System.TimeSpan.Parse("-00:00:01")
        Me.DirectorySearcher1.ServerTimeLimit = System.TimeSpan.Parse("-00:00:01")
        '
        'DataSet2
        '
        Me.DataSet2.DataSetName = "DataSet2"
        Me.DataSet2.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog"
        '
        'StahldatenBindingSource
        '
        Me.StahldatenBindingSource.DataMember = "Stahldaten"
        Me.StahldatenBindingSource.DataSource = Me.DataSet1
        '
        'chkdateinameprofilname
        '
        Me.chkdateinameprofilname.AutoSize = True
        Me.chkdateinameprofilname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkdateinameprofilname.Location = New System.Drawing.Point(536, 56)
        Me.chkdateinameprofilname.Margin = New System.Windows.Forms.Padding(6)
        Me.chkdateinameprofilname.Name = "chkdateinameprofilname"
        Me.chkdateinameprofilname.Size = New System.Drawing.Size(168, 30)
        Me.chkdateinameprofilname.TabIndex = 41
        Me.chkdateinameprofilname.Text = "= Profilname"
        Me.chkdateinameprofilname.UseVisualStyleBackColor = True
        '
        'DataSet31
        '
        Me.DataSet31.DataSetName = "DataSet3"
        Me.DataSet31.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(136, 37)
        Me.ToolStripLabel1.Text = "Dateiname:"
        '
        'txtDateiname
        '
        Me.txtDateiname.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtDateiname.Name = "txtDateiname"
        Me.txtDateiname.Size = New System.Drawing.Size(196, 40)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 40)
        '
        'cmdGenXML
        '
        Me.cmdGenXML.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.cmdGenXML.Image = CType(resources.GetObject("cmdGenXML.Image"), System.Drawing.Image)
        Me.cmdGenXML.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdGenXML.Name = "cmdGenXML"
        Me.cmdGenXML.Size = New System.Drawing.Size(141, 37)
        Me.cmdGenXML.Text = "Erstellen"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 40)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.txtDateiname, Me.ToolStripSeparator3, Me.cmdGenXML, Me.ToolStripSeparator4, Me.txtInfoUeberschlag, Me.ToolStripLabel5, Me.txtInfoBreite, Me.ToolStripLabel2, Me.txtInfoHöhe, Me.ToolStripLabel4, Me.txtInfoProfilname, Me.ToolStripLabel3, Me.ToolStripLabel7, Me.ToolStripSeparator5, Me.ToolStripLabel6, Me.cmbRohlaengeStahl})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 44)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStrip1.Size = New System.Drawing.Size(2016, 40)
        Me.ToolStrip1.TabIndex = 46
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'txtInfoUeberschlag
        '
        Me.txtInfoUeberschlag.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.txtInfoUeberschlag.Name = "txtInfoUeberschlag"
        Me.txtInfoUeberschlag.Size = New System.Drawing.Size(76, 40)
        '
        'ToolStripLabel5
        '
        Me.ToolStripLabel5.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        Me.ToolStripLabel5.Size = New System.Drawing.Size(138, 37)
        Me.ToolStripLabel5.Text = "Überschlag:"
        '
        'txtInfoBreite
        '
        Me.txtInfoBreite.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.txtInfoBreite.Name = "txtInfoBreite"
        Me.txtInfoBreite.Size = New System.Drawing.Size(76, 40)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(82, 37)
        Me.ToolStripLabel2.Text = "Breite:"
        '
        'txtInfoHöhe
        '
        Me.txtInfoHöhe.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.txtInfoHöhe.Name = "txtInfoHöhe"
        Me.txtInfoHöhe.Size = New System.Drawing.Size(76, 40)
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(78, 37)
        Me.ToolStripLabel4.Text = "Höhe:"
        '
        'txtInfoProfilname
        '
        Me.txtInfoProfilname.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.txtInfoProfilname.Name = "txtInfoProfilname"
        Me.txtInfoProfilname.Size = New System.Drawing.Size(196, 40)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(135, 37)
        Me.ToolStripLabel3.Text = "Profilname:"
        '
        'ToolStripLabel7
        '
        Me.ToolStripLabel7.AutoSize = False
        Me.ToolStripLabel7.Name = "ToolStripLabel7"
        Me.ToolStripLabel7.Size = New System.Drawing.Size(100, 22)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 40)
        '
        'ToolStripLabel6
        '
        Me.ToolStripLabel6.Name = "ToolStripLabel6"
        Me.ToolStripLabel6.Size = New System.Drawing.Size(179, 37)
        Me.ToolStripLabel6.Text = "Rohlänge Stahl:"
        '
        'cmbRohlaengeStahl
        '
        Me.cmbRohlaengeStahl.Items.AddRange(New Object() {"6000", "6500", "6200"})
        Me.cmbRohlaengeStahl.Name = "cmbRohlaengeStahl"
        Me.cmbRohlaengeStahl.Size = New System.Drawing.Size(75, 40)
        Me.cmbRohlaengeStahl.Text = "6000"
        '
        'NotizBindingSource
        '
        Me.NotizBindingSource.DataMember = "Notiz"
        Me.NotizBindingSource.DataSource = Me.DataSet1
        '
        'ToDoBindingSource
        '
        Me.ToDoBindingSource.DataMember = "ToDo"
        Me.ToDoBindingSource.DataSource = Me.DataSet1
        '
        'GroupBoxSpecial2
        '
        Me.GroupBoxSpecial2.Controls.Add(Me.TableLayoutPanel8)
        Me.GroupBoxSpecial2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxSpecial2.ForeColor = System.Drawing.Color.DarkOrange
        Me.GroupBoxSpecial2.Location = New System.Drawing.Point(0, 84)
        Me.GroupBoxSpecial2.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBoxSpecial2.Name = "GroupBoxSpecial2"
        Me.GroupBoxSpecial2.Padding = New System.Windows.Forms.Padding(6, 0, 10, 6)
        Me.GroupBoxSpecial2.Size = New System.Drawing.Size(2016, 1320)
        Me.GroupBoxSpecial2.TabIndex = 47
        Me.GroupBoxSpecial2.TabStop = False
        '
        'TableLayoutPanel8
        '
        Me.TableLayoutPanel8.ColumnCount = 1
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel8.Controls.Add(Me.SplitContainer3, 0, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.TableLayoutPanel10, 0, 1)
        Me.TableLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(6, 24)
        Me.TableLayoutPanel8.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.RowCount = 2
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 84.53125!))
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 15.46875!))
        Me.TableLayoutPanel8.Size = New System.Drawing.Size(2000, 1290)
        Me.TableLayoutPanel8.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(6, 6)
        Me.SplitContainer3.Margin = New System.Windows.Forms.Padding(6)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.grpQuamevex)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer3.Size = New System.Drawing.Size(1988, 1078)
        Me.SplitContainer3.SplitterDistance = 520
        Me.SplitContainer3.SplitterWidth = 8
        Me.SplitContainer3.TabIndex = 2
        '
        'grpQuamevex
        '
        Me.grpQuamevex.Controls.Add(Me.TableLayoutPanel12)
        Me.grpQuamevex.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpQuamevex.Location = New System.Drawing.Point(0, 0)
        Me.grpQuamevex.Margin = New System.Windows.Forms.Padding(0)
        Me.grpQuamevex.Name = "grpQuamevex"
        Me.grpQuamevex.Padding = New System.Windows.Forms.Padding(6)
        Me.grpQuamevex.Size = New System.Drawing.Size(520, 1078)
        Me.grpQuamevex.TabIndex = 0
        Me.grpQuamevex.TabStop = False
        Me.grpQuamevex.Text = "Stab"
        '
        'TableLayoutPanel12
        '
        Me.TableLayoutPanel12.ColumnCount = 1
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel12.Controls.Add(Me.dgvStabdaten, 0, 1)
        Me.TableLayoutPanel12.Controls.Add(Me.TableLayoutPanel13, 0, 0)
        Me.TableLayoutPanel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel12.Location = New System.Drawing.Point(6, 30)
        Me.TableLayoutPanel12.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel12.Name = "TableLayoutPanel12"
        Me.TableLayoutPanel12.RowCount = 2
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 260.0!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel12.Size = New System.Drawing.Size(508, 1042)
        Me.TableLayoutPanel12.TabIndex = 0
        '
        'dgvStabdaten
        '
        Me.dgvStabdaten.AllowUserToAddRows = False
        Me.dgvStabdaten.AutoGenerateColumns = False
        Me.dgvStabdaten.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStabdaten.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.StabIDDataGridViewTextBoxColumn1, Me.StabOrder, Me.ProfilnameDataGridViewTextBoxColumn, Me.RohlaengeDataGridViewTextBoxColumn, Me.RestlaengeDataGridViewTextBoxColumn, Me.Bezeichnung})
        Me.dgvStabdaten.DataSource = Me.StabdatenBindingSource
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.DarkOrange
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvStabdaten.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgvStabdaten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvStabdaten.Location = New System.Drawing.Point(6, 266)
        Me.dgvStabdaten.Margin = New System.Windows.Forms.Padding(6)
        Me.dgvStabdaten.Name = "dgvStabdaten"
        Me.dgvStabdaten.RowHeadersWidth = 15
        Me.dgvStabdaten.Size = New System.Drawing.Size(496, 770)
        Me.dgvStabdaten.TabIndex = 60
        '
        'StabIDDataGridViewTextBoxColumn1
        '
        Me.StabIDDataGridViewTextBoxColumn1.DataPropertyName = "StabID"
        Me.StabIDDataGridViewTextBoxColumn1.HeaderText = "ID"
        Me.StabIDDataGridViewTextBoxColumn1.Name = "StabIDDataGridViewTextBoxColumn1"
        Me.StabIDDataGridViewTextBoxColumn1.Width = 20
        '
        'StabOrder
        '
        Me.StabOrder.DataPropertyName = "StabOrder"
        Me.StabOrder.HeaderText = "StabOrder"
        Me.StabOrder.Name = "StabOrder"
        Me.StabOrder.Visible = False
        '
        'ProfilnameDataGridViewTextBoxColumn
        '
        Me.ProfilnameDataGridViewTextBoxColumn.DataPropertyName = "Profilname"
        Me.ProfilnameDataGridViewTextBoxColumn.HeaderText = "Profilname"
        Me.ProfilnameDataGridViewTextBoxColumn.Name = "ProfilnameDataGridViewTextBoxColumn"
        Me.ProfilnameDataGridViewTextBoxColumn.Width = 65
        '
        'RohlaengeDataGridViewTextBoxColumn
        '
        Me.RohlaengeDataGridViewTextBoxColumn.DataPropertyName = "Rohlaenge"
        Me.RohlaengeDataGridViewTextBoxColumn.HeaderText = "Länge"
        Me.RohlaengeDataGridViewTextBoxColumn.Name = "RohlaengeDataGridViewTextBoxColumn"
        Me.RohlaengeDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.RohlaengeDataGridViewTextBoxColumn.Width = 40
        '
        'RestlaengeDataGridViewTextBoxColumn
        '
        Me.RestlaengeDataGridViewTextBoxColumn.DataPropertyName = "Restlaenge"
        Me.RestlaengeDataGridViewTextBoxColumn.HeaderText = "Rest"
        Me.RestlaengeDataGridViewTextBoxColumn.Name = "RestlaengeDataGridViewTextBoxColumn"
        Me.RestlaengeDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.RestlaengeDataGridViewTextBoxColumn.Width = 40
        '
        'Bezeichnung
        '
        Me.Bezeichnung.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Bezeichnung.DataPropertyName = "Bezeichnung"
        Me.Bezeichnung.HeaderText = "Bezeichnung"
        Me.Bezeichnung.Name = "Bezeichnung"
        '
        'TableLayoutPanel13
        '
        Me.TableLayoutPanel13.ColumnCount = 1
        Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel13.Controls.Add(Me.GroupBox8, 0, 1)
        Me.TableLayoutPanel13.Controls.Add(Me.TableLayoutPanel14, 0, 0)
        Me.TableLayoutPanel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel13.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel13.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel13.Name = "TableLayoutPanel13"
        Me.TableLayoutPanel13.RowCount = 2
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 163.0!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel13.Size = New System.Drawing.Size(508, 260)
        Me.TableLayoutPanel13.TabIndex = 61
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.BezeichnungTextBox)
        Me.GroupBox8.Location = New System.Drawing.Point(0, 163)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox8.Size = New System.Drawing.Size(492, 90)
        Me.GroupBox8.TabIndex = 0
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Bezeichnung"
        '
        'BezeichnungTextBox
        '
        Me.BezeichnungTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.StabdatenBindingSource, "Bezeichnung", True))
        Me.BezeichnungTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BezeichnungTextBox.Location = New System.Drawing.Point(6, 30)
        Me.BezeichnungTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.BezeichnungTextBox.Name = "BezeichnungTextBox"
        Me.BezeichnungTextBox.Size = New System.Drawing.Size(480, 31)
        Me.BezeichnungTextBox.TabIndex = 61
        '
        'TableLayoutPanel14
        '
        Me.TableLayoutPanel14.ColumnCount = 3
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.46729!))
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.53271!))
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 190.0!))
        Me.TableLayoutPanel14.Controls.Add(Me.cmdstabhinzufügen, 1, 1)
        Me.TableLayoutPanel14.Controls.Add(Me.cmdStabUp, 2, 0)
        Me.TableLayoutPanel14.Controls.Add(Me.cmdStabKopieren, 0, 1)
        Me.TableLayoutPanel14.Controls.Add(Me.cmdStabDown, 2, 1)
        Me.TableLayoutPanel14.Controls.Add(Me.GroupBox12, 1, 0)
        Me.TableLayoutPanel14.Controls.Add(Me.GroupBox4, 0, 0)
        Me.TableLayoutPanel14.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel14.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel14.Name = "TableLayoutPanel14"
        Me.TableLayoutPanel14.RowCount = 2
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 87.0!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel14.Size = New System.Drawing.Size(508, 163)
        Me.TableLayoutPanel14.TabIndex = 1
        '
        'cmdstabhinzufügen
        '
        Me.cmdstabhinzufügen.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdstabhinzufügen.ForeColor = System.Drawing.Color.Black
        Me.cmdstabhinzufügen.Location = New System.Drawing.Point(166, 100)
        Me.cmdstabhinzufügen.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdstabhinzufügen.Name = "cmdstabhinzufügen"
        Me.cmdstabhinzufügen.Size = New System.Drawing.Size(145, 50)
        Me.cmdstabhinzufügen.TabIndex = 3
        Me.cmdstabhinzufügen.Text = "Hinzufügen"
        Me.cmdstabhinzufügen.UseVisualStyleBackColor = True
        '
        'cmdStabUp
        '
        Me.cmdStabUp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmdStabUp.Image = CType(resources.GetObject("cmdStabUp.Image"), System.Drawing.Image)
        Me.cmdStabUp.Location = New System.Drawing.Point(323, 18)
        Me.cmdStabUp.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdStabUp.Name = "cmdStabUp"
        Me.cmdStabUp.Size = New System.Drawing.Size(48, 50)
        Me.cmdStabUp.TabIndex = 64
        Me.cmdStabUp.UseVisualStyleBackColor = True
        '
        'cmdStabKopieren
        '
        Me.cmdStabKopieren.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStabKopieren.ForeColor = System.Drawing.Color.Black
        Me.cmdStabKopieren.Location = New System.Drawing.Point(6, 100)
        Me.cmdStabKopieren.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdStabKopieren.Name = "cmdStabKopieren"
        Me.cmdStabKopieren.Size = New System.Drawing.Size(148, 50)
        Me.cmdStabKopieren.TabIndex = 4
        Me.cmdStabKopieren.Text = "Kopieren"
        Me.cmdStabKopieren.UseVisualStyleBackColor = True
        '
        'cmdStabDown
        '
        Me.cmdStabDown.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmdStabDown.Image = CType(resources.GetObject("cmdStabDown.Image"), System.Drawing.Image)
        Me.cmdStabDown.Location = New System.Drawing.Point(323, 100)
        Me.cmdStabDown.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdStabDown.Name = "cmdStabDown"
        Me.cmdStabDown.Size = New System.Drawing.Size(48, 50)
        Me.cmdStabDown.TabIndex = 65
        Me.cmdStabDown.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.lstrohlänge)
        Me.GroupBox12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox12.Location = New System.Drawing.Point(160, 0)
        Me.GroupBox12.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox12.Size = New System.Drawing.Size(157, 87)
        Me.GroupBox12.TabIndex = 0
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Länge"
        '
        'lstrohlänge
        '
        Me.lstrohlänge.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstrohlänge.FormattingEnabled = True
        Me.lstrohlänge.Location = New System.Drawing.Point(6, 30)
        Me.lstrohlänge.Margin = New System.Windows.Forms.Padding(0)
        Me.lstrohlänge.Name = "lstrohlänge"
        Me.lstrohlänge.Size = New System.Drawing.Size(145, 33)
        Me.lstrohlänge.TabIndex = 2
        Me.lstrohlänge.Text = "6000"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lststabeinfügen)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox4.Size = New System.Drawing.Size(160, 87)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Profil"
        '
        'lststabeinfügen
        '
        Me.lststabeinfügen.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.lststabeinfügen.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.lststabeinfügen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lststabeinfügen.FormattingEnabled = True
        Me.lststabeinfügen.Location = New System.Drawing.Point(6, 30)
        Me.lststabeinfügen.Margin = New System.Windows.Forms.Padding(0)
        Me.lststabeinfügen.Name = "lststabeinfügen"
        Me.lststabeinfügen.Size = New System.Drawing.Size(148, 33)
        Me.lststabeinfügen.Sorted = True
        Me.lststabeinfügen.TabIndex = 1
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Margin = New System.Windows.Forms.Padding(6)
        Me.SplitContainer4.Name = "SplitContainer4"
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.TableLayoutPanel1)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.GroupBox6)
        Me.SplitContainer4.Size = New System.Drawing.Size(1460, 1078)
        Me.SplitContainer4.SplitterDistance = 1014
        Me.SplitContainer4.SplitterWidth = 8
        Me.SplitContainer4.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.dgvTeiledaten, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 67.02254!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 32.97746!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1014, 1078)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'dgvTeiledaten
        '
        Me.dgvTeiledaten.AllowUserToAddRows = False
        Me.dgvTeiledaten.AutoGenerateColumns = False
        Me.dgvTeiledaten.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTeiledaten.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TeileNr, Me.LaengeDataGridViewTextBoxColumn, Me.OnCutIDDataGridViewTextBoxColumn, Me.OffCutIDDataGridViewTextBoxColumn, Me.AnGehrungDataGridViewTextBoxColumn, Me.AbGehrungDataGridViewTextBoxColumn, Me.KappHoeheAnschnittDataGridViewTextBoxColumn, Me.KappHoeheAbschnittDataGridViewTextBoxColumn, Me.TeilOrder, Me.StabIDDataGridViewTextBoxColumn, Me.TeilIDDataGridViewTextBoxColumn1})
        Me.dgvTeiledaten.DataSource = Me.TeiledatenBindingSource
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.DarkOrange
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvTeiledaten.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgvTeiledaten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvTeiledaten.Location = New System.Drawing.Point(6, 728)
        Me.dgvTeiledaten.Margin = New System.Windows.Forms.Padding(6)
        Me.dgvTeiledaten.MultiSelect = False
        Me.dgvTeiledaten.Name = "dgvTeiledaten"
        Me.dgvTeiledaten.RowHeadersWidth = 15
        Me.dgvTeiledaten.Size = New System.Drawing.Size(1002, 344)
        Me.dgvTeiledaten.TabIndex = 61
        '
        'TeileNr
        '
        Me.TeileNr.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.TeileNr.HeaderText = "TeileNr"
        Me.TeileNr.Name = "TeileNr"
        Me.TeileNr.ReadOnly = True
        Me.TeileNr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TeileNr.Width = 87
        '
        'LaengeDataGridViewTextBoxColumn
        '
        Me.LaengeDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.LaengeDataGridViewTextBoxColumn.DataPropertyName = "Laenge"
        Me.LaengeDataGridViewTextBoxColumn.HeaderText = "Laenge"
        Me.LaengeDataGridViewTextBoxColumn.Name = "LaengeDataGridViewTextBoxColumn"
        Me.LaengeDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LaengeDataGridViewTextBoxColumn.Width = 90
        '
        'OnCutIDDataGridViewTextBoxColumn
        '
        Me.OnCutIDDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.OnCutIDDataGridViewTextBoxColumn.DataPropertyName = "OnCutID"
        Me.OnCutIDDataGridViewTextBoxColumn.HeaderText = "OnCutID"
        Me.OnCutIDDataGridViewTextBoxColumn.Name = "OnCutIDDataGridViewTextBoxColumn"
        Me.OnCutIDDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.OnCutIDDataGridViewTextBoxColumn.Width = 99
        '
        'OffCutIDDataGridViewTextBoxColumn
        '
        Me.OffCutIDDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.OffCutIDDataGridViewTextBoxColumn.DataPropertyName = "OffCutID"
        Me.OffCutIDDataGridViewTextBoxColumn.HeaderText = "OffCutID"
        Me.OffCutIDDataGridViewTextBoxColumn.Name = "OffCutIDDataGridViewTextBoxColumn"
        Me.OffCutIDDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.OffCutIDDataGridViewTextBoxColumn.Width = 99
        '
        'AnGehrungDataGridViewTextBoxColumn
        '
        Me.AnGehrungDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.AnGehrungDataGridViewTextBoxColumn.DataPropertyName = "AnGehrung"
        Me.AnGehrungDataGridViewTextBoxColumn.HeaderText = "AnGehrung"
        Me.AnGehrungDataGridViewTextBoxColumn.Name = "AnGehrungDataGridViewTextBoxColumn"
        Me.AnGehrungDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.AnGehrungDataGridViewTextBoxColumn.Width = 127
        '
        'AbGehrungDataGridViewTextBoxColumn
        '
        Me.AbGehrungDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.AbGehrungDataGridViewTextBoxColumn.DataPropertyName = "AbGehrung"
        Me.AbGehrungDataGridViewTextBoxColumn.HeaderText = "AbGehrung"
        Me.AbGehrungDataGridViewTextBoxColumn.Name = "AbGehrungDataGridViewTextBoxColumn"
        Me.AbGehrungDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.AbGehrungDataGridViewTextBoxColumn.Width = 127
        '
        'KappHoeheAnschnittDataGridViewTextBoxColumn
        '
        Me.KappHoeheAnschnittDataGridViewTextBoxColumn.DataPropertyName = "KappHoeheAnschnitt"
        Me.KappHoeheAnschnittDataGridViewTextBoxColumn.HeaderText = "KappHoeheAnschnitt"
        Me.KappHoeheAnschnittDataGridViewTextBoxColumn.Name = "KappHoeheAnschnittDataGridViewTextBoxColumn"
        Me.KappHoeheAnschnittDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'KappHoeheAbschnittDataGridViewTextBoxColumn
        '
        Me.KappHoeheAbschnittDataGridViewTextBoxColumn.DataPropertyName = "KappHoeheAbschnitt"
        Me.KappHoeheAbschnittDataGridViewTextBoxColumn.HeaderText = "KappHoeheAbschnitt"
        Me.KappHoeheAbschnittDataGridViewTextBoxColumn.Name = "KappHoeheAbschnittDataGridViewTextBoxColumn"
        Me.KappHoeheAbschnittDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TeilOrder
        '
        Me.TeilOrder.DataPropertyName = "TeilOrder"
        Me.TeilOrder.HeaderText = "TeilOrder"
        Me.TeilOrder.Name = "TeilOrder"
        Me.TeilOrder.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.TeilOrder.Visible = False
        '
        'StabIDDataGridViewTextBoxColumn
        '
        Me.StabIDDataGridViewTextBoxColumn.DataPropertyName = "StabID"
        Me.StabIDDataGridViewTextBoxColumn.HeaderText = "StabID"
        Me.StabIDDataGridViewTextBoxColumn.Name = "StabIDDataGridViewTextBoxColumn"
        Me.StabIDDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.StabIDDataGridViewTextBoxColumn.Visible = False
        '
        'TeilIDDataGridViewTextBoxColumn1
        '
        Me.TeilIDDataGridViewTextBoxColumn1.DataPropertyName = "TeilID"
        Me.TeilIDDataGridViewTextBoxColumn1.HeaderText = "TeilID"
        Me.TeilIDDataGridViewTextBoxColumn1.Name = "TeilIDDataGridViewTextBoxColumn1"
        Me.TeilIDDataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 53.69262!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 46.30738!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel7, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(6, 6)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(1002, 710)
        Me.TableLayoutPanel2.TabIndex = 62
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel6, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.grpFormel, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel5, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 0, 3)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(570, 6)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 4
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 192.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 106.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 106.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(426, 627)
        Me.TableLayoutPanel3.TabIndex = 63
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 3
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.grpAnfang, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.grpEnde, 2, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.chkAnfangEndeKoppeln, 1, 0)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(6, 198)
        Me.TableLayoutPanel6.Margin = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 94.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(414, 94)
        Me.TableLayoutPanel6.TabIndex = 0
        '
        'grpAnfang
        '
        Me.grpAnfang.Controls.Add(Me.txtBabposAnfang)
        Me.grpAnfang.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpAnfang.Location = New System.Drawing.Point(6, 6)
        Me.grpAnfang.Margin = New System.Windows.Forms.Padding(6)
        Me.grpAnfang.Name = "grpAnfang"
        Me.grpAnfang.Padding = New System.Windows.Forms.Padding(6)
        Me.grpAnfang.Size = New System.Drawing.Size(175, 82)
        Me.grpAnfang.TabIndex = 1
        Me.grpAnfang.TabStop = False
        Me.grpAnfang.Text = "Anfang"
        '
        'txtBabposAnfang
        '
        Me.txtBabposAnfang.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBabposAnfang.Location = New System.Drawing.Point(6, 30)
        Me.txtBabposAnfang.Margin = New System.Windows.Forms.Padding(6)
        Me.txtBabposAnfang.Name = "txtBabposAnfang"
        Me.txtBabposAnfang.Size = New System.Drawing.Size(163, 31)
        Me.txtBabposAnfang.TabIndex = 20
        Me.txtBabposAnfang.Text = "0"
        '
        'grpEnde
        '
        Me.grpEnde.Controls.Add(Me.txtBabposEnde)
        Me.grpEnde.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpEnde.Location = New System.Drawing.Point(233, 6)
        Me.grpEnde.Margin = New System.Windows.Forms.Padding(6)
        Me.grpEnde.Name = "grpEnde"
        Me.grpEnde.Padding = New System.Windows.Forms.Padding(6)
        Me.grpEnde.Size = New System.Drawing.Size(175, 82)
        Me.grpEnde.TabIndex = 32
        Me.grpEnde.TabStop = False
        Me.grpEnde.Text = "Ende"
        '
        'txtBabposEnde
        '
        Me.txtBabposEnde.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBabposEnde.Location = New System.Drawing.Point(6, 30)
        Me.txtBabposEnde.Margin = New System.Windows.Forms.Padding(6)
        Me.txtBabposEnde.Name = "txtBabposEnde"
        Me.txtBabposEnde.Size = New System.Drawing.Size(163, 31)
        Me.txtBabposEnde.TabIndex = 21
        Me.txtBabposEnde.Text = "0"
        '
        'chkAnfangEndeKoppeln
        '
        Me.chkAnfangEndeKoppeln.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAnfangEndeKoppeln.AutoSize = True
        Me.chkAnfangEndeKoppeln.Location = New System.Drawing.Point(193, 33)
        Me.chkAnfangEndeKoppeln.Margin = New System.Windows.Forms.Padding(6)
        Me.chkAnfangEndeKoppeln.Name = "chkAnfangEndeKoppeln"
        Me.chkAnfangEndeKoppeln.Size = New System.Drawing.Size(28, 27)
        Me.chkAnfangEndeKoppeln.TabIndex = 31
        Me.chkAnfangEndeKoppeln.UseVisualStyleBackColor = True
        '
        'grpFormel
        '
        Me.grpFormel.Controls.Add(Me.TableLayoutPanel9)
        Me.grpFormel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpFormel.Location = New System.Drawing.Point(6, 6)
        Me.grpFormel.Margin = New System.Windows.Forms.Padding(6)
        Me.grpFormel.Name = "grpFormel"
        Me.grpFormel.Padding = New System.Windows.Forms.Padding(6)
        Me.grpFormel.Size = New System.Drawing.Size(414, 180)
        Me.grpFormel.TabIndex = 1
        Me.grpFormel.TabStop = False
        Me.grpFormel.Text = "Formel"
        '
        'TableLayoutPanel9
        '
        Me.TableLayoutPanel9.ColumnCount = 2
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.81592!))
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 63.18408!))
        Me.TableLayoutPanel9.Controls.Add(Me.optBabposKeine, 0, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.optQuamevexPosAnzahl, 0, 1)
        Me.TableLayoutPanel9.Controls.Add(Me.txtQuamevexAnzahl, 1, 1)
        Me.TableLayoutPanel9.Controls.Add(Me.optQuamevexPosAnzahlSymetrisch, 1, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.optQuamevexPosAbstand, 0, 2)
        Me.TableLayoutPanel9.Controls.Add(Me.txtQuamevexSchritte, 1, 2)
        Me.TableLayoutPanel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel9.Location = New System.Drawing.Point(6, 30)
        Me.TableLayoutPanel9.Margin = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
        Me.TableLayoutPanel9.RowCount = 3
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel9.Size = New System.Drawing.Size(402, 144)
        Me.TableLayoutPanel9.TabIndex = 0
        '
        'optBabposKeine
        '
        Me.optBabposKeine.AutoSize = True
        Me.optBabposKeine.Checked = True
        Me.optBabposKeine.ForeColor = System.Drawing.Color.Black
        Me.optBabposKeine.Location = New System.Drawing.Point(6, 6)
        Me.optBabposKeine.Margin = New System.Windows.Forms.Padding(6)
        Me.optBabposKeine.Name = "optBabposKeine"
        Me.optBabposKeine.Size = New System.Drawing.Size(95, 29)
        Me.optBabposKeine.TabIndex = 14
        Me.optBabposKeine.TabStop = True
        Me.optBabposKeine.Text = "keine"
        Me.optBabposKeine.UseVisualStyleBackColor = True
        '
        'optQuamevexPosAnzahl
        '
        Me.optQuamevexPosAnzahl.AutoSize = True
        Me.optQuamevexPosAnzahl.ForeColor = System.Drawing.Color.Black
        Me.optQuamevexPosAnzahl.Location = New System.Drawing.Point(6, 54)
        Me.optQuamevexPosAnzahl.Margin = New System.Windows.Forms.Padding(6)
        Me.optQuamevexPosAnzahl.Name = "optQuamevexPosAnzahl"
        Me.optQuamevexPosAnzahl.Size = New System.Drawing.Size(109, 29)
        Me.optQuamevexPosAnzahl.TabIndex = 16
        Me.optQuamevexPosAnzahl.TabStop = True
        Me.optQuamevexPosAnzahl.Text = "Anzahl"
        Me.optQuamevexPosAnzahl.UseVisualStyleBackColor = True
        '
        'txtQuamevexAnzahl
        '
        Me.txtQuamevexAnzahl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtQuamevexAnzahl.Location = New System.Drawing.Point(154, 54)
        Me.txtQuamevexAnzahl.Margin = New System.Windows.Forms.Padding(6)
        Me.txtQuamevexAnzahl.Name = "txtQuamevexAnzahl"
        Me.txtQuamevexAnzahl.Size = New System.Drawing.Size(242, 31)
        Me.txtQuamevexAnzahl.TabIndex = 17
        Me.txtQuamevexAnzahl.Text = "0"
        '
        'optQuamevexPosAnzahlSymetrisch
        '
        Me.optQuamevexPosAnzahlSymetrisch.AutoSize = True
        Me.optQuamevexPosAnzahlSymetrisch.ForeColor = System.Drawing.Color.Black
        Me.optQuamevexPosAnzahlSymetrisch.Location = New System.Drawing.Point(154, 6)
        Me.optQuamevexPosAnzahlSymetrisch.Margin = New System.Windows.Forms.Padding(6)
        Me.optQuamevexPosAnzahlSymetrisch.Name = "optQuamevexPosAnzahlSymetrisch"
        Me.optQuamevexPosAnzahlSymetrisch.Size = New System.Drawing.Size(227, 29)
        Me.optQuamevexPosAnzahlSymetrisch.TabIndex = 20
        Me.optQuamevexPosAnzahlSymetrisch.TabStop = True
        Me.optQuamevexPosAnzahlSymetrisch.Text = "Anzahl  Symetrisch"
        Me.optQuamevexPosAnzahlSymetrisch.UseVisualStyleBackColor = True
        '
        'optQuamevexPosAbstand
        '
        Me.optQuamevexPosAbstand.AutoSize = True
        Me.optQuamevexPosAbstand.ForeColor = System.Drawing.Color.Black
        Me.optQuamevexPosAbstand.Location = New System.Drawing.Point(6, 102)
        Me.optQuamevexPosAbstand.Margin = New System.Windows.Forms.Padding(6)
        Me.optQuamevexPosAbstand.Name = "optQuamevexPosAbstand"
        Me.optQuamevexPosAbstand.Size = New System.Drawing.Size(122, 29)
        Me.optQuamevexPosAbstand.TabIndex = 18
        Me.optQuamevexPosAbstand.TabStop = True
        Me.optQuamevexPosAbstand.Text = "Abstand"
        Me.optQuamevexPosAbstand.UseVisualStyleBackColor = True
        '
        'txtQuamevexSchritte
        '
        Me.txtQuamevexSchritte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtQuamevexSchritte.Location = New System.Drawing.Point(154, 102)
        Me.txtQuamevexSchritte.Margin = New System.Windows.Forms.Padding(6)
        Me.txtQuamevexSchritte.Name = "txtQuamevexSchritte"
        Me.txtQuamevexSchritte.Size = New System.Drawing.Size(242, 31)
        Me.txtQuamevexSchritte.TabIndex = 19
        Me.txtQuamevexSchritte.Text = "0"
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 2
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.GroupBox3, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.grpXPos, 1, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(6, 304)
        Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(414, 94)
        Me.TableLayoutPanel5.TabIndex = 2
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtQuamevex)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox3.Size = New System.Drawing.Size(195, 82)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Quamevex"
        '
        'txtQuamevex
        '
        Me.txtQuamevex.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtQuamevex.FormattingEnabled = True
        Me.txtQuamevex.Location = New System.Drawing.Point(6, 30)
        Me.txtQuamevex.Margin = New System.Windows.Forms.Padding(6)
        Me.txtQuamevex.Name = "txtQuamevex"
        Me.txtQuamevex.Size = New System.Drawing.Size(183, 33)
        Me.txtQuamevex.TabIndex = 8
        '
        'grpXPos
        '
        Me.grpXPos.Controls.Add(Me.txtXpos)
        Me.grpXPos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpXPos.Location = New System.Drawing.Point(213, 6)
        Me.grpXPos.Margin = New System.Windows.Forms.Padding(6)
        Me.grpXPos.Name = "grpXPos"
        Me.grpXPos.Padding = New System.Windows.Forms.Padding(6)
        Me.grpXPos.Size = New System.Drawing.Size(195, 82)
        Me.grpXPos.TabIndex = 1
        Me.grpXPos.TabStop = False
        Me.grpXPos.Text = "XPos"
        '
        'txtXpos
        '
        Me.txtXpos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtXpos.Location = New System.Drawing.Point(6, 30)
        Me.txtXpos.Margin = New System.Windows.Forms.Padding(6)
        Me.txtXpos.Name = "txtXpos"
        Me.txtXpos.Size = New System.Drawing.Size(183, 31)
        Me.txtXpos.TabIndex = 9
        Me.txtXpos.Text = "0"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.AutoScroll = True
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.cmdQuamevexStahl, 1, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.cmdRange, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.cmdQuamevexKopieren, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.cmdQuamevexAnAnlegen, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.cmdQuamevexAbAnlegen, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.cmdQuamevexMitte, 1, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(6, 410)
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 3
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(414, 211)
        Me.TableLayoutPanel4.TabIndex = 3
        '
        'cmdQuamevexStahl
        '
        Me.cmdQuamevexStahl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdQuamevexStahl.ForeColor = System.Drawing.Color.Black
        Me.cmdQuamevexStahl.Location = New System.Drawing.Point(213, 153)
        Me.cmdQuamevexStahl.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdQuamevexStahl.Name = "cmdQuamevexStahl"
        Me.cmdQuamevexStahl.Size = New System.Drawing.Size(195, 44)
        Me.cmdQuamevexStahl.TabIndex = 35
        Me.cmdQuamevexStahl.Text = "Quamevex Stahl"
        Me.cmdQuamevexStahl.UseVisualStyleBackColor = True
        '
        'cmdRange
        '
        Me.cmdRange.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRange.ForeColor = System.Drawing.Color.Black
        Me.cmdRange.Location = New System.Drawing.Point(6, 153)
        Me.cmdRange.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdRange.Name = "cmdRange"
        Me.cmdRange.Size = New System.Drawing.Size(195, 44)
        Me.cmdRange.TabIndex = 34
        Me.cmdRange.Text = "Quamevex Bereich"
        Me.cmdRange.UseVisualStyleBackColor = True
        '
        'cmdQuamevexKopieren
        '
        Me.cmdQuamevexKopieren.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdQuamevexKopieren.ForeColor = System.Drawing.Color.Black
        Me.cmdQuamevexKopieren.Location = New System.Drawing.Point(213, 83)
        Me.cmdQuamevexKopieren.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdQuamevexKopieren.Name = "cmdQuamevexKopieren"
        Me.cmdQuamevexKopieren.Size = New System.Drawing.Size(195, 44)
        Me.cmdQuamevexKopieren.TabIndex = 33
        Me.cmdQuamevexKopieren.Text = "Quamevex Kopieren"
        Me.cmdQuamevexKopieren.UseVisualStyleBackColor = True
        '
        'cmdQuamevexAnAnlegen
        '
        Me.cmdQuamevexAnAnlegen.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdQuamevexAnAnlegen.ForeColor = System.Drawing.Color.Black
        Me.cmdQuamevexAnAnlegen.Location = New System.Drawing.Point(6, 13)
        Me.cmdQuamevexAnAnlegen.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdQuamevexAnAnlegen.Name = "cmdQuamevexAnAnlegen"
        Me.cmdQuamevexAnAnlegen.Size = New System.Drawing.Size(195, 44)
        Me.cmdQuamevexAnAnlegen.TabIndex = 10
        Me.cmdQuamevexAnAnlegen.Text = "Quamevex An anlegen"
        Me.cmdQuamevexAnAnlegen.UseVisualStyleBackColor = True
        '
        'cmdQuamevexAbAnlegen
        '
        Me.cmdQuamevexAbAnlegen.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdQuamevexAbAnlegen.ForeColor = System.Drawing.Color.Black
        Me.cmdQuamevexAbAnlegen.Location = New System.Drawing.Point(6, 83)
        Me.cmdQuamevexAbAnlegen.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdQuamevexAbAnlegen.Name = "cmdQuamevexAbAnlegen"
        Me.cmdQuamevexAbAnlegen.Size = New System.Drawing.Size(195, 44)
        Me.cmdQuamevexAbAnlegen.TabIndex = 11
        Me.cmdQuamevexAbAnlegen.Text = "Quamevex Ab anlegen"
        Me.cmdQuamevexAbAnlegen.UseVisualStyleBackColor = True
        '
        'cmdQuamevexMitte
        '
        Me.cmdQuamevexMitte.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdQuamevexMitte.ForeColor = System.Drawing.Color.Black
        Me.cmdQuamevexMitte.Location = New System.Drawing.Point(213, 13)
        Me.cmdQuamevexMitte.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdQuamevexMitte.Name = "cmdQuamevexMitte"
        Me.cmdQuamevexMitte.Size = New System.Drawing.Size(195, 44)
        Me.cmdQuamevexMitte.TabIndex = 32
        Me.cmdQuamevexMitte.Text = "Quamevex Mitte"
        Me.cmdQuamevexMitte.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 1
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.TableLayoutPanel15, 0, 4)
        Me.TableLayoutPanel7.Controls.Add(Me.TableLayoutPanel16, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.TableLayoutPanel17, 0, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.TableLayoutPanel18, 0, 2)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(6, 6)
        Me.TableLayoutPanel7.Margin = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 5
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 288.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 67.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 154.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 112.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(526, 698)
        Me.TableLayoutPanel7.TabIndex = 64
        '
        'TableLayoutPanel15
        '
        Me.TableLayoutPanel15.ColumnCount = 4
        Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel15.Controls.Add(Me.cmdUpdateTeil, 1, 1)
        Me.TableLayoutPanel15.Controls.Add(Me.cmdTeilDown, 2, 1)
        Me.TableLayoutPanel15.Controls.Add(Me.cmdTeilKopieren, 0, 1)
        Me.TableLayoutPanel15.Controls.Add(Me.cmdUpdateStahl, 1, 0)
        Me.TableLayoutPanel15.Controls.Add(Me.cmdTeilUp, 2, 0)
        Me.TableLayoutPanel15.Controls.Add(Me.cmdteilhinzufuegen, 0, 0)
        Me.TableLayoutPanel15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel15.Location = New System.Drawing.Point(0, 586)
        Me.TableLayoutPanel15.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel15.Name = "TableLayoutPanel15"
        Me.TableLayoutPanel15.RowCount = 2
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel15.Size = New System.Drawing.Size(526, 112)
        Me.TableLayoutPanel15.TabIndex = 0
        '
        'cmdUpdateTeil
        '
        Me.cmdUpdateTeil.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUpdateTeil.ForeColor = System.Drawing.Color.Black
        Me.cmdUpdateTeil.Location = New System.Drawing.Point(206, 62)
        Me.cmdUpdateTeil.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdUpdateTeil.Name = "cmdUpdateTeil"
        Me.cmdUpdateTeil.Size = New System.Drawing.Size(188, 44)
        Me.cmdUpdateTeil.TabIndex = 10
        Me.cmdUpdateTeil.Text = "Update Teil"
        Me.cmdUpdateTeil.UseVisualStyleBackColor = True
        '
        'cmdTeilDown
        '
        Me.cmdTeilDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTeilDown.Image = CType(resources.GetObject("cmdTeilDown.Image"), System.Drawing.Image)
        Me.cmdTeilDown.Location = New System.Drawing.Point(406, 62)
        Me.cmdTeilDown.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdTeilDown.Name = "cmdTeilDown"
        Me.cmdTeilDown.Size = New System.Drawing.Size(48, 44)
        Me.cmdTeilDown.TabIndex = 63
        Me.cmdTeilDown.UseVisualStyleBackColor = True
        '
        'cmdTeilKopieren
        '
        Me.cmdTeilKopieren.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTeilKopieren.ForeColor = System.Drawing.Color.Black
        Me.cmdTeilKopieren.Location = New System.Drawing.Point(6, 62)
        Me.cmdTeilKopieren.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdTeilKopieren.Name = "cmdTeilKopieren"
        Me.cmdTeilKopieren.Size = New System.Drawing.Size(188, 44)
        Me.cmdTeilKopieren.TabIndex = 7
        Me.cmdTeilKopieren.Text = "Teil kopieren"
        Me.cmdTeilKopieren.UseVisualStyleBackColor = True
        '
        'cmdUpdateStahl
        '
        Me.cmdUpdateStahl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUpdateStahl.ForeColor = System.Drawing.Color.Black
        Me.cmdUpdateStahl.Location = New System.Drawing.Point(206, 6)
        Me.cmdUpdateStahl.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdUpdateStahl.Name = "cmdUpdateStahl"
        Me.cmdUpdateStahl.Size = New System.Drawing.Size(188, 44)
        Me.cmdUpdateStahl.TabIndex = 9
        Me.cmdUpdateStahl.Text = "Update Stahl"
        Me.cmdUpdateStahl.UseVisualStyleBackColor = True
        '
        'cmdTeilUp
        '
        Me.cmdTeilUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTeilUp.Image = CType(resources.GetObject("cmdTeilUp.Image"), System.Drawing.Image)
        Me.cmdTeilUp.Location = New System.Drawing.Point(406, 6)
        Me.cmdTeilUp.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdTeilUp.Name = "cmdTeilUp"
        Me.cmdTeilUp.Size = New System.Drawing.Size(48, 44)
        Me.cmdTeilUp.TabIndex = 62
        Me.cmdTeilUp.UseVisualStyleBackColor = True
        '
        'cmdteilhinzufuegen
        '
        Me.cmdteilhinzufuegen.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdteilhinzufuegen.ForeColor = System.Drawing.Color.Black
        Me.cmdteilhinzufuegen.Location = New System.Drawing.Point(6, 6)
        Me.cmdteilhinzufuegen.Margin = New System.Windows.Forms.Padding(6)
        Me.cmdteilhinzufuegen.Name = "cmdteilhinzufuegen"
        Me.cmdteilhinzufuegen.Size = New System.Drawing.Size(188, 44)
        Me.cmdteilhinzufuegen.TabIndex = 6
        Me.cmdteilhinzufuegen.Text = "Teil hinzufügen"
        Me.cmdteilhinzufuegen.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel16
        '
        Me.TableLayoutPanel16.ColumnCount = 3
        Me.TableLayoutPanel16.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel16.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel16.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 162.0!))
        Me.TableLayoutPanel16.Controls.Add(Me.grpkapphöheab, 1, 2)
        Me.TableLayoutPanel16.Controls.Add(Me.grpkapphöhean, 0, 2)
        Me.TableLayoutPanel16.Controls.Add(Me.grpAnGehrung, 0, 0)
        Me.TableLayoutPanel16.Controls.Add(Me.grpZwischenwinkelAb, 1, 1)
        Me.TableLayoutPanel16.Controls.Add(Me.grpAbGehrung, 1, 0)
        Me.TableLayoutPanel16.Controls.Add(Me.grpZwischenwinkelAn, 0, 1)
        Me.TableLayoutPanel16.Controls.Add(Me.cmdWinkel_ID, 2, 0)
        Me.TableLayoutPanel16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel16.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel16.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel16.Name = "TableLayoutPanel16"
        Me.TableLayoutPanel16.RowCount = 3
        Me.TableLayoutPanel16.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel16.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel16.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel16.Size = New System.Drawing.Size(526, 288)
        Me.TableLayoutPanel16.TabIndex = 1
        '
        'grpkapphöheab
        '
        Me.grpkapphöheab.Controls.Add(Me.txtkappab)
        Me.grpkapphöheab.Location = New System.Drawing.Point(188, 198)
        Me.grpkapphöheab.Margin = New System.Windows.Forms.Padding(6)
        Me.grpkapphöheab.Name = "grpkapphöheab"
        Me.grpkapphöheab.Padding = New System.Windows.Forms.Padding(6)
        Me.grpkapphöheab.Size = New System.Drawing.Size(160, 84)
        Me.grpkapphöheab.TabIndex = 12
        Me.grpkapphöheab.TabStop = False
        Me.grpkapphöheab.Text = "KappHöhe"
        '
        'txtkappab
        '
        Me.txtkappab.Location = New System.Drawing.Point(12, 40)
        Me.txtkappab.Margin = New System.Windows.Forms.Padding(6)
        Me.txtkappab.Name = "txtkappab"
        Me.txtkappab.Size = New System.Drawing.Size(122, 31)
        Me.txtkappab.TabIndex = 41
        Me.txtkappab.Text = "0"
        '
        'grpkapphöhean
        '
        Me.grpkapphöhean.Controls.Add(Me.txtkappan)
        Me.grpkapphöhean.Location = New System.Drawing.Point(6, 198)
        Me.grpkapphöhean.Margin = New System.Windows.Forms.Padding(6)
        Me.grpkapphöhean.Name = "grpkapphöhean"
        Me.grpkapphöhean.Padding = New System.Windows.Forms.Padding(6)
        Me.grpkapphöhean.Size = New System.Drawing.Size(160, 84)
        Me.grpkapphöhean.TabIndex = 11
        Me.grpkapphöhean.TabStop = False
        Me.grpkapphöhean.Text = "KappHöhe"
        '
        'txtkappan
        '
        Me.txtkappan.Location = New System.Drawing.Point(12, 40)
        Me.txtkappan.Margin = New System.Windows.Forms.Padding(6)
        Me.txtkappan.Name = "txtkappan"
        Me.txtkappan.Size = New System.Drawing.Size(122, 31)
        Me.txtkappan.TabIndex = 32
        Me.txtkappan.Text = "0"
        '
        'grpAnGehrung
        '
        Me.grpAnGehrung.Controls.Add(Me.lstAnGehrung)
        Me.grpAnGehrung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpAnGehrung.Location = New System.Drawing.Point(6, 6)
        Me.grpAnGehrung.Margin = New System.Windows.Forms.Padding(6)
        Me.grpAnGehrung.Name = "grpAnGehrung"
        Me.grpAnGehrung.Padding = New System.Windows.Forms.Padding(6)
        Me.grpAnGehrung.Size = New System.Drawing.Size(170, 84)
        Me.grpAnGehrung.TabIndex = 1
        Me.grpAnGehrung.TabStop = False
        Me.grpAnGehrung.Text = "Angehrung"
        '
        'lstAnGehrung
        '
        Me.lstAnGehrung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstAnGehrung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstAnGehrung.FormattingEnabled = True
        Me.lstAnGehrung.Location = New System.Drawing.Point(6, 30)
        Me.lstAnGehrung.Margin = New System.Windows.Forms.Padding(0)
        Me.lstAnGehrung.Name = "lstAnGehrung"
        Me.lstAnGehrung.Size = New System.Drawing.Size(158, 33)
        Me.lstAnGehrung.TabIndex = 0
        '
        'grpZwischenwinkelAb
        '
        Me.grpZwischenwinkelAb.Controls.Add(Me.txtZwischenwinkelAb)
        Me.grpZwischenwinkelAb.Location = New System.Drawing.Point(188, 102)
        Me.grpZwischenwinkelAb.Margin = New System.Windows.Forms.Padding(6)
        Me.grpZwischenwinkelAb.Name = "grpZwischenwinkelAb"
        Me.grpZwischenwinkelAb.Padding = New System.Windows.Forms.Padding(6)
        Me.grpZwischenwinkelAb.Size = New System.Drawing.Size(160, 83)
        Me.grpZwischenwinkelAb.TabIndex = 17
        Me.grpZwischenwinkelAb.TabStop = False
        Me.grpZwischenwinkelAb.Text = "0°-90°"
        '
        'txtZwischenwinkelAb
        '
        Me.txtZwischenwinkelAb.Location = New System.Drawing.Point(12, 40)
        Me.txtZwischenwinkelAb.Margin = New System.Windows.Forms.Padding(6)
        Me.txtZwischenwinkelAb.Name = "txtZwischenwinkelAb"
        Me.txtZwischenwinkelAb.Size = New System.Drawing.Size(122, 31)
        Me.txtZwischenwinkelAb.TabIndex = 40
        Me.txtZwischenwinkelAb.Text = "0"
        '
        'grpAbGehrung
        '
        Me.grpAbGehrung.Controls.Add(Me.lstAbGehrung)
        Me.grpAbGehrung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpAbGehrung.Location = New System.Drawing.Point(188, 6)
        Me.grpAbGehrung.Margin = New System.Windows.Forms.Padding(6)
        Me.grpAbGehrung.Name = "grpAbGehrung"
        Me.grpAbGehrung.Padding = New System.Windows.Forms.Padding(6)
        Me.grpAbGehrung.Size = New System.Drawing.Size(170, 84)
        Me.grpAbGehrung.TabIndex = 2
        Me.grpAbGehrung.TabStop = False
        Me.grpAbGehrung.Text = "Abgehrung"
        '
        'lstAbGehrung
        '
        Me.lstAbGehrung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstAbGehrung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstAbGehrung.FormattingEnabled = True
        Me.lstAbGehrung.Location = New System.Drawing.Point(6, 30)
        Me.lstAbGehrung.Margin = New System.Windows.Forms.Padding(0)
        Me.lstAbGehrung.Name = "lstAbGehrung"
        Me.lstAbGehrung.Size = New System.Drawing.Size(158, 33)
        Me.lstAbGehrung.TabIndex = 0
        '
        'grpZwischenwinkelAn
        '
        Me.grpZwischenwinkelAn.Controls.Add(Me.txtZwischenwinkelAn)
        Me.grpZwischenwinkelAn.Location = New System.Drawing.Point(6, 102)
        Me.grpZwischenwinkelAn.Margin = New System.Windows.Forms.Padding(6)
        Me.grpZwischenwinkelAn.Name = "grpZwischenwinkelAn"
        Me.grpZwischenwinkelAn.Padding = New System.Windows.Forms.Padding(6)
        Me.grpZwischenwinkelAn.Size = New System.Drawing.Size(160, 83)
        Me.grpZwischenwinkelAn.TabIndex = 16
        Me.grpZwischenwinkelAn.TabStop = False
        Me.grpZwischenwinkelAn.Text = "0°-90°"
        '
        'txtZwischenwinkelAn
        '
        Me.txtZwischenwinkelAn.Location = New System.Drawing.Point(12, 40)
        Me.txtZwischenwinkelAn.Margin = New System.Windows.Forms.Padding(6)
        Me.txtZwischenwinkelAn.Name = "txtZwischenwinkelAn"
        Me.txtZwischenwinkelAn.Size = New System.Drawing.Size(122, 31)
        Me.txtZwischenwinkelAn.TabIndex = 31
        Me.txtZwischenwinkelAn.Text = "0"
        '
        'cmdWinkel_ID
        '
        Me.cmdWinkel_ID.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdWinkel_ID.ForeColor = System.Drawing.Color.Black
        Me.cmdWinkel_ID.Location = New System.Drawing.Point(370, 29)
        Me.cmdWinkel_ID.Margin = New System.Windows.Forms.Padding(6, 13, 6, 6)
        Me.cmdWinkel_ID.Name = "cmdWinkel_ID"
        Me.cmdWinkel_ID.Size = New System.Drawing.Size(150, 44)
        Me.cmdWinkel_ID.TabIndex = 42
        Me.cmdWinkel_ID.Text = "Winkel"
        Me.cmdWinkel_ID.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel17
        '
        Me.TableLayoutPanel17.ColumnCount = 2
        Me.TableLayoutPanel17.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel17.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel17.Controls.Add(Me.Label1, 1, 0)
        Me.TableLayoutPanel17.Controls.Add(Me.txtteilelaenge, 0, 0)
        Me.TableLayoutPanel17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel17.Location = New System.Drawing.Point(6, 294)
        Me.TableLayoutPanel17.Margin = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel17.Name = "TableLayoutPanel17"
        Me.TableLayoutPanel17.RowCount = 1
        Me.TableLayoutPanel17.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel17.Size = New System.Drawing.Size(514, 55)
        Me.TableLayoutPanel17.TabIndex = 44
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(263, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(245, 37)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Länge"
        '
        'txtteilelaenge
        '
        Me.txtteilelaenge.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtteilelaenge.Location = New System.Drawing.Point(6, 12)
        Me.txtteilelaenge.Margin = New System.Windows.Forms.Padding(6)
        Me.txtteilelaenge.Name = "txtteilelaenge"
        Me.txtteilelaenge.Size = New System.Drawing.Size(245, 31)
        Me.txtteilelaenge.TabIndex = 5
        Me.txtteilelaenge.Text = "0"
        '
        'TableLayoutPanel18
        '
        Me.TableLayoutPanel18.ColumnCount = 2
        Me.TableLayoutPanel18.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.18677!))
        Me.TableLayoutPanel18.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 63.81323!))
        Me.TableLayoutPanel18.Controls.Add(Me.TableLayoutPanel19, 1, 0)
        Me.TableLayoutPanel18.Controls.Add(Me.TableLayoutPanel20, 0, 0)
        Me.TableLayoutPanel18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel18.Location = New System.Drawing.Point(0, 355)
        Me.TableLayoutPanel18.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel18.Name = "TableLayoutPanel18"
        Me.TableLayoutPanel18.RowCount = 1
        Me.TableLayoutPanel18.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel18.Size = New System.Drawing.Size(526, 154)
        Me.TableLayoutPanel18.TabIndex = 45
        '
        'TableLayoutPanel19
        '
        Me.TableLayoutPanel19.ColumnCount = 2
        Me.TableLayoutPanel19.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel19.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel19.Controls.Add(Me.grpKorrTiefe, 0, 0)
        Me.TableLayoutPanel19.Controls.Add(Me.grpEinschubtiefe, 1, 1)
        Me.TableLayoutPanel19.Controls.Add(Me.grpStahllänge, 1, 0)
        Me.TableLayoutPanel19.Controls.Add(Me.grpStahlname, 0, 1)
        Me.TableLayoutPanel19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel19.Location = New System.Drawing.Point(190, 0)
        Me.TableLayoutPanel19.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel19.Name = "TableLayoutPanel19"
        Me.TableLayoutPanel19.RowCount = 2
        Me.TableLayoutPanel19.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel19.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel19.Size = New System.Drawing.Size(336, 154)
        Me.TableLayoutPanel19.TabIndex = 0
        '
        'grpKorrTiefe
        '
        Me.grpKorrTiefe.Controls.Add(Me.txtKorrTiefe)
        Me.grpKorrTiefe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpKorrTiefe.Location = New System.Drawing.Point(6, 6)
        Me.grpKorrTiefe.Margin = New System.Windows.Forms.Padding(6)
        Me.grpKorrTiefe.Name = "grpKorrTiefe"
        Me.grpKorrTiefe.Padding = New System.Windows.Forms.Padding(6, 0, 6, 6)
        Me.grpKorrTiefe.Size = New System.Drawing.Size(156, 65)
        Me.grpKorrTiefe.TabIndex = 2
        Me.grpKorrTiefe.TabStop = False
        Me.grpKorrTiefe.Text = "Korrektur Tiefe"
        '
        'txtKorrTiefe
        '
        Me.txtKorrTiefe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtKorrTiefe.Location = New System.Drawing.Point(6, 24)
        Me.txtKorrTiefe.Margin = New System.Windows.Forms.Padding(6)
        Me.txtKorrTiefe.Name = "txtKorrTiefe"
        Me.txtKorrTiefe.Size = New System.Drawing.Size(144, 31)
        Me.txtKorrTiefe.TabIndex = 45
        Me.txtKorrTiefe.Text = "0"
        '
        'grpEinschubtiefe
        '
        Me.grpEinschubtiefe.Controls.Add(Me.txtStahleinschubtiefe)
        Me.grpEinschubtiefe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpEinschubtiefe.Location = New System.Drawing.Point(174, 83)
        Me.grpEinschubtiefe.Margin = New System.Windows.Forms.Padding(6)
        Me.grpEinschubtiefe.Name = "grpEinschubtiefe"
        Me.grpEinschubtiefe.Padding = New System.Windows.Forms.Padding(6, 0, 6, 6)
        Me.grpEinschubtiefe.Size = New System.Drawing.Size(156, 65)
        Me.grpEinschubtiefe.TabIndex = 5
        Me.grpEinschubtiefe.TabStop = False
        Me.grpEinschubtiefe.Text = "Einschubtiefe"
        '
        'txtStahleinschubtiefe
        '
        Me.txtStahleinschubtiefe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtStahleinschubtiefe.Location = New System.Drawing.Point(6, 24)
        Me.txtStahleinschubtiefe.Margin = New System.Windows.Forms.Padding(6)
        Me.txtStahleinschubtiefe.Name = "txtStahleinschubtiefe"
        Me.txtStahleinschubtiefe.Size = New System.Drawing.Size(144, 31)
        Me.txtStahleinschubtiefe.TabIndex = 4
        Me.txtStahleinschubtiefe.Text = "0"
        '
        'grpStahllänge
        '
        Me.grpStahllänge.Controls.Add(Me.txtStahllaenge)
        Me.grpStahllänge.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpStahllänge.Location = New System.Drawing.Point(174, 6)
        Me.grpStahllänge.Margin = New System.Windows.Forms.Padding(6)
        Me.grpStahllänge.Name = "grpStahllänge"
        Me.grpStahllänge.Padding = New System.Windows.Forms.Padding(6, 0, 6, 6)
        Me.grpStahllänge.Size = New System.Drawing.Size(156, 65)
        Me.grpStahllänge.TabIndex = 4
        Me.grpStahllänge.TabStop = False
        Me.grpStahllänge.Text = "Stahllänge"
        '
        'txtStahllaenge
        '
        Me.txtStahllaenge.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtStahllaenge.Location = New System.Drawing.Point(6, 24)
        Me.txtStahllaenge.Margin = New System.Windows.Forms.Padding(6)
        Me.txtStahllaenge.Name = "txtStahllaenge"
        Me.txtStahllaenge.Size = New System.Drawing.Size(144, 31)
        Me.txtStahllaenge.TabIndex = 3
        Me.txtStahllaenge.Text = "0"
        '
        'grpStahlname
        '
        Me.grpStahlname.Controls.Add(Me.cmbStahlNr)
        Me.grpStahlname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpStahlname.Location = New System.Drawing.Point(6, 83)
        Me.grpStahlname.Margin = New System.Windows.Forms.Padding(6)
        Me.grpStahlname.Name = "grpStahlname"
        Me.grpStahlname.Padding = New System.Windows.Forms.Padding(6, 0, 6, 6)
        Me.grpStahlname.Size = New System.Drawing.Size(156, 65)
        Me.grpStahlname.TabIndex = 6
        Me.grpStahlname.TabStop = False
        Me.grpStahlname.Text = "Stahlname"
        '
        'cmbStahlNr
        '
        Me.cmbStahlNr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbStahlNr.FormattingEnabled = True
        Me.cmbStahlNr.Location = New System.Drawing.Point(6, 24)
        Me.cmbStahlNr.Margin = New System.Windows.Forms.Padding(6)
        Me.cmbStahlNr.Name = "cmbStahlNr"
        Me.cmbStahlNr.Size = New System.Drawing.Size(144, 33)
        Me.cmbStahlNr.TabIndex = 2
        Me.cmbStahlNr.Text = "0"
        '
        'TableLayoutPanel20
        '
        Me.TableLayoutPanel20.ColumnCount = 1
        Me.TableLayoutPanel20.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel20.Controls.Add(Me.optStahlManCalc, 0, 1)
        Me.TableLayoutPanel20.Controls.Add(Me.lstStahl, 0, 2)
        Me.TableLayoutPanel20.Controls.Add(Me.optStahlAutoCalc, 0, 0)
        Me.TableLayoutPanel20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel20.Location = New System.Drawing.Point(6, 6)
        Me.TableLayoutPanel20.Margin = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel20.Name = "TableLayoutPanel20"
        Me.TableLayoutPanel20.RowCount = 3
        Me.TableLayoutPanel20.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel20.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel20.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel20.Size = New System.Drawing.Size(178, 142)
        Me.TableLayoutPanel20.TabIndex = 1
        '
        'optStahlManCalc
        '
        Me.optStahlManCalc.AutoSize = True
        Me.optStahlManCalc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optStahlManCalc.ForeColor = System.Drawing.Color.Black
        Me.optStahlManCalc.Location = New System.Drawing.Point(6, 53)
        Me.optStahlManCalc.Margin = New System.Windows.Forms.Padding(6)
        Me.optStahlManCalc.Name = "optStahlManCalc"
        Me.optStahlManCalc.Size = New System.Drawing.Size(166, 35)
        Me.optStahlManCalc.TabIndex = 1
        Me.optStahlManCalc.Text = "Manuell"
        Me.optStahlManCalc.UseVisualStyleBackColor = True
        '
        'lstStahl
        '
        Me.lstStahl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstStahl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstStahl.FormattingEnabled = True
        Me.lstStahl.Items.AddRange(New Object() {"0 (ohne)", "1 (manuell)", "2 (auto)", "3 (extern)"})
        Me.lstStahl.Location = New System.Drawing.Point(6, 100)
        Me.lstStahl.Margin = New System.Windows.Forms.Padding(6)
        Me.lstStahl.Name = "lstStahl"
        Me.lstStahl.Size = New System.Drawing.Size(166, 33)
        Me.lstStahl.TabIndex = 7
        '
        'optStahlAutoCalc
        '
        Me.optStahlAutoCalc.AutoSize = True
        Me.optStahlAutoCalc.Checked = True
        Me.optStahlAutoCalc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optStahlAutoCalc.ForeColor = System.Drawing.Color.Black
        Me.optStahlAutoCalc.Location = New System.Drawing.Point(6, 6)
        Me.optStahlAutoCalc.Margin = New System.Windows.Forms.Padding(6)
        Me.optStahlAutoCalc.Name = "optStahlAutoCalc"
        Me.optStahlAutoCalc.Size = New System.Drawing.Size(166, 35)
        Me.optStahlAutoCalc.TabIndex = 0
        Me.optStahlAutoCalc.TabStop = True
        Me.optStahlAutoCalc.Text = "Auto"
        Me.optStahlAutoCalc.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.dgvBearbeitungen)
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox6.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox6.Size = New System.Drawing.Size(438, 1078)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Bearbeitungen"
        '
        'dgvBearbeitungen
        '
        Me.dgvBearbeitungen.AllowUserToAddRows = False
        Me.dgvBearbeitungen.AutoGenerateColumns = False
        Me.dgvBearbeitungen.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvBearbeitungen.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TeilIDDataGridViewTextBoxColumn, Me.QuamevexIDDataGridViewTextBoxColumn, Me.QuamevexNrDataGridViewTextBoxColumn, Me.XPosDataGridViewTextBoxColumn, Me.YPosDataGridViewTextBoxColumn, Me.ZPosDataGridViewTextBoxColumn, Me.Laenge})
        Me.dgvBearbeitungen.DataSource = Me.FKTeiledatenBearbeitungenBindingSource
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.DarkOrange
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvBearbeitungen.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgvBearbeitungen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvBearbeitungen.Location = New System.Drawing.Point(6, 30)
        Me.dgvBearbeitungen.Margin = New System.Windows.Forms.Padding(6)
        Me.dgvBearbeitungen.Name = "dgvBearbeitungen"
        Me.dgvBearbeitungen.RowHeadersWidth = 15
        Me.dgvBearbeitungen.Size = New System.Drawing.Size(426, 1042)
        Me.dgvBearbeitungen.TabIndex = 62
        '
        'TeilIDDataGridViewTextBoxColumn
        '
        Me.TeilIDDataGridViewTextBoxColumn.DataPropertyName = "TeilID"
        Me.TeilIDDataGridViewTextBoxColumn.HeaderText = "TeilID"
        Me.TeilIDDataGridViewTextBoxColumn.Name = "TeilIDDataGridViewTextBoxColumn"
        Me.TeilIDDataGridViewTextBoxColumn.Visible = False
        '
        'QuamevexIDDataGridViewTextBoxColumn
        '
        Me.QuamevexIDDataGridViewTextBoxColumn.DataPropertyName = "QuamevexID"
        Me.QuamevexIDDataGridViewTextBoxColumn.HeaderText = "QuamevexID"
        Me.QuamevexIDDataGridViewTextBoxColumn.Name = "QuamevexIDDataGridViewTextBoxColumn"
        Me.QuamevexIDDataGridViewTextBoxColumn.Visible = False
        '
        'QuamevexNrDataGridViewTextBoxColumn
        '
        Me.QuamevexNrDataGridViewTextBoxColumn.DataPropertyName = "QuamevexNr"
        Me.QuamevexNrDataGridViewTextBoxColumn.HeaderText = "QuamevexNr"
        Me.QuamevexNrDataGridViewTextBoxColumn.Name = "QuamevexNrDataGridViewTextBoxColumn"
        Me.QuamevexNrDataGridViewTextBoxColumn.Width = 45
        '
        'XPosDataGridViewTextBoxColumn
        '
        Me.XPosDataGridViewTextBoxColumn.DataPropertyName = "XPos"
        Me.XPosDataGridViewTextBoxColumn.HeaderText = "XPos"
        Me.XPosDataGridViewTextBoxColumn.Name = "XPosDataGridViewTextBoxColumn"
        Me.XPosDataGridViewTextBoxColumn.Width = 35
        '
        'YPosDataGridViewTextBoxColumn
        '
        Me.YPosDataGridViewTextBoxColumn.DataPropertyName = "YPos"
        Me.YPosDataGridViewTextBoxColumn.HeaderText = "YPos"
        Me.YPosDataGridViewTextBoxColumn.Name = "YPosDataGridViewTextBoxColumn"
        Me.YPosDataGridViewTextBoxColumn.Width = 35
        '
        'ZPosDataGridViewTextBoxColumn
        '
        Me.ZPosDataGridViewTextBoxColumn.DataPropertyName = "ZPos"
        Me.ZPosDataGridViewTextBoxColumn.HeaderText = "ZPos"
        Me.ZPosDataGridViewTextBoxColumn.Name = "ZPosDataGridViewTextBoxColumn"
        Me.ZPosDataGridViewTextBoxColumn.Width = 35
        '
        'Laenge
        '
        Me.Laenge.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Laenge.DataPropertyName = "Laenge"
        Me.Laenge.HeaderText = "Laenge"
        Me.Laenge.Name = "Laenge"
        '
        'TableLayoutPanel10
        '
        Me.TableLayoutPanel10.ColumnCount = 2
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 85.81489!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.18511!))
        Me.TableLayoutPanel10.Controls.Add(Me.grpDraw, 0, 0)
        Me.TableLayoutPanel10.Controls.Add(Me.panDraw, 1, 0)
        Me.TableLayoutPanel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel10.Location = New System.Drawing.Point(6, 1096)
        Me.TableLayoutPanel10.Margin = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
        Me.TableLayoutPanel10.RowCount = 1
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel10.Size = New System.Drawing.Size(1988, 188)
        Me.TableLayoutPanel10.TabIndex = 3
        '
        'grpDraw
        '
        Me.grpDraw.Controls.Add(Me.panZeichen)
        Me.grpDraw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpDraw.Location = New System.Drawing.Point(6, 6)
        Me.grpDraw.Margin = New System.Windows.Forms.Padding(6)
        Me.grpDraw.Name = "grpDraw"
        Me.grpDraw.Padding = New System.Windows.Forms.Padding(6)
        Me.grpDraw.Size = New System.Drawing.Size(1693, 176)
        Me.grpDraw.TabIndex = 1
        Me.grpDraw.TabStop = False
        '
        'panZeichen
        '
        Me.panZeichen.Controls.Add(Me.txtmouse)
        Me.panZeichen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panZeichen.Location = New System.Drawing.Point(6, 30)
        Me.panZeichen.Margin = New System.Windows.Forms.Padding(6)
        Me.panZeichen.Name = "panZeichen"
        Me.panZeichen.Size = New System.Drawing.Size(1681, 140)
        Me.panZeichen.TabIndex = 0
        '
        'txtmouse
        '
        Me.txtmouse.BackColor = System.Drawing.SystemColors.Control
        Me.txtmouse.Location = New System.Drawing.Point(388, 6)
        Me.txtmouse.Margin = New System.Windows.Forms.Padding(6)
        Me.txtmouse.Name = "txtmouse"
        Me.txtmouse.Size = New System.Drawing.Size(88, 31)
        Me.txtmouse.TabIndex = 0
        '
        'panDraw
        '
        Me.panDraw.AutoScroll = True
        Me.panDraw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panDraw.Location = New System.Drawing.Point(1711, 6)
        Me.panDraw.Margin = New System.Windows.Forms.Padding(6)
        Me.panDraw.Name = "panDraw"
        Me.panDraw.Size = New System.Drawing.Size(271, 176)
        Me.panDraw.TabIndex = 2
        '
        'GrafikElementeDataSet
        '
        Me.GrafikElementeDataSet.DataSetName = "GrafikElementeDataSet"
        Me.GrafikElementeDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'LayerBindingSource
        '
        Me.LayerBindingSource.DataMember = "Layer"
        Me.LayerBindingSource.DataSource = Me.GrafikElementeDataSet
        '
        'LinienBindingSource
        '
        Me.LinienBindingSource.DataMember = "Linien"
        Me.LinienBindingSource.DataSource = Me.GrafikElementeDataSet
        '
        'ProfilBindingSource
        '
        Me.ProfilBindingSource.DataMember = "Profil"
        Me.ProfilBindingSource.DataSource = Me.GrafikElementeDataSet
        '
        'DefaultValues
        '
        Me.DefaultValues.DataSetName = "DefaultValues"
        Me.DefaultValues.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'ZustaendigkeitBindingSource
        '
        Me.ZustaendigkeitBindingSource.DataMember = "Zustaendigkeit"
        Me.ZustaendigkeitBindingSource.DataSource = Me.DefaultValues
        '
        'DefaultErrorBindingSource
        '
        Me.DefaultErrorBindingSource.DataMember = "DefaultError"
        Me.DefaultErrorBindingSource.DataSource = Me.DefaultValues
        '
        'KategorieBindingSource
        '
        Me.KategorieBindingSource.DataMember = "Kategorie"
        Me.KategorieBindingSource.DataSource = Me.DefaultValues
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(2016, 1404)
        Me.Controls.Add(Me.chkdateinameprofilname)
        Me.Controls.Add(Me.GroupBoxSpecial2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Datensatzgenerator by Valnerel v2.0"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.FKTeiledatenBearbeitungenBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TeiledatenBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StabdatenBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BearbeitungenBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataSet2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StahldatenBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataSet31, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.NotizBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToDoBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxSpecial2.ResumeLayout(False)
        Me.TableLayoutPanel8.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.grpQuamevex.ResumeLayout(False)
        Me.TableLayoutPanel12.ResumeLayout(False)
        CType(Me.dgvStabdaten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel13.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.TableLayoutPanel14.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.dgvTeiledaten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        Me.grpAnfang.ResumeLayout(False)
        Me.grpAnfang.PerformLayout()
        Me.grpEnde.ResumeLayout(False)
        Me.grpEnde.PerformLayout()
        Me.grpFormel.ResumeLayout(False)
        Me.TableLayoutPanel9.ResumeLayout(False)
        Me.TableLayoutPanel9.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.grpXPos.ResumeLayout(False)
        Me.grpXPos.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel15.ResumeLayout(False)
        Me.TableLayoutPanel16.ResumeLayout(False)
        Me.grpkapphöheab.ResumeLayout(False)
        Me.grpkapphöheab.PerformLayout()
        Me.grpkapphöhean.ResumeLayout(False)
        Me.grpkapphöhean.PerformLayout()
        Me.grpAnGehrung.ResumeLayout(False)
        Me.grpZwischenwinkelAb.ResumeLayout(False)
        Me.grpZwischenwinkelAb.PerformLayout()
        Me.grpAbGehrung.ResumeLayout(False)
        Me.grpZwischenwinkelAn.ResumeLayout(False)
        Me.grpZwischenwinkelAn.PerformLayout()
        Me.TableLayoutPanel17.ResumeLayout(False)
        Me.TableLayoutPanel17.PerformLayout()
        Me.TableLayoutPanel18.ResumeLayout(False)
        Me.TableLayoutPanel19.ResumeLayout(False)
        Me.grpKorrTiefe.ResumeLayout(False)
        Me.grpKorrTiefe.PerformLayout()
        Me.grpEinschubtiefe.ResumeLayout(False)
        Me.grpEinschubtiefe.PerformLayout()
        Me.grpStahllänge.ResumeLayout(False)
        Me.grpStahllänge.PerformLayout()
        Me.grpStahlname.ResumeLayout(False)
        Me.TableLayoutPanel20.ResumeLayout(False)
        Me.TableLayoutPanel20.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.dgvBearbeitungen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel10.ResumeLayout(False)
        Me.grpDraw.ResumeLayout(False)
        Me.panZeichen.ResumeLayout(False)
        Me.panZeichen.PerformLayout()
        CType(Me.GrafikElementeDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayerBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LinienBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProfilBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DefaultValues, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ZustaendigkeitBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DefaultErrorBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KategorieBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
