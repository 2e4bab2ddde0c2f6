' Handles one QUAMEVEX request against the PLC structure named by varName. DoWork reads the lot
' name, barcode, bar number, part number and bar length over ADS, loads bar and profile data from
' the databases, and lets the bar data compute itself. It then writes a dataentry XML string back
' into the structure. Stab requests add summary fields, one of them from GetStatistik, and Teil
' requests pick one part position. Success clears the error flag and text, failure sets them, and
' in both cases the trigger is reset afterwards.
Imports System.Xml
Imports TwinCAT.Ads

Public Class CLS_QUAMEVEX_Server_Puffer
    Private _Ads As CLS_Ads
    Private _varName As String
    Private _type As E_Quamevex_Type
    Private _Losname As String
    Private _StabNr As Integer
    Private _StabLaenge As Double
    Private _Barcode As String
    Private _Profil As New CLS_Profil
    ''' <summary>
    ''' Looked up lazily by DoWork and reused on later calls, and Nothing means not yet looked up.
    ''' </summary>
    Private _Smb_Losname As ITcAdsSymbol = Nothing
    Private _Smb_Barcode As ITcAdsSymbol = Nothing
    Private _Smb_Error As ITcAdsSymbol = Nothing


    Public Property varName() As String
        Set(ByVal value As String)
            _varName = value
            ' Clearing these handles makes the next DoWork look up all three again under the new
            ' name, because it re-reads every handle when any one is Nothing.
            _Smb_Losname = Nothing
            _Smb_Barcode = Nothing
        End Set
        Get
            Return _varName
        End Get
    End Property

    Public Property type() As E_Quamevex_Type
        Set(ByVal value As E_Quamevex_Type)
            _type = value
        End Set
        Get
            Return _type
        End Get
    End Property

    Public Property Losname() As String
        Set(ByVal value As String)
            _Losname = value
        End Set
        Get
            Return _Losname
        End Get
    End Property

    Public Property StabNr() As Integer
        Set(ByVal value As Integer)
            _StabNr = value
        End Set
        Get
            Return _StabNr
        End Get
    End Property

    Public Property StabLaenge() As Double
        Set(ByVal value As Double)
            _StabLaenge = value
        End Set
        Get
            Return _StabLaenge
        End Get
    End Property

    Public Property Barcode() As String
        Set(ByVal value As String)
            _Barcode = value
        End Set
        Get
            Return _Barcode
        End Get
    End Property

    Public Sub New(ByVal Ads As CLS_Ads, ByVal VarName As String, ByVal Type As E_Quamevex_Type)
        _Ads = Ads
        _varName = VarName
        _type = Type
        _Smb_Losname = Nothing
        _Smb_Barcode = Nothing
    End Sub

    Public Sub DoWork()
        Dim xmlstr As String = ""
        Dim Barcode As String
        Dim Losname As String
        Dim Stablaenge As UInteger
        Dim StabNr As UInteger
        Dim TeileNr As UInteger
        Dim Stabdaten As CLS_Stabdaten
        Dim StabPos As Integer = 0
        Try
            If _Smb_Losname Is Nothing OrElse _Smb_Barcode Is Nothing OrElse (_Smb_Error Is Nothing) Then
                _Smb_Losname = _Ads.ReadSymbolInfo(_varName & Settings.QUAMEVEX_Anf_Losname)
                _Smb_Barcode = _Ads.ReadSymbolInfo(_varName & Settings.QUAMEVEX_Anf_Barcode)
                _Smb_Error = _Ads.ReadSymbolInfo(_varName & Settings.QUAMEVEX_Anf_FehlerS)
            End If
            Barcode = CStr(_Ads.ReadSymbol(_Smb_Barcode))
            Losname = CStr(_Ads.ReadSymbol(_Smb_Losname))
            StabNr = CUInt(_Ads.ReadSymbol(_varName & Settings.QUAMEVEX_Anf_StabNr, GetType(UInteger), False))
            TeileNr = CUInt(_Ads.ReadSymbol(_varName & Settings.QUAMEVEX_Anf_TeileNr, GetType(UInteger), False))
            ' The length is read as a Double and converted with CUInt, which rounds to the nearest
            ' whole number with ties to even: 6000.5 becomes 6000 and 6001.5 becomes 6002. A
            ' length such as -1 throws and ends in the catch.
            Stablaenge = CUInt(_Ads.ReadSymbol(_varName & Settings.QUAMEVEX_Anf_Stablaenge, GetType(Double), False))

            Stabdaten = New CLS_Stabdaten
            StabPos = 0
            Stabdaten.ReadProgMDB(Settings.Path_Prog, Losname, StabNr, TeileNr, Barcode, E_MachineID.BRALANOR)
            Dim Profil As New CLS_Profil
            Profil.ReadProfileMDB(Settings.Path_Profil, Stabdaten.ProfilName, Stabdaten.Profilfarbe, E_MachineID.BRALANOR)

            Stabdaten.BerechneStab(Profil, Stablaenge, Settings.Saegeblattbreite)
            ' AndAlso binds tighter than OrElse, so this reads as Teil and (barcode given or part
            ' number above zero), and for Stab requests StabPos stays 0.
            If _type = E_Quamevex_Type.Teil AndAlso String.IsNullOrEmpty(Barcode) = False OrElse _type = E_Quamevex_Type.Teil AndAlso TeileNr > 0 Then
                For i As Integer = 0 To Stabdaten.Teiledaten.Count - 1
                    ' The first part matching either the barcode or the part number wins: an empty
                    ' barcode with TeileNr 3 picks the first part numbered 3, and with no match
                    ' StabPos stays 0.
                    If Stabdaten.Teiledaten(i).Barcode = Barcode AndAlso String.IsNullOrEmpty(Barcode) = False OrElse Stabdaten.Teiledaten(i).TeileNr = TeileNr AndAlso TeileNr > 0 Then
                        StabPos = i
                        Exit For
                    End If
                Next
            End If

            Dim writer As XmlWriter = Nothing
            Dim _settings As XmlWriterSettings = New XmlWriterSettings
            Dim _builder As New System.Text.StringBuilder()

            _settings.Indent = False
            _settings.IndentChars = ("    ")
            _settings.Encoding = Text.Encoding.UTF8
            _settings.NewLineChars = vbNewLine
            writer = XmlWriter.Create(_builder, _settings)
            writer.WriteStartElement("dataentry")
            If _type = E_Quamevex_Type.Stab Then
                writer.WriteElementString(Settings.QUAMEVEX_StabNr, Stabdaten.StabNr)
                writer.WriteElementString(Settings.QUAMEVEX_StabLaengeIst, Stablaenge)
                writer.WriteElementString(Settings.QUAMEVEX_StabLaengeSoll, Stabdaten.Rohlaenge)
                writer.WriteElementString(Settings.QUAMEVEX_StabLaengeMin, Stabdaten.MindestLaengeDesStabes)
                writer.WriteElementString(Settings.QUAMEVEX_AnzahlTeile, Stabdaten.Teiledaten.Count)
                writer.WriteElementString(Settings.QUAMEVEX_AnzahlReste, Stabdaten.AnzahlReste)
                ' wir definieren alle pro Bearbeitung um 
                Dim bearbeitungen As Integer = 0
                ' Only the machining entries of each part's first tool entry are counted, so parts
                ' with 2, 0 and 3 entries give 5. A part with no tool entry throws here and ends
                ' in the error path.
                For j As Integer = 0 To Stabdaten.Teiledaten.Count - 1
                    bearbeitungen += Stabdaten.Teiledaten(j).Werkzeugdaten(0).ProfilBearb.Count
                Next
                writer.WriteElementString(Settings.QUAMEVEX_AnzahlBearbeitungen, bearbeitungen)
                writer.WriteElementString(Settings.QUAMEVEX_AnzahlTeileInProgMDB, GetStatistik)
            End If
            Profil.GetXMLString(writer)
            Stabdaten.GetXMLString(writer, _type, StabPos)
            writer.WriteEndElement()
            writer.Close()
            ' xmlstr is set only here, so after an exception it is still empty.
            xmlstr = _builder.ToString
            _Ads.WriteXmlToSymbol(varName, xmlstr, "/dataentry")
            _Ads.WriteSymbol(_varName & Settings.QUAMEVEX_Anf_FehlerBo, False, False)
            _Ads.WriteSymbol(_Smb_Error, "")
        Catch ex As Exception
            Dim innerError As String = Texte("Fehler in {0}. Meldung: {1}", Me.GetType.Name, ex.Message)
            _Ads.WriteSymbol(_varName & Settings.QUAMEVEX_Anf_FehlerBo, True, False)
            _Ads.WriteSymbol(_Smb_Error, innerError)
            cApp.msgBoxComm(innerError)
        End Try
        ' The debug dump overwrites the same file on every job in UTF-16, and after a failure it
        ' holds an empty string.
        If System.Diagnostics.Debugger.IsAttached Then
            ' nur beim debuggen
            Dim dpath As String = IO.Path.Combine(cApp.appPath, "DebugData.xml")
            Dim writer As New System.IO.StreamWriter(dpath, False, System.Text.Encoding.Unicode)
            writer.Write(xmlstr)
            writer.Close()
        End If
        ' This runs after both the success path and the error path, so every handled request ends
        ' with its trigger False.
        _Ads.WriteSymbol(_varName & Settings.QUAMEVEX_Anf_Trigger, False, False)
    End Sub

    ''' <summary>
    ''' Opens its own connection on each call and counts the joined bar and part rows for bars whose
    ''' Freigabe is set and whose Stornierung and Fertig are empty, which gives one row per such
    ''' part.
    ''' </summary>
    Public Function GetStatistik() As Integer
        Dim anzahl As Integer
        Dim conString As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Settings.Path_Prog)
        ' Ado Connection 
        Dim con As System.Data.OleDb.OleDbConnection
        ' Verbindung herstellen
        con = New System.Data.OleDb.OleDbConnection(conString)
        ' Open runs before the Try, so if it fails there is nothing to dispose, and the exception
        ' reaches DoWork's catch.
        con.Open()
        Dim comsql As System.Data.OleDb.OleDbCommand = Nothing
        Try
        ' Beschreibung des Abfragestrings auf die Datenbank
        Dim CommandString As String = "SELECT COUNT (*)"
        CommandString = CommandString & " FROM StabDaten INNER JOIN TeileDaten ON (StabDaten.LosName = TeileDaten.LosName) AND (StabDaten.StabNr = TeileDaten.StabNr)"
        CommandString = CommandString & " WHERE (((StabDaten.Freigabe) Is Not Null) AND ((StabDaten.Stornierung) Is Null) AND ((StabDaten.Fertig) Is Null));"

        comsql = New System.Data.OleDb.OleDbCommand(CommandString, con)

        ' Datenbank auslesen
        anzahl = CInt(comsql.ExecuteScalar)
        Finally
            If comsql IsNot Nothing Then comsql.Dispose()
            ' Verbindung schließen
            con.Close()
        End Try
        Return anzahl
    End Function

    ''' <summary>
    ''' Stab is 0, so an unset value means Stab.
    ''' </summary>
    Public Enum E_Quamevex_Type
        Stab
        Teil
    End Enum

End Class
