' Holds one profile's dimensions, cut allowances, extra database columns and named processing
' steps, and moves them between a Jet database file, an internal XML form, an export XML form and
' a TreeView. Loading starts at ReadProfileMDB, which resets the step list, lets ReadProfileKopf
' fill the header fields and build one extension per unknown header column, and then turns each
' step row into a CLS_Bearbeitung keyed by its reformatted name. The colour overload of
' ReadProfileMDB must run that base load first and then adds the colour-specific corrections on
' top. WriteToXML and ReadXMLNode are a matching pair that share element names. GetXMLString
' writes the export form with the colour corrections merged in, and the shared functions list
' profiles, colours and steel codes from the same database file.
Imports System.Data.OleDb
Imports System.IO

''' <summary>
''' Marked serializable and cloneable; Clone makes a deep copy of the step dictionary and the
''' extension list, so editing a clone's steps leaves the source profile unchanged.
''' </summary>
<Serializable()> Public Class CLS_Profil : Implements ICloneable
    Private _Hersteller As String
    Private _Name As String
    Private _Bezeichnung As String
    Private _Breite As Double
    Private _Hoehe As Double
    Private _Rohlaenge As Double
    Private _Anschnitt As Double
    Private _ZwischenSchnitt As Double
    Private _Zuschnittoffset As Double
    Private _MindestRest As Double
    Private _GrenzeRest As Double
    ''' <summary>
    ''' Held as Double so XML and database values keep their fractions, although the public property
    ''' exposes it as Integer.
    ''' </summary>
    Private _ProfilAuflage As Double
    ''' <summary>
    ''' Keyed by the step name after it has been reformatted with the CNC start tag, so a key is the
    ''' same as that step's Name.
    ''' </summary>
    Private _Bearbeitungen As New Dictionary(Of String, CLS_Bearbeitung)
    Private _Profilfarbe As String
    Private _ZuschnittoffsetFarbe As Double
    ''' <summary>
    ''' Colour-specific override for ProfilAuflage; zero means no override, and GetXMLString then
    ''' falls back to the base value.
    ''' </summary>
    Private _ProfilAuflageFarbe As Double


    Property Profilfarbe() As String
Get
Return _Profilfarbe
End Get
Set(value As String)
    _Profilfarbe = value
End Set
End Property

    Property ZuschnittoffsetFarbe() As Double
Get
Return _ZuschnittoffsetFarbe
End Get
Set(value As Double)
    _ZuschnittoffsetFarbe = value
End Set
End Property


    ''' <summary>
    ''' The getter rounds the stored Double with CInt, which uses banker's rounding: 12.5 reads as
    ''' 12 and 13.5 as 14. Use the field directly, as Clone does, when the fraction matters.
    ''' </summary>
    Property ProfilAuflage() As Integer
Get
Return CInt(_ProfilAuflage)
End Get
Set(value As Integer)
    _ProfilAuflage = value
End Set
End Property

    Property Anschnitt() As Double
Get
Return _Anschnitt
End Get
Set(value As Double)
    _Anschnitt = value
End Set
End Property

    Property ZwischenSchnitt() As Double
Get
Return _ZwischenSchnitt
End Get
Set(value As Double)
    _ZwischenSchnitt = value
End Set
End Property

    Property Zuschnittoffset() As Double
Get
Return _Zuschnittoffset
End Get
Set(value As Double)
    _Zuschnittoffset = value
End Set
End Property

    Property MindestRest() As Double
Get
Return _MindestRest
End Get
Set(value As Double)
    _MindestRest = value
End Set
End Property

    Property GrenzeRest() As Double
Get
Return _GrenzeRest
End Get
Set(value As Double)
    _GrenzeRest = value
End Set
End Property

    Property Hersteller() As String
Get
Return _Hersteller
End Get
Set(value As String)
    _Hersteller = value
End Set
End Property

    Property Name() As String
Get
Return _Name
End Get
Set(value As String)
    _Name = value
End Set
End Property

    Property Bezeichnung() As String
Get
Return _Bezeichnung
End Get
Set(value As String)
    _Bezeichnung = value
End Set
End Property

    Property Breite() As Double
Get
Return _Breite
End Get
Set(value As Double)
    _Breite = value
End Set
End Property

    Property Hoehe() As Double
Get
Return _Hoehe
End Get
Set(value As Double)
    _Hoehe = value
End Set
End Property

    Property Rohlaenge() As Double
Get
Return _Rohlaenge
End Get
Set(value As Double)
    _Rohlaenge = value
End Set
End Property

    Property Bearbeitungen() As Dictionary(Of String, CLS_Bearbeitung)
Get
Return _Bearbeitungen
End Get
Set(value As Dictionary(Of String, CLS_Bearbeitung))
    _Bearbeitungen = value
