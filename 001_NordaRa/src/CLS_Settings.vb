' Holds the part's configuration as named string values, with a default coded in each property
' getter. On first access the values are read lazily from the XML file at Datei into _Werte. A
' getter then converts the stored text to its type, or uses the default when the name is absent.
' Each setter stores the text and at once rewrites the whole file through Speichern, so the file
' holds only names loaded from it or set since. AppPfad builds the path defaults under the
' application directory.
Imports System.Drawing.Drawing2D

''' <summary>
''' Settings of the SYRINEX part. Each value has its default here; a value stored in the settings file
''' (appPath\System\NordaRa.Settings.xml, one element Setting with attribute Name a value) replaces it.
''' Setting a property saves the file.
''' </summary>
Public Class CLS_Settings
    ''' <summary>
    ''' Nothing means not loaded yet; Wert and Setze call Laden on first use. Keys compare
    ''' case-sensitively, so a file entry must match the property's name exactly.
    ''' </summary>
    Private _Werte As Dictionary(Of String, String)
    Private _Datei As String

    ''' <summary>Settings file; set before the first read to use another file.</summary>
    Public Property Datei() As String
        Get
            ' The default path is fixed on first read, so a later change of cApp.appPath doesn't
            ' move the settings file. The path defaults of the getters below differ: AppPfad
            ' resolves them on every read.
            If _Datei Is Nothing Then _Datei = AppPfad("System\NordaRa.Settings.xml")
            Return _Datei
        End Get
        Set(ByVal value As String)
            _Datei = value
            ' Clearing the loaded values makes the next access read the new file; values set
            ' before are not carried over to it.
            _Werte = Nothing
        End Set
    End Property

    Private Shared Function AppPfad(ByVal Unterpfad As String) As String
        ' Application.StartupPath is the folder of the executable that started the process, so
        ' under a host that loads the part the base is the host's folder unless cApp.appPath is
        ' set.
        Dim Basis As String = Application.StartupPath
        ' cApp.appPath wins when it is set and not empty; e.g. appPath D:\Maschine with
        ' "Etiketten" gives D:\Maschine\Etiketten.
        If cApp IsNot Nothing AndAlso cApp.appPath <> "" Then Basis = cApp.appPath
        Return IO.Path.Combine(Basis, Unterpfad)
    End Function

    ''' <summary>
    ''' Every getter goes through here, and the getter converts the Vorgabe text as well, so a
    ''' default must be valid text for that getter's conversion.
    ''' </summary>
    Private Function Wert(ByVal Name As String, ByVal Vorgabe As String) As String
        If _Werte Is Nothing Then Laden()
        ' Any stored entry wins, whatever its text; the default applies only when the name is
        ' absent, and it is not written to the file.
        If _Werte.ContainsKey(Name) Then Return _Werte(Name)
        Return Vorgabe
    End Function

    Private Sub Setze(ByVal Name As String, ByVal Value As String)
        ' Setting a property before any read loads the file first, so the save keeps the entries
        ' already stored.
        If _Werte Is Nothing Then Laden()
        ' Adding or replacing the entry and saving at once means each property assignment rewrites
        ' the whole file; setting ten properties writes it ten times.
        _Werte(Name) = Value
        Speichern()
    End Sub

    Public Sub Laden()
        ' A fresh dictionary replaces the old one before the file check, so reloading after the
        ' file was deleted falls back to all defaults.
        _Werte = New Dictionary(Of String, String)
        ' A missing file is not an error: _Werte stays empty and every getter returns its default.
        If Not IO.File.Exists(Datei) Then Exit Sub
        Dim Doc As New Xml.XmlDocument
        ' A malformed file throws XmlException here with _Werte already empty. Later reads then
        ' don't retry and return defaults, and the next Setze overwrites the file with only its
        ' own entry.
        Doc.Load(Datei)
        ' Only Setting elements directly under a root named Settings count; any other layout loads
        ' nothing. A repeated Name keeps the last value, and a Setting without a Name attribute
        ' throws, because Attributes returns Nothing for it.
        For Each Node As Xml.XmlNode In Doc.SelectNodes("/Settings/Setting")
            _Werte(Node.Attributes("Name").Value) = Node.InnerText
        Next
    End Sub

    Public Sub Speichern()
        Dim Doc As New Xml.XmlDocument
        ' The file is rebuilt from _Werte alone. Loaded names that no property uses are kept, but
        ' comments and other markup of the old file are not.
        Dim Root As Xml.XmlElement = Doc.AppendChild(Doc.CreateElement("Settings"))
        For Each Eintrag As KeyValuePair(Of String, String) In _Werte
            Dim Node As Xml.XmlElement = Root.AppendChild(Doc.CreateElement("Setting"))
            Node.SetAttribute("Name", Eintrag.Key)
            ' InnerText escapes the value, so characters like < and & come back unchanged through
            ' Laden.
            Node.InnerText = Eintrag.Value
        Next
        ' XmlDocument.Save doesn't create folders; if the target directory is missing the save
        ' throws, while the new value stays in _Werte.
        Doc.Save(Datei)
    End Sub

    Public Property ADS_NetID() As String
        Get
            ' Default is six dot-separated numbers, the form of an ADS Net ID;
            ' CLS_Printserver.adsconnect passes it with ADS_Port to CLS_Ads.
            Return Wert("ADS_NetID", "127.0.0.1.1.1")
        End Get
        Set(ByVal value As String)
            Setze("ADS_NetID", value)
        End Set
    End Property

    Public Property ADS_Port() As Integer
        Get
            ' Integer settings are stored by CStr and read back with CInt. CInt converts with the
            ' current culture and rounds a fractional value to the nearest integer, halves to
            ' even; text that is no number throws InvalidCastException.
            Return CInt(Wert("ADS_Port", CStr(801)))
        End Get
        Set(ByVal value As Integer)
            ' E.g. ADS_Port = 851 stores "851" and saves the file; the next read gives 851.
            Setze("ADS_Port", CStr(value))
        End Set
    End Property

    Public Property BeladeBildHeight() As Integer
        Get
            ' Height and width are independent entries; the defaults give an 800×600 size.
            Return CInt(Wert("BeladeBildHeight", CStr(600)))
        End Get
        Set(ByVal value As Integer)
            Setze("BeladeBildHeight", CStr(value))
        End Set
    End Property

    Public Property BeladeBildWidth() As Integer
        Get
            Return CInt(Wert("BeladeBildWidth", CStr(800)))
        End Get
        Set(ByVal value As Integer)
            Setze("BeladeBildWidth", CStr(value))
        End Set
    End Property

    Public Property CNC_WBFile_FormatString() As String
        Get
            ' String.Format with "{0}{1}" joins its two arguments with nothing between, e.g. "WB"
            ' and 12 give "WB12".
            Return Wert("CNC_WBFile_FormatString", "{0}{1}")
        End Get
        Set(ByVal value As String)
            Setze("CNC_WBFile_FormatString", value)
        End Set
    End Property

    Public Property CNC_WBFile_Starttag() As String
        Get
            ' Default WB, the same text as QUAMEVEX_WB's default, but the two are separate
            ' entries.
            Return Wert("CNC_WBFile_Starttag", "WB")
        End Get
        Set(ByVal value As String)
            Setze("CNC_WBFile_Starttag", value)
        End Set
    End Property

    Public Property DataServerBackupHaltedauer() As Integer
        Get
            Return CInt(Wert("DataServerBackupHaltedauer", CStr(30)))
        End Get
        Set(ByVal value As Integer)
            Setze("DataServerBackupHaltedauer", CStr(value))
        End Set
    End Property

    Public Property DataServerBackupPath() As String
        Get
            ' AppPfad runs on each read, so an unset path follows the current appPath.
            Return Wert("DataServerBackupPath", AppPfad("DataServer\Backup"))
        End Get
        Set(ByVal value As String)
            ' A path set here is stored as typed without AppPfad, so a relative path stays
            ' relative.
            Setze("DataServerBackupPath", value)
        End Set
    End Property

    Public Property DataServerExtensionET() As String
        Get
            ' The extension defaults carry no leading dot.
            Return Wert("DataServerExtensionET", "ET")
        End Get
        Set(ByVal value As String)
            Setze("DataServerExtensionET", value)
        End Set
    End Property

    Public Property DataServerExtensionTX() As String
        Get
            Return Wert("DataServerExtensionTX", "TX")
        End Get
        Set(ByVal value As String)
            Setze("DataServerExtensionTX", value)
        End Set
    End Property

    Public Property DataServerExtensionXML() As String
        Get
            Return Wert("DataServerExtensionXML", "XML")
        End Get
        Set(ByVal value As String)
            Setze("DataServerExtensionXML", value)
        End Set
    End Property

    Public Property DataServerLoadTX() As Boolean
        Get
            ' Booleans are stored as "True" or "False". CBool accepts those in any case, and also
            ' number text, where 0 is False and any other number True; other text throws
            ' InvalidCastException.
            Return CBool(Wert("DataServerLoadTX", CStr(True)))
        End Get
        Set(ByVal value As Boolean)
            Setze("DataServerLoadTX", CStr(value))
        End Set
    End Property

    Public Property DataServerLoadXML() As Boolean
        Get
            ' The three DataServer switches LoadTX, LoadXML and SetzeFreigabe all default to True.
            Return CBool(Wert("DataServerLoadXML", CStr(True)))
        End Get
        Set(ByVal value As Boolean)
            Setze("DataServerLoadXML", CStr(value))
        End Set
    End Property

    Public Property DataServerPath() As String
        Get
            ' The backup path default is a subfolder of this default. Once DataServerPath is set
            ' elsewhere, the backup default still stays under the application path.
            Return Wert("DataServerPath", AppPfad("DataServer"))
        End Get
        Set(ByVal value As String)
            Setze("DataServerPath", value)
        End Set
    End Property

    Public Property DataServerSetzeFreigabe() As Boolean
        Get
            Return CBool(Wert("DataServerSetzeFreigabe", CStr(True)))
        End Get
        Set(ByVal value As Boolean)
            Setze("DataServerSetzeFreigabe", CStr(value))
        End Set
    End Property

    Public Property DruckerNetIP() As String
        Get
            ' Default is the loopback address, so in network self-print mode CLS_Printserver sends
            ' to the local machine until this is set.
            Return Wert("DruckerNetIP", "127.0.0.1")
        End Get
        Set(ByVal value As String)
            Setze("DruckerNetIP", value)
        End Set
    End Property

    Public Property DruckerNetLastTestFile() As String
        Get
            Return Wert("DruckerNetLastTestFile", "")
        End Get
        Set(ByVal value As String)
            Setze("DruckerNetLastTestFile", value)
        End Set
    End Property

    Public Property DruckerNetSizeX() As Integer
        Get
            ' Width and height of the frame EttikettNachdrucken draws before a label when
            ' NaechstesEttiketMitRahmen is set.
            Return CInt(Wert("DruckerNetSizeX", CStr(400)))
        End Get
        Set(ByVal value As Integer)
            Setze("DruckerNetSizeX", CStr(value))
        End Set
    End Property

    Public Property DruckerNetSizeY() As Integer
        Get
            Return CInt(Wert("DruckerNetSizeY", CStr(200)))
        End Get
        Set(ByVal value As Integer)
            Setze("DruckerNetSizeY", CStr(value))
        End Set
    End Property

    Public Property DruckerTypIntermec() As Boolean
        Get
            ' DruckerTypIntermec and DruckerTypZebra are separate entries with defaults True and
            ' False; setting one does not change the other.
            Return CBool(Wert("DruckerTypIntermec", CStr(True)))
        End Get
        Set(ByVal value As Boolean)
            Setze("DruckerTypIntermec", CStr(value))
        End Set
    End Property

    Public Property DruckerTypIntermecSelbstDruckenNetzwerk() As Boolean
        Get
            ' Default False: CLS_Printserver then writes each label as a .prn file under
            ' PC_Printserver_Pfad instead of queueing it for the network printer.
            Return CBool(Wert("DruckerTypIntermecSelbstDruckenNetzwerk", CStr(False)))
        End Get
        Set(ByVal value As Boolean)
            Setze("DruckerTypIntermecSelbstDruckenNetzwerk", CStr(value))
        End Set
    End Property

    Public Property DruckerTypZebra() As Boolean
        Get
            Return CBool(Wert("DruckerTypZebra", CStr(False)))
        End Get
        Set(ByVal value As Boolean)
            Setze("DruckerTypZebra", CStr(value))
        End Set
    End Property

    Public Property Drucker_EinfahrEtikettIntermec() As String
        Get
            ' The label template defaults are bare file names with no directory.
            Return Wert("Drucker_EinfahrEtikettIntermec", "EinfahrEtikettIntermec.txt")
        End Get
        Set(ByVal value As String)
            Setze("Drucker_EinfahrEtikettIntermec", value)
        End Set
    End Property

    Public Property Drucker_EinfahrEtikettZebra() As String
        Get
            Return Wert("Drucker_EinfahrEtikettZebra", "EinfahrEtikettZebra.txt")
        End Get
        Set(ByVal value As String)
            Setze("Drucker_EinfahrEtikettZebra", value)
        End Set
    End Property

    Public Property Drucker_ResteEtikettIntermec() As String
        Get
            Return Wert("Drucker_ResteEtikettIntermec", "ResteEtikettIntermec.txt")
        End Get
        Set(ByVal value As String)
            Setze("Drucker_ResteEtikettIntermec", value)
        End Set
    End Property

    Public Property Drucker_ResteEtikettZebra() As String
        Get
            Return Wert("Drucker_ResteEtikettZebra", "ResteEtikettZebra.txt")
        End Get
        Set(ByVal value As String)
            Setze("Drucker_ResteEtikettZebra", value)
        End Set
    End Property

    Public Property Drucker_SelbstdruckEtikettIntermec() As String
        Get
            Return Wert("Drucker_SelbstdruckEtikettIntermec", "SelbstdruckEtikettIntermec.txt")
        End Get
        Set(ByVal value As String)
            Setze("Drucker_SelbstdruckEtikettIntermec", value)
        End Set
    End Property

    Public Property Drucker_SelbstdruckIntermecEnable() As Boolean
        Get
            ' Separate from DruckerTypIntermecSelbstDruckenNetzwerk, which is the switch
            ' CLS_Printserver reads to choose queue or file.
            Return CBool(Wert("Drucker_SelbstdruckIntermecEnable", CStr(False)))
        End Get
        Set(ByVal value As Boolean)
            Setze("Drucker_SelbstdruckIntermecEnable", CStr(value))
        End Set
    End Property

    Public Property EnableAddTeileNummerZuBarcode() As Boolean
        Get
            ' These feature switches default to False, so each is off until the file sets it.
            Return CBool(Wert("EnableAddTeileNummerZuBarcode", CStr(False)))
        End Get
        Set(ByVal value As Boolean)
            Setze("EnableAddTeileNummerZuBarcode", CStr(value))
        End Set
    End Property

    Public Property EnableVSaege() As Boolean
        Get
            Return CBool(Wert("EnableVSaege", CStr(False)))
        End Get
        Set(ByVal value As Boolean)
            Setze("EnableVSaege", CStr(value))
        End Set
    End Property

    Public Property MaximalLaengeAustransport() As Double
        Get
            ' Doubles are parsed and written with the invariant culture, so the file uses a dot as
            ' decimal separator, e.g. 1250.5, whatever the machine culture. A comma counts as a
            ' group separator, so "1250,5" reads as 12505.
            Return Double.Parse(Wert("MaximalLaengeAustransport", "1000"), Globalization.CultureInfo.InvariantCulture)
        End Get
        Set(ByVal value As Double)
            Setze("MaximalLaengeAustransport", value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Set
    End Property

    Public Property PC_Printserver_Pfad() As String
        Get
            ' Folder that CLS_Printserver creates if needed and writes the .prn label files to;
            ' default Etiketten under the application path.
            Return Wert("PC_Printserver_Pfad", AppPfad("Etiketten"))
        End Get
        Set(ByVal value As String)
            Setze("PC_Printserver_Pfad", value)
        End Set
    End Property

    Public Property PC_Printserver_Smoothingmode() As SmoothingMode
        Get
            ' Stored by enum name, e.g. "HighQuality". Enum.Parse is case-sensitive here, also
            ' accepts the numeric value as text, and throws ArgumentException on an unknown name.
            Return CType([Enum].Parse(GetType(SmoothingMode), Wert("PC_Printserver_Smoothingmode", SmoothingMode.AntiAlias.ToString)), SmoothingMode)
        End Get
        Set(ByVal value As SmoothingMode)
            Setze("PC_Printserver_Smoothingmode", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' The keys are spelled Printverser, unlike PC_Printserver_Pfad, and file entries must use that
    ''' spelling as written.
    ''' </summary>
    Public Property PC_Printverser_X1() As Integer
        Get
            ' The X1/Y1/X2/Y2 defaults 0,0 and 400,200 equal the DruckerNetSize defaults, but they
            ' are separate entries; changing one pair does not change the other.
            Return CInt(Wert("PC_Printverser_X1", CStr(0)))
        End Get
        Set(ByVal value As Integer)
            Setze("PC_Printverser_X1", CStr(value))
        End Set
    End Property

    Public Property PC_Printverser_X2() As Integer
        Get
            Return CInt(Wert("PC_Printverser_X2", CStr(400)))
        End Get
        Set(ByVal value As Integer)
            Setze("PC_Printverser_X2", CStr(value))
        End Set
    End Property

    Public Property PC_Printverser_Y1() As Integer
        Get
            Return CInt(Wert("PC_Printverser_Y1", CStr(0)))
        End Get
        Set(ByVal value As Integer)
            Setze("PC_Printverser_Y1", CStr(value))
        End Set
    End Property

    Public Property PC_Printverser_Y2() As Integer
        Get
            Return CInt(Wert("PC_Printverser_Y2", CStr(200)))
        End Get
        Set(ByVal value As Integer)
            Setze("PC_Printverser_Y2", CStr(value))
        End Set
    End Property

    Public Property Path_Profil() As String
        Get
            Return Wert("Path_Profil", AppPfad("Profil\Profildatenbank.mdb"))
        End Get
        Set(ByVal value As String)
            Setze("Path_Profil", value)
        End Set
    End Property

    Public Property Path_Prog() As String
        Get
            ' Program database holding table Druckdaten. CLS_Printserver copies this path into
            ' progMdbPath when it is created, so a change here reaches only instances made
            ' afterwards.
            Return Wert("Path_Prog", AppPfad("System\prog.mdb"))
        End Get
        Set(ByVal value As String)
            Setze("Path_Prog", value)
        End Set
    End Property

    Public Property QUAMEVEX_Anf_Barcode() As String
        Get
            ' Each QUAMEVEX_Anf_ default is a dot plus the part of the name after Anf_, e.g.
            ' QUAMEVEX_Anf_StabNr gives ".StabNr".
            Return Wert("QUAMEVEX_Anf_Barcode", ".Barcode")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_Anf_Barcode", value)
        End Set
    End Property

    Public Property QUAMEVEX_Anf_FehlerBo() As String
        Get
            Return Wert("QUAMEVEX_Anf_FehlerBo", ".FehlerBo")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_Anf_FehlerBo", value)
        End Set
    End Property

    Public Property QUAMEVEX_Anf_FehlerS() As String
        Get
            Return Wert("QUAMEVEX_Anf_FehlerS", ".FehlerS")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_Anf_FehlerS", value)
        End Set
    End Property

    Public Property QUAMEVEX_Anf_Losname() As String
        Get
            Return Wert("QUAMEVEX_Anf_Losname", ".Losname")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_Anf_Losname", value)
        End Set
    End Property

    Public Property QUAMEVEX_Anf_StabNr() As String
        Get
            Return Wert("QUAMEVEX_Anf_StabNr", ".StabNr")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_Anf_StabNr", value)
        End Set
    End Property

    Public Property QUAMEVEX_Anf_Stablaenge() As String
        Get
            Return Wert("QUAMEVEX_Anf_Stablaenge", ".Stablaenge")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_Anf_Stablaenge", value)
        End Set
    End Property

    Public Property QUAMEVEX_Anf_TeileNr() As String
        Get
            Return Wert("QUAMEVEX_Anf_TeileNr", ".TeileNr")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_Anf_TeileNr", value)
        End Set
    End Property

    Public Property QUAMEVEX_Anf_Trigger() As String
        Get
            Return Wert("QUAMEVEX_Anf_Trigger", ".Trigger")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_Anf_Trigger", value)
        End Set
    End Property

    Public Property QUAMEVEX_AnzahlBearbeitungen() As String
        Get
            ' From here to QUAMEVEX_TD_istRest, and from QUAMEVEX_WB to QUAMEVEX_WB_ZPos, each
            ' default is the property name without the QUAMEVEX_ prefix. The file therefore needs
            ' an entry only where a name differs.
            Return Wert("QUAMEVEX_AnzahlBearbeitungen", "AnzahlBearbeitungen")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_AnzahlBearbeitungen", value)
        End Set
    End Property

    Public Property QUAMEVEX_AnzahlReste() As String
        Get
            Return Wert("QUAMEVEX_AnzahlReste", "AnzahlReste")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_AnzahlReste", value)
        End Set
    End Property

    Public Property QUAMEVEX_AnzahlTeile() As String
        Get
            Return Wert("QUAMEVEX_AnzahlTeile", "AnzahlTeile")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_AnzahlTeile", value)
        End Set
    End Property

    Public Property QUAMEVEX_AnzahlTeileInProgMDB() As String
        Get
            Return Wert("QUAMEVEX_AnzahlTeileInProgMDB", "AnzahlTeileInProgMDB")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_AnzahlTeileInProgMDB", value)
        End Set
    End Property

    Public Property QUAMEVEX_P() As String
        Get
            Return Wert("QUAMEVEX_P", "P")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_Anschnitt() As String
        Get
            Return Wert("QUAMEVEX_P_Anschnitt", "P_Anschnitt")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_Anschnitt", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_Bezeichnung() As String
        Get
            Return Wert("QUAMEVEX_P_Bezeichnung", "P_Bezeichnung")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_Bezeichnung", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_Breite() As String
        Get
            Return Wert("QUAMEVEX_P_Breite", "P_Breite")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_Breite", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_Farbe() As String
        Get
            Return Wert("QUAMEVEX_P_Farbe", "P_Farbe")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_Farbe", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_GrenzeRest() As String
        Get
            Return Wert("QUAMEVEX_P_GrenzeRest", "P_GrenzeRest")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_GrenzeRest", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_Hersteller() As String
        Get
            Return Wert("QUAMEVEX_P_Hersteller", "P_Hersteller")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_Hersteller", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_Hoehe() As String
        Get
            Return Wert("QUAMEVEX_P_Hoehe", "P_Hoehe")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_Hoehe", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_Kopf() As String
        Get
            Return Wert("QUAMEVEX_P_Kopf", "P_Kopf")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_Kopf", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_Mindestrest() As String
        Get
            Return Wert("QUAMEVEX_P_Mindestrest", "P_Mindestrest")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_Mindestrest", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_Name() As String
        Get
            Return Wert("QUAMEVEX_P_Name", "P_Name")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_Name", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_Profilauflage() As String
        Get
            Return Wert("QUAMEVEX_P_Profilauflage", "P_Profilauflage")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_Profilauflage", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_Rohlaenge() As String
        Get
            Return Wert("QUAMEVEX_P_Rohlaenge", "P_Rohlaenge")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_Rohlaenge", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_Zuschnittoffset() As String
        Get
            Return Wert("QUAMEVEX_P_Zuschnittoffset", "P_Zuschnittoffset")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_Zuschnittoffset", value)
        End Set
    End Property

    Public Property QUAMEVEX_P_Zwischenschnitt() As String
        Get
            Return Wert("QUAMEVEX_P_Zwischenschnitt", "P_Zwischenschnitt")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_P_Zwischenschnitt", value)
        End Set
    End Property

    Public Property QUAMEVEX_R() As String
        Get
            Return Wert("QUAMEVEX_R", "R")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_R", value)
        End Set
    End Property

    Public Property QUAMEVEX_StabLaengeIst() As String
        Get
            Return Wert("QUAMEVEX_StabLaengeIst", "StabLaengeIst")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_StabLaengeIst", value)
        End Set
    End Property

    Public Property QUAMEVEX_StabLaengeMin() As String
        Get
            Return Wert("QUAMEVEX_StabLaengeMin", "StabLaengeMin")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_StabLaengeMin", value)
        End Set
    End Property

    Public Property QUAMEVEX_StabLaengeSoll() As String
        Get
            Return Wert("QUAMEVEX_StabLaengeSoll", "StabLaengeSoll")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_StabLaengeSoll", value)
        End Set
    End Property

    Public Property QUAMEVEX_StabNr() As String
        Get
            Return Wert("QUAMEVEX_StabNr", "StabNr")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_StabNr", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD() As String
        Get
            Return Wert("QUAMEVEX_TD", "TD")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_Abschnitt() As String
        Get
            Return Wert("QUAMEVEX_TD_Abschnitt", "TD_Abschnitt")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_Abschnitt", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_Anschnitt() As String
        Get
            Return Wert("QUAMEVEX_TD_Anschnitt", "TD_Anschnitt")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_Anschnitt", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_B() As String
        Get
            Return Wert("QUAMEVEX_TD_B", "TD_B")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_B", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_Barcode() As String
        Get
            Return Wert("QUAMEVEX_TD_Barcode", "TD_Barcode")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_Barcode", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_Bezeichnung() As String
        Get
            Return Wert("QUAMEVEX_TD_Bezeichnung", "TD_Bezeichnung")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_Bezeichnung", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_Kommentar() As String
        Get
            Return Wert("QUAMEVEX_TD_Kommentar", "TD_Kommentar")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_Kommentar", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_Kommision() As String
        Get
            Return Wert("QUAMEVEX_TD_Kommision", "TD_Kommision")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_Kommision", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_L() As String
        Get
            Return Wert("QUAMEVEX_TD_L", "TD_L")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_L", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_Losname() As String
        Get
            Return Wert("QUAMEVEX_TD_Losname", "TD_Losname")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_Losname", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_Position() As String
        Get
            Return Wert("QUAMEVEX_TD_Position", "TD_Position")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_Position", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_QUAMEVEX() As String
        Get
            Return Wert("QUAMEVEX_TD_QUAMEVEX", "TD_QUAMEVEX")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_QUAMEVEX", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_R() As String
        Get
            Return Wert("QUAMEVEX_TD_R", "TD_R")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_R", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_StabNr() As String
        Get
            Return Wert("QUAMEVEX_TD_StabNr", "TD_StabNr")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_StabNr", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_Stahlanwahl() As String
        Get
            Return Wert("QUAMEVEX_TD_Stahlanwahl", "TD_Stahlanwahl")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_Stahlanwahl", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_Stahlanzeige() As String
        Get
            Return Wert("QUAMEVEX_TD_Stahlanzeige", "TD_Stahlanzeige")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_Stahlanzeige", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_T() As String
        Get
            Return Wert("QUAMEVEX_TD_T", "TD_T")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_T", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_TeileLaenge() As String
        Get
            Return Wert("QUAMEVEX_TD_TeileLaenge", "TD_TeileLaenge")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_TeileLaenge", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_TeileNr() As String
        Get
            Return Wert("QUAMEVEX_TD_TeileNr", "TD_TeileNr")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_TeileNr", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_WBNr() As String
        Get
            Return Wert("QUAMEVEX_TD_WBNr", "TD_WBNr")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_WBNr", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_WBPos() As String
        Get
            Return Wert("QUAMEVEX_TD_WBPos", "TD_WBPos")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_WBPos", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_X() As String
        Get
            Return Wert("QUAMEVEX_TD_X", "TD_X")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_X", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_Y() As String
        Get
            Return Wert("QUAMEVEX_TD_Y", "TD_Y")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_Y", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_Z() As String
        Get
            Return Wert("QUAMEVEX_TD_Z", "TD_Z")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_Z", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_istAbfall() As String
        Get
            Return Wert("QUAMEVEX_TD_istAbfall", "TD_istAbfall")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_istAbfall", value)
        End Set
    End Property

    Public Property QUAMEVEX_TD_istRest() As String
        Get
            Return Wert("QUAMEVEX_TD_istRest", "TD_istRest")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TD_istRest", value)
        End Set
    End Property

    Public Property QUAMEVEX_TestStruktur() As String
        Get
            ' Unlike the names around them, these two defaults are dotted paths rather than the
            ' key without its prefix.
            Return Wert("QUAMEVEX_TestStruktur", "MAIN.QuamevexStab")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TestStruktur", value)
        End Set
    End Property

    Public Property QUAMEVEX_TestStruktur2() As String
        Get
            Return Wert("QUAMEVEX_TestStruktur2", "MAIN.QuamevexTeil")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_TestStruktur2", value)
        End Set
    End Property

    Public Property QUAMEVEX_WB() As String
        Get
            Return Wert("QUAMEVEX_WB", "WB")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_WB", value)
        End Set
    End Property

    Public Property QUAMEVEX_WB_Bezeichnung() As String
        Get
            Return Wert("QUAMEVEX_WB_Bezeichnung", "WB_Bezeichnung")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_WB_Bezeichnung", value)
        End Set
    End Property

    Public Property QUAMEVEX_WB_QuamevexLaenge() As String
        Get
            Return Wert("QUAMEVEX_WB_QuamevexLaenge", "WB_QuamevexLaenge")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_WB_QuamevexLaenge", value)
        End Set
    End Property

    Public Property QUAMEVEX_WB_Upr() As String
        Get
            Return Wert("QUAMEVEX_WB_Upr", "WB_Upr")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_WB_Upr", value)
        End Set
    End Property

    Public Property QUAMEVEX_WB_VorPosOffset() As String
        Get
            Return Wert("QUAMEVEX_WB_VorPosOffset", "WB_VorPosOffset")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_WB_VorPosOffset", value)
        End Set
    End Property

    Public Property QUAMEVEX_WB_WBNr() As String
        Get
            Return Wert("QUAMEVEX_WB_WBNr", "WB_WBNr")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_WB_WBNr", value)
        End Set
    End Property

    Public Property QUAMEVEX_WB_WKZNr() As String
        Get
            Return Wert("QUAMEVEX_WB_WKZNr", "WB_WKZNr")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_WB_WKZNr", value)
        End Set
    End Property

    Public Property QUAMEVEX_WB_XPos() As String
        Get
            Return Wert("QUAMEVEX_WB_XPos", "WB_XPos")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_WB_XPos", value)
        End Set
    End Property

    Public Property QUAMEVEX_WB_Ypos() As String
        Get
            Return Wert("QUAMEVEX_WB_Ypos", "WB_Ypos")
        End Get
        Set(ByVal value As String)
            ' The Y key is spelled Ypos, while X and Z use XPos and ZPos; because keys are
            ' case-sensitive, a file entry must match this spelling exactly.
            Setze("QUAMEVEX_WB_Ypos", value)
        End Set
    End Property

    Public Property QUAMEVEX_WB_ZPos() As String
        Get
            Return Wert("QUAMEVEX_WB_ZPos", "WB_ZPos")
        End Get
        Set(ByVal value As String)
            Setze("QUAMEVEX_WB_ZPos", value)
        End Set
    End Property

    Public Property ResteVerwaltenUndOptimieren() As Boolean
        Get
            Return CBool(Wert("ResteVerwaltenUndOptimieren", CStr(True)))
        End Get
        Set(ByVal value As Boolean)
            Setze("ResteVerwaltenUndOptimieren", CStr(value))
        End Set
    End Property

    Public Property Saegeblattbreite() As Double
        Get
            ' Default 4, stored with the invariant culture like MaximalLaengeAustransport.
            Return Double.Parse(Wert("Saegeblattbreite", "4"), Globalization.CultureInfo.InvariantCulture)
        End Get
        Set(ByVal value As Double)
            Setze("Saegeblattbreite", value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Set
    End Property

    Public Property StahlanzeigeFormatstring() As String
        Get
            ' With the default patterns, "A/B" splits into "A" and "B", and this format joins them
            ' back to "A/B"; in "A/B/C" the middle "B" is in neither match.
            Return Wert("StahlanzeigeFormatstring", "{0}/{1}")
        End Get
        Set(ByVal value As String)
            Setze("StahlanzeigeFormatstring", value)
        End Set
    End Property

    Public Property StahlanzeigeRegexp0() As String
        Get
            ' Anchored at the start: matches up to, but not including, the first slash, or the
            ' whole text when there is none.
            Return Wert("StahlanzeigeRegexp0", "^[^/]*")
        End Get
        Set(ByVal value As String)
            Setze("StahlanzeigeRegexp0", value)
        End Set
    End Property

    Public Property StahlanzeigeRegexp1() As String
        Get
            ' Anchored at the end: matches the characters after the last slash, or the whole text
            ' when there is none.
            Return Wert("StahlanzeigeRegexp1", "[^/]*$")
        End Get
        Set(ByVal value As String)
            Setze("StahlanzeigeRegexp1", value)
        End Set
    End Property

    Public Property XmlDataServerCodepageET() As Integer
        Get
            ' Code page numbers; the default 1252 is the Windows Western European code page, and
            ' the ET and TX values are read separately.
            Return CInt(Wert("XmlDataServerCodepageET", CStr(1252)))
        End Get
        Set(ByVal value As Integer)
            Setze("XmlDataServerCodepageET", CStr(value))
        End Set
    End Property

    Public Property XmlDataServerCodepageTX() As Integer
        Get
            Return CInt(Wert("XmlDataServerCodepageTX", CStr(1252)))
        End Get
        Set(ByVal value As Integer)
            Setze("XmlDataServerCodepageTX", CStr(value))
        End Set
    End Property

    Public Property XmlDataServerLosnameAusDateiname() As Boolean
        Get
            ' Like the other XmlDataServer Boolean entries, this defaults to False.
            Return CBool(Wert("XmlDataServerLosnameAusDateiname", CStr(False)))
        End Get
        Set(ByVal value As Boolean)
            Setze("XmlDataServerLosnameAusDateiname", CStr(value))
        End Set
    End Property

    Public Property XmlDataServerTX0gleich90() As Boolean
        Get
            Return CBool(Wert("XmlDataServerTX0gleich90", CStr(False)))
        End Get
        Set(ByVal value As Boolean)
            Setze("XmlDataServerTX0gleich90", CStr(value))
        End Set
    End Property

    Public Property XmlDataServerTXCheckBarcode() As Boolean
        Get
            Return CBool(Wert("XmlDataServerTXCheckBarcode", CStr(False)))
        End Get
        Set(ByVal value As Boolean)
            Setze("XmlDataServerTXCheckBarcode", CStr(value))
        End Set
    End Property

    Public Property XmlDataServerTXOpt_KB_TF() As Integer
        Get
            ' Both TX option values default to 10 and are read with CInt like the other integers.
            Return CInt(Wert("XmlDataServerTXOpt_KB_TF", CStr(10)))
        End Get
        Set(ByVal value As Integer)
            Setze("XmlDataServerTXOpt_KB_TF", CStr(value))
        End Set
    End Property

    Public Property XmlDataServerTXOpt_KT_K() As Integer
        Get
            Return CInt(Wert("XmlDataServerTXOpt_KT_K", CStr(10)))
        End Get
        Set(ByVal value As Integer)
            Setze("XmlDataServerTXOpt_KT_K", CStr(value))
        End Set
    End Property

    Public Property XmlDataServerAbschnittmalMinusEins() As Boolean
        Get
            Return CBool(Wert("XmlDataServerAbschnittmalMinusEins", CStr(False)))
        End Get
        Set(ByVal value As Boolean)
            ' Writing False still creates an entry, so it is saved to the file even though it
            ' equals the default.
            Setze("XmlDataServerAbschnittmalMinusEins", CStr(value))
        End Set
    End Property
End Class
