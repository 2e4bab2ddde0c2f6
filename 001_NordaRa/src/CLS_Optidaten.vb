' Holds one production lot: a name, a machine text, an array of bar records and a filter flag. It
' moves the lot between XML, Windows Forms tree views, an OleDb database and a cutting optimizer.
' ReadXMLNode and WriteXMLFile load and save the name and bars, and the tree methods hand each bar
' the node to fill. WriteProgMdb inserts or reuses a LosNamen row, then numbers the bars from
' database maxima before each bar writes itself on the same connection. Optimieren groups bars by
' profile and colour into optimizer jobs, then replaces the bar array with the results that
' contain parts.
Imports System.Data.OleDb

''' <summary>
''' Serializable so the lot can be persisted as a whole; ICloneable.Clone gives a copy whose bars
''' are separate objects.
''' </summary>
<Serializable()> Public Class CLS_Optidaten : Implements ICloneable
    Private _ID As Integer
    Private _Name As String = ""
    Private _Maschine As String = ""
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so the Length-based growth in ReadXMLNode and
    ''' addStab works on a fresh instance.
    ''' </summary>
    Private _Stabdaten() As CLS_Stabdaten = {}
    ''' <summary>
    ''' Defaults to True; Clone and CloneGefiltert copy it unchanged, and only the bars' own flags
    ''' decide what CloneGefiltert keeps.
    ''' </summary>
    Private _Gefiltert As Boolean = True

    Public Property Maschine() As String
        Get
            Return _Maschine
        End Get
        Set(ByVal value As String)
            _Maschine = value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Stabdaten() As CLS_Stabdaten()
        Get
            Return _Stabdaten
        End Get
        Set(ByVal value As CLS_Stabdaten())
            _Stabdaten = value
        End Set
    End Property

    Public Property Gefiltert() As Boolean
        Get
            Return _Gefiltert
        End Get
        Set(ByVal value As Boolean)
            _Gefiltert = value
        End Set
    End Property

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim NeueOptidaten As New CLS_Optidaten
        NeueOptidaten.ID = _ID
        NeueOptidaten.Name = _Name
        NeueOptidaten.Maschine = _Maschine
        ' For an empty source the upper bound is -1, which gives an empty array, so the loop below
        ' does not run.
        ReDim Preserve NeueOptidaten.Stabdaten(_Stabdaten.Length - 1)
        For i As Integer = 0 To _Stabdaten.Length - 1
            ' Each bar goes through its own Clone, so changing a bar in the copy does not touch
            ' this lot's array slots.
            NeueOptidaten.Stabdaten(i) = _Stabdaten(i).Clone
        Next
        NeueOptidaten.Gefiltert = _Gefiltert
        Return NeueOptidaten
    End Function

