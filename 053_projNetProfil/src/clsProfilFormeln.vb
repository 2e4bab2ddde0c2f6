' Keeps named formulas and the places they are used per profile, loads them from and saves them to
' the connProf database, and evaluates them to write results back into table columns. Formula
' texts live in dicFormeln (name to text), and each target, keyed as "BEZ#wkz#BNr#COLUMN", lives
' in dicFormelNamen as a clsData that maps profile names to formula names, with "all" as the
' fallback. The constructor reads XML from the Formeln and Formeleinsatz tables and hands it to
' init; every editing method sets flagSave, and save or the timer writes both XML documents back
' to row ID=1 and to files. evalFormel loads PH, PB and UE through initFormelnKontext, records the
' row in curEvalData and evaluates with cfE, whose missing-variable callback findMissingVars
' fetches @, & and $ values by SQL; calcFormel, calcKopf and calcProfil then update the database.
' The exp dictionaries are a second store, filled through setFormel's export flags and serialized
' by getExportXML.
Imports ADODB
Imports System.Data.OleDb
Imports System.Threading
Imports System.Xml
Friend Class clsProfilFormeln
    ''' <summary>
    ''' Targets keyed by the description upper-cased and trimmed, wkz, BNr and the upper-cased
    ''' column name, joined with "#", for example "BOHREN#2#5#TIEFE". Every lookup rebuilds the key
    ''' the same way, so any new writer must build it identically or its entry is never found.
    ''' </summary>
    Friend dicFormelNamen As Generic.Dictionary(Of String, clsData)
    ''' <summary>
    ''' Formula name to expression text. dicProfile values refer to these names; a name missing here
    ''' makes lookups fall back to "all" or report formelDefindedNotFound, and save writes this
    ''' dictionary as the Formeln XML.
    ''' </summary>
    Friend dicFormeln As Generic.Dictionary(Of String, String)
    ''' <summary>
    ''' Export copy of dicFormelNamen, filled only through setFormel with export or onlyExport,
    ''' turned into XML by getExportXML and replaced by initExport.
    ''' </summary>
    Friend expFormelNamen As Generic.Dictionary(Of String, clsData)
    ''' <summary>
    ''' Export copy of dicFormeln with the same life cycle as expFormelNamen.
    ''' </summary>
    Friend expFormeln As Generic.Dictionary(Of String, String)
    ''' <summary>
    ''' Evaluation context holding the variables; created with findMissingVars as the callback for
    ''' names it cannot resolve, and filled by initFormelnKontext before each evaluation.
    ''' </summary>
    Friend cfC As F_IP.Context
    ''' <summary>
    ''' Expression bound to cfC; evalFormel swaps its text in, and callers read cfE.Errors right
    ''' after evaluation to detect failure.
    ''' </summary>
    Friend cfE As F_IP.Expression
    ''' <summary>
    ''' Snapshot of one profile entry used by the rename methods: they collect these while
    ''' enumerating dicFormelNamen and call deleteFormel and setFormel afterwards, because changing
    ''' a Dictionary during For Each over it throws.
    ''' </summary>
    Friend Class clsDeleteFormelData
        ''' <summary>
        ''' Profile &amp; "#" &amp; target key, unique for each profile of each target, so the
        ''' snapshot dictionary never receives the same key twice in one pass.
        ''' </summary>
        Friend oldkey As String
        Friend bez As String
        Friend wkz As Long
        Friend BNr As Long
        Friend Spalte As String
        Friend profil As String
        Friend formel As String
        Friend formelName As String
    End Class
    ''' <summary>
    ''' Result item of getFormel, one per profile entry found (the requested profile and "all");
    ''' formel stays empty when the name has no text in dicFormeln.
    ''' </summary>
    Friend Class clsProfilNamen
        Public profil As String
        Public formel As String
        Public formelname As String
        Public Sub New(vProfil As String, vFormelname As String)
            profil = vProfil
            formelname = vFormelname
            formel = ""
        End Sub
        Public Sub New(vProfil As String, vFormelname As String, vFormel As String)
            profil = vProfil
            formelname = vFormelname
            formel = vFormel
        End Sub
    End Class
    ''' <summary>
    ''' One formula target, a combination of description, wkz, BNr and column, with its
    ''' profile-to-formula-name map. ToString writes it as an &lt;Einsatz&gt; element that init
    ''' reads back.
    ''' </summary>
    Friend Class clsData
        Friend bez As String
        Friend wkz As Long
        Friend BNr As Long
        ''' <summary>
        ''' ReadOnly after construction, so putting a target on another column means building a new
        ''' clsData through setFormel.
        ''' </summary>
        Friend ReadOnly Spalte As String
        ''' <summary>
        ''' Built from the constructor's arguments; for bez " Bohren ", wkz 2, BNr 5 and Spalte
        ''' "Tiefe " it becomes "BOHREN#2#5#Tiefe", with the column keeping its case. Rename
        ''' snapshots and the deletion logs use it.
        ''' </summary>
        Friend key As String
        ''' <summary>
        ''' Profile name to formula name. The key "all" serves as the fallback for any profile
        ''' without its own entry in getFormel, getToolTip, getFormelStatus, calcFormel and
        ''' copyFormel.
        ''' </summary>
        Friend ReadOnly dicProfile As New Generic.Dictionary(Of String, String)
        Public Sub New(bez As String, wkz As Long, BNr As Long, Spalte As String, profil As String, formelName As String, formel As String)
            ' If bez or Spalte is Nothing, the ToUpper or Trim call throws and the exception is
            ' swallowed; key then stays Nothing and dicProfile stays empty.
            Try
                Me.bez = bez
                Me.wkz = wkz
                Me.BNr = BNr
                Me.Spalte = Spalte
                key = bez.ToUpper.Trim & "#" & wkz & "#" & BNr & "#" & Spalte.Trim
                If dicProfile.ContainsKey(profil) Then
                    dicProfile.Remove(profil)
                End If
                ' Only the one profile given here is entered; callers add further profiles
                ' directly on dicProfile.
                dicProfile.Add(profil, formelName)
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Returns one &lt;Einsatz&gt; element with a &lt;Profil&gt; child per profile entry.
        ''' Example: bez "Kopfdatum", wkz 0, BNr 0, Spalte "X1" and the entry "all" to "H1" give
        ''' &lt;Einsatz Bearb="Kopfdatum" Wkz="0" BNr="0" Spalte="X1"&gt;, then &lt;Profil
        ''' Name="all" FormelName="H1"&gt;&lt;/Profil&gt;, then &lt;/Einsatz&gt;. Any exception
        ''' yields "".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim lret As String = ""
            Try
                Dim sb As New System.Text.StringBuilder
                sb.AppendLine("")
                For Each kvp As Generic.KeyValuePair(Of String, String) In dicProfile
                    ' SecurityElement.Escape turns <, >, &, " and ' into entities, so names with
                    ' quotes stay inside the attribute. For example, a"b becomes a&quot;b.
                    sb.AppendLine("<Profil Name=""" & Security.SecurityElement.Escape(kvp.Key) & """ FormelName=""" & Security.SecurityElement.Escape(kvp.Value.ToString) & """></Profil>")
                Next
                ' The attribute names Bearb, Wkz, BNr and Spalte are exactly the ones init selects
                ' with @Bearb, @Wkz, @BNr and @Spalte, so renaming one here breaks loading.
                lret = "<Einsatz Bearb=""" & Security.SecurityElement.Escape(bez) & """ Wkz=""" & wkz & """ BNr=""" & BNr & """ Spalte=""" & Spalte & """>" & sb.ToString & "</Einsatz>"
            Catch ex As Exception

            End Try
            Return lret
        End Function
    End Class
    ''' <summary>
    ''' Mode for deleteFormel. Its Select Case compares by equality, so each value acts on its own
    ''' and never as a combination of bits.
    ''' </summary>
    <Flags>
    Public Enum enumFormelDelStatus As Integer
        none = 0
        ''' <summary>
        ''' Only warns when flagDelFormelAfterEdit is False; deletes otherwise.
        ''' </summary>
        updateFormelAfterEdit = 1
        ''' <summary>
        ''' Default mode: asks once before removing.
        ''' </summary>
        delFormelDirect = 2
        ''' <summary>
        ''' Takes the same path as delFormelDirect inside deleteFormel.
        ''' </summary>
        delProfilBearbCell = 3
        ''' <summary>
        ''' Removes without a dialog; the rename methods use it.
        ''' </summary>
        delFormelDirectNoMsg = 4
    End Enum
    ''' <summary>
    ''' Result of getFormelStatus, compared by equality in deleteFormel; the "All" variants mean the
    ''' "all" entry was used.
    ''' </summary>
    <Flags>
    Public Enum enumFormelStatus As Integer
        none = 0
        ''' <summary>
        ''' No target entry, a rejected column, or no entry for either the profile or "all".
        ''' </summary>
        nonFormelDefined = 1
        ''' <summary>
        ''' The result equals the given value, or the caller asked for "all" and nothing was
        ''' evaluated.
        ''' </summary>
        formelDefindedValueEquel = 2
        formelDefindedValueEquelAll = 3
        ''' <summary>
        ''' The result differs from the given value; deleteFormel may then remove the entry.
        ''' </summary>
        formelDefindedValueNotEquel = 4
        formelDefindedValueNotEquelAll = 5
        ''' <summary>
        ''' Evaluation reported errors, gave Nothing, or threw.
        ''' </summary>
        formelDefindedWithError = 6
        ''' <summary>
        ''' The formula name is assigned but has no text in dicFormeln.
        ''' </summary>
        formelDefindedNotFound = 7
        ''' <summary>
        ''' Returned by a nested call while another getFormelStatus call is running.
        ''' </summary>
        overrun = 8
    End Enum
    ''' <summary>
    ''' Dirty flag set by the editing methods and by some lookups; save returns at once while it is
    ''' False unless called with force.
    ''' </summary>
    Private flagSave As Boolean = False
    Private kopfView As DataView
    ''' <summary>
    ''' When True, the next tick with none of the three watched forms visible calls save(True). init
    ''' sets it at its end; save, Close and the tick clear it.
    ''' </summary>
    Friend flagTimerSave As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so tmrSave_Tick is wired to it; the constructor creates and starts it
    ''' with a 3000 ms interval.
    ''' </summary>
    Private WithEvents tmrSave As System.Windows.Forms.Timer
    ''' <summary>
    ''' The row the current evaluation belongs to. evalFormel fills it before Eval, and
    ''' findMissingVars builds its WHERE clauses from profil, bez, BNr and wkz.
    ''' </summary>
    Friend Class clsEvalData
        Public profil As String
        Public bez As String
        Public wkz As Long
        Public BNr As Long
        Public myFormel As String
        Public Property Formel As String
            Get
                Return myFormel
            End Get
            Set(value As String)
                myFormel = value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' A single shared instance, overwritten by every evalFormel call.
    ''' </summary>
    Friend curEvalData As New clsEvalData
    ''' <summary>
    ''' The order matters. The dictionaries and the evaluator are built first so later steps can use
    ''' them. Then the database is opened, both XML tables are read (and created when missing), init
    ''' parses them, and only then is the save timer started. If openProf() returns more than zero,
    ''' the constructor stops with empty dictionaries and no timer.
    ''' </summary>
    Public Sub New()
        Dim formeln As String = ""
        Dim flagImport As Boolean = False
        Dim formelEinsatz As String = ""
        Dim flagImportEinsatz As Boolean = False
        ' Cleared so that save and the timer tick are not blocked for this instance.
        flagProgEnde = False

        Try
            dicFormelNamen = New Generic.Dictionary(Of String, clsData)(5)
            dicFormeln = New Generic.Dictionary(Of String, String)(5)
            expFormelNamen = New Generic.Dictionary(Of String, clsData)(5)
            expFormeln = New Generic.Dictionary(Of String, String)(5)
        Catch ex As Exception

        End Try
        Try
            ' The evaluator calls findMissingVars for any variable not already in cfC.
            cfC = New F_IP.Context(AddressOf findMissingVars)
            cfE = New F_IP.Expression(cfC)
        Catch ex As Exception

        End Try
        Try
            If openProf() > 0 Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            ' Each schema row is checked by name; a table that is not listed keeps its flag False
            ' and is created below. Names are compared upper-cased, so "formeln" matches too.
            Dim DT As DataTable = GetTables(connProf)
            If DT IsNot Nothing Then
                If DT.Rows.Count > 0 Then
                    For Each dr1 As DataRow In DT.Rows
                        Try
                            If dr1("TABLE_NAME").ToString.ToUpper = "FORMELN" Then
                                Dim SQL As String = ""

                                SQL = "Select Formeln from Formeln"
                                Dim cmd As New System.Data.OleDb.OleDbCommand(SQL, connProf)
                                Dim dr As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                                ' Only the first row is read; save always updates the row with
                                ' ID=1, so that row holds the whole XML document.
                                If dr.HasRows Then
                                    dr.Read()
                                    formeln = (dr("Formeln").ToString())
                                    ' An existing but empty table also leaves the flag False:
                                    ' CREATE TABLE below then fails silently, and the INSERT still
                                    ' adds row 1.
                                    flagImport = True
                                End If
                                dr.Close()
                            End If
                            If dr1("TABLE_NAME").ToString.ToUpper = "FORMELEINSATZ" Then
                                Dim SQL As String = ""

                                SQL = "Select Formeleinsatz from Formeleinsatz"
                                Dim cmd As New System.Data.OleDb.OleDbCommand(SQL, connProf)
                                Dim dr As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                                If dr.HasRows Then
                                    dr.Read()
                                    formelEinsatz = (dr("Formeleinsatz").ToString())
                                    flagImportEinsatz = True
                                End If
                                dr.Close()
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' CREATE and INSERT sit in separate Try blocks so the INSERT still runs when the table
            ' already exists.
            If flagImport = False Then
                Try

                    Dim sqlP As String = "CREATE TABLE Formeln (ID INTEGER, Formeln MEMO);"
                    Dim cmd As New OleDbCommand(sqlP, connProf)

                    cmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try
                Try
                    ' Inserts row 1 holding a single space, written as "" "" inside the VB string;
                    ' init trims it to empty and skips parsing, so a new database starts with no
                    ' formulas.
                    Dim sqlP As String = "Insert into Formeln (ID,Formeln) Values (" & CInt(1) & ","" "")"
                    Dim cmd As New OleDbCommand(sqlP, connProf)

                    cmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

        Try
            If flagImportEinsatz = False Then
                Try

                    Dim sqlP As String = "CREATE TABLE Formeleinsatz (ID INTEGER,Formeleinsatz MEMO);"
                    Dim cmd As New OleDbCommand(sqlP, connProf)

                    cmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try
                Try
                    Dim sqlP As String = "Insert into Formeleinsatz (ID,Formeleinsatz) Values (" & CInt(1) & ","" "")"
                    Dim cmd As New OleDbCommand(sqlP, connProf)

                    cmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

        Try
            ' The connection is closed and reopened after the table checks, as after every batch
            ' of writes in this class; failures are ignored.
            connProf.Close()
            connProf.Open()
        Catch ex As Exception

        End Try
        Try
            ' Neither a reset nor a calculation: the loaded XML is merged into the empty
            ' dictionaries built above.
            init(formeln, formelEinsatz)
        Catch ex As Exception

        End Try
        Try
            flagTimerSave = False
            ' A Windows Forms timer, so tmrSave_Tick runs on the UI thread every 3 seconds.
            tmrSave = New System.Windows.Forms.Timer
            tmrSave.Interval = 3000
            tmrSave.Enabled = True
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Loads the profile's Profilhoehe, Profilbreite and Ueberschlag from the in-memory
    ''' dsProfilListe table into cfC as PH, PB and UE. The Static cache, shared by all instances,
    ''' lets a repeated call for the same profile reinsert the stored values without searching the
    ''' table. Only the path that reads the profile row sets the result to True; the empty-profile
    ''' and cache paths return False.
    ''' </summary>
    Public Function initFormelnKontext(profil As String, Optional force As Boolean = False) As Boolean
        Static lastProfil As String = ""
        Static lastPH As Double
        Static lastPB As Double
        Static lastUE As Double

        ' force clears the cache, so the next call rereads dsProfilListe even for the same
        ' profile.
        If force Then
            lastProfil = ""
        End If
        Try
            ' Empty profile: the variables are reset and none are inserted, so any PH, PB or UE in
            ' a formula goes to findMissingVars, which fails for names without an @, & or $
            ' prefix.
            If profil = "" Then
                lastProfil = profil
                cfC.ResetVars()
                Exit Function
            End If
            ' Cache hit: the variables are reset and the three stored values inserted again. This
            ' path runs for every evaluation of the same profile, so dsProfilListe is searched
            ' only when the profile changes or after force.
            If lastProfil = profil Then
                cfC.ResetVars()
                cfC.InsertVar("PH", lastPH)
                cfC.InsertVar("PB", lastPB)
                cfC.InsertVar("UE", lastUE)
                Exit Function
            End If
        Catch ex As Exception

        End Try
        Try
            cfC.ResetVars()
            lastProfil = ""
        Catch ex As Exception

        End Try
        Try
            Dim profDatas() As DataRow = Nothing
            Dim profData As DataRow = Nothing

            Dim ph As Double
            Dim flagKomplett As Boolean = True
            Try
                ' Filters the DataTable with a quoted string in which quotes are doubled, so
                ' O'Neil becomes 'O''Neil'. An invalid filter exits and returns False.
                profDatas = dsProfilListe.Tables(sProfilListe).Select("Profilname='" & Replace(profil, "'", "''") & "'")
            Catch ex As Exception
                Exit Function
            End Try
            Try
                ' Only the first matching row is used; no match resets the variables and leaves
                ' the cache empty.
                If profDatas.Length >= 1 Then
                    profData = profDatas(0)
                Else
                    cfC.ResetVars()
                    Exit Function
                End If
            Catch ex As Exception

            End Try
            Try
                ph = 0
                ' A DBNull value or a missing column makes the conversion throw, so PH is not
                ' inserted and flagKomplett turns False.
                ph = profData("Profilhoehe")
                cfC.InsertVar("PH", ph)
                lastPH = ph
            Catch ex As Exception
                flagKomplett = False
            End Try
            Try
                ph = 0
                ph = profData("Profilbreite")
                cfC.InsertVar("PB", ph)
                lastPB = ph
            Catch ex As Exception
                flagKomplett = False
            End Try
            Try
                ph = 0
                ' Ueberschlag is optional: when the column is absent, UE is inserted as 0.
                If dsProfilListe.Tables(sProfilListe).Columns.Contains("Ueberschlag") Then
                    ph = profData("Ueberschlag")
                End If
                cfC.InsertVar("UE", ph)
                lastUE = ph
            Catch ex As Exception
                flagKomplett = False
            End Try
            ' True is returned even when some values failed; flagKomplett decides only whether the
            ' cache is recorded.
            initFormelnKontext = True
            ' The cache is recorded only once all three values have been loaded.
            If flagKomplett Then lastProfil = profil
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Replaces both export dictionaries, dropping everything gathered since the last export.
    ''' </summary>
    Public Sub initExport()
        Try
            expFormelNamen = New Generic.Dictionary(Of String, clsData)(5)
            expFormeln = New Generic.Dictionary(Of String, String)(5)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the export &lt;Formeln&gt; fragment followed by the &lt;Formeleinsatz&gt; fragment,
    ''' two top-level elements in one string, or "" on error. By default the export dictionaries are
    ''' cleared afterwards, so each call returns only what was gathered since the previous one.
    ''' </summary>
    Public Function getExportXML(Optional init As Boolean = True) As String
        Dim lret As String = ""
        Try
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine(formelnToString(True))
            sb.AppendLine(formelnNamenToString(True))
            lret = sb.ToString
        Catch ex As Exception
            lret = ""
        End Try
        Try
            If init Then
                initExport()
            End If
        Catch ex As Exception

        End Try
        Return lret
    End Function

    ''' <summary>
    ''' Parses the Formeln XML into dicFormeln and then the Formeleinsatz XML into dicFormelNamen.
    ''' Formula texts must come first, because an assignment is kept only when its formula name
    ''' already has text. reset asks the user and then rebuilds every dictionary and the evaluator;
    ''' calc recomputes each loaded assignment through calcFormel. Parse errors set loadErr, which
    ''' makes save refuse to write.
    ''' </summary>
    Public Sub init(formeln As String, formelNamen As String, Optional reset As Boolean = False, Optional calc As Boolean = False)
        If reset Then
            Try
                ' A system-modal OK/Cancel dialog; Cancel turns reset off, so the XML is merged
                ' into the current dictionaries instead of replacing them.
                Dim erg As MsgBoxResult = MsgBox("Alle Formeln löschen ?", vbOKCancel + vbSystemModal)
                If erg = MsgBoxResult.Ok Then
                    Try
                        app.msgBoxComm("All Formel deleted!", True)
                    Catch ex As Exception

                    End Try

                Else
                    reset = False
                End If
            Catch ex As Exception

            End Try
        End If
        If reset Then
            Try
                dicFormelNamen = New Generic.Dictionary(Of String, clsData)(5)
                dicFormeln = New Generic.Dictionary(Of String, String)(5)
                expFormelNamen = New Generic.Dictionary(Of String, clsData)(5)
                expFormeln = New Generic.Dictionary(Of String, String)(5)
            Catch ex As Exception

            End Try
            Try
                cfC = New F_IP.Context(AddressOf findMissingVars)
                cfE = New F_IP.Expression(cfC)
            Catch ex As Exception

            End Try
        Else
            ' Without reset, only missing objects are created, so existing entries survive and the
            ' XML is merged into them.
            If cfC Is Nothing Then cfC = New F_IP.Context(AddressOf findMissingVars)
            If cfE Is Nothing Then cfE = New F_IP.Expression(cfC)

            If dicFormelNamen Is Nothing Then dicFormelNamen = New Generic.Dictionary(Of String, clsData)(5)
            If dicFormeln Is Nothing Then dicFormeln = New Generic.Dictionary(Of String, String)(5)

            If expFormelNamen Is Nothing Then expFormelNamen = New Generic.Dictionary(Of String, clsData)(5)
            If expFormeln Is Nothing Then expFormeln = New Generic.Dictionary(Of String, String)(5)
        End If
        Try
            ' A Nothing argument throws here and is handled like a parse error: loadErr is set and
            ' a message is shown.
            formeln = formeln.Trim
            If formeln <> "" Then

                Dim docF As New XmlDocument
                ' The document's first child is taken as the root, and its children as <Formel
                ' Name=... Inhalt=...> elements, the form formelnToString writes.
                docF.LoadXml(formeln)


                For Each nodeF As XmlNode In docF.ChildNodes(0).ChildNodes

                    ' A node lacking Name or Inhalt makes SelectSingleNode return Nothing and
                    ' InnerText throw. There is no per-node Try here, so the remaining formulas
                    ' are not loaded and loadErr is set.
                    Dim FormelName As String = nodeF.SelectSingleNode("@Name").InnerText
                    Dim Formel As String = nodeF.SelectSingleNode("@Inhalt").InnerText
                    ' Duplicate name: the later text wins, and a message shows the old and new
                    ' text when they differ.
                    If dicFormeln.ContainsKey(FormelName) Then
                        Dim OldForm As String = dicFormeln(FormelName)
                        If OldForm <> Formel Then
                            app.msgBoxComm("MDB Formel changed! Name:" & FormelName & "  Old:" & OldForm & "  New:" & Formel)
                        End If
                        dicFormeln.Remove(FormelName)
                        dicFormeln.Add(FormelName, Formel)
                    Else
                        dicFormeln.Add(FormelName, Formel)
                    End If

                Next
            End If
        Catch ex As Exception
            ' Nothing in this class clears loadErr again, so after a failed load save refuses to
            ' write for the rest of this object's life.
            loadErr = True
            app.msgBoxComm(ex, "Error load Formelnamen!")
        End Try
        Try
            formelNamen = formelNamen.Trim
            If formelNamen <> "" Then
                Dim docF As New XmlDocument
                docF.LoadXml(formelNamen)


                ' Each <Einsatz> node has its own Try, so a broken node skips only itself.
                For Each nodeF As XmlNode In docF.ChildNodes(0).ChildNodes

                    Try
                        Dim Bearb As String = nodeF.SelectSingleNode("@Bearb").InnerText
                        Dim Wkz As String = nodeF.SelectSingleNode("@Wkz").InnerText
                        Dim BNr As String = nodeF.SelectSingleNode("@BNr").InnerText
                        Dim Spalte As String = nodeF.SelectSingleNode("@Spalte").InnerText
                        Dim key As String = ""
                        Dim nodeP As XmlNodeList
                        Dim nodePprofil As String = ""
                        ' Wkz and BNr are used as written in the XML, so "2" and "5" give
                        ' "BOHREN#2#5#TIEFE"; the column is upper-cased but not trimmed here.
                        key = Bearb.ToUpper.Trim & "#" & Wkz & "#" & BNr & "#" & Spalte.ToUpper

                        nodeP = nodeF.SelectNodes("Profil")
                        For Each nPl As XmlNode In nodeP
                            Try
                                Dim profil As String = nPl.SelectSingleNode("@Name").InnerText
                                Dim FormelName As String = nPl.SelectSingleNode("@FormelName").InnerText
                                Dim Profilname As String = nPl.SelectSingleNode("@Name").InnerText
                                ' Entries with an empty profile or formula name are skipped, and
                                ' so are entries whose formula name has no text in dicFormeln.
                                ' Such references are not kept and are missing from the next save.
                                If profil <> "" And FormelName <> "" Then
                                    If dicFormeln.ContainsKey(FormelName) Then
                                        Dim formel As String = dicFormeln(FormelName)
                                        ' The first profile of a key creates the clsData,
                                        ' converting the Wkz and BNr text to Long; later profiles
                                        ' for the same key go into its dicProfile, replacing an
                                        ' earlier entry for that profile.
                                        If dicFormelNamen.ContainsKey(key) = False Then
                                            dicFormelNamen.Add(key, New clsData(Bearb, Wkz, BNr, Spalte, Profilname, FormelName, formel))
                                        Else
                                            Dim data As clsData = dicFormelNamen(key)
                                            If data.dicProfile.ContainsKey(profil) Then
                                                data.dicProfile.Remove(profil)
                                            End If
                                            data.dicProfile.Add(profil, FormelName)
                                        End If
                                        If calc Then
                                            Dim val As String = ""
                                            ' wert is passed as the empty nodePprofil, and
                                            ' calcFormel writes whenever wert is empty, so every
                                            ' formula that evaluates without error is written to
                                            ' the database.
                                            calcFormel(Bearb, Wkz, BNr, Spalte, Profilname, nodePprofil, val, True)
                                        End If

                                    End If
                                End If
                            Catch ex As Exception
                                loadErr = True
                                app.msgBoxComm(ex, "Error load Formeln!")
                            End Try
                        Next
                    Catch ex As Exception
                        loadErr = True
                        app.msgBoxComm(ex, "Error load Formeln!")
                    End Try

                Next

            End If
        Catch ex As Exception
            loadErr = True
            app.msgBoxComm(ex, "Error load Formeln!")
        End Try
        Try
            connProf.Close()
            connProf.Open()
        Catch ex As Exception

        End Try
        ' Arms the timer: the next tick with the watched forms hidden saves with force.
        flagTimerSave = True
    End Sub

    ''' <summary>
    ''' Serializes dicFormeln (or expFormeln when export is True) as &lt;Formeln&gt; with one
    ''' &lt;Formel Name="..." Inhalt="..."&gt;&lt;/Formel&gt; line per entry. For example, name "H1"
    ''' with text "PH&lt;10" becomes Name="H1" Inhalt="PH&amp;lt;10". If the chosen dictionary is
    ''' Nothing, the loop throws and "" is returned.
    ''' </summary>
    Public Function formelnToString(Optional export As Boolean = False) As String
        Dim lret As String = ""
        Dim dic As Generic.Dictionary(Of String, String) = Nothing
        Try
            If export Then
                dic = expFormeln
            Else
                dic = dicFormeln
            End If
        Catch ex As Exception

        End Try
        Try
            Dim sb As New System.Text.StringBuilder


            sb.AppendLine("<Formeln>")
            For Each kvp As Generic.KeyValuePair(Of String, String) In dic
                sb.AppendLine("<Formel" & " Name=" & """" & Security.SecurityElement.Escape(kvp.Key) & """" & " Inhalt=" & """" & Security.SecurityElement.Escape(kvp.Value.ToString) & """></Formel>")
            Next
            sb.AppendLine("</Formeln>")
            lret = sb.ToString
        Catch ex As Exception

        End Try

        Return lret
    End Function
    ''' <summary>
    ''' Serializes dicFormelNamen (or expFormelNamen when export is True) as &lt;Formeleinsatz&gt;
    ''' wrapping each clsData.ToString, the form init reads back. A Nothing dictionary yields "".
    ''' </summary>
    Public Function formelnNamenToString(Optional export As Boolean = False) As String
        Dim lret As String = ""
        Dim dic As Generic.Dictionary(Of String, clsData) = Nothing
        Try
            If export Then
                dic = expFormelNamen
            Else
                dic = dicFormelNamen
            End If
        Catch ex As Exception

        End Try
        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("<Formeleinsatz>")
            For Each kvp As Generic.KeyValuePair(Of String, clsData) In dic
                sb.AppendLine(kvp.Value.ToString)
            Next
            sb.AppendLine("</Formeleinsatz>")
            lret = sb.ToString
        Catch ex As Exception

        End Try

        Return lret
    End Function
    ''' <summary>
    ''' Decides whether a column may carry a formula and returns through table the table it belongs
    ''' to: PROFILLISTE for bez "Kopfdatum", NC-PARAMETERLISTE for names starting with "@", and
    ''' BEARBEITUNGSDATEN otherwise. Callers pass the column upper-cased, because the blocked names
    ''' below are compared case-sensitively in upper case. Any exception, including one from a
    ''' Nothing argument, gives False.
    ''' </summary>
    Public Function testSpalte(bez As String, Spalte As String, Optional ByRef table As String = "") As Boolean
        Dim ret As Boolean = True
        Try
            Try
                ' The prefix test runs only for names longer than six characters: "BEZEICHNUNG" is
                ' blocked, while "BEZEIC" on its own is not.
                If Spalte.Length > 6 Then
                    If Spalte.Substring(0, 6) = "BEZEIC" Or Spalte.Substring(0, 6) = "BESCHR" Or Spalte.Substring(0, 6) = "ZUSATZ" Or Spalte.Substring(0, 6) = "PICTUR" Then
                        ret = False
                        Exit Try
                    End If
                End If
                ' Kopfdatum is matched case-insensitively; the five listed columns never take
                ' formulas.
                If bez.ToUpper = "KOPFDATUM" Then
                    table = "PROFILLISTE"
                    If Spalte = "PROFILBREITE" Or Spalte = "PROFILHOEHE" Or Spalte = "UEBERSCHLAG" Or Spalte = "PROFILNAME" Or Spalte = "PROFILHERSTELLER" Then
                        ret = False
                    End If
                Else
                    ' A name after "@" is an NC parameter; such names are never blocked here.
                    If Spalte.StartsWith("@") Then
                        table = "NC-PARAMETERLISTE"
                    Else
                        table = "BEARBEITUNGSDATEN"
                        ' Columns listed in colNCProgListeFields are rejected, and so are WKZ and
                        ' BNR, which form part of the target key.
                        If colNCProgListeFields.Contains(Spalte) Then
                            ret = False
                        End If
                        If Spalte = "WKZ" Or Spalte = "BNR" Then
                            ret = False
                        End If
                    End If

                End If
            Catch ex As Exception
                ret = False
            End Try
        Catch ex As Exception
            ret = False
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Looks up the formula for the exact profile and for "all", putting each entry found into
    ''' colProfil under its profile name. formelName and formel prefer the profile's own entry and
    ''' fall back to "all". Example: dicProfile {"P1":"F1","all":"F2"} with both texts present and
    ''' profil "P1" gives F1, two items in colProfil, and True.
    ''' </summary>
    Public Function getFormel(bez As String, wkz As Long, BNr As Long, SpaltenName As String, profil As String, ByRef formelName As String, ByRef formel As String, ByRef colProfil As Collection) As Boolean
        Dim key As String = SpaltenName.ToUpper
        Dim ret As Boolean = False
        ' colProfil is replaced even when nothing is found, so callers always get a collection.
        colProfil = New Collection
        Try
            Dim table As String = ""
            ' A rejected column returns False before formelName and formel are touched, so those
            ' ByRef arguments keep the caller's values.
            If testSpalte(bez, key, table) = False Then Exit Function
        Catch ex As Exception

        End Try
        Try
            Dim oKey As String = bez.ToUpper.Trim & "#" & wkz & "#" & BNr & "#" & key.ToUpper
            formelName = ""
            formel = ""
            If dicFormelNamen.ContainsKey(oKey) Then
                Dim oData As clsData
                oData = dicFormelNamen.Item(oKey)
                If oData.dicProfile.ContainsKey(profil) Then
                    formelName = oData.dicProfile(profil)
                    If dicFormeln.ContainsKey(formelName) Then
                        formel = dicFormeln(formelName)
                        ' When profil is "all", both blocks use the key "all": the second Add
                        ' throws a duplicate-key error, the outer Catch swallows it, and the first
                        ' block's result stands.
                        colProfil.Add(New clsProfilNamen(profil, formelName, formel), profil)
                        ret = True
                        flagSave = True
                    Else
                        ' Name without text: the item is added without a formula, formelName is
                        ' cleared and ret stays False, so the "all" entry below may still supply
                        ' the result.
                        colProfil.Add(New clsProfilNamen(profil, formelName), profil)
                        flagSave = True
                        formelName = ""
                    End If
                End If
                If oData.dicProfile.ContainsKey("all") Then
                    Dim formelNameAll As String = oData.dicProfile("all")
                    Dim formelAll As String = ""

                    If dicFormeln.ContainsKey(formelNameAll) Then
                        formelAll = dicFormeln(formelNameAll)
                        colProfil.Add(New clsProfilNamen("all", formelNameAll, formelAll), "all")
                        flagSave = True
                    Else
                        colProfil.Add(New clsProfilNamen("all", formelNameAll), "all")
                        formelNameAll = ""
                        flagSave = True
                    End If
                    ' The "all" formula becomes the result only when the profile's own lookup did
                    ' not succeed.
                    If ret = False Then
                        ret = True
                        formelName = formelNameAll
                        formel = formelAll
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Builds a multi-line tooltip: "" for rejected columns, "Keine Formel" when no entry applies,
    ''' and otherwise the formula name, text, current value and the profile used. For a real profile
    ''' the formula is evaluated, and either the first evaluation error or a differing new value is
    ''' appended.
    ''' </summary>
    Public Function getToolTip(bez As String, wkz As Long, BNr As Long, SpaltenName As String, profil As String, wert As String) As String
        Dim lret As String = SpaltenName & ":" & vbCrLf & "  Keine Formel !" & vbCrLf & "  Wert:" & wert
        Dim key As String = SpaltenName.ToUpper()
        Try
            Dim table As String = ""
            If testSpalte(bez, key, table) = False Then
                lret = ""
                Return lret
            End If
        Catch ex As Exception

        End Try

        Try
            Dim oKey As String = bez.ToUpper.Trim & "#" & wkz & "#" & BNr & "#" & key.ToUpper
            Dim formelName As String = ""
            Dim formel As String = ""


            Dim formelBest As String = ""

            ' profilBest keeps the requested profile even after profil switches to "all", so an
            ' "all" formula is evaluated with that profile's data.
            Dim profilBest As String = profil
            If dicFormelNamen.ContainsKey(oKey) Then
                Dim oData As clsData
                oData = dicFormelNamen(oKey)
                ' Falls back to "all" when the profile has no entry or its formula name has no
                ' text.
                If profil <> "all" Then
                    If oData.dicProfile.ContainsKey(profil) Then
                        formelName = oData.dicProfile(profil)
                        If dicFormeln.ContainsKey(formelName) Then
                            formel = dicFormeln(formelName)
                        Else
                            profil = "all"
                        End If
                    Else
                        profil = "all"
                    End If
                End If
                If oData.dicProfile.ContainsKey(profil) Then
                    formelName = oData.dicProfile(profil)
                    If dicFormeln.ContainsKey(formelName) Then
                        formel = dicFormeln(formelName)

                        ' A request for "all" itself has no profile row to evaluate against, so
                        ' the formula is shown without a result.
                        If profilBest = "all" Then
                            lret = SpaltenName & ":" & vbCrLf & "  Formelname: " & formelName & vbCrLf & "  Formel: " & formel & vbCrLf & "  Wert: " & wert
                        Else
                            formelBest = evalFormel(profilBest, bez, wkz, BNr, formel)
                            lret = SpaltenName & ":" & vbCrLf & "  Formelname: " & formelName & vbCrLf & "  Formel: " & formel & vbCrLf & "  Wert: " & wert
                            If cfE.Errors.Count <> 0 Then
                                lret &= vbCrLf & "  Formelerror: " & cfE.Errors(0).Message
                            Else
                                ' The new value is appended to the Wert line without a line break:
                                ' wert "12" and a result of "12.5" give "  Wert: 12  Neu: 12.5".
                                ' The comparison is by text, so "12" and "12.0" count as
                                ' different.
                                If wert <> formelBest Then
                                    If formelBest Is Nothing Then
                                        lret &= "  Neu: Nothing"
                                    Else
                                        lret &= "  Neu: " & formelBest
                                    End If

                                End If
                            End If
                        End If
                    Else
                        ' The profile or "all" entry names a formula that has no text.
                        lret = SpaltenName & ":" & vbCrLf & "  Fehler Formelname :" & formelName & " nicht gefunden!" & vbCrLf & "  Wert: " & wert
                    End If
                    ' profil now shows which entry was used: the requested one or "all".
                    lret &= vbCrLf & "  Profil: " & profil
                End If
            End If
        Catch ex As Exception

        End Try
        Return lret
    End Function

    ''' <summary>
    ''' Classifies the given value against the formula result for one target and profile, using the
    ''' same "all" fallback as getToolTip. The Static flagOverrun, shared by all instances, makes a
    ''' nested call return overrun instead of evaluating while another call runs.
    ''' </summary>
    Public Function getFormelStatus(bez As String, wkz As Long, BNr As Long, SpaltenName As String, profil As String, wert As String) As enumFormelStatus
        Static flagOverrun As Boolean = False
        ' Holds the key of the call in progress; it is added after the guard is taken, and item 1
        ' is removed before the guard is released.
        Static ColFormelNames As New Collection


        Dim lret As enumFormelStatus
        ' Returned for rejected columns, for unknown keys, and when neither the profile nor "all"
        ' has an entry.
        lret = enumFormelStatus.nonFormelDefined
        Dim key As String = SpaltenName.ToUpper()
        Try
            Dim table As String = ""
            If testSpalte(bez, key, table) = False Then
                Return lret
            End If
        Catch ex As Exception

        End Try
        If flagOverrun Then
            lret = enumFormelStatus.overrun
        Else
            ' The guard is taken before the Try and released after it, so an exception inside
            ' still frees it.
            flagOverrun = True
            Try
                Dim oKey As String = bez.ToUpper.Trim & "#" & wkz & "#" & BNr & "#" & key.ToUpper
                Dim formelName As String = ""
                Dim formel As String = ""
                Dim formelBest As String
                Dim profilBest As String = profil
                ColFormelNames.Add(oKey)
                If dicFormelNamen.ContainsKey(oKey) Then
                    Dim oData As clsData
                    oData = dicFormelNamen(oKey)

                    If profil <> "all" Then
                        If oData.dicProfile.ContainsKey(profil) Then
                            formelName = oData.dicProfile(profil)
                            If dicFormeln.ContainsKey(formelName) Then
                                formel = dicFormeln(formelName)
                            Else
                                profil = "all"
                            End If
                        Else
                            profil = "all"
                        End If
                    End If
                    If oData.dicProfile.ContainsKey(profil) Then
                        formelName = oData.dicProfile(profil)
                        If dicFormeln.ContainsKey(formelName) Then
                            formel = dicFormeln(formelName)
                            ' A request for "all" is not evaluated and counts as equal.
                            If profilBest = "all" Then
                                If profil = "all" Then
                                    lret = enumFormelStatus.formelDefindedValueEquelAll
                                Else
                                    lret = enumFormelStatus.formelDefindedValueEquel
                                End If
                            Else
                                formelBest = evalFormel(profilBest, bez, wkz, BNr, formel)
                                ' Errors from the evaluator, or a Nothing result, count as an
                                ' error and not as a different value.
                                If cfE.Errors.Count <> 0 Or formelBest Is Nothing Then
                                    lret = enumFormelStatus.formelDefindedWithError
                                Else
                                    ' Text comparison: wert "12" against a result of "12.0" yields
                                    ' a NotEquel status.
                                    If wert <> formelBest Then
                                        ' The All variants mark that the value came from the "all"
                                        ' fallback.
                                        If profil = "all" Then
                                            lret = enumFormelStatus.formelDefindedValueNotEquelAll
                                        Else
                                            lret = enumFormelStatus.formelDefindedValueNotEquel
                                        End If
                                    Else
                                        If profil = "all" Then
                                            lret = enumFormelStatus.formelDefindedValueEquelAll
                                        Else
                                            lret = enumFormelStatus.formelDefindedValueEquel
                                        End If
                                    End If
                                End If
                            End If


                        Else
                            ' The name is assigned, but dicFormeln has no text for it.
                            lret = enumFormelStatus.formelDefindedNotFound
                        End If

                    End If
                End If
            Catch ex As Exception
                ' Any exception during lookup or evaluation is reported as an error status.
                lret = enumFormelStatus.formelDefindedWithError
            End Try
            ColFormelNames.Remove(1)
            flagOverrun = False
        End If
        Return lret
    End Function


    ''' <summary>
    ''' Evaluates formula text for one row. PH, PB and UE of prof are loaded first, then curEvalData
    ''' is filled so findMissingVars can find the row's other values, and then the text is set into
    ''' cfE and evaluated. curEvalData must be set before Eval, or missing variables would be
    ''' fetched for the previous row. Any exception returns "".
    ''' </summary>
    Public Function evalFormel(prof As String, bez As String, wkz As Long, BNr As Long, formel As String) As String
        Dim lret As String = ""
        Try
            ' The return value is not checked; for an unknown profile the variables are just
            ' reset.
            initFormelnKontext(prof)

            curEvalData.profil = prof
            curEvalData.wkz = wkz
            curEvalData.bez = bez
            curEvalData.BNr = BNr
            curEvalData.Formel = formel
            cfE.ChangeExpression(formel)
            lret = CStr(cfE.Eval())

        Catch ex As Exception
            lret = ""
        End Try
        Return lret
    End Function
    ''' <summary>
    ''' Evaluates one target's formula for one profile, or for every profile in Profilliste when
    ''' profilName is empty. It writes the result into the database column when the result differs
    ''' from wert or wert is empty. The column's table comes from testSpalte: ProfilListe, the NC
    ''' parameter value, or Bearbeitungsdaten. newVal returns the last computed value. The result is
    ''' True once an update step ends without an exception, even when no statement could be built.
    ''' </summary>
    Public Function calcFormel(bez As String, wkz As Long, BNr As Long, SpaltenName As String, profilName As String, Optional wert As String = "", Optional ByRef newVal As String = "", Optional forceMDBSelect As Boolean = False) As Boolean
        ' testen ob Profil exist (oKey & " # Pofilname")
        ' wenn existiert -> Wert update und Formel Auswerten, testen ob Wert anders, Wert updaten
        Dim table As String = ""
        Dim SQL As String = ""
        Dim key As String = SpaltenName.ToUpper
        Dim Profile As New Collection
        Dim oKey As String = ""
        Dim formelName As String = ""
        Dim formel As String = ""

        calcFormel = False
        ' newVal starts as wert, so callers get the old value back when nothing is computed.
        newVal = wert
        Try
            If key = "" Then
                app.msgBoxComm("Error CalcFormel: Missing Columnname!")
                Exit Function
            End If
            If testSpalte(bez, key, table) = False Then Exit Function
        Catch ex As Exception

        End Try

        Try
            ' With no profile, every profile from Profilliste is processed, and wert and newVal
            ' are cleared, so each profile's result is written whether or not it changed.
            If profilName <> "" Then
                Profile.Add(profilName)
            Else
                newVal = ""
                wert = ""
                Try
                    If openProf() <> 0 Then
                        Exit Function
                    End If
                Catch ex As Exception

                End Try

                SQL = "Select IDProfilname,profilname from Profilliste"
                Dim cmd As New System.Data.OleDb.OleDbCommand(SQL, connProf)
                Dim dr As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                If dr.HasRows Then
                    While dr.Read()
                        Try
                            Profile.Add(CStr(dr("Profilname")))
                        Catch ex As Exception

                        End Try
                    End While
                End If
                dr.Close()
            End If
        Catch ex As Exception

        End Try
        Try
            oKey = bez.ToUpper.Trim & "#" & wkz & "#" & BNr & "#" & key.ToUpper
        Catch ex As Exception

        End Try


        Dim profilBest As String
        Dim formelBest As String


        Try
            ' profilBest keeps the actual profile for evaluation and for the WHERE clause, while
            ' profileName may switch to "all" for the lookup only.
            For Each profileName As String In Profile
                Try
                    formelName = ""
                    formel = ""
                    profilBest = ""
                    formelBest = ""

                    profilBest = profileName
                    If dicFormelNamen.ContainsKey(oKey) Then
                        Dim oData As clsData
                        oData = dicFormelNamen(oKey)


                        If profileName <> "all" Then
                            If oData.dicProfile.ContainsKey(profileName) = True Then
                                profilBest = profileName
                                formelName = oData.dicProfile(profileName)

                                If dicFormeln.ContainsKey(formelName) Then
                                    formel = dicFormeln(formelName)
                                Else
                                    profileName = "all"
                                End If
                            Else
                                profileName = "all"
                            End If
                        End If
                        If oData.dicProfile.ContainsKey(profileName) Then
                            formelName = oData.dicProfile(profileName)

                            If dicFormeln.ContainsKey(formelName) Then
                                formel = dicFormeln(formelName)
                            Else
                                ' Exit Try leaves only this profile's block; the loop continues
                                ' with the next profile.
                                Exit Try
                            End If

                        Else
                            Exit Try
                        End If

                        ' An "all" formula is evaluated with profilBest, so it uses the current
                        ' profile's PH, PB, UE and row values.
                        formelBest = evalFormel(profilBest, bez, wkz, BNr, formel)
                        ' Evaluation errors or a Nothing result skip the write without a message.
                        If cfE.Errors.Count() <> 0 Or formelBest Is Nothing Then

                        Else
                            ' Example: wert "10" and result "10" write nothing, while wert ""
                            ' writes "10" anyway; this is how the all-profiles path forces its
                            ' updates.
                            If wert <> formelBest Or wert = "" Then
                                Try

                                    newVal = formelBest
                                Catch ex As Exception

                                End Try
                                ' An empty result is reported but still written as an empty
                                ' string.
                                If formelBest = "" Then
                                    app.msgBoxComm("Error update Formelvalue! Value is empty!")
                                End If
                                Try
                                    If openProf() <> 0 Then
                                        Exit Function
                                    End If
                                Catch ex As Exception

                                End Try
                                Try
                                    Dim cmd As New OleDbCommand
                                    SQL = ""
                                    ' Kopfdatum columns: spaltenBezeichner accepts only a real
                                    ' ProfilListe column and returns it bracketed, for example
                                    ' "[ProfilListe].[X1]"; an unknown name leaves SQL empty, and
                                    ' nothing runs.
                                    If table.ToUpper = "PROFILLISTE" Then
                                        Dim spalteSql As String = spaltenBezeichner("ProfilListe", SpaltenName)
                                        If spalteSql <> "" Then
                                            SQL = "UPDATE ProfilListe Set " & spalteSql & "='" & Replace(formelBest, "'", "''") & "' "
                                            SQL &= " Where Profilname='" & Replace(profilBest, "'", "''") & "'"
                                        End If
                                    Else
                                        ' "@" columns update the parameter value of the row
                                        ' matched by profile, description, Wkz, BNr and parameter
                                        ' name. The name after "@" is upper-cased and replaced by
                                        ' the item colNCParaNamen holds under that key; an unknown
                                        ' name builds no statement.
                                        If key.StartsWith("@") Then
                                            SQL = "UPDATE [NC-ParameterNamen] INNER JOIN (ProfilListe INNER JOIN ([NC-ProgrammeListe] INNER JOIN (Bearbeitungsdaten INNER JOIN [NC-ParameterListe] ON Bearbeitungsdaten.IDParameter = [NC-ParameterListe].IDParameter) ON [NC-ProgrammeListe].IDBearbeitung = Bearbeitungsdaten.IDBearbeitung) ON ProfilListe.IDProfilname = Bearbeitungsdaten.IDProfilname) ON [NC-ParameterNamen].IDParameterName = [NC-ParameterListe].IDParameterName"
                                            Dim par As String
                                            par = key.Substring("@".Length).ToUpper
                                            Try
                                                If colNCParaNamen.Contains(par) Then
                                                    par = colNCParaNamen(par)
                                                    SQL &= " SET [NC-ParameterListe].Wert ='" & Replace(formelBest, "'", "''") & "'"
                                                    SQL &= " Where ProfilListe.Profilname='" & Replace(profilBest, "'", "''") & "' and [NC-ProgrammeListe].Bezeichnung='" & Replace(bez, "'", "''") & "' and [Bearbeitungsdaten.Wkz]=" & wkz & " and [Bearbeitungsdaten.BNr]=" & BNr & " and [NC-ParameterNamen].ParameterName='" & Replace(par, "'", "''") & "'"
                                                Else
                                                    SQL = ""
                                                End If
                                            Catch ex As Exception
                                                SQL = ""
                                            End Try
                                        Else
                                            ' Other columns update Bearbeitungsdaten in the row
                                            ' matched by profile, description, Wkz and BNr. wkz
                                            ' and BNr are Long and go in unquoted, while text
                                            ' values have their single quotes doubled.
                                            Dim spalteSql As String = spaltenBezeichner("Bearbeitungsdaten", SpaltenName)
                                            If spalteSql <> "" Then
                                                SQL = "UPDATE ProfilListe INNER JOIN ([NC-ProgrammeListe] INNER JOIN bearbeitungsdaten ON [NC-ProgrammeListe].IDBearbeitung = bearbeitungsdaten.IDBearbeitung) ON ProfilListe.IDProfilname = bearbeitungsdaten.IDProfilname"
                                                SQL &= " Set " & spalteSql & "='" & Replace(formelBest, "'", "''") & "' "
                                                SQL &= " Where ProfilListe.Profilname='" & Replace(profilBest, "'", "''") & "' and [NC-ProgrammeListe].Bezeichnung='" & Replace(bez, "'", "''") & "' and [Bearbeitungsdaten.Wkz]=" & wkz & " and [Bearbeitungsdaten.BNr]=" & BNr
                                            End If
                                        End If
                                    End If
                                    ' An empty SQL string runs nothing, yet calcFormel is still
                                    ' set to True below.
                                    If SQL <> "" Then
                                        cmd = New OleDbCommand(SQL, connProf)
                                        cmd.ExecuteNonQuery()
                                    End If
                                    calcFormel = True
                                Catch ex As Exception
                                    ' The error message is shown only when the result was
                                    ' non-empty.
                                    If formelBest <> "" Then
                                        app.msgBoxComm(ex, "Error update Formelvalue!" & vbCrLf & SQL)
                                    End If
                                End Try
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Removes formula assignments, and which ones depends on which arguments are filled. With a
    ''' column, it removes the profile entry of that one target. Without a column but with bez, it
    ''' acts on targets matched by description, and also by wkz and BNr when wkz &gt; 0. With only
    ''' profil, it removes that profile everywhere. With nothing, it clears all targets. A
    ''' confirmation appears at most once per call unless stat is delFormelDirectNoMsg; Cancel ends
    ''' the call and keeps the removals already done.
    ''' </summary>
    Public Function deleteFormel(bez As String, wkz As Long, BNr As Long, SpaltenName As String, profil As String, Optional newVal As String = "", Optional stat As enumFormelDelStatus = enumFormelDelStatus.delFormelDirect) As Boolean
        Dim flagMsg As Boolean = True
        Dim flagRenew As Boolean = False
        Dim key As String = SpaltenName.ToUpper
        deleteFormel = False
        Try
            Select Case stat
                Case enumFormelDelStatus.delFormelDirectNoMsg
                    flagMsg = False
                Case enumFormelDelStatus.delFormelDirect

                Case enumFormelDelStatus.delProfilBearbCell

                Case enumFormelDelStatus.updateFormelAfterEdit
                    ' If flagDelFormelAfterEdit is False, updateFormelAfterEdit only warns when
                    ' the value differs and deletes nothing.
                    If flagDelFormelAfterEdit = False Then
                        flagRenew = True
                    End If
            End Select
        Catch ex As Exception

        End Try
        Try

            ' A typed value in newVal guards the delete: it proceeds only when the formula result
            ' differs from it and profil is not "all". Example: the formula gives "20" and the
            ' user types "25" for P1, so the P1 entry is removed; typing "20" keeps it.
            If newVal <> "" Then
                Dim flagDelete As Boolean = False
                Try
                    Dim formelStatus As enumFormelStatus = enumFormelStatus.none
                    formelStatus = getFormelStatus(bez, wkz, BNr, key, profil, newVal)
                    ' With NotEquelAll the value came from "all"; the removal below touches only
                    ' an entry stored under profil itself, never the "all" entry.
                    If formelStatus = enumFormelStatus.formelDefindedValueNotEquel Or formelStatus = enumFormelStatus.formelDefindedValueNotEquelAll Then
                        ' The warning says the typed value will be overwritten at the next
                        ' recalculation; it appears only in warn-only mode.
                        If flagRenew Then
                            Try
                                app.msgBoxComm(app.resStr("Achtung, in diesem Feld ist eine Formel hinterlegt") & vbCrLf & app.resStr("Bei der nächsten Neuberechnung wird der eingegebene Wert wieder überschrieben!"))
                            Catch ex As Exception

                            End Try
                        End If
                        If profil <> "all" Then
                            flagDelete = True
                        End If
                    End If
                Catch ex As Exception

                End Try
                If flagDelete = False Then
                    Exit Function
                End If
            End If
        Catch ex As Exception

        End Try
        ' Warn-only mode ends here without removing anything.
        If flagRenew Then
            Exit Function
        End If
        Try
            If key <> "" Then

                Dim table As String = ""
                Dim oKey As String
                Dim formelName As String
                Dim formel As String
                Dim oData As clsData
                Try
                    If testSpalte(bez, key, table) = False Then Exit Function
                Catch ex As Exception

                End Try
                ' Same key layout as everywhere else; flagSave is set before anything is known to
                ' be removed.
                oKey = bez.ToUpper.Trim & "#" & wkz & "#" & BNr & "#" & key.ToUpper
                formelName = ""
                formel = ""
                flagSave = True
                If dicFormelNamen.ContainsKey(oKey) Then
                    oData = dicFormelNamen(oKey)
                    If oData.dicProfile.ContainsKey(profil) Then
                        Try
                            ' After the first OK, flagMsg is cleared, so later removals in the
                            ' same call proceed silently.
                            If flagMsg Then
                                Dim erg As MsgBoxResult = MsgBox(app.resStr("Formeleinträge wirklich löschen?") + "  Profil:" & profil, vbOKCancel + vbSystemModal)
                                If erg = vbCancel Then
                                    Exit Function
                                Else
                                    flagMsg = False
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                        oData.dicProfile.Remove(profil)
                        flagSave = True
                        deleteFormel = True
                    End If
                End If
            Else
                ' bez " " (one space) matches every target; otherwise the comparison uses the
                ' stored description case-sensitively.
                If bez <> "" Then
                    Try
                        ' Only the dicProfile of each target changes during this For Each, never
                        ' dicFormelNamen itself, so the enumeration stays valid.
                        For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                            Dim oData As clsData
                            oData = kvp.Value
                            If oData.bez = bez Or bez = " " Then

                                ' Tests the caller's bez against the literal "Kopfdatum" in exact
                                ' case. With a profile, only that entry goes; without one, all
                                ' profile entries of each matching target go.
                                If bez = "Kopfdatum" Then
                                    If profil <> "" Then
                                        If oData.dicProfile.ContainsKey(profil) Then
                                            Try
                                                If flagMsg Then
                                                    Dim erg As MsgBoxResult = MsgBox(app.resStr("Formeleinträge wirklich löschen?"), vbOKCancel + vbSystemModal)
                                                    If erg = vbCancel Then
                                                        Exit Function
                                                    Else
                                                        flagMsg = False
                                                    End If
                                                End If
                                            Catch ex As Exception

                                            End Try
                                            oData.dicProfile.Remove(profil)
                                            flagSave = True
                                            deleteFormel = True
                                        End If
                                    Else
                                        If oData.dicProfile.Count > 0 Then
                                            Try
                                                If flagMsg Then
                                                    Dim erg As MsgBoxResult = MsgBox(app.resStr("Formeleinträge wirklich löschen?"), vbOKCancel + vbSystemModal)
                                                    If erg = vbCancel Then
                                                        Exit Function
                                                    Else
                                                        flagMsg = False
                                                    End If
                                                End If
                                            Catch ex As Exception

                                            End Try
                                        End If
                                        ' A cleared target stays in dicFormelNamen with no
                                        ' profiles. It is saved as an <Einsatz> without <Profil>
                                        ' children, which init ignores, so it disappears on the
                                        ' next load.
                                        oData.dicProfile.Clear()
                                        flagSave = True
                                        deleteFormel = True
                                    End If
                                Else
                                    ' wkz > 0 narrows the match to targets with the same wkz and
                                    ' BNr; with wkz at 0 or below, every non-Kopfdatum target of
                                    ' the description is taken.
                                    If wkz > 0 Then
                                        If oData.wkz = wkz And oData.BNr = BNr Then
                                            If profil <> "" Then
                                                If oData.dicProfile.ContainsKey(profil) Then
                                                    Try
                                                        If flagMsg Then
                                                            Dim erg As MsgBoxResult = MsgBox(app.resStr("Formeleinträge wirklich löschen?"), vbOKCancel + vbSystemModal)
                                                            If erg = vbCancel Then
                                                                Exit Function
                                                            Else
                                                                flagMsg = False
                                                            End If
                                                        End If
                                                    Catch ex As Exception

                                                    End Try
                                                    oData.dicProfile.Remove(profil)
                                                    flagSave = True
                                                    deleteFormel = True
                                                End If
                                            Else
                                                If oData.dicProfile.Count > 0 Then
                                                    Try
                                                        If flagMsg Then
                                                            Dim erg As MsgBoxResult = MsgBox(app.resStr("Formeleinträge wirklich löschen?"), vbOKCancel + vbSystemModal)
                                                            If erg = vbCancel Then
                                                                Exit Function
                                                            Else
                                                                flagMsg = False
                                                            End If
                                                        End If
                                                    Catch ex As Exception

                                                    End Try
                                                End If
                                                oData.dicProfile.Clear()
                                                flagSave = True
                                                deleteFormel = True
                                            End If
                                        End If

                                    Else
                                        If oData.bez <> "Kopfdatum" Then
                                            If profil <> "" Then
                                                If oData.dicProfile.ContainsKey(profil) Then
                                                    Try
                                                        If flagMsg Then
                                                            Dim erg As MsgBoxResult = MsgBox(app.resStr("Formeleinträge wirklich löschen?"), vbOKCancel + vbSystemModal)
                                                            If erg = vbCancel Then
                                                                Exit Function
                                                            Else
                                                                flagMsg = False
                                                            End If
                                                        End If
                                                    Catch ex As Exception

                                                    End Try
                                                    oData.dicProfile.Remove(profil)
                                                    flagSave = True
                                                    deleteFormel = True
                                                End If
                                            Else
                                                If oData.dicProfile.Count > 0 Then
                                                    Try
                                                        If flagMsg Then
                                                            Dim erg As MsgBoxResult = MsgBox(app.resStr("Formeleinträge wirklich löschen?"), vbOKCancel + vbSystemModal)
                                                            If erg = vbCancel Then
                                                                Exit Function
                                                            Else
                                                                flagMsg = False
                                                            End If
                                                        End If
                                                    Catch ex As Exception

                                                    End Try
                                                End If
                                                oData.dicProfile.Clear()
                                                flagSave = True
                                                deleteFormel = True
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                Else
                    ' No description: removes the given profile's entry from every target, leaving
                    ' "all" entries alone unless profil is "all".
                    If profil <> "" Then
                        Try
                            For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                                Dim oData As clsData = kvp.Value
                                If oData.dicProfile.ContainsKey(profil) Then
                                    Try
                                        If flagMsg Then
                                            Dim erg As MsgBoxResult = MsgBox(app.resStr("Formeleinträge wirklich löschen?"), vbOKCancel + vbSystemModal)
                                            If erg = vbCancel Then
                                                Exit Function
                                            Else
                                                flagMsg = False
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    oData.dicProfile.Remove(profil)
                                    flagSave = True
                                    deleteFormel = True
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                    Else
                        ' Neither description nor profile: after one confirmation, all targets are
                        ' cleared, while the formula texts in dicFormeln remain.
                        If dicFormelNamen.Count > 0 Then
                            Try
                                If flagMsg Then
                                    Dim erg As MsgBoxResult = MsgBox(app.resStr("Formeleinträge wirklich löschen?"), vbOKCancel + vbSystemModal)
                                    If erg = vbCancel Then
                                        Exit Function
                                    Else
                                        flagMsg = False
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                        dicFormelNamen.Clear()
                        flagSave = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Copies formulas from a source target to a destination. With a column, the source's formula
    ''' for quellprofil (or "all") goes to the destination column through setFormel. With an empty
    ''' column, every column of the source description, wkz and BNr is copied to the same column
    ''' name at the destination. Copies are written with export True, so they land in both the
    ''' export and the main dictionaries.
    ''' </summary>
    Public Function copyFormel(quellbez As String, quellwkz As Long, quellBNr As Long, quellSpaltenName As String, quellprofil As String, zielbez As String, zielwkz As Long, zielBNr As Long, zielSpaltenName As String, zielprofil As String) As Boolean
        Dim flagNewVal As Boolean = True
        Dim table As String = ""
        Dim key As String = quellSpaltenName.ToUpper
        Dim oKey As String = ""

        Dim formelName As String = ""
        Dim formel As String = ""
        Dim colEntry As New Collection
        copyFormel = False
        Dim data As clsData

        Try
            If key <> "" Then

                Try
                    If testSpalte(quellbez, key, table) = False Then Exit Function
                Catch ex As Exception

                End Try
                oKey = quellbez.ToUpper.Trim & "#" & quellwkz & "#" & quellBNr & "#" & key.ToUpper
                formelName = ""
                formel = ""
                flagSave = True
                If dicFormelNamen.ContainsKey(oKey) Then
                    Dim oData As clsData
                    oData = dicFormelNamen(oKey)
                    Dim profilBest As String = quellprofil
                    Dim zielprofilBest As String = zielprofil
                    flagSave = True
                    ' Fallback: when the source profile has no entry or no text, the "all" formula
                    ' is copied, and it is stored under "all" at the destination as well.
                    If quellprofil <> "all" Then
                        If oData.dicProfile.ContainsKey(quellprofil) Then
                            formelName = oData.dicProfile(quellprofil)
                            If dicFormeln.ContainsKey(formelName) Then
                                formel = dicFormeln(formelName)
                            Else
                                profilBest = "all"
                                zielprofilBest = "all"
                            End If
                        Else
                            profilBest = "all"
                            zielprofilBest = "all"
                        End If
                    End If
                    If oData.dicProfile.ContainsKey(profilBest) Then
                        formelName = oData.dicProfile(profilBest)
                        If dicFormeln.ContainsKey(formelName) Then
                            formel = dicFormeln(formelName)
                            setFormel(zielbez, zielwkz, zielBNr, zielSpaltenName, zielprofilBest, formelName, formel, True, False)
                        End If
                    End If
                End If
            Else
                If quellbez <> "" Then
                    ' Matches are first collected in colEntry and applied after the loop, because
                    ' setFormel may add to dicFormelNamen, which is being enumerated here.
                    For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                        If kvp.Value.bez = quellbez And kvp.Value.BNr = quellBNr And kvp.Value.wkz = quellwkz Then

                            formelName = ""
                            formel = ""
                            Dim profilBest As String = quellprofil
                            Dim zielprofilBest As String = zielprofil
                            flagSave = True
                            If quellprofil <> "all" Then
                                If kvp.Value.dicProfile.ContainsKey(quellprofil) Then
                                    formelName = kvp.Value.dicProfile(quellprofil)
                                    If dicFormeln.ContainsKey(formelName) Then
                                        formel = dicFormeln(formelName)
                                    Else
                                        profilBest = "all"
                                        zielprofilBest = "all"
                                    End If
                                Else
                                    profilBest = "all"
                                    zielprofilBest = "all"
                                End If
                            End If
                            If kvp.Value.dicProfile.ContainsKey(profilBest) Then
                                formelName = kvp.Value.dicProfile(profilBest)
                                If dicFormeln.ContainsKey(formelName) Then
                                    formel = dicFormeln(formelName)
                                    quellSpaltenName = kvp.Value.Spalte
                                    zielSpaltenName = kvp.Value.Spalte
                                    ' The temporary clsData carries the destination, the caller's
                                    ' zielprofil and the chosen formula name; the loop below reads
                                    ' them back as the single key and value of its dicProfile.
                                    data = New clsData(zielbez, zielwkz, zielBNr, kvp.Value.Spalte, zielprofil, formelName, formel)
                                    colEntry.Add(data)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            For Each data In colEntry
                Try
                    ' profilBest holds the formula name (the entry's value) and zielProfilBest the
                    ' profile (its key); the text is then looked up again by name.
                    Dim profilBest As String = data.dicProfile.Values(0)
                    Dim zielProfilBest As String = data.dicProfile.Keys(0)
                    Dim formelBest As String = dicFormeln(profilBest)
                    setFormel(data.bez, data.wkz, data.BNr, data.Spalte, zielProfilBest, profilBest, formelBest, True, False)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        flagSave = True
    End Function
    ''' <summary>
    ''' Moves each target's entry from oldP to newP, replacing any entry newP already had. Example:
    ''' {"P1":"F1","P2":"F2"} with P1 renamed to P2 gives {"P2":"F1"}. Returns False only if an
    ''' exception occurs.
    ''' </summary>
    Public Function renameProfil(oldP As String, newP As String) As Boolean
        Dim lret As Boolean = True
        Dim oldVal As String

        Try
            For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                Dim oData As clsData = kvp.Value
                ' Only dicProfile is modified inside the loop, never dicFormelNamen, so the outer
                ' For Each stays valid.
                If oData.dicProfile.ContainsKey(oldP) Then
                    oldVal = oData.dicProfile(oldP)
                    oData.dicProfile.Remove(oldP)
                    If oData.dicProfile.ContainsKey(newP) Then
                        oData.dicProfile.Remove(newP)
                    End If
                    oData.dicProfile.Add(newP, oldVal)
                    flagSave = True
                End If
            Next
        Catch ex As Exception
            lret = False
        End Try

        Return lret
    End Function
    ''' <summary>
    ''' Snapshots each profile entry of every target whose description equals oldB (case-sensitive),
    ''' carrying newB. Then, for each snapshot, it calls deleteFormel and setFormel with the new
    ''' description. Entries whose formula name has no text are skipped, because the dicFormeln
    ''' lookup throws.
    ''' </summary>
    Public Function renameBezeichnung(oldB As String, newB As String) As Boolean
        Dim lret As Boolean = True
        Dim formeln2rename As New Generic.Dictionary(Of String, clsDeleteFormelData)
        Dim formelData As clsDeleteFormelData
        Try
            For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                Dim cData As clsData = kvp.Value
                If cData.bez = oldB Then
                    For Each p As Generic.KeyValuePair(Of String, String) In cData.dicProfile
                        Try
                            formelData = New clsDeleteFormelData
                            formelData.bez = newB
                            formelData.BNr = cData.BNr
                            formelData.wkz = cData.wkz
                            formelData.profil = p.Key
                            formelData.Spalte = cData.Spalte
                            ' Keyed by profile and target key, so each entry is processed once.
                            formelData.oldkey = p.Key & "#" & cData.key
                            formelData.formel = dicFormeln(p.Value)
                            formelData.formelName = p.Value
                            formeln2rename.Add(formelData.oldkey, formelData)
                        Catch ex As Exception

                        End Try
                        flagSave = True
                    Next

                End If
            Next
            Try

                For Each kvp As Generic.KeyValuePair(Of String, clsDeleteFormelData) In formeln2rename
                    Try
                        Dim formelDel As clsDeleteFormelData = kvp.Value
                        ' No dialog is shown, and the empty newVal skips the status check in
                        ' deleteFormel.
                        deleteFormel(formelDel.bez, formelDel.wkz, formelDel.BNr, formelDel.Spalte, formelDel.profil, "", enumFormelDelStatus.delFormelDirectNoMsg)
                        setFormel(formelDel.bez, formelDel.wkz, formelDel.BNr, formelDel.Spalte, formelDel.profil, formelDel.formelName, formelDel.formel)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try
        Catch ex As Exception
            lret = False
        End Try

        Return lret
    End Function

    ''' <summary>
    ''' Removes every target whose stored description equals bez exactly. Keys are gathered first
    ''' and removed after the loop, because removing during For Each throws. Formula texts stay in
    ''' dicFormeln.
    ''' </summary>
    Public Function deleteBezeichnung(bez As String) As Boolean
        Dim lret As Boolean = True
        Dim colkeys As Collection
        Try
            colkeys = New Collection
            For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                Dim cData As clsData = kvp.Value
                If cData.bez = bez Then
                    colkeys.Add(kvp.Key)
                End If
            Next
            For Each key As String In colkeys
                dicFormelNamen.Remove(key)
            Next
            flagSave = True
        Catch ex As Exception
            lret = False
        End Try

        Return lret
    End Function
    ''' <summary>
    ''' Central writer for formula texts and target assignments. With export True, the While loop
    ''' runs twice: first into the export dictionaries, then, with export set to False, into the
    ''' main ones. onlyExport runs once into the export dictionaries; with neither flag it runs once
    ''' into the main ones. A non-empty formelName with text stores or replaces the text and the
    ''' profile entry, and an empty formelName removes the profile entry. Rejected columns still
    ''' return True.
    ''' </summary>
    Public Function setFormel(bez As String, wkz As Long, BNr As Long, SpaltenName As String, profil As String, formelName As String, formel As String, Optional export As Boolean = False,
    Optional onlyExport As Boolean = False) As Boolean
        Dim dicNames As Generic.Dictionary(Of String, clsData) = Nothing
        Dim dicFormel As Generic.Dictionary(Of String, String) = Nothing

        Dim key As String = SpaltenName.ToUpper
        Dim prof As String = profil

        While True
            setFormel = True
            Try
                If export Or onlyExport Then
                    dicNames = expFormelNamen
                    dicFormel = expFormeln
                Else
                    dicNames = dicFormelNamen
                    dicFormel = dicFormeln
                End If
            Catch ex As Exception

            End Try
            Try
                Dim table As String = ""
                If testSpalte(bez, key, table) = False Then
                    Exit While
                End If
            Catch ex As Exception

            End Try
            Try
                Dim oKey As String = bez.ToUpper.Trim & "#" & wkz & "#" & BNr & "#" & key.ToUpper
                Dim oData As clsData
                flagSave = True

                ' The text is stored only when both name and text are given; replacing it changes
                ' the formula for every target that uses this name.
                If formelName <> "" And formel <> "" Then
                    If dicFormel.ContainsKey(formelName) Then
                        Dim oFormel As String = dicFormel(formelName)
                        If oFormel <> formel Then
                            dicFormel.Remove(formelName)
                            dicFormel.Add(formelName, formel)
                        End If
                    Else
                        dicFormel.Add(formelName, formel)
                    End If
                End If
                If formelName <> "" Then
                    If dicNames.ContainsKey(oKey) Then
                        oData = dicNames(oKey)
                        If oData.dicProfile.ContainsKey(profil) Then
                            Dim oFormelNamen As String
                            oFormelNamen = oData.dicProfile(profil)
                            If formelName = "" Then
                                oData.dicProfile.Remove(profil)
                            Else
                                ' A different name replaces the entry only when text is given:
                                ' with name F2 and empty text, an entry P1 to F1 is just removed.
                                If oFormelNamen <> formelName Then
                                    oData.dicProfile.Remove(profil)
                                    If formel <> "" Then
                                        oData.dicProfile.Add(profil, formelName)
                                    End If
                                Else
                                    ' The same name with empty text also removes the entry.
                                    If formel = "" Then
                                        oData.dicProfile.Remove(profil)
                                    End If
                                End If
                            End If

                        Else
                            ' A target without this profile gets the name even when no text was
                            ' passed, so the entry may point to a name without text.
                            If formelName <> "" Then
                                oData.dicProfile.Add(profil, formelName)
                            End If
                        End If

                    Else
                        If formel <> "" Then
                            ' A new target is created only when text is given. Its key uses the
                            ' upper-cased column, while clsData keeps SpaltenName as passed.
                            dicNames.Add(oKey, New clsData(bez, wkz, BNr, SpaltenName, prof, formelName, formel))
                        End If
                    End If
                Else
                    ' Empty formelName removes only this profile's entry; the target stays, even
                    ' with no profiles left.
                    If dicNames.ContainsKey(oKey) Then
                        oData = dicNames(oKey)
                        If oData.dicProfile.ContainsKey(profil) Then
                            oData.dicProfile.Remove(profil)
                        End If

                    End If
                End If


            Catch ex As Exception
                setFormel = False
            End Try
            ' onlyExport stops after the export pass, and with export False the main pass was the
            ' only one. Otherwise export is cleared and the loop repeats for the main
            ' dictionaries.
            If onlyExport Then Exit While
            If export = False Then Exit While
            export = False
        End While

    End Function
    ''' <summary>
    ''' Renames a formula in the main dictionaries. The text is copied under the new name, and each
    ''' profile entry using the old name is re-pointed through deleteFormel and setFormel.
    ''' delFormelName then removes the old text and any remaining references without asking. The two
    ''' name checks only show messages, and processing continues either way. Returns True when at
    ''' least one reference was found.
    ''' </summary>
    Public Function renameFormelName(oldformelName As String, newformelName As String) As Boolean

        Dim dicNames As Generic.Dictionary(Of String, clsData) = Nothing
        Dim dicFormel As Generic.Dictionary(Of String, String) = Nothing
        Dim formelDelete As New Generic.Dictionary(Of String, clsDeleteFormelData)
        Dim export As Boolean = False
        Dim formelVal As String = ""
        renameFormelName = False
        Try
            If export Then
                dicNames = expFormelNamen
                dicFormel = expFormeln
            Else
                dicNames = dicFormelNamen
                dicFormel = dicFormeln
            End If
        Catch ex As Exception

        End Try
        Dim formelData As clsDeleteFormelData
        Try
            ' These checks read cFormel.dicFormeln, while the copy below works on dicFormel.
            If cFormel.dicFormeln.ContainsKey(oldformelName) = False Then
                app.msgBoxComm("Formula not found : " & oldformelName)
            End If
        Catch ex As Exception

        End Try
        Try
            If cFormel.dicFormeln.ContainsKey(newformelName) Then
                app.msgBoxComm("New Formula is already existing : " & newformelName)
            End If
        Catch ex As Exception

        End Try
        Try
            formelVal = dicFormel(oldformelName)
            ' If the new name already exists, Add throws and the error is swallowed, but the first
            ' re-pointed reference then overwrites that name's text with the old formula's text
            ' inside setFormel.
            dicFormel.Add(newformelName, formelVal)
        Catch ex As Exception

        End Try
        Try
            ' References are snapshotted first, and the changes run after the loop, because they
            ' modify the dictionaries being enumerated.
            For Each longkvp As Generic.KeyValuePair(Of String, clsData) In dicNames
                For Each kvp As Generic.KeyValuePair(Of String, String) In longkvp.Value.dicProfile
                    If kvp.Value = oldformelName Then
                        Try
                            formelData = New clsDeleteFormelData
                            formelData.bez = longkvp.Value.bez
                            formelData.BNr = longkvp.Value.BNr
                            formelData.wkz = longkvp.Value.wkz
                            formelData.profil = kvp.Key
                            formelData.Spalte = longkvp.Value.Spalte
                            formelData.oldkey = kvp.Key & "#" & longkvp.Key
                            ' If the old name has no text, this lookup throws and the error
                            ' message for this reference is shown.
                            formelData.formel = dicFormel(kvp.Value)
                            formelData.formelName = kvp.Value
                            formelDelete.Add(formelData.oldkey, formelData)
                            renameFormelName = True
                            flagSave = True
                        Catch ex As Exception
                            app.msgBoxComm(ex, "Error Rename Profile: " & kvp.Key & " (" & longkvp.Key & ")")
                        End Try
                    End If
                Next
            Next
        Catch ex As Exception

        End Try


        Try
            For Each kvp As Generic.KeyValuePair(Of String, clsDeleteFormelData) In formelDelete
                Try
                    formelData = kvp.Value
                    ' "all" entries are not deleted first; setFormel replaces their name directly,
                    ' since it differs.
                    If formelData.profil <> "all" Then
                        deleteFormel(formelData.bez, formelData.wkz, formelData.BNr, formelData.Spalte, formelData.profil, "", enumFormelDelStatus.delFormelDirectNoMsg)
                    End If

                    setFormel(formelData.bez, formelData.wkz, formelData.BNr, formelData.Spalte, formelData.profil, newformelName, formelData.formel)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Try
            ' No dialog: removes the old text and prunes targets left without profiles.
            delFormelName(oldformelName, False)
        Catch ex As Exception

        End Try
        flagSave = True
    End Function
    ''' <summary>
    ''' Moves assignments from one description, wkz and BNr to another: all profile entries when
    ''' profil is empty, otherwise that profile plus "all". Snapshots are taken first. Then each
    ''' non-"all" entry is removed at the old place, and every snapshot is set at the new place with
    ''' setFormel. "all" entries are copied but also stay at the old place. Returns True when
    ''' something matched.
    ''' </summary>
    Public Function renameFormel(profil As String, oldbez As String, oldwkz As Long, oldBNr As Long, newbez As String, newwkz As Long, newBNr As Long) As Boolean
        Dim dicNames As Generic.Dictionary(Of String, clsData) = Nothing
        Dim dicFormel As Generic.Dictionary(Of String, String) = Nothing
        Dim formelDelete As New Generic.Dictionary(Of String, clsDeleteFormelData)
        Dim formelVal As String = ""

        Dim export As Boolean = False
        renameFormel = False
        Try
            If export Then
                dicNames = expFormelNamen
                dicFormel = expFormeln
            Else
                dicNames = dicFormelNamen
                dicFormel = dicFormeln
            End If
        Catch ex As Exception

        End Try
        Try
            For Each longkvp As Generic.KeyValuePair(Of String, clsData) In dicNames
                Dim cKvp As clsData = longkvp.Value
                If profil = "" Then
                    For Each kvp As Generic.KeyValuePair(Of String, String) In cKvp.dicProfile
                        ' The description test sits inside the profile loop but does not depend on
                        ' the profile, so either every entry of the target qualifies or none does.
                        If cKvp.bez = oldbez And cKvp.BNr = oldBNr And cKvp.wkz = oldwkz Then
                            Dim formelData As clsDeleteFormelData
                            Try
                                formelData = New clsDeleteFormelData
                                formelData.bez = newbez
                                formelData.BNr = newBNr
                                formelData.wkz = newwkz
                                formelData.profil = kvp.Key
                                formelData.Spalte = cKvp.Spalte
                                formelData.oldkey = kvp.Key & "#" & cKvp.key
                                ' Entries whose formula name has no text throw here and are
                                ' skipped.
                                formelData.formel = dicFormel(kvp.Value)
                                formelData.formelName = kvp.Value
                                formelDelete.Add(formelData.oldkey, formelData)
                                renameFormel = True
                                flagSave = True
                            Catch ex As Exception

                            End Try

                        End If
                    Next
                Else
                    For Each kvp As Generic.KeyValuePair(Of String, String) In cKvp.dicProfile
                        ' Filter: the requested profile or "all", on a target at the old place.
                        If (kvp.Key = profil Or kvp.Key = "all") And cKvp.bez = oldbez And cKvp.BNr = oldBNr And cKvp.wkz = oldwkz Then
                            Dim formelData As clsDeleteFormelData
                            Try
                                formelData = New clsDeleteFormelData
                                formelData.bez = newbez
                                formelData.BNr = newBNr
                                formelData.wkz = newwkz
                                formelData.profil = kvp.Key
                                formelData.Spalte = cKvp.Spalte
                                formelData.oldkey = kvp.Key & "#" & cKvp.key
                                formelData.formel = dicFormel(kvp.Value)
                                formelData.formelName = kvp.Value
                                formelDelete.Add(formelData.oldkey, formelData)

                                flagSave = True
                                renameFormel = True
                            Catch ex As Exception

                            End Try
                        End If
                    Next

                End If
            Next
        Catch ex As Exception

        End Try
        Try
            For Each kvp As Generic.KeyValuePair(Of String, clsDeleteFormelData) In formelDelete
                Try
                    Dim formelData As clsDeleteFormelData = kvp.Value
                    If formelData.profil <> "all" Then
                        ' Deletion uses the old coordinates, with no dialog and no status check.
                        deleteFormel(oldbez, oldwkz, oldBNr, formelData.Spalte, formelData.profil, "", enumFormelDelStatus.delFormelDirectNoMsg)
                    End If
                    setFormel(formelData.bez, formelData.wkz, formelData.BNr, formelData.Spalte, formelData.profil, formelData.formelName, formelData.formel)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        flagSave = True
    End Function
    ''' <summary>
    ''' Shows the edit dialog for one target cell and reports its outcome. Returns True, with newVal
    ''' and insAllProfile, when the dialog sets updateNewVal, and False otherwise. Rejected columns
    ''' return False before any dialog is shown.
    ''' </summary>
    Public Function editFormel(owner As Form, bez As String, wkz As Long, BNr As Long, SpaltenName As String, profil As String, wert As String, ByRef newVal As String, Optional ByRef insAllProfile As Boolean = False) As Boolean
        Dim lret As Boolean = False
        flagSave = True
        Try
            Dim key As String = SpaltenName.ToUpper
            Try
                Dim table As String = ""
                If testSpalte(bez, key, table) = False Then Return lret
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Try
            ' The form in fEditFormel is created once and reused for later calls.
            If fEditFormel Is Nothing Then
                fEditFormel = New frmEditFormel
            End If
            With fEditFormel
                .showEditFormel(owner, bez, wkz, BNr, SpaltenName, profil, wert)
                If .updateNewVal Then
                    flagSave = True
                    newVal = .newVal
                    insAllProfile = .insAll
                    lret = True
                End If
            End With
        Catch ex As Exception

        End Try
        Return lret
    End Function
    ''' <summary>
    ''' Shows the organize dialog, creating fOrgFormel once; returns True when the dialog reports
    ''' updateNewVal.
    ''' </summary>
    Public Function orgFormel(owner As Form) As Boolean
        Dim lret As Boolean = False
        flagSave = True

        Try
            If fOrgFormel Is Nothing Then
                fOrgFormel = New frmOrgFormel
            End If
            With fOrgFormel
                .showOrgFormel(owner)
                If .updateNewVal Then
                    flagSave = True
                    lret = True
                End If
            End With
        Catch ex As Exception

        End Try
        Return lret
    End Function
    ''' <summary>
    ''' Lets other code mark the dictionaries dirty so the next save call writes them.
    ''' </summary>
    Public Sub setSave()
        flagSave = True
    End Sub
    ''' <summary>
    ''' Writes dicFormeln and dicFormelNamen as XML to row ID=1 of the Formeln and Formeleinsatz
    ''' tables, and to Formeln.xml and Formeleinsatz.xml under appPath\Profil. It does nothing after
    ''' Close, when the data is not dirty unless forced, when the connection or a dictionary is
    ''' Nothing, when openProf() is not 0, or after a load error. Each of the four writes has its
    ''' own Try, so one failure does not stop the others.
    ''' </summary>
    Public Overloads Sub save(Optional force As Boolean = False, Optional saveXML As Boolean = False)
        Dim sb As New System.Text.StringBuilder
        Dim sbF As New System.Text.StringBuilder
        Dim sbFN As New System.Text.StringBuilder
        Dim docF As New XmlDocument
        Dim docFN As New XmlDocument
        Try
            If flagProgEnde Then Exit Sub
            If force = False Then
                If flagSave = False Then Exit Sub
            End If
            Try
                If connProf Is Nothing Then Exit Sub
                If dicFormelNamen Is Nothing Then Exit Sub
                If dicFormeln Is Nothing Then Exit Sub
            Catch ex As Exception

            End Try
            Try
                If openProf() <> 0 Then
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            ' Both flags are cleared before the loadErr check, so a save blocked by a load error
            ' is not retried until something sets them again.
            flagTimerSave = False
            flagSave = False
            Try
                If loadErr Then
                    app.msgBoxComm("Formel not saved because of loading-error! Please correct!")
                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            Try
                sb = New System.Text.StringBuilder
                sb.Append(formelnToString(False))
                sbF.Append(sb.ToString)
                ' Round-tripping through LoadXml checks that the text is well-formed; on failure
                ' nothing at all is written.
                docF.LoadXml(sbF.ToString)
            Catch ex As Exception
                app.msgBoxComm(ex, "Error save Formel:")
                Exit Sub
            End Try
            Try
                sb = New System.Text.StringBuilder
                sb.Append(formelnNamenToString())
                sbFN.Append(sb.ToString)
                docFN.LoadXml(sbFN.ToString)
            Catch ex As Exception
                app.msgBoxComm(ex, "Error save Formellinks:")
                Exit Sub
            End Try

            Try
                Dim cmd As New OleDbCommand
                ' Single quotes are doubled for the SQL literal. Escape turned a ' in a formula
                ' into &apos;, but OuterXml writes it back as a plain ' inside double-quoted
                ' attributes, so the doubling keeps the statement valid: a'b goes out as a''b.
                Dim s As String = "Update Formeln Set Formeln='" & docF.OuterXml.ToString.Replace("'", "''") & "' Where ID=1"
                cmd = New OleDbCommand(s, connProf)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                app.msgBoxComm(ex, "Error save Formel:")
            End Try
            Try
                ' The Profil folder must exist under appPath; otherwise Save throws and only a
                ' message is shown.
                docF.Save(appPath & "\Profil\Formeln.xml")
            Catch ex As Exception
                app.msgBoxComm(ex, "Error save Formel XML:")
            End Try
            Try
                Dim cmd As New OleDbCommand
                Dim s As String = "Update Formeleinsatz Set Formeleinsatz='" & docFN.OuterXml.ToString.Replace("'", "''") & "' Where ID=1"
                cmd = New OleDbCommand(s, connProf)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                app.msgBoxComm(ex, "Error save Formellinks:")
            End Try
            Try
                docFN.Save(appPath & "\Profil\Formeleinsatz.xml")
            Catch ex As Exception
                app.msgBoxComm(ex, "Error save Formellinks XML:")
            End Try
            Try
                connProf.Close()
                connProf.Open()
            Catch ex As Exception
                app.msgBoxComm(ex, "Error Close Profildatenbank.mdb:")
            End Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Recomputes the Kopfdatum formulas for one profile, or for all when profil is empty. It reads
    ''' each Profilliste row and calls calcFormel for every column with bez "Kopfdatum", wkz "0" and
    ''' BNr "0", so the keys look like "KOPFDATUM#0#0#COLUMN". testSpalte inside calcFormel skips
    ''' the columns that never take formulas. Returns True when any calcFormel call returned True.
    ''' </summary>
    Public Function calcKopf(profil As String) As Boolean
        calcKopf = False
        Try
            If openProf() > 0 Then
                Exit Function
            End If

        Catch ex As Exception

        End Try

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Catch ex As Exception

        End Try


        Try

            Dim idx As Integer = 0

            Dim SQL As String
            Dim dic As New Generic.Dictionary(Of String, String)
            Dim cmd As System.Data.OleDb.OleDbCommand
            Dim dr As System.Data.OleDb.OleDbDataReader
            If profil <> "" Then
                ' Only the first matching row is taken.
                SQL = "Select IDProfilname,profilname from Profilliste  Where Profilname='" & Replace(profil, "'", "''") & "'"
                cmd = New System.Data.OleDb.OleDbCommand(SQL, connProf)
                dr = cmd.ExecuteReader
                If dr.HasRows Then
                    If dr.Read() Then
                        ' Keyed by IDProfilname as text; the second query uses it unquoted, so it
                        ' must be numeric.
                        dic.Add(dr("IDProfilname"), dr("Profilname"))
                    End If
                End If
            Else
                SQL = "Select IDProfilname,profilname from Profilliste"
                cmd = New System.Data.OleDb.OleDbCommand(SQL, connProf)
                dr = cmd.ExecuteReader
                If dr.HasRows Then
                    While dr.Read()
                        dic.Add(dr("IDProfilname"), dr("Profilname"))
                    End While
                End If

            End If
            ' The reader is closed before the next command runs on connProf.
            dr.Close()


            For Each kvp As Generic.KeyValuePair(Of String, String) In dic
                Try
                    SQL = "SELECT * FROM Profilliste Where IDProfilname=" & kvp.Key

                    cmd = New System.Data.OleDb.OleDbCommand(SQL, connProf)
                    dr = cmd.ExecuteReader

                    If dr.HasRows Then
                        While dr.Read()
                            Try
                                Dim lp As Integer = dr.FieldCount - 1
                                For idx = 0 To lp
                                    Try
                                        Dim bez As String = "Kopfdatum"
                                        Dim wkz As String = "0"
                                        Dim BNr As String = "0"
                                        Dim Spalte As String = dr.GetName(idx)
                                        ' The current value is passed as wert, so only results
                                        ' that differ are written.
                                        Dim wert As String = dr(Spalte).ToString
                                        Dim profile As String = kvp.Value
                                        If cFormel.calcFormel(bez, wkz, BNr, Spalte, profile, wert) Then
                                            calcKopf = True
                                        End If
                                    Catch ex As Exception
                                        app.msgBoxComm(ex, "Error Calc Kopfparameter Profil:" & kvp.Key)
                                    End Try
                                Next
                            Catch ex As Exception
                                app.msgBoxComm(ex, "Error Calc Kopfpara Profil:" & kvp.Key)
                            End Try
                        End While
                    End If
                    dr.Close()
                Catch ex As Exception
                    app.msgBoxComm(ex, "Error Calc Kopf Profil:" & kvp.Key)
                End Try
            Next
        Catch ex As Exception
            app.msgBoxComm(ex, "Error Calc All Kopf")
        End Try
        Try
            connProf.Close()
            connProf.Open()
        Catch ex As Exception

        End Try
        Try
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Recomputes the formulas of every Bearbeitungsdaten row of one profile, or of all profiles,
    ''' joined with NC-ProgrammeListe for the description. Each column of the row goes through
    ''' calcFormel, and then every NC parameter of that row goes through it as "@" plus the
    ''' parameter name. Returns True when any calcFormel call returned True. Errors are shown per
    ''' row, column or parameter, and the loop continues.
    ''' </summary>
    Public Function calcProfil(profil As String) As Boolean
        calcProfil = False
        Try
            If openProf() > 0 Then
                Exit Function
            End If

        Catch ex As Exception

        End Try

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Catch ex As Exception

        End Try


        Try

            Dim idx As Integer = 0

            Dim SQL As String
            Dim dic As New Generic.Dictionary(Of String, String)
            Dim cmd As System.Data.OleDb.OleDbCommand
            Dim dr As System.Data.OleDb.OleDbDataReader
            Dim dr2 As System.Data.OleDb.OleDbDataReader
            If profil <> "" Then
                SQL = "Select IDProfilname,profilname from Profilliste  Where Profilname='" & Replace(profil, "'", "''") & "'"
                cmd = New System.Data.OleDb.OleDbCommand(SQL, connProf)
                dr = cmd.ExecuteReader
                If dr.HasRows Then
                    If dr.Read() Then
                        dic.Add(dr("IDProfilname"), dr("Profilname"))
                    End If
                End If
            Else
                SQL = "Select IDProfilname,profilname from Profilliste"
                cmd = New System.Data.OleDb.OleDbCommand(SQL, connProf)
                dr = cmd.ExecuteReader
                If dr.HasRows Then
                    While dr.Read()
                        dic.Add(dr("IDProfilname"), dr("Profilname"))
                    End While
                End If

            End If
            dr.Close()

            Try
                For Each kvp As Generic.KeyValuePair(Of String, String) In dic
                    Try
                        SQL = "SELECT * FROM Bearbeitungsdaten INNER JOIN [NC-ProgrammeListe] ON [NC-ProgrammeListe].IDBearbeitung = Bearbeitungsdaten.IDBearbeitung Where IDProfilname=" & kvp.Key
                        cmd = New System.Data.OleDb.OleDbCommand(SQL, connProf)
                        dr = cmd.ExecuteReader

                        If dr.HasRows Then
                            While dr.Read()
                                Try
                                    Dim bez As String = ""
                                    Dim wkz As String = ""
                                    Dim BNr As String = ""
                                    Dim Spalte As String = ""
                                    Dim wert As String = ""
                                    Dim profile As String = kvp.Value
                                    Try
                                        bez = dr("Bezeichnung")
                                    Catch ex As Exception
                                        app.msgBoxComm(ex, "Error read Bezeichnung")
                                    End Try
                                    Try
                                        ' With SELECT * over a join, a column name present in both
                                        ' tables may come back qualified, so the table-qualified
                                        ' name is tried next.
                                        wkz = dr("Wkz")
                                    Catch ex As Exception
                                        Try
                                            wkz = dr("Bearbeitungsdaten.Wkz")
                                        Catch ex2 As Exception
                                            app.msgBoxComm(ex2, "Error read Wkz")
                                        End Try

                                    End Try
                                    Try
                                        BNr = dr("BNr")
                                    Catch ex As Exception
                                        Try
                                            BNr = dr("Bearbeitungsdaten.BNr")
                                        Catch ex2 As Exception
                                            app.msgBoxComm(ex2, "Error read BNr")
                                        End Try
                                    End Try


                                    Dim lp As Integer = dr.FieldCount - 1
                                    ' Every field of the joined row is offered, including the key
                                    ' and description columns; testSpalte and the key lookup
                                    ' inside calcFormel drop those without a formula.
                                    For idx = 0 To lp
                                        Try
                                            Spalte = dr.GetName(idx)
                                            wert = dr(Spalte).ToString
                                            If cFormel.calcFormel(bez, wkz, BNr, Spalte, profile, wert) Then
                                                calcProfil = True
                                            End If
                                        Catch ex As Exception
                                            app.msgBoxComm(ex, "Error Calc Bearbeitung Profil:" & kvp.Key)
                                        End Try
                                    Next
                                    Try
                                        SQL = "SELECT [NC-ParameterNamen].ParameterName, [NC-ParameterListe].Wert, Bearbeitungsdaten.IDProfilname, [NC-ProgrammeListe].Bezeichnung, Bearbeitungsdaten.BNr, Bearbeitungsdaten.Wkz FROM [NC-ProgrammeListe] INNER JOIN ([NC-ParameterNamen] INNER JOIN (Bearbeitungsdaten INNER JOIN [NC-ParameterListe] ON Bearbeitungsdaten.IDParameter = [NC-ParameterListe].IDParameter) ON [NC-ParameterNamen].IDParameterName = [NC-ParameterListe].IDParameterName) ON [NC-ProgrammeListe].IDBearbeitung = Bearbeitungsdaten.IDBearbeitung"
                                        ' IDProfilname, BNr and Wkz go in unquoted, while the
                                        ' description has its quotes doubled.
                                        SQL &= " WHERE (Bearbeitungsdaten.IDProfilname)=" & kvp.Key & " AND ([NC-ProgrammeListe].Bezeichnung)='" & Replace(bez, "'", "''") & "'  AND (Bearbeitungsdaten.BNr)=" & BNr & " AND (Bearbeitungsdaten.Wkz)=" & wkz
                                        cmd = New System.Data.OleDb.OleDbCommand(SQL, connProf)
                                        dr2 = cmd.ExecuteReader
                                        If dr2.HasRows Then
                                            While dr2.Read()
                                                Try
                                                    ' Parameter "TIEFE" becomes column "@TIEFE", the
                                                    ' form that testSpalte and calcFormel treat as an NC
                                                    ' parameter.
                                                    Spalte = "@" & CStr(dr2("ParameterName"))
                                                    wert = dr2("Wert").ToString
                                                    If cFormel.calcFormel(bez, wkz, BNr, Spalte, profile, wert) Then
                                                        calcProfil = True
                                                    End If
                                                Catch ex As Exception
                                                    Try
                                                        ' Falls back to the table-qualified field name when
                                                        ' the plain one is not found.
                                                        Spalte = "@" & CStr(dr2("NC-ParameterNamen.ParameterName"))
                                                        wert = dr2("Wert").ToString
                                                        If cFormel.calcFormel(bez, wkz, BNr, Spalte, profile, wert) Then
                                                            calcProfil = True
                                                        End If
                                                    Catch ex2 As Exception
                                                        app.msgBoxComm(ex2, "Error read Spaltenname Profil:" & kvp.Value & " Bez:" & bez & " Wkz:" & wkz & " BNr:" & BNr)
                                                    End Try
                                                End Try
                                            End While
                                        End If
                                        dr2.Close()
                                    Catch ex As Exception
                                        app.msgBoxComm(ex, "Error Calc Parameter Profil:" & kvp.Value & " Bez:" & bez & " Wkz:" & wkz & " BNr:" & BNr & " SQL:" & SQL)
                                    End Try
                                Catch ex As Exception
                                    app.msgBoxComm(ex, "Error Calc Bearbeitungen Profil:" & kvp.Value)
                                End Try
                            End While
                        End If
                        dr.Close()
                    Catch ex As Exception
                        app.msgBoxComm(ex, "Error Calc Profil:" & kvp.Value & " SQL:" & SQL)
                    End Try
                Next
            Catch ex As Exception
                app.msgBoxComm(ex, "Error Calc Profile")
            End Try
        Catch ex As Exception
            app.msgBoxComm(ex, "Error Calc All Profile")
        End Try
        Try
            connProf.Close()
            connProf.Open()
        Catch ex As Exception

        End Try
        Try
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Stops the timer, saves with force, and only then sets flagProgEnde. save returns at once
    ''' while flagProgEnde is True, so these steps cannot be swapped. Later save calls and ticks
    ''' then do nothing.
    ''' </summary>
    Friend Sub Close()
        Try
            flagTimerSave = False
            tmrSave.Enabled = False
            tmrSave = Nothing
        Catch ex As Exception

        End Try
        Try
            save(True, True)
        Catch ex As Exception

        End Try
        Try
            flagProgEnde = True
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Set by Close; save and tmrSave_Tick return at once while it is True.
    ''' </summary>
    Private flagProgEnde As Boolean = False
    ''' <summary>
    ''' Set by any parse error in init; save refuses to write while it is True.
    ''' </summary>
    Private loadErr As Boolean = False
    ''' <summary>
    ''' Fills col with "profile  key" strings (two spaces) for every profile entry using formelName,
    ''' for example "P1  BOHREN#2#5#TIEFE". Always returns True.
    ''' </summary>
    Public Function getAllEntrysByFormelName(formelName As String, ByRef col As Collection) As Boolean
        Dim lret As Boolean = True
        Dim aname As String
        Try
            col = New Collection
            For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                For Each pkvp As Generic.KeyValuePair(Of String, String) In kvp.Value.dicProfile
                    If pkvp.Value = formelName Then
                        aname = pkvp.Key & "  " & kvp.Key
                        col.Add(aname)
                    End If
                Next
            Next

        Catch ex As Exception

        End Try
        Return lret
    End Function
    ''' <summary>
    ''' Replaces ds with a new DataSet of two tables. FormelListe has one row per profile entry
    ''' using formelName (every entry when formelName is empty). Formeln lists each formula name
    ''' once: first those found in entries, then every other name in cFormel.dicFormeln. The old ds
    ''' is disposed in its own Try, since it may be Nothing.
    ''' </summary>
    Public Function getAllEntrysByFormelName(formelName As String, ByRef ds As DataSet) As Boolean
        Dim lret As Boolean = True

        Dim dt1 As DataTable
        Dim dt2 As DataTable
        Dim dc As DataColumn
        Dim dr1 As DataRow
        Dim col As Collection
        Try
            Try
                ds.Dispose()
            Catch ex As Exception

            End Try

            ds = New DataSet
            dt1 = ds.Tables.Add("FormelListe")
            dt2 = ds.Tables.Add("Formeln")
            col = New Collection
            dc = dt1.Columns.Add("Formel")
            dc = dt1.Columns.Add("Profil")
            dc = dt1.Columns.Add("Spalte")
            dc = dt1.Columns.Add("Bezeichnung")
            dc = dt1.Columns.Add("Wkz")
            dc = dt1.Columns.Add("BNr")
            dc = dt2.Columns.Add("Formel")
            For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                For Each pkvp As Generic.KeyValuePair(Of String, String) In kvp.Value.dicProfile

                    If formelName = "" Or pkvp.Value = formelName Then
                        dr1 = dt1.NewRow
                        dr1("Formel") = pkvp.Value
                        dr1("Profil") = pkvp.Key
                        dr1("Spalte") = kvp.Value.Spalte
                        dr1("Bezeichnung") = kvp.Value.bez
                        dr1("WKz") = kvp.Value.wkz
                        dr1("BNr") = kvp.Value.BNr
                        dt1.Rows.Add(dr1)
                        ' col serves as a set of names keyed by the name itself, so each name
                        ' appears once in Formeln.
                        If col.Contains(pkvp.Value) = False Then
                            col.Add(pkvp.Value, pkvp.Value)
                            dr1 = dt2.NewRow
                            dr1("Formel") = pkvp.Value
                            dt2.Rows.Add(dr1)
                        End If
                    End If

                Next
            Next

            Try
                For Each kvp As Generic.KeyValuePair(Of String, String) In cFormel.dicFormeln
                    If col.Contains(kvp.Key) = False Then
                        col.Add(kvp.Key, kvp.Key)
                        dr1 = dt2.NewRow
                        dr1("Formel") = kvp.Key
                        dt2.Rows.Add(dr1)
                    End If
                Next
            Catch ex As Exception

            End Try
            col.Clear()
        Catch ex As Exception

        End Try

        Return lret
    End Function
    ''' <summary>
    ''' Copies one named formula into the export dictionaries only (onlyExport), at the given target
    ''' and profile. An unknown name or empty text copies nothing. Always returns True.
    ''' </summary>
    Public Function getAllExport(formelName As String, bez As String, wkz As Long, BNr As Long, spalte As String, profilName As String) As Boolean
        Dim lret As Boolean = True
        Dim formelVal As String
        Try
            formelVal = ""
            Try
                formelVal = dicFormeln(formelName)
            Catch ex As Exception

            End Try
            If formelVal <> "" Then
                setFormel(bez, wkz, BNr, spalte, profilName, formelName, formelVal, False, True)
            End If
        Catch ex As Exception

        End Try
        Return lret
    End Function
    ''' <summary>
    ''' Copies every profile entry matching both filters into the export dictionaries; an empty
    ''' profile or formelName matches all. Entries whose name has no text are skipped. Always
    ''' returns True.
    ''' </summary>
    Public Function getAllExportByFormelName(formelName As String, Optional profile As String = "") As Boolean
        Dim lret As Boolean = True
        Dim wert As String
        Try
            For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                For Each pkvp As Generic.KeyValuePair(Of String, String) In kvp.Value.dicProfile
                    If profile = "" Or pkvp.Key = profile Then
                        If formelName = "" Or pkvp.Value = formelName Then

                            wert = ""
                            Try

                                wert = dicFormeln(pkvp.Value)
                            Catch ex As Exception

                            End Try
                            If wert <> "" Then
                                setFormel(kvp.Value.bez, kvp.Value.wkz, kvp.Value.BNr, kvp.Value.Spalte, pkvp.Key, pkvp.Value, wert, False, True)
                            End If
                        End If
                    End If
                Next
            Next

        Catch ex As Exception

        End Try
        Return lret
    End Function
    ''' <summary>
    ''' Deletes a formula and every reference to it: its text, each profile entry naming it, and any
    ''' target left with no profiles. The question is skipped when msg is False, because erg then
    ''' keeps its default OK. An empty name does nothing.
    ''' </summary>
    Public Function delFormelName(formelName As String, Optional msg As Boolean = True) As Boolean
        Dim lret As Boolean = True
        Dim col As Collection
        Dim s As String
        If formelName = "" Then
            Return lret
        End If
        Dim erg As MsgBoxResult = MsgBoxResult.Ok

        If msg Then
            erg = MsgBox(formelName & "  : " & app.resStr("Diese Formel und alle verwendeten Stellen löschen?"), vbOKCancel + vbSystemModal)
        End If
        If erg = vbCancel Then Return lret

        flagSave = True
        Try
            If dicFormeln.ContainsKey(formelName) Then
                dicFormeln.Remove(formelName)
            End If

        Catch ex As Exception

        End Try
        Try
            col = New Collection

            For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                ' Profiles and keys are collected first and removed after each loop, since
                ' removing during For Each throws.
                Dim colD As New Collection
                For Each pkvp As Generic.KeyValuePair(Of String, String) In kvp.Value.dicProfile
                    If pkvp.Value = formelName Then
                        colD.Add(pkvp.Key)
                    End If
                Next

                For Each s In colD
                    kvp.Value.dicProfile.Remove(s)
                Next
                If kvp.Value.dicProfile.Count = 0 Then
                    col.Add(kvp.Key)
                End If


            Next

            For Each s In col
                dicFormelNamen.Remove(s)
            Next

        Catch ex As Exception

        End Try
        Try
            flagSave = True
        Catch ex As Exception

        End Try
        Return lret
    End Function
    ''' <summary>
    ''' After confirmation, deletes profile entries whose profile, whose description, wkz and BNr
    ''' combination, or whose Kopfdatum column no longer exists in the database, along with targets
    ''' left empty. Existing profiles, combinations and Profilliste columns are read first. Any read
    ''' error sets flagErr, which empties all three sets, so no pass deletes on partial data. Each
    ''' deletion is logged to appPath\Error\DeleteFormula.dat.
    ''' </summary>
    Public Function deleteEmptyRefs() As Boolean
        Dim lret As Boolean = True
        Dim col As New Collection
        Dim colWkz As New Collection
        Dim colSpalte As New Collection
        Dim key As String = ""
        Dim flagErr As Boolean = False
        Dim colName As String = ""
        Dim sb As New System.Text.StringBuilder

        Dim erg As MsgBoxResult = MsgBox(app.resStr("Alle nicht verwendete Referenzen löschen?"), vbOKCancel + vbSystemModal)
        If erg = vbCancel Then Return lret
        flagSave = True
        Try
            If openProf() > 0 Then
                Return lret
            End If

        Catch ex As Exception
            flagErr = True
        End Try

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Catch ex As Exception

        End Try


        Try
            Dim idx As Integer = 0

            Dim SQL As String
            'load list of profiles
            Dim cmd As System.Data.OleDb.OleDbCommand
            Dim dr As System.Data.OleDb.OleDbDataReader
            Dim profil As String = ""
            SQL = "Select distinct profilname from Profilliste"
            cmd = New System.Data.OleDb.OleDbCommand(SQL, connProf)
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                While dr.Read()
                    Try
                        ' Upper-cased so that pass 1 compares profile names case-insensitively.
                        profil = CStr(dr("Profilname")).ToUpper()
                        If profil <> "" Then
                            If col.Contains(profil) = False Then
                                col.Add(profil, profil)
                            End If
                        End If
                    Catch ex As Exception
                        If flagErr = False Then
                            app.msgBoxComm(ex, "Error delete empty Referenzes (1)!")
                        End If
                        flagErr = True
                    End Try
                End While
            End If
            dr.Close()

            'collect all existing referenzes
            SQL = "SELECT DISTINCT ProfilListe.Profilname, [NC-ProgrammeListe].Bezeichnung, Bearbeitungsdaten.BNr, Bearbeitungsdaten.Wkz FROM ProfilListe INNER JOIN ([NC-ProgrammeListe] INNER JOIN Bearbeitungsdaten ON [NC-ProgrammeListe].IDBearbeitung = Bearbeitungsdaten.IDBearbeitung) ON ProfilListe.IDProfilname = Bearbeitungsdaten.IDProfilname;"
            cmd = New System.Data.OleDb.OleDbCommand(SQL, connProf)
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                While dr.Read()
                    Try
                        If dr("Wkz").ToString <> "" And dr("BNr").ToString <> "" And dr("Bezeichnung").ToString <> "" Then
                            ' The key order is profile, description, BNr, Wkz, for example
                            ' "P1#BOHREN#5#2"; pass 2 builds its keys in the same order.
                            key = dr("Profilname").ToString.ToUpper & "#" & dr("Bezeichnung").ToString.ToUpper & "#" & dr("BNr").ToString.ToUpper & "#" & dr("Wkz").ToString.ToUpper
                            If colWkz.Contains(key) = False Then
                                colWkz.Add(key, key)
                            End If
                            ' "ALL#" plus the description is added here for each description in
                            ' use, and below for every description in NC-ProgrammeListe, so "all"
                            ' entries survive as long as their description exists.
                            key = "ALL#" & dr("Bezeichnung").ToString.ToUpper
                            If colWkz.Contains(key) = False Then
                                colWkz.Add(key, key)
                            End If

                        End If

                    Catch ex As Exception
                        If flagErr = False Then
                            app.msgBoxComm(ex, "Error delete empty Referenzes (2)!")
                        End If
                        flagErr = True
                    End Try
                End While
            End If
            dr.Close()
            SQL = "SELECT * from [NC-ProgrammeListe]"
            cmd = New System.Data.OleDb.OleDbCommand(SQL, connProf)
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                While dr.Read()
                    Try
                        If dr("Bezeichnung").ToString <> "" Then
                            key = "ALL#" & dr("Bezeichnung").ToString.ToUpper
                            If colWkz.Contains(key) = False Then
                                colWkz.Add(key, key)
                            End If

                        End If

                    Catch ex As Exception
                        If flagErr = False Then
                            app.msgBoxComm(ex, "Error delete empty Referenzes (3)!")
                        End If
                        flagErr = True
                    End Try
                End While
            End If
            dr.Close()
            'collect all existing spaltennames of Profilliste
            Try
                For Each colName In GetColumns(connProf, "Profilliste")
                    colName = colName.ToUpper
                    If Not colSpalte.Contains(colName) Then
                        colSpalte.Add(colName, colName)
                    End If
                Next
            Catch ex As Exception
                ' A failure here only empties colSpalte, so pass 3 is skipped while the other
                ' passes still run.
                colSpalte = New Collection
            End Try

        Catch ex As Exception
            flagErr = True

        End Try
        Try
            If flagErr Then
                col.Clear()
                colWkz.Clear()
                colSpalte.Clear()
            End If
        Catch ex As Exception

        End Try
        Try
            'delete emtpy profilnames
            If col.Count > 0 Then
                Dim colNamen As New Collection
                For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                    Dim colprofile As New Collection
                    For Each pkvp As Generic.KeyValuePair(Of String, String) In kvp.Value.dicProfile
                        ' "all" entries are never removed in pass 1; in the log, pkvp.ToString
                        ' gives the form "[P1, F1]".
                        If pkvp.Key <> "all" Then
                            If col.Contains(pkvp.Key.ToUpper) = False Then
                                colprofile.Add(pkvp.Key)
                                sb.AppendLine("Delete formula from non existing profile: " & pkvp.Key & "  " & pkvp.ToString & "  " & kvp.Value.key)
                            End If
                        End If
                    Next
                    For Each key In colprofile
                        kvp.Value.dicProfile.Remove(key)
                    Next
                    If kvp.Value.dicProfile.Count = 0 Then
                        colNamen.Add(kvp.Key)
                        sb.AppendLine("Delete formula while no profilereferenz: " & kvp.Key & "  " & kvp.Value.key)
                    End If
                Next
                For Each key In colNamen
                    dicFormelNamen.Remove(key)
                Next

            End If
        Catch ex As Exception

        End Try
        Try
            'delete empty Wkz and BNr
            If colWkz.Count > 0 Then
                Dim colNamen As New Collection
                For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                    Dim colprofile As New Collection
                    For Each pkvp As Generic.KeyValuePair(Of String, String) In kvp.Value.dicProfile
                        ' Only targets with a description and non-zero BNr and wkz are checked, so
                        ' Kopfdatum targets with wkz 0 and BNr 0 are left to pass 3.
                        If kvp.Value.bez <> "" And kvp.Value.BNr <> 0 And kvp.Value.wkz <> 0 Then
                            If pkvp.Key.ToUpper = "ALL" Then
                                key = pkvp.Key.ToUpper & "#" & kvp.Value.bez.ToUpper
                            Else
                                key = pkvp.Key.ToUpper & "#" & kvp.Value.bez.ToUpper & "#" & kvp.Value.BNr & "#" & kvp.Value.wkz
                            End If
                            If colWkz.Contains(key) = False Then
                                colprofile.Add(pkvp.Key)
                                sb.AppendLine("Delete formula from non existing threatment profile: " & pkvp.Key & "  " & pkvp.ToString & " " & kvp.Value.key)
                            End If
                        End If
                    Next
                    For Each key In colprofile
                        kvp.Value.dicProfile.Remove(key)
                    Next
                    If kvp.Value.dicProfile.Count = 0 Then
                        colNamen.Add(kvp.Key)
                        sb.AppendLine("Delete formula while no profilereferenz: " & kvp.Key & "  " & kvp.Value.key)
                    End If
                Next
                For Each key In colNamen
                    dicFormelNamen.Remove(key)
                Next

            End If
        Catch ex As Exception

        End Try
        Try
            If colSpalte.Count > 0 Then
                Dim colNamen As New Collection
                For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                    Dim colprofile As New Collection
                    For Each pkvp As Generic.KeyValuePair(Of String, String) In kvp.Value.dicProfile
                        ' Pass 3 touches only Kopfdatum targets, removing all their entries when
                        ' the column no longer exists in Profilliste.
                        If kvp.Value.bez.ToUpper = "KOPFDATUM" Then
                            If colSpalte.Contains(kvp.Value.Spalte.ToUpper) = False Then
                                colprofile.Add(pkvp.Key)
                                sb.AppendLine("Delete formula from profileheader: " & pkvp.Key & "  " & pkvp.ToString & " " & kvp.Value.key)
                            End If
                        End If
                    Next
                    For Each key In colprofile
                        kvp.Value.dicProfile.Remove(key)
                    Next
                    If kvp.Value.dicProfile.Count = 0 Then
                        colNamen.Add(kvp.Key)
                        sb.AppendLine("Delete formula while no profilereferenz: " & kvp.Key & "  " & kvp.Value.key)
                    End If
                Next
                For Each key In colNamen
                    dicFormelNamen.Remove(key)
                Next

            End If
        Catch ex As Exception

        End Try
        Try
            flagSave = True
        Catch ex As Exception

        End Try
        Try
            connProf.Close()
            connProf.Open()
        Catch ex As Exception

        End Try


        Try
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception

        End Try
        Try
            ' Appends to the log file, creating the Error folder when needed; the date uses the
            ' current culture's format.
            key = appPath & "\Error"
            If IO.Directory.Exists(key) = False Then
                IO.Directory.CreateDirectory(key)
            End If
            IO.File.AppendAllText(key & "\DeleteFormula.dat", "Delete empty references! Date : " & Now.ToString & vbCrLf)
            IO.File.AppendAllText(key & "\DeleteFormula.dat", sb.ToString & vbCrLf)
        Catch ex As Exception

        End Try
        Return lret
    End Function

    ''' <summary>
    ''' After confirmation, works on the dictionaries only. It first removes profile entries naming
    ''' a formula without text, plus targets left empty, and then removes formula texts that no
    ''' profile entry names. Both steps are logged to appPath\Error\DeleteFormula.dat.
    ''' </summary>
    Public Function deleteEmptyFormula() As Boolean
        Dim lret As Boolean = True
        Dim sb As New System.Text.StringBuilder
        Dim key As String
        Dim formel As String
        Dim col As Collection
        Dim colNamen As Collection
        Dim erg As MsgBoxResult = MsgBox(app.resStr("Alle Formeln ohne Referenzen löschen?"), vbOKCancel + vbSystemModal)
        If erg = vbCancel Then Return lret
        flagSave = True
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Catch ex As Exception

        End Try
        Try
            col = New Collection
            ' delete all references to non existing formulas
            For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                colNamen = New Collection
                For Each pkvp As Generic.KeyValuePair(Of String, String) In kvp.Value.dicProfile
                    formel = pkvp.Value
                    Try

                        If dicFormeln.ContainsKey(formel) = False Then
                            colNamen.Add(pkvp.Key)
                            sb.AppendLine("Formula " & formel & " is not existing, delete formula from profile : " & pkvp.Key & "  " & pkvp.ToString & " " & kvp.Value.key)
                        End If

                    Catch ex As Exception

                    End Try
                Next
                For Each key In colNamen
                    kvp.Value.dicProfile.Remove(key)
                Next
                If kvp.Value.dicProfile.Count = 0 Then
                    col.Add(kvp.Key)
                    sb.AppendLine("Delete formula while no profilereferenz: " & kvp.Key & "  " & kvp.Value.key)
                End If


            Next
            For Each key In col
                dicFormelNamen.Remove(key)
            Next
        Catch ex As Exception

        End Try
        Try
            Dim flagName As Boolean = False

            col = New Collection


            ' Scans every profile entry of every target for each formula, so the cost grows with
            ' the number of formulas times the number of entries.
            For Each kvpF As Generic.KeyValuePair(Of String, String) In dicFormeln
                flagName = False
                For Each kvp As Generic.KeyValuePair(Of String, clsData) In dicFormelNamen
                    For Each pkvp As Generic.KeyValuePair(Of String, String) In kvp.Value.dicProfile
                        If kvpF.Key = pkvp.Value Then
                            flagName = True
                        End If
                    Next
                Next
                If flagName = False Then
                    col.Add(kvpF.Key)
                    sb.AppendLine("Delete formula while no profilereferenz: " & kvpF.Key & "  " & kvpF.Value)

                End If
            Next
            For Each key In col
                dicFormeln.Remove(key)
            Next
        Catch ex As Exception

        End Try


        Try
            key = appPath & "\Error"
            If IO.Directory.Exists(key) = False Then
                IO.Directory.CreateDirectory(key)
            End If
            IO.File.AppendAllText(key & "\DeleteFormula.dat", "Delete empty formula! Date : " & Now.ToString & vbCrLf)
            IO.File.AppendAllText(key & "\DeleteFormula.dat", sb.ToString & vbCrLf)
        Catch ex As Exception

        End Try


        Try
            flagSave = True
        Catch ex As Exception

        End Try


        Try
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception

        End Try
        Return lret
    End Function

    ''' <summary>
    ''' Returns the column names of tabelle from the OLE DB schema. The restriction array is
    ''' catalog, schema, table and column, and only the table is set. Any error returns the names
    ''' gathered so far, possibly none.
    ''' </summary>
    Friend Function GetColumns(conn As OleDbConnection, tabelle As String) As Collection
        Dim colNames As New Collection
        Try
            Dim dt As DataTable = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabelle, Nothing})
            For i As Integer = 0 To dt.Rows.Count - 1
                Try
                    colNames.Add(dt.Rows(i)("COLUMN_NAME").ToString)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Return colNames
    End Function

    ''' <summary>
    ''' Maps a column name to the real column of tabelle, bracketed as the database spells it, or
    ''' returns "" when there is none. A leading "tabelle." is dropped first, case-insensitively:
    ''' ("Bearbeitungsdaten", "bearbeitungsdaten.tiefe") gives "[Bearbeitungsdaten].[Tiefe]" if the
    ''' table has a column spelled Tiefe. Callers put only these results into SQL as column names.
    ''' </summary>
    Private Function spaltenBezeichner(tabelle As String, spalte As String) As String
        Dim name As String = spalte.Trim
        Dim prefix As String = tabelle & "."
        If name.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then
            name = name.Substring(prefix.Length)
        End If
        For Each colName As String In GetColumns(connProf, tabelle)
            If String.Equals(colName, name, StringComparison.OrdinalIgnoreCase) Then
                Return "[" & tabelle & "].[" & colName & "]"
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Callback from cfC with the list of variable names the expression could not resolve. Each
    ''' name is fetched for the row in curEvalData: "@" names from the NC parameter value, "&amp;"
    ''' names from a Bearbeitungsdaten column, "$" names from a ProfilListe column. Any other prefix
    ''' or a missing row stops the loop at the first failure. When all names were found and
    ''' inserted, cfE is evaluated again and its result is returned as text; otherwise "" is
    ''' returned.
    ''' </summary>
    Private Function findMissingVars(missingVars As Object) As Object
        Dim lret As Object = ""
        Dim flagOk As Boolean = False
        Dim val As Object = Nothing
        Try
            ' The argument must be a List(Of String); any other type throws and ends in the outer
            ' Catch, which records an error.
            If CType(missingVars, Generic.List(Of String)).Count > 0 Then
                flagOk = True
                For Each varName As String In CType(missingVars, Generic.List(Of String))
                    Try
                        If varName.StartsWith("@") Then
                            Try
                                If connProf.State <> ConnectionState.Open Then connProf.Open()
                                Dim cmd As OleDbCommand
                                Dim SQL As String
                                Dim par As String = varName.Substring("@".Length)
                                SQL = "Select [NC-ParameterNamen].ParameterName, [NC-ParameterListe].Wert, ProfilListe.Profilname, [NC-ProgrammeListe].Bezeichnung, Bearbeitungsdaten.BNr, Bearbeitungsdaten.Wkz FROM ProfilListe INNER JOIN ([NC-ProgrammeListe] INNER JOIN ([NC-ParameterNamen] INNER JOIN (Bearbeitungsdaten INNER JOIN [NC-ParameterListe] On Bearbeitungsdaten.IDParameter = [NC-ParameterListe].IDParameter) On [NC-ParameterNamen].IDParameterName = [NC-ParameterListe].IDParameterName) On [NC-ProgrammeListe].IDBearbeitung = Bearbeitungsdaten.IDBearbeitung) On ProfilListe.IDProfilname = Bearbeitungsdaten.IDProfilname"
                                ' Selects the parameter named after "@" for the profile,
                                ' description, BNr and Wkz in curEvalData; only the first row is
                                ' read.
                                SQL &= " WHERE ([NC-ParameterNamen].ParameterName)='" & Replace(par, "'", "''") & "' AND (ProfilListe.Profilname)='" & Replace(curEvalData.profil, "'", "''") & "' AND ([NC-ProgrammeListe].Bezeichnung)='" & Replace(curEvalData.bez, "'", "''") & "' AND (Bearbeitungsdaten.BNr)=" & curEvalData.BNr & " AND (Bearbeitungsdaten.Wkz)=" & curEvalData.wkz
                                cmd = New OleDbCommand(SQL, connProf)
                                Dim dr As OleDbDataReader = cmd.ExecuteReader
                                If dr.HasRows Then
                                    If dr.Read() Then
                                        ' A DBNull Wert is not Nothing, so it passes the check
                                        ' below and is inserted as it is.
                                        val = dr("Wert")
                                    Else
                                        val = Nothing
                                        flagOk = False
                                        dr.Close()
                                        Exit For
                                    End If
                                Else
                                    val = Nothing
                                    flagOk = False
                                    dr.Close()
                                    Exit For
                                End If
                                dr.Close()
                            Catch ex As Exception
                                val = Nothing
                                flagOk = False
                                Exit For
                            End Try
                        Else
                            If varName.StartsWith("&") Then
                                Try
                                    If connProf.State <> ConnectionState.Open Then connProf.Open()
                                    Dim cmd As OleDbCommand
                                    Dim SQL As String
                                    Dim spalte As String = varName.Substring("&".Length)
                                    ' The name after "&" goes through spaltenBezeichner, so an
                                    ' unknown column fails without a query. For example, "&Tiefe"
                                    ' selects [Bearbeitungsdaten].[Tiefe] for the current row.
                                    Dim spalteSql As String = spaltenBezeichner("Bearbeitungsdaten", spalte)
                                    If spalteSql = "" Then
                                        val = Nothing
                                        flagOk = False
                                        Exit For
                                    End If
                                    SQL = "SELECT " & spalteSql & " FROM [NC-ProgrammeListe] INNER JOIN (ProfilListe INNER JOIN Bearbeitungsdaten ON ProfilListe.IDProfilname = Bearbeitungsdaten.IDProfilname) ON [NC-ProgrammeListe].IDBearbeitung = Bearbeitungsdaten.IDBearbeitung"
                                    SQL &= " WHERE (ProfilListe.Profilname)='" & Replace(curEvalData.profil, "'", "''") & "' AND ([NC-ProgrammeListe].Bezeichnung)='" & Replace(curEvalData.bez, "'", "''") & "' AND (Bearbeitungsdaten.BNr)=" & curEvalData.BNr & " AND (Bearbeitungsdaten.Wkz)=" & curEvalData.wkz
                                    cmd = New OleDbCommand(SQL, connProf)
                                    Dim dr As OleDbDataReader = cmd.ExecuteReader
                                    If dr.HasRows Then
                                        If dr.Read() Then
                                            val = dr(spalte)
                                        Else
                                            val = Nothing
                                            flagOk = False
                                            dr.Close()
                                            Exit For
                                        End If
                                    Else
                                        val = Nothing
                                        flagOk = False
                                        dr.Close()
                                        Exit For
                                    End If
                                    dr.Close()
                                Catch ex As Exception
                                    val = Nothing
                                    flagOk = False
                                    Exit For
                                End Try
                            Else
                                If varName.StartsWith("$") Then
                                    Try
                                        If connProf.State <> ConnectionState.Open Then connProf.Open()
                                        Dim cmd As OleDbCommand
                                        Dim SQL As String
                                        Dim spalte As String = varName.Substring("$".Length)
                                        ' "$" names read the current profile's ProfilListe row;
                                        ' for example, "$Profilhoehe" selects
                                        ' [ProfilListe].[Profilhoehe].
                                        Dim spalteSql As String = spaltenBezeichner("ProfilListe", spalte)
                                        If spalteSql = "" Then
                                            val = Nothing
                                            flagOk = False
                                            Exit For
                                        End If
                                        SQL = "SELECT " & spalteSql & " FROM ProfilListe"
                                        SQL &= " WHERE Profilname='" & Replace(curEvalData.profil, "'", "''") & "'"
                                        cmd = New OleDbCommand(SQL, connProf)
                                        Dim dr As OleDbDataReader = cmd.ExecuteReader
                                        If dr.HasRows Then
                                            If dr.Read() Then
                                                val = dr(spalte)
                                            Else
                                                val = Nothing
                                                flagOk = False
                                                dr.Close()
                                                Exit For
                                            End If
                                        Else
                                            val = Nothing
                                            flagOk = False
                                            dr.Close()
                                            Exit For
                                        End If
                                        dr.Close()
                                    Catch ex As Exception
                                        val = Nothing
                                        flagOk = False
                                        Exit For
                                    End Try
                                Else
                                    ' A name without one of the three prefixes cannot be resolved.
                                    val = Nothing
                                    flagOk = False
                                    Exit For
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        val = Nothing
                        flagOk = False
                        Exit For
                    End Try
                    Try
                        If val Is Nothing Then
                            flagOk = False
                            Exit For
                        End If
                        ' Inserted under the full name, prefix included, since that is how the
                        ' expression refers to it.
                        cfC.InsertVar(varName, val)
                    Catch ex As Exception
                        flagOk = False
                        Exit For
                    End Try
                Next
            End If
            If flagOk Then
                cfE.Errors.Clear()
                ' The callback is detached during this nested Eval, so the Eval cannot re-enter
                ' this method; it is reattached afterwards.
                cfC.SetMissingVarFuncCall(Nothing)
                lret = CStr(cfE.Eval())
                cfC.SetMissingVarFuncCall(AddressOf findMissingVars)
            End If
        Catch ex As Exception
            Try
                lret = ""
                cfC.SetMissingVarFuncCall(AddressOf findMissingVars)
                ' The added error makes callers that check cfE.Errors.Count treat the evaluation
                ' as failed.
                cfE.Errors.Add(New F_IP.ParseError("Internal error findMissingVars :" & ex.Message, 0, 0))
            Catch ex2 As Exception

            End Try
        End Try
        Return lret
    End Function

    ''' <summary>
    ''' Runs every 3 seconds. It returns while the program is ending or while fBearbeitungen,
    ''' fProfListe or fKopfdaten is visible. Otherwise it saves with force when flagTimerSave is
    ''' set, clearing the flag first, so each arming causes one save.
    ''' </summary>
    Private Sub tmrSave_Tick(sender As Object, e As EventArgs) Handles tmrSave.Tick
        Try
            If flagProgEnde Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            If fBearbeitungen IsNot Nothing Then
                If fBearbeitungen.Visible Then
                    Exit Sub
                End If
            End If
            If fProfListe IsNot Nothing Then
                If fProfListe.Visible Then
                    Exit Sub
                End If
            End If
            If fKopfdaten IsNot Nothing Then
                If fKopfdaten.Visible Then
                    Exit Sub
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            If flagTimerSave Then
                flagTimerSave = False

                save(True)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