End Set
End Property

    ''' <summary>
    ''' Remnant length used by the optimiser. With MindestRest 300, Anschnitt 10 and ZwischenSchnitt
    ''' 4 it gives 302 when the V-saw setting is on (the two saw cuts are deducted) and 310 when it
    ''' is off.
    ''' </summary>
    Public ReadOnly Property OptimierRest() As Double
Get
If Settings.EnableVSaege Then
    Return _MindestRest + _Anschnitt - 2 * _ZwischenSchnitt
Else
    Return _MindestRest + _Anschnitt
End If
End Get
End Property

    ''' <summary>
    ''' Length left for parts after the trim cut and the minimum remnant are taken away: Rohlaenge
    ''' 6000 with MindestRest 300 and Anschnitt 10 gives 5690. The saw setting has no effect here.
    ''' </summary>
    Public ReadOnly Property NutzBareLaenge() As Double
Get
Return _Rohlaenge - _MindestRest - _Anschnitt
End Get
End Property

#Region "NewVariables"
    ''' <summary>
    ''' One entry per header column that ReadProfileKopf does not map to a fixed field, so the set
    ''' of entries follows the columns of the database query.
    ''' </summary>
    Private _Extensions As New List(Of CLS_Profil_Extension)

    ''' <summary>
    ''' Set from the database file's timestamp and the requested profile name on each successful
    ''' file open in ReadProfileMDB; Clone copies both.
    ''' </summary>
    Private _LastWriteTime As DateTime
    Private _LastProfileName As String

    Property Extensions() As List(Of CLS_Profil_Extension)
        Get
            Return _Extensions
        End Get
        Set(ByVal value As List(Of CLS_Profil_Extension))
            _Extensions = value
        End Set
    End Property

    Property ProfilAuflageFarbe() As Double
        Get
            Return _ProfilAuflageFarbe
        End Get
        Set(ByVal value As Double)
            _ProfilAuflageFarbe = value
        End Set
    End Property
#End Region

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim retVal As New CLS_Profil
        retVal.Hersteller = _Hersteller
        retVal.Name = _Name
        retVal.Bezeichnung = _Bezeichnung
        retVal.Breite = _Breite
        retVal.Hoehe = _Hoehe
        retVal.Rohlaenge = _Rohlaenge
        retVal.Anschnitt = _Anschnitt
        retVal.ZwischenSchnitt = _ZwischenSchnitt
        retVal.Zuschnittoffset = _Zuschnittoffset
        retVal.MindestRest = _MindestRest
        retVal.GrenzeRest = _GrenzeRest
        ' The field is copied directly, so the clone keeps the unrounded support value.
        retVal._ProfilAuflage = _ProfilAuflage

        ' New dictionary and list instances are created so the clone does not share containers
        ' with the source; each entry is copied through its own Clone.
        retVal.Bearbeitungen = New Dictionary(Of String, CLS_Bearbeitung)
        For Each item As KeyValuePair(Of String, CLS_Bearbeitung) In _Bearbeitungen
            retVal.Bearbeitungen.Add(item.Key, CType(item.Value.Clone, CLS_Bearbeitung))
        Next

        retVal.Profilfarbe = _Profilfarbe
        retVal.ZuschnittoffsetFarbe = _ZuschnittoffsetFarbe
        retVal.ProfilAuflageFarbe = _ProfilAuflageFarbe

        retVal.Extensions = New List(Of CLS_Profil_Extension)
        For Each Extension As CLS_Profil_Extension In _Extensions
            retVal.Extensions.Add(CType(Extension.Clone, CLS_Profil_Extension))
        Next

        retVal._LastWriteTime = _LastWriteTime
        retVal._LastProfileName = _LastProfileName

        Return retVal
    End Function

#Region "New Code"

    ''' <summary>
    ''' Reads the header row of one profile over an already open connection. It rebuilds the
    ''' extension list from the result's columns, then copies the single matching row into the
    ''' fields. The caller owns and closes the connection.
    ''' </summary>
    Public Sub ReadProfileKopf(ByVal Conn As OleDbConnection, ByVal ProfilName As String, ByVal MachineID As E_MachineID)


        'Connection öffnen und Daten hinzufügen 
        Dim TextSQL As String


        'Kopf Auslesen
        TextSQL = "SELECT * FROM SYRINEX_ProfilKopf"
        ' OleDb binds "?" placeholders by position, so the single parameter added below fills this
        ' one placeholder.
        TextSQL &= " WHERE (((ProfilListe.Profilname)=?));"
        Dim CMD As New OleDbCommand(TextSQL, Conn)
        CMD.Parameters.AddWithValue("?", ProfilName)
        Dim Reader As OleDbDataReader = CMD.ExecuteReader

        ' Cleared before the columns are inspected so repeated loads do not pile up extensions
        ' from earlier calls.
        _Extensions.Clear()
        Dim ColumnNames As String

        For i As Integer = 0 To Reader.FieldCount - 1

            ColumnNames = Reader.GetName(i)

            ' Column names are compared case-insensitively. Any column ending in IDHersteller is
            ' skipped, whatever its table prefix, because these columns are read into fixed fields
            ' or only serve as keys.
            If ColumnNames.ToUpper = "Profilhersteller".ToUpper Or
                ColumnNames.ToUpper = "Profilname".ToUpper Or
                ColumnNames.ToUpper = "IDProfilname".ToUpper Or
                ColumnNames.ToUpper.EndsWith("IDHersteller".ToUpper) Or
                ColumnNames.ToUpper = "Bezeichnung".ToUpper Or
                ColumnNames.ToUpper = "Profilbreite".ToUpper Or
                ColumnNames.ToUpper = "Profilhoehe".ToUpper Or
                ColumnNames.ToUpper = "Rohlaenge".ToUpper Or
                ColumnNames.ToUpper = "Anschnitt".ToUpper Or
                ColumnNames.ToUpper = "ZwischenSchnitt".ToUpper Or
                ColumnNames.ToUpper = "Zuschnittoffset".ToUpper Or
                ColumnNames.ToUpper = "MindestRest".ToUpper Or
                ColumnNames.ToUpper = "GrenzeRest".ToUpper Or
                ColumnNames.ToUpper = "ProfilAuflage".ToUpper Then

                'Nix in extension mit aufnehmen
            Else
                ' Each extension is created from the column's ordinal before any row is read; it
                ' then fills its value from the current row inside the read loop.
                Dim Extension As New CLS_Profil_Extension(Reader, i)
                _Extensions.Add(Extension)

            End If
        Next

        ' Used as a marker: after the first row is copied, a non-empty manufacturer tells a later
        ' pass of the loop that the profile name matched more than one row, and error 92 is
        ' raised.
        _Hersteller = ""
        While Reader.Read

            If Not _Hersteller = "" Then
                Throw Texte.AsException("[92] Profil ""{0}"" ist in Datenbank doppelt vorhanden", ProfilName)
            End If

            FormatedDataReader(Reader, "Profilhersteller", _Hersteller)
            FormatedDataReader(Reader, "Profilname", _Name)
            FormatedDataReader(Reader, "Bezeichnung", _Bezeichnung)
            FormatedDataReader(Reader, "Profilbreite", _Breite)
            FormatedDataReader(Reader, "Profilhoehe", _Hoehe)
            FormatedDataReader(Reader, "Rohlaenge", _Rohlaenge)
            FormatedDataReader(Reader, "Anschnitt", _Anschnitt)
            FormatedDataReader(Reader, "ZwischenSchnitt", _ZwischenSchnitt)
            FormatedDataReader(Reader, "Zuschnittoffset", _Zuschnittoffset)
            FormatedDataReader(Reader, "MindestRest", _MindestRest)
            FormatedDataReader(Reader, "GrenzeRest", _GrenzeRest)
            ' Writes the field directly, so a fractional ProfilAuflage from the database is kept
            ' even though the property rounds it.
            FormatedDataReader(Reader, "ProfilAuflage", _ProfilAuflage)

            For Each extension As CLS_Profil_Extension In _Extensions
                extension.read(Reader)
            Next
        End While
        ' When no row matched, the fields stay as they were; ReadProfileMDB detects this case
        ' through _Name, which it sets to Nothing beforehand.
        Reader.Close()

    End Sub

    ''' <summary>
    ''' <para>profildaten aus der optimal1dx-Datenbank abrufen und  aufbereiten</para>
    ''' </summary>
    ''' <param name="Filename"></param>
    ''' <param name="ProfilName"></param>
    ''' <param name="MachineID"></param>
    Public Sub ReadProfileKopf(ByVal Filename As String, ByVal ProfilName As String, ByVal MachineID As E_MachineID)

        'Connection öffnen und Daten hinzufügen 
        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Filename)
        ' Connection string for the Jet 4.0 OLE DB provider. The Finally block closes the
        ' connection even when the header read throws.
        Dim Conn As New OleDbConnection(ConnStr)
        Conn.Open()
        Try
            ReadProfileKopf(Conn, ProfilName, MachineID)
        Finally
            Conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' <para>profildaten aus der optimal1dx-Datenbank, und zugehörige Farbkorrekturen abrufen und  aufbereiten</para>
    ''' </summary>
    ''' <param name="Filename"></param>
    ''' <param name="ProfilName"></param>
    ''' <param name="MachineID"></param>
    Public Sub ReadProfileMDB(ByVal Filename As String, ByVal ProfilName As String, ByVal ProfilFarbe As String, ByVal MachineID As E_MachineID)

        ' Runs the full base load first, because that load clears the steps and rewrites the
        ' header. Setting the colour fields only afterwards keeps them from being overwritten.
        ReadProfileMDB(Filename, ProfilName, MachineID)

        ' With an empty colour the previous Profilfarbe and colour corrections are left unchanged
        ' rather than reset.
        If Not ProfilFarbe = "" Then

            ' Kopieren der Farbe
            _Profilfarbe = ProfilFarbe

            'Connection öffnen und Daten hinzufügen 
            Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Filename)
            Dim Conn As New OleDbConnection(ConnStr)
            Conn.Open()

            'Wenn für diese Profilanlage eine Laschung haben Zuschnittoffsets auslesen
            Dim TextSQL As String = "SELECT * From SYRINEX_FarbKorrektur"
            TextSQL &= " WHERE (((ProfilListe.Profilname)=?) AND ((FarbKorrekturListe.Farbe)=?));"

            Dim CMD As New OleDbCommand(TextSQL, Conn)
            ' The parameter order must follow the placeholder order in the SQL text: profile name
            ' first, then colour.
            CMD.Parameters.AddWithValue("?", ProfilName)
            CMD.Parameters.AddWithValue("?", ProfilFarbe)
            Dim Reader As OleDbDataReader = CMD.ExecuteReader

            ' Only the first matching correction row is used. When there is none, both corrections
            ' become 0, so GetXMLString exports the plain base values.
            If Reader.Read Then
                FormatedDataReader(Reader, "Zuschnittoffset", _ZuschnittoffsetFarbe)
                FormatedDataReader(Reader, "ProfilAuflage", _ProfilAuflageFarbe)
            Else
                _ZuschnittoffsetFarbe = 0
                _ProfilAuflageFarbe = 0
            End If
            Reader.Close()
            Conn.Close()

        End If


    End Sub
    ''' <summary>
    ''' <para>profildaten aus der optimal1dx-Datenbank abrufen und  aufbereiten</para>
    ''' </summary>
    ''' <param name="Filename"></param>
    ''' <param name="ProfilName"></param>
    ''' <param name="MachineID"></param>
    Public Sub ReadProfileMDB(ByVal Filename As String, ByVal ProfilName As String, ByVal MachineID As E_MachineID)

        ' A missing database file is not an error: the method returns before changing any state,
        ' so the profile keeps whatever it held before.
        Dim myFile As New FileInfo(Filename)
        If Not myFile.Exists Then
            'Kein fehler wenn Datenbank nicht vorhanden
            Exit Sub
        End If

        ' Setting the name to Nothing lets the check after the connection is closed tell that the
        ' header query found no row (error 68).
        _Hersteller = Nothing
        _Name = Nothing

        'Aufzubauende Bearbeitung leeren
        _Bearbeitungen.Clear()

        _LastWriteTime = myFile.LastWriteTime
        _LastProfileName = ProfilName

        'Connection öffnen und Daten hinzufügen 
        Dim TextSQL As String = ""
        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Filename)
        Dim Conn As New OleDbConnection(ConnStr)
        Conn.Open()
        ' Everything that uses the connection, including the unknown-machine error 91, runs inside
        ' this Try, so the Finally always closes the connection.
        Try

        ' Kopf auslesen
        ReadProfileKopf(Conn, ProfilName, MachineID)

        'Data Reader vorbereiten
        If MachineID = E_MachineID.BRALANOR Then

            ' In this query each R-parameter has its own row, so one step appears on several rows.
            TextSQL = "Select * FROM SYRINEX_Bearbeitungsdaten"
            TextSQL &= " WHERE (((ProfilListe.Profilname)=?));"

        ElseIf MachineID = E_MachineID.SBZ Then

            ' In this join each step appears on one row without parameter columns, so the
            ' R-parameter block below is skipped for this machine.
            TextSQL = "SELECT HerstellerListe.Profilhersteller, ProfilListe.IDProfilname, ProfilListe.Bezeichnung, ProfilListe.Profilname, [NC-ProgrammeListe].Bezeichnung, [NC-ProgrammeListe].Beschreibung, Bearbeitungsdaten.BNr, Bearbeitungsdaten.Wkz, Bearbeitungsdaten.QUAMEVEXLaenge"
            TextSQL &= " FROM [NC-ProgrammeListe] INNER JOIN ((HerstellerListe INNER JOIN ProfilListe ON HerstellerListe.IDHersteller = ProfilListe.IDHersteller) INNER JOIN Bearbeitungsdaten ON ProfilListe.IDProfilname = Bearbeitungsdaten.IDProfilname) ON [NC-ProgrammeListe].IDBearbeitung = Bearbeitungsdaten.IDBearbeitung"
            TextSQL &= " WHERE (((ProfilListe.Profilname)=?))"
            TextSQL &= ";"
        Else
            Throw Texte.AsException("[91]Illegale MachineID in ReadProfileMDB")

        End If

        Dim CMD As New OleDbCommand(TextSQL, Conn)
        CMD.Parameters.AddWithValue("?", ProfilName)
        Dim Reader As OleDbDataReader = CMD.ExecuteReader()

        While Reader.Read()
            Dim bName As String = ""

            FormatedDataReader(Reader, "NC-ProgrammeListe.Bezeichnung", bName)


            'Startkennung entpacken und in CNC-Konformes Format Bringen


            If bName.ToUpper.StartsWith(Settings.CNC_WBFile_Starttag.ToUpper) Then
                ' The start tag is removed (case-insensitively, at every place it occurs) and the
                ' rest must convert with CInt, or the conversion throws. The format string then
                ' receives the tag as {0} and the number as {1}; with a tag "WB" and the format
                ' "{0}{1:000}", the name "wb7" would become "WB007".
                bName = String.Format(Settings.CNC_WBFile_FormatString, Settings.CNC_WBFile_Starttag, CInt(bName.ToUpper.Replace(Settings.CNC_WBFile_Starttag.ToUpper, "")))
            Else
                ' Every step name must begin with the configured start tag; a single name that
                ' does not stops the whole load with error 62.
                Throw Texte.AsException("[62]Falsche StartTag kennung für {0}", bName)
            End If

            ' For BRALANOR each parameter has its own row, so one processing step spans several rows.
            ' Only the first row for a name fills the step's own fields. Later rows only add
            ' R-parameters.
            If Not _Bearbeitungen.ContainsKey(bName) Then
                _Bearbeitungen(bName) = New CLS_Bearbeitung
                _Bearbeitungen(bName).Name = bName
                FormatedDataReader(Reader, "Beschreibung", _Bearbeitungen(bName).Beschreibung)
                FormatedDataReader(Reader, "BNR", _Bearbeitungen(bName).BNr)
                FormatedDataReader(Reader, "WKZ", _Bearbeitungen(bName).WKZ)
                FormatedDataReader(Reader, "QUAMEVEXLaenge", _Bearbeitungen(bName).BearbLaenge)
                FormatedDataReader(Reader, "StartPosOffset", _Bearbeitungen(bName).StartPosOffset)
                FormatedDataReader(Reader, "XPos", _Bearbeitungen(bName).XPos)
                FormatedDataReader(Reader, "YPos", _Bearbeitungen(bName).YPos)
                FormatedDataReader(Reader, "ZPos", _Bearbeitungen(bName).ZPos)
            End If

            If MachineID = E_MachineID.BRALANOR Then
                ' One R-parameter per row. Its number is read from the text after a leading "R"
                ' with Val, which stops at the first non-numeric character: "R12" gives 12, "R12a"
                ' gives 12 and "Rx" gives 0.
                Dim Beisp As New CLS_RParameter
                FormatedDataReader(Reader, "ParameterName", Beisp.Name)
                FormatedDataReader(Reader, "NC-ParameterNamen.Bezeichnung", Beisp.Beschreibung)
                FormatedDataReader(Reader, "Wert", Beisp.Value)
                FormatedDataReader(Reader, "Dim", Beisp.Dim)
                If Beisp.Name.StartsWith("R") Then Beisp.NR = CInt(Val(Beisp.Name.Substring(1)))

                ' Keyed by parameter name, so a repeated name on a later row replaces the earlier
                ' value.
                _Bearbeitungen(bName).R_Parameter(Beisp.Name) = Beisp
            End If
        End While
        Reader.Close()
        Finally
            Conn.Close()
        End Try

        ' Checked after the Finally so the connection is already closed when error 68 is raised.
        If _Name Is Nothing Then
            Throw Texte.AsException("[68]Profilnummer {0} nicht in Datenbank vorhanden", ProfilName)
        End If


    End Sub

    ''' <summary>
    ''' <para>Profileigenschaften in Treeview schreiben</para>
    ''' </summary>
    ''' <param name="TV"></param>
    Public Sub ToTreeview(ByVal TV As TreeView)

        ' Rebuilds the tree from scratch: header values become flat top-level nodes, and after
        ' them each extension and then each step adds its own nodes.
        TV.Nodes.Clear()

        TV.Nodes.Add(Texte("ProfilHersteller: {0}", _Hersteller))
        TV.Nodes.Add(Texte("ProfilName: {0}", _Name))
        TV.Nodes.Add(Texte("Profilbezeichnung: {0}", _Bezeichnung))
        TV.Nodes.Add(Texte("ProfilFarbe: {0}", _Profilfarbe))
        TV.Nodes.Add(Texte("ProfilBreite: {0}", _Breite))
        TV.Nodes.Add(Texte("ProfilHoehe: {0}", _Hoehe))
        TV.Nodes.Add(Texte("Rohlaenge: {0}", _Rohlaenge))
        TV.Nodes.Add(Texte("Anschnitt: {0}", _Anschnitt))
        TV.Nodes.Add(Texte("ZwischenSchnitt: {0}", _ZwischenSchnitt))
        TV.Nodes.Add(Texte("Zuschnittoffset: {0}", _Zuschnittoffset))
        TV.Nodes.Add(Texte("MindestRest: {0}", _MindestRest))
        TV.Nodes.Add(Texte("GrenzeRest: {0}", _GrenzeRest))
        ' Shows the unrounded field rather than the Integer property.
        TV.Nodes.Add(Texte("ProfilAuflage: {0}", _ProfilAuflage))
        TV.Nodes.Add(Texte("ZuschnittoffsetFarbe: {0}", _ZuschnittoffsetFarbe))
        TV.Nodes.Add(Texte("ProfilAuflageFarbe: {0}", _ProfilAuflageFarbe))

        For Each extension As CLS_Profil_Extension In _Extensions
            extension.ToTreeView(TV)
        Next

        For Each item As KeyValuePair(Of String, CLS_Bearbeitung) In _Bearbeitungen
            item.Value.ToTreeview(TV)
        Next
    End Sub