#Region "XML"
    ''' <summary>
    ''' Appends bars to whatever is already in _Stabdaten instead of replacing it, so it should be
    ''' called on a fresh or emptied instance. Any unknown attribute or child element aborts the
    ''' read with an exception.
    ''' </summary>
    Public Sub ReadXMLNode(ByVal XML As Xml.XmlNode)
        'ID wird weggelassen da eine neue eingefügt wird!!!!!!
        If Not XML.Attributes Is Nothing Then
            For Each Attribut As Xml.XmlAttribute In XML.Attributes
                With Attribut
                    Select Case .Name
                        Case "Name"
                            _Name = .Value.Trim
                        ' Both spellings are accepted but the value is discarded, so _Maschine
                        ' keeps its current value after reading.
                        Case "Maschine", "Machine"
                        Case Else
                            Throw Texte.AsException("[34]Unbekanntes Attribut '{0}' auf XML-Ebene 'Optidaten'", Attribut.Name)
                    End Select
                End With
            Next
        End If
        If Not XML.ChildNodes Is Nothing Then
            For Each Node As Xml.XmlNode In XML.ChildNodes
                With Node
                    Select Case .Name
                        Case "Stabdaten", "BarData"
                            ' Grows the array by one per child element: with 2 bars, ReDim to
                            ' upper bound 2 gives 3 slots and the new bar goes into index 2.
                            ReDim Preserve _Stabdaten(_Stabdaten.Length)
                            _Stabdaten(_Stabdaten.Length - 1) = New CLS_Stabdaten
                            _Stabdaten(_Stabdaten.Length - 1).ReadXMLNode(Node)
                        Case Else
                            Throw Texte.AsException("[35]Unbekannter Node '{0}' auf XML-Ebene 'Optidaten'", Node.Name)
                    End Select
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes only the name attribute and the bars; Maschine, ID and Gefiltert are not written, so
    ''' a read after a write restores only the name and bars.
    ''' </summary>
    Public Sub WriteXMLFile(ByVal Writer As Xml.XmlWriter)
        With Writer
            .WriteStartElement("Optidaten")
            .WriteAttributeString("Name", _Name)
            For i As Integer = 0 To _Stabdaten.Length - 1
                _Stabdaten(i).WriteXMLFile(Writer)
            Next
            .WriteEndElement()
        End With
    End Sub
#End Region

    Public Sub toBeladeListe(ByRef TN As TreeNode)
        For Each Stab As CLS_Stabdaten In _Stabdaten
            Stab.toBeladeListe(TN)
        Next
    End Sub

    ''' <summary>
    ''' Builds a complete "Optidaten" subtree with name, machine and one branch per bar, and
    ''' attaches it to TN only after it is filled.
    ''' </summary>
    Public Sub ToTreeview(ByRef TN As TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        Dim Los_TN As New TreeNode("Optidaten")
        Los_TN.Nodes.Add(GetNodeName("Name", _Name))
        Los_TN.Nodes.Add(GetNodeName("Maschine", _Maschine))
        For Each Stab As CLS_Stabdaten In _Stabdaten
            Stab.ToTreeview(Los_TN, ShowLevel)
        Next
        TN.Nodes.Add(Los_TN)
    End Sub

    Public Sub ToSelectTreeview(ByRef TN As TreeNode)
        For Each Stab As CLS_Stabdaten In _Stabdaten
            Stab.ToSelectTreeview(TN)
        Next
    End Sub

    ''' <summary>
    ''' Bar i is matched to child i of TV.Nodes(Level0), the same order in which ToSelectTreeview
    ''' adds them. The guard skips bars without a matching node: with 5 bars but 3 child nodes, only
    ''' bars 0 to 2 are updated.
    ''' </summary>
    Public Sub UpdateSelectTreeview(ByRef TV As TreeView, ByVal Direction As CLS_Datei.E_FilterUpdateDirection, ByVal Level0 As Integer)
        For i As Integer = 0 To _Stabdaten.Length - 1
            If TV.Nodes.Count > Level0 AndAlso TV.Nodes(Level0).Nodes.Count > i Then
                _Stabdaten(i).UpdateSelectTreeview(TV, Direction, Level0, i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike the TreeNode overload, this adds name, machine and bars directly at the root of the
    ''' tree view without a wrapping node.
    ''' </summary>
    Public Sub ToTreeview(ByRef TV As TreeView, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        TV.Nodes.Add(GetNodeName("Name", _Name))
        TV.Nodes.Add(GetNodeName("Maschine", _Maschine))
        For Each Stab As CLS_Stabdaten In _Stabdaten
            Stab.ToTreeview(TV, ShowLevel)
        Next
    End Sub

    Public Function GiveTreeNodeName() As String
        Return Texte("Losname: {0}", _Name)
    End Function

#Region "Optimierung"
    ''' <summary>
    ''' Returns Nothing on success and a message string on an error or a declined overwrite;
    ''' exceptions are caught and turned into that message. Flags.Level decides how far it writes:
    ''' below Los nothing happens, and bars are written only from Staebe upward.
    ''' </summary>
    Public Function WriteProgMdb(ByVal conn As OleDbConnection, ByVal Flags As CLS_Datei.S_WriteProgMdbFlags) As String
        WriteProgMdb = Nothing
        Try
            'Losname wird eingetragen
            If Flags.Level < CLS_Datei.E_WriteLevel.Los Then Exit Function
            Dim Command As OleDbCommand
            Dim reader As OleDbDataReader
            Dim _newLos As Boolean
            Dim SQL As String
            ' In delete mode an existing lot of the same name is removed first and always gets a
            ' new ID. Otherwise an existing row is reused.
            If Flags.DeleteProdLos Then
                _newLos = True
                If _Name <> "" Then
                    SQL = "SELECT LosNamen.ID, LosNamen.LosName"
                    SQL &= " FROM LosNamen"
                    SQL &= " WHERE(((LosNamen.LosName) = ?));"
                Else
                    ' The empty-name check exists only in this branch; the other branch looks up
                    ' and may insert an empty name.
                    Return Texte("Fehler Beim schreiben beim Einlesen von Fertigungsdaten. Es ist kein Losname angegeben!")
                End If

                Command = New OleDbCommand(SQL, conn)
                Command.Parameters.AddWithValue("LosName", _Name)
                reader = Command.ExecuteReader
                If reader.Read Then
                    reader.Close()
                    If Flags.ShowOverrideLos Then
                        'Bei unbenutzten Löschen/Überschreiben nachfragen
                        Dim msgb As New MyMessageBox(Texte("Das Fertigungslos ""{0}"" ist bereits in der Prog.MDB. Soll es überschrieben werden?", _Name), Texte("Sicherheitsabfrage"), MessageBoxButtons.YesNo)
                        'Las so den eher hack ist. die messagebox ist toplevel da die fenster sonst alle irgendwie hinter dem BRALANOR stehen
                        'end thread beendet auch die msgb falls die nicht weggeklickt wird
                        msgb.WindowState = FormWindowState.Minimized
                        ' The box is shown modeless and then polled: DoEvents keeps the UI
                        ' responsive and the loop checks every 250 ms until a button sets
                        ' DialogResult.
                        msgb.Show()
                        msgb.WindowState = FormWindowState.Normal
                        msgb.TopMost = True
                        msgb.Focus()
                        ' OnChangeMessageBit is raised with True before the wait and with False
                        ' after it, so listeners know while the question is open.
                        OnChangeMessageBit(True)
                        While msgb.DialogResult = DialogResult.None
                            Application.DoEvents()
                            System.Threading.Thread.Sleep(250)
                        End While
                        OnChangeMessageBit(False)
                        msgb.Dispose()
                        If msgb.DialogResult = Windows.Forms.DialogResult.No Then
                            Return Texte("Los ist bereits in Prog.Mdb vorhanden und soll nicht überschrieben werden")
                        End If
                    End If
                    'Statt das Los zu überschreiben, dürfen wir es nicht auch einfach löschen, denn die Programmierdaten 
                    'Sind meistens noch einzutragen und dabei dürfen diese ja nicht gelöscht werden.
                    Dim tempstr As String = DeleteLosFromProgMdb(conn, _Name, Flags)
                    If tempstr Is Nothing = False Then
                        Return tempstr
                    End If

                End If
                reader.Close()
            Else
                SQL = "SELECT LosNamen.ID, LosNamen.LosName"
                SQL &= " FROM LosNamen"
                SQL &= " WHERE(((LosNamen.LosName) = ?));"
                Command = New OleDbCommand(SQL, conn)
                Command.Parameters.AddWithValue("LosName", _Name)
                reader = Command.ExecuteReader
                If reader.Read Then
                    'Es kann ja nach vorherigen versuchen bereits eine Losnummer angesetzt worden sein (z.b. beim Programmieren-Fenster der untereinander liegenden Maschinen(hintergrundprogrammierung))
                    FormatedDataReader(reader, "ID", _ID)
                    _newLos = False
                Else
                    _newLos = True
                End If
                reader.Close()

            End If
            If _newLos Then
                ' A new lot gets MAX(ID)+1: with a largest ID of 41 the lot is inserted as 42. If
                ' no row comes back, _ID keeps its previous value and is still incremented.
                SQL = "SELECT MAX(ID) AS ID FROM LosNamen"
                Command = New OleDbCommand(SQL, conn)
                reader = Command.ExecuteReader
                If reader.Read Then
                    FormatedDataReader(reader, "ID", _ID)
                Else
                    'Keine Zeile gefunden, Tabelle scheint Leer zu sein!
                    'Programm normal fortfahren
                End If
                _ID += 1
                reader.Close()
                Command.Dispose()
                'Neuen Datensatz einfügen
                Dim SQL_Build As New CLS_SQLStringBuilder
                Dim Write_Com As New OleDbCommand
                SQL_Build.AddValueParameter("ID", _ID)
                SQL_Build.AddValueParameter("LosName", _Name)
                ' Freigabe is set to the current time only when the flag asks for it; LadeDatum is
                ' always set to now.
                If Flags.SetzeFreigabe Then SQL_Build.AddValueParameter("Freigabe", Now)
                SQL_Build.AddValueParameter("LadeDatum", Now)

                Write_Com = New OleDbCommand(SQL_Build.GetInsertString("LosNamen"), conn)
                Write_Com.Parameters.AddRange(SQL_Build.Parameters)
                Write_Com.ExecuteNonQuery()
                Write_Com.Dispose()
                SQL_Build.Clear()
                Write_Com.Dispose()

            End If

            If Not _Stabdaten Is Nothing _
                AndAlso _Stabdaten.Length > 0 _
                And Flags.Level >= CLS_Datei.E_WriteLevel.Staebe Then

                'Die Stab IDs prüfen. Gibt ja eine unterschied zwischen Online und Archivoptimierung
                'Die stabnummern aber nur bei archivoptimierung mal neu setzen
                SQL = "SELECT MAX(ID) AS ID FROM Stabdaten"
                Command = New OleDbCommand(SQL, conn) 'Hier noch die vorhandene Verbindung benutzen
                reader = Command.ExecuteReader

                If reader.Read Then
                    ' StabIDs continue after the table's largest ID and are consecutive: with a
                    ' maximum of 100 and three bars they become 101, 102 and 103.
                    FormatedDataReader(reader, "ID", _Stabdaten(0).StabID)
                Else
                    'Keine Zeile gefunden, Tabelle scheint Leer zu sein!
                    'Programm normal fortfahren
                End If
                _Stabdaten(0).StabID += 1
                reader.Close()
                Command.Dispose()
                For i As Integer = 1 To _Stabdaten.Length - 1
                    _Stabdaten(i).StabID = _Stabdaten(i - 1).StabID + 1
                Next

                ' Starts from the highest StabNr already stored for this lot name, or 0 if
                ' FormatedDataReader finds none.
                Dim StabnummerLos As Integer = 0
                SQL = "SELECT MAX(StabNr) AS StabNr FROM Stabdaten"
                SQL &= " WHERE(((Stabdaten.LosName) = ?));"
                Command = New OleDbCommand(SQL, conn) 'Hier noch die vorhandene Verbindung benutzen
                Command.Parameters.AddWithValue("LosName", _Name)
                reader = Command.ExecuteReader
                If reader.Read Then
                    FormatedDataReader(reader, "StabNr", StabnummerLos)
                End If
                reader.Close()
                Command.Dispose()

                'Damit die StabNr eindeutig (für die filterung) ist muss hier verglichen in der Datenbank (StabNummerLos) verglichen werden denn es kann Stäbe geben die schon geschnitten wurden
                For i As Integer = 0 To _Stabdaten.Length - 1
                    StabnummerLos += 1
                    If _Stabdaten(i).StabNr < StabnummerLos Then _Stabdaten(i).StabNr = StabnummerLos
                    StabnummerLos = _Stabdaten(i).StabNr
                    If Not _Stabdaten(i).Teiledaten Is Nothing AndAlso _Stabdaten(i).Teiledaten.Length > 0 Then
                        For t As Integer = 0 To _Stabdaten(i).Teiledaten.Length - 1
                            _Stabdaten(i).Teiledaten(t).StabNr = _Stabdaten(i).StabNr
                        Next
                    End If

                Next

                ' The first bar that reports an error stops the loop and its message is returned.
                ' Bars written before it stay in the database because no transaction is used.
                For Each Stab As CLS_Stabdaten In _Stabdaten
                    Dim X As String = Stab.WriteProgMdb(conn, _Name, Flags)
                    If X Is Nothing = False Then Return X
                Next

            End If
            ' The log entry is skipped when the flags disable it; an earlier return on error also
            ' skips it.
            If Flags.DisableLogEntry = False Then
                Log.Add(Texte("Schreibe Losname: {0} in ProgMdb", _Name), Mod_Main.E_MachineID.BRALANOR, CLS_Log.E_LogType.Information)
            End If
        Catch Ex As Exception
            ' The message names the runtime class and the exception text, so the caller sees which
            ' level failed.
            Return Texte("Fehler beim schreiben von Fertigungsdaten in die Prog.MDB(Ebene:{0}, Msg:{1}", Me.GetType.Name, Ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Removes the lot's Druckdaten rows and then its LosNamen row, both matched by name. Stabdaten
    ''' rows are not deleted here. Returns Nothing on success or an error message.
    ''' </summary>
    Private Function DeleteLosFromProgMdb(ByVal conn As OleDbConnection, ByVal Losname As String, ByVal Flags As CLS_Datei.S_WriteProgMdbFlags) As String
        DeleteLosFromProgMdb = Nothing
        Try
            ' Logged for all machines, unlike the insert log in WriteProgMdb, which names a single
            ' machine.
            Log.Add(Texte("Lösche Losname: {0} aus ProgMdb", Losname), E_MachineID.ALL, CLS_Log.E_LogType.Information)
            'Druckdaten löschen
            Dim SQLStr As New CLS_SQLStringBuilder
            SQLStr.AddWhereParameter("LosName", Losname)
            Dim Com As New OleDbCommand(SQLStr.GetDeleteString("Druckdaten"), conn)
            Com.Parameters.AddRange(SQLStr.Parameters)
            Com.ExecuteNonQuery()
            Com.Dispose()
            SQLStr.Clear()
            Com.Dispose()

            'Losname löschen
            SQLStr = New CLS_SQLStringBuilder
            SQLStr.AddWhereParameter("LosName", Losname)
            Com = New OleDbCommand(SQLStr.GetDeleteString("LosNamen"), conn)
            Com.Parameters.AddRange(SQLStr.Parameters)
            Com.ExecuteNonQuery()
            Com.Dispose()
            SQLStr.Clear()
            Com.Dispose()
        Catch Ex As Exception
            Return Texte("Fehler beim löschen von Fertigungsdaten in die Prog.MDB(Ebene:{0}, Msg:{1}", Me.GetType.Name, Ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Stores the bar's Clone rather than the passed object; Optimieren already passes a clone, so
    ''' those bars are copied twice.
    ''' </summary>
    Public Sub addStab(ByVal Stab As CLS_Stabdaten)
        ReDim Preserve _Stabdaten(_Stabdaten.Length)
        _Stabdaten(_Stabdaten.Length - 1) = Stab.Clone
    End Sub

    ''' <summary>
    ''' Copies the lot but keeps only bars whose Gefiltert is True, each reduced through its own
    ''' CloneGefiltert. If no bar is flagged, the copy has an empty array.
    ''' </summary>
    Public Function CloneGefiltert() As CLS_Optidaten
        CloneGefiltert = New CLS_Optidaten
        With CloneGefiltert
            .ID = _ID
            .Name = _Name
            .Maschine = _Maschine
            ' Upper bound -1 empties the array before bars are appended one at a time.
            ReDim Preserve .Stabdaten(-1)
            For i As Integer = 0 To _Stabdaten.Length - 1
                If _Stabdaten(i).Gefiltert Then
                    ReDim Preserve CloneGefiltert.Stabdaten(CloneGefiltert.Stabdaten.Length)
                    CloneGefiltert.Stabdaten(CloneGefiltert.Stabdaten.Length - 1) = _Stabdaten(i).CloneGefiltert
                End If
            Next
            CloneGefiltert.Gefiltert = _Gefiltert
        End With
    End Function

    ''' <summary>
    ''' An index outside the array is ignored. Later bars are shifted down one slot as clones and
    ''' the array shrinks by one. With 4 bars and index 1, slots 2 and 3 move to 1 and 2 and the
    ''' array keeps 3 bars; removing the only bar leaves an empty array.
    ''' </summary>
    Public Sub RemoveStabAt(ByVal index As Integer)
        If index >= 0 And index <= _Stabdaten.Length - 1 Then
            For i2 As Integer = index To _Stabdaten.Length - 2
                _Stabdaten(i2) = _Stabdaten(i2 + 1).Clone
            Next
            ReDim Preserve _Stabdaten(_Stabdaten.Length - 2)
        End If

    End Sub

    ''' <summary>
    ''' Returns the leftovers dialog result, or OK when no dialog is shown. On Cancel the bar array
    ''' is left unchanged; otherwise it is replaced by the optimizer results.
    ''' </summary>
    Public Function Optimieren(ByVal ProfilePath As String, _
                               ByVal Saegeblattbreite As Double, _
                               ByVal Machine As Mod_Main.E_MachineID, _
                               ByVal ShowResteDialog As Boolean) As DialogResult

        Notifyer.AddNotify(Texte("SYRINEX-Produktionsdatenserver"), Texte("Beginne mit dem optimieren des Loses: ""{0}""", _Name), False, True)
        System.Windows.Forms.Application.DoEvents()
        Optimieren = DialogResult.OK
        Dim _liefDaten As New List(Of CLS_DateiOptimierer)
        'Optimierung für jeden Bar(Profil) durchführen.
        For Each Stab As CLS_Stabdaten In _Stabdaten
            Dim AktiveID As Integer = -1
            'Checken ob es schon eine OptimierungsID bereits gibt mit diesem Profil:
            For i As Integer = 0 To _liefDaten.Count - 1
                ' Bars with the same trimmed profile name and colour share one optimizer job.
                If _liefDaten(i).Profil.Name.Trim = Stab.ProfilName.Trim _
                        AndAlso _liefDaten(i).Profil.Profilfarbe.Trim = Stab.Profilfarbe.Trim Then
                    'Diesen then block ausführen
                    AktiveID = i
                    Exit For
                End If
            Next

            'Nicht gefunden dann eine neue Erstellen und die Resteverwaltung aufwiedern:
            If AktiveID = -1 Then
                ' A new job loads its profile from the profile database. When leftover management
                ' is on, the stored leftovers of that profile and colour are added as bars before
                ' the lot's own bars.
                Dim LiefDat As New CLS_DateiOptimierer
                LiefDat.Profil = New CLS_Profil
                LiefDat.Profil.ReadProfileMDB(ProfilePath, Stab.ProfilName, Stab.Profilfarbe, Machine)
                If Settings.ResteVerwaltenUndOptimieren Then
                    Dim IstReste As List(Of CLS_Rest) = CLS_Rest.GetReste(Stab.ProfilName, Stab.Profilfarbe, False)
                    For Each Rest As CLS_Rest In IstReste
                        LiefDat.Staebe.Add(Rest.toStab(Stab))
                    Next
                End If
                _liefDaten.Add(LiefDat)
                AktiveID = _liefDaten.Count - 1
            End If

            'Stab und Rest hinzufügen
            Stab.Rohlaenge = _liefDaten(AktiveID).Profil.Rohlaenge
            Stab.ResteID = -1
            ' Only the bar shell is added here; its parts are cloned separately into the job's
            ' part list, so the optimizer can redistribute them.
            _liefDaten(AktiveID).Staebe.Add(Stab.CloneOnlyStab)

            'Halbfabrikate hinzufügen
            For Each Teil As CLS_Teiledaten In Stab.Teiledaten
                _liefDaten(AktiveID).Teile.Add(Teil.Clone)
            Next
        Next

        ' The dialog is shown non-modally, put in front and polled every 50 ms until a button sets
        ' DialogResult.
        If Settings.ResteVerwaltenUndOptimieren And ShowResteDialog Then
            Dim NewFrm As New FRM_OptimierungenBenutzteResteAnzeigen
            NewFrm.Optimierungen = _liefDaten
            NewFrm.WindowState = FormWindowState.Minimized
            NewFrm.Show()
            NewFrm.WindowState = FormWindowState.Normal
            NewFrm.TopMost = True
            While NewFrm.DialogResult = Windows.Forms.DialogResult.None
                System.Threading.Thread.Sleep(50)
                Application.DoEvents()
            End While
            Optimieren = NewFrm.DialogResult
            If Optimieren = DialogResult.Cancel Then Exit Function
        End If

        ' Also reached when leftover management is off, because Optimieren then still holds the OK
        ' set at the start.
        If Optimieren = DialogResult.OK Or ShowResteDialog = False Then
            'Reste anzeige Okey ausgewählt
            'Stabliste leer machen
            ReDim Preserve _Stabdaten(-1)

            'Datei Optimieren:
            For i As Integer = 0 To _liefDaten.Count - 1
                _liefDaten(i).Optimize(Saegeblattbreite) 'Jetzt neue Optimierung

                For Each NeueStäbe As CLS_Stabdaten In _liefDaten(i).Ergebniss
                    ' Result bars without parts are dropped, so unused leftovers or empty bars do
                    ' not become part of the lot.
                    If NeueStäbe.Teiledaten.Length > 0 Then
                        addStab(NeueStäbe.Clone) 'Alle stäbe übernehmen die auch Teile haben
                    End If
                Next
            Next
        End If
    End Function

    ''' <summary>
    ''' Bars with a ResteID of 0 or more came from stored leftovers; each such leftover is marked as
    ''' planned for this lot under the bar's current StabNr.
    ''' </summary>
    Public Sub SetzeVerplantStatus()
        For Each Stab As CLS_Stabdaten In _Stabdaten
            If Stab.ResteID > -1 Then
                CLS_Rest.ChangeVerplanung(Stab.ResteID, _Name, Stab.StabNr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hands the barcode update to each bar; the lot itself holds no part numbers.
    ''' </summary>
    Public Sub AddTeileNummerZuBarcode()
        For Each Stab As CLS_Stabdaten In _Stabdaten
            Stab.AddTeileNummerZuBarcode()
        Next
    End Sub
#End Region
End Class