#End Region

    ''' <summary>
    ''' gibt eine Zuodnungsliste <stahlkeennung/Profilname>  zurück
    ''' </summary>
    ''' <param name="Filename"></param>
    ''' <returns></returns>
    Public Shared Function GetProfilzuordnung(ByVal Filename As String) As Dictionary(Of String, String)


        ' Maps each steel code to the profile that carries it. The Stahlkennung column may hold
        ' several codes separated by commas.
        Dim retVal As New Dictionary(Of String, String)

        'Connection öffnen und Daten hinzufügen 
        Dim TextSQL As String
        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Filename)
        Dim Conn As New OleDbConnection(ConnStr)

        Conn.Open()

        TextSQL = "SELECT ProfilListe.Profilname, ProfilListe.Stahlkennung"
        TextSQL &= " FROM ProfilListe"

        Dim CMD As New OleDbCommand(TextSQL, Conn)
        Dim Reader As OleDbDataReader = CMD.ExecuteReader

        While Reader.Read
            Dim stahlKennung As String = ""


            Dim Element As String = ""
            Dim Profilname As String = ""

            FormatedDataReader(Reader, "Profilname", Profilname)
            FormatedDataReader(Reader, "Stahlkennung", stahlKennung)

            ' Elements are not trimmed, so "A, B" yields the keys "A" and " B". An empty column
            ' yields the empty key. When two profiles share a code, the profile read later wins.
            For Each Element In stahlKennung.Split(","c)
                retVal(Element) = Profilname
            Next

        End While

        Conn.Close()

        Return retVal
    End Function

    ''' <summary>
    ''' Returns profile name to description for every profile except the one named "temp"; a
    ''' repeated name keeps the description read last.
    ''' </summary>
    Public Shared Function GetProfilNames(ByVal Path As String) As Dictionary(Of String, String)


        Dim retVal As New Dictionary(Of String, String)

        'Connection öffnen und Daten hinzufügen 
        Dim TextSQL As String
        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Path)
        Dim Conn As New OleDbConnection(ConnStr)

        Conn.Open()

        TextSQL = "SELECT ProfilListe.Profilname, ProfilListe.Bezeichnung FROM  ProfilListe"

        Dim CMD As New OleDbCommand(TextSQL, Conn)
        Dim Reader As OleDbDataReader = CMD.ExecuteReader

        While Reader.Read
            ' A failing row is shown in a message box and skipped, so the remaining rows are still
            ' read.
            Try
                Dim Name As String = ""
                Dim Bezeichnung As String = ""

                FormatedDataReader(Reader, "Profilname", Name)
                FormatedDataReader(Reader, "Bezeichnung", Bezeichnung)
                If Not Name = "temp" Then retVal(Name) = Bezeichnung
            Catch ex As Exception
                MessageBox.Show(Texte("Fehler beim Einlesen der Profile: {0}", ex.Message), Texte("Fehler"))
            End Try
        End While

        Reader.Close()
        Conn.Close()

        Return retVal
    End Function

    ''' <summary>
    ''' Returns colour to description from the colour correction table. The table can list a colour
    ''' once per profile, so only the first description read for each colour is kept.
    ''' </summary>
    Public Shared Function GetProfilFarben(ByVal Path As String) As Dictionary(Of String, String)


        Dim retVal As New Dictionary(Of String, String)

        'Connection öffnen und Daten hinzufügen 
        Dim TextSQL As String
        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Path)
        Dim Conn As New OleDbConnection(ConnStr)

        Conn.Open()

        TextSQL = "SELECT Farbe, Bezeichnung FROM  FarbKorrekturListe"

        Dim CMD As New OleDbCommand(TextSQL, Conn)
        Dim Reader As OleDbDataReader = CMD.ExecuteReader

        While Reader.Read
            Try
                Dim Name As String = ""
                Dim Bezeichnung As String = ""

                FormatedDataReader(Reader, "Farbe", Name)
                FormatedDataReader(Reader, "Bezeichnung", Bezeichnung)
                ' Unlike GetProfilNames, the first occurrence wins here.
                If Not retVal.ContainsKey(Name) Then
                    retVal(Name) = Bezeichnung
                End If
            Catch ex As Exception
                MessageBox.Show(Texte("Fehler beim Einlesen der Profile: {0}", ex.Message), Texte("Fehler"))
            End Try
        End While

        Reader.Close()
        Conn.Close()

        Return retVal
    End Function

    ''' <summary>
    ''' Writes the internal save format; ReadXMLNode reads it back and expects exactly these element
    ''' names, so renaming one here needs the same change there.
    ''' </summary>
    Public Sub WriteToXML(ByVal Writer As Xml.XmlWriter)
        Writer.WriteStartElement("Profil")
        Writer.WriteElementString("Hersteller", _Hersteller)
        Writer.WriteElementString("Name", _Name)
        Writer.WriteElementString("Bezeichnung", _Bezeichnung)
        Writer.WriteElementString("Breite", XML_ValueString(_Breite))
        Writer.WriteElementString("Hoehe", XML_ValueString(_Hoehe))
        Writer.WriteElementString("Rohlaenge", XML_ValueString(_Rohlaenge))
        Writer.WriteElementString("Anschnitt", XML_ValueString(_Anschnitt))
        Writer.WriteElementString("Zuschnittoffset", XML_ValueString(_Zuschnittoffset))
        Writer.WriteElementString("ZwischenSchnitt", XML_ValueString(_ZwischenSchnitt))
        Writer.WriteElementString("MindestRest", XML_ValueString(_MindestRest))
        Writer.WriteElementString("GrenzeRest", XML_ValueString(_GrenzeRest))
        ' Written from the field, so a fractional support value survives a save and reload.
        Writer.WriteElementString("ProfilAuflage", XML_ValueString(_ProfilAuflage))
        Writer.WriteElementString("Profilfarbe", _Profilfarbe)
        Writer.WriteElementString("ZuschnittoffsetFarbe", XML_ValueString(_ZuschnittoffsetFarbe))
        Writer.WriteElementString("ProfilAuflageFarbe", XML_ValueString(_ProfilAuflageFarbe))

        ' Errors thrown by extensions are caught here so the steps and the closing Profil element
        ' are still written.
        Try


            For Each Extension In _Extensions
                Extension.WriteToXML(Writer)
            Next

        Catch ex As Exception

        End Try


        For Each Bearbeitung In _Bearbeitungen
            Bearbeitung.Value.WriteToXML(Writer)
        Next

        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads the elements written by WriteToXML. Names are compared case-sensitively, and any
    ''' unknown child element stops the read with error 105.
    ''' </summary>
    Public Sub ReadXMLNode(ByVal XML As Xml.XmlNode)


        For Each Node As Xml.XmlNode In XML.ChildNodes
            Dim NodeName As String = Node.Name

            If NodeName = "Hersteller" Then
                _Hersteller = Node.InnerText
            ElseIf NodeName = "Name" Then
                _Name = Node.InnerText
            ElseIf NodeName = "Bezeichnung" Then
                _Bezeichnung = Node.InnerText
            ElseIf NodeName = "Breite" Then
                _Breite = XMLVal(Node)
            ElseIf NodeName = "Hoehe" Then
                _Hoehe = XMLVal(Node)
            ElseIf NodeName = "Rohlaenge" Then
                _Rohlaenge = XMLVal(Node)
            ElseIf NodeName = "Anschnitt" Then
                _Anschnitt = XMLVal(Node)
            ElseIf NodeName = "ZwischenSchnitt" Then
                _ZwischenSchnitt = XMLVal(Node)
            ElseIf NodeName = "Zuschnittoffset" Then
                _Zuschnittoffset = XMLVal(Node)
            ElseIf NodeName = "MindestRest" Then
                _MindestRest = XMLVal(Node)
            ElseIf NodeName = "GrenzeRest" Then
                _GrenzeRest = XMLVal(Node)
            ElseIf NodeName = "ProfilAuflage" Then
                _ProfilAuflage = XMLVal(Node)
            ElseIf NodeName = "Profilfarbe" Then
                _Profilfarbe = Node.InnerText
            ElseIf NodeName = "ZuschnittoffsetFarbe" Then
                _ZuschnittoffsetFarbe = XMLVal(Node)
            ElseIf NodeName = "ProfilAuflageFarbe" Then
                _ProfilAuflageFarbe = XMLVal(Node)
            ElseIf NodeName = "Extension" Then

                ' An extension that fails to parse is skipped without an error. Parsed extensions
                ' are appended without clearing the list first, so reading into an already filled
                ' profile adds to its existing extensions.
                Try
                    Dim Extension As New CLS_Profil_Extension
                    Extension.ReadXMLNode(Node)
                    _Extensions.Add(CType(Extension.Clone, CLS_Profil_Extension))

                Catch ex As Exception

                End Try

            ElseIf NodeName = "Bearbeitung" Then

                Dim Bearbeitung As New CLS_Bearbeitung
                Bearbeitung.ReadXMLNode(Node)
                ' Keyed by the step's stored name, so a later step with the same name replaces the
                ' earlier one.
                _Bearbeitungen(Bearbeitung.Name) = CType(Bearbeitung.Clone, CLS_Bearbeitung)
            Else
                Throw Texte.AsException("[105]Unbekannter Node '{0}' auf XML-Ebene 'Profil'", Node.Name)
            End If
        Next

    End Sub

#Region "New"
    ''' <summary>
    ''' Writes the export form, using element names taken from Settings. It writes a header element,
    ''' closes it, then writes each step, and finally closes the outer profile element. Colour
    ''' corrections are merged into the values here instead of being written separately.
    ''' </summary>
    Public Sub GetXMLString(ByRef Writer As Xml.XmlWriter)
        Try

            Writer.WriteStartElement(Settings.QUAMEVEX_P)
            Writer.WriteStartElement(Settings.QUAMEVEX_P_Kopf)

            Writer.WriteElementString(Settings.QUAMEVEX_P_Hersteller, _Hersteller)
            Writer.WriteElementString(Settings.QUAMEVEX_P_Name, _Name)
            Writer.WriteElementString(Settings.QUAMEVEX_P_Bezeichnung, _Bezeichnung)

            Writer.WriteElementString(Settings.QUAMEVEX_P_Hoehe, XML_ValueString(_Hoehe))
            Writer.WriteElementString(Settings.QUAMEVEX_P_Breite, XML_ValueString(_Breite))
            Writer.WriteElementString(Settings.QUAMEVEX_P_Farbe, _Profilfarbe)
            Writer.WriteElementString(Settings.QUAMEVEX_P_Rohlaenge, XML_ValueString(_Rohlaenge))

            ' The colour-specific support value replaces the base one whenever it is non-zero:
            ' base 20 with colour value 0 exports 20, and with colour value 22 exports 22.
            If Not _ProfilAuflageFarbe = 0 Then
                Writer.WriteElementString(Settings.QUAMEVEX_P_Profilauflage, XML_ValueString(_ProfilAuflageFarbe))
            Else
                Writer.WriteElementString(Settings.QUAMEVEX_P_Profilauflage, XML_ValueString(_ProfilAuflage))
            End If

            Writer.WriteElementString(Settings.QUAMEVEX_P_Anschnitt, XML_ValueString(_Anschnitt))
            Writer.WriteElementString(Settings.QUAMEVEX_P_Zwischenschnitt, XML_ValueString(_ZwischenSchnitt))

            ' The colour correction is added to the base offset, not used in its place: 5 plus 1.5
            ' exports 6.5.
            Writer.WriteElementString(Settings.QUAMEVEX_P_Zuschnittoffset, XML_ValueString(_Zuschnittoffset + _ZuschnittoffsetFarbe))
            Writer.WriteElementString(Settings.QUAMEVEX_P_Mindestrest, XML_ValueString(_MindestRest))
            Writer.WriteElementString(Settings.QUAMEVEX_P_GrenzeRest, XML_ValueString(_GrenzeRest))

            For Each Extension In _Extensions
                Extension.GetXMLString(Writer)
            Next

            ' Closes only the header element; the steps are written as siblings of the header
            ' inside the outer element.
            Writer.WriteEndElement()

            Dim count As Integer
            For Each Extension In _Bearbeitungen
                ' Each step receives its zero-based position in the dictionary's enumeration order
                ' as its index, so the first step gets 0.
                _Bearbeitungen.Values(count).GetXMLString(Writer, count)
                count += 1
            Next
            ' Closes the outer profile element. Any exception in this method is caught and
            ' ignored, so a failure here does not reach the caller.
            Writer.WriteEndElement()
        Catch ex As Exception

        End Try

    End Sub
#End Region
End Class
