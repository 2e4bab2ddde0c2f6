Public Class clsOpti

    ''' <summary>
    ''' Total cut length placed on newly inserted bars. It is reset at the start of every run.
    ''' </summary>
    Public optiL As Integer
    ''' <summary>
    ''' Set to 0 at the start of every optiTeilelaengen run together with the other per-run fields.
    ''' </summary>
    Private restL As Integer
    ''' <summary>
    ''' conf and prod are replaced by every doOptimize call.
    ''' </summary>
    Private conf As New clsNetOpti.struct_config
    Private prod As clsNetOpti.struct_prodDat
    ''' <summary>
    ''' Set to True only when no part fits in the passed rest length together with its start cut.
    ''' Each run clears it before any database work.
    ''' </summary>
    Private optiMinRestErr As Boolean
    ''' <summary>
    ''' Set to True together with optiNewRestMsg only when flagNewMat is on and at least one new bar
    ''' had to be inserted. Both are cleared at the start of each run.
    ''' </summary>
    Private optiNewRest As Boolean
    Private optiNewRestMsg As String
    ''' <summary>
    ''' Holds the full error text of the last failed run. doOptimize clears it and returns it, and
    ''' the con_close block fills it whenever the run ends with a message or without a first bar.
    ''' </summary>
    Private errorOpti As String

    ''' <summary>
    ''' The part queries return one grouped row per part, with Count as Anzahl, ordered longest
    ''' first so long parts enter the collection first.
    ''' </summary>
    Const teilSql As String = "SELECT StabDaten.LosName, StabDaten.StabNr, TeileDaten.TeileNr, Teiledaten.Stahlanwahl, StabDaten.Laufbahn, StabDaten.ProfilName, Stabdaten.Farbe, TeileDaten.TeileLaenge, TeileDaten.StahlNr, Teiledaten.Stahllaenge, Count(TeileDaten.TeileLaenge) AS Anzahl FROM (LosNamen INNER JOIN TeileDaten ON LosNamen.LosName = TeileDaten.LosName) INNER JOIN StabDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName) AND (LosNamen.LosName = StabDaten.LosName) "
    Const teilWhere As String = " WHERE (((StabDaten.Fertig) Is Null) AND ((StabDaten.Stornierung) Is Null) AND ((StabDaten.Freigabe) Is Not Null)) "
    ''' <summary>
    ''' Grouping on every selected column means Anzahl counts only rows that agree in all of them.
    ''' The part loop rejects any group with Anzahl above 1.
    ''' </summary>
    Const teilGroup As String = " GROUP BY StabDaten.LosName, StabDaten.StabNr, StabDaten.Laufbahn, StabDaten.ProfilName, Stabdaten.Farbe, TeileDaten.TeileNr, Teiledaten.Stahlanwahl, TeileDaten.TeileLaenge, TeileDaten.StahlNr, Teiledaten.Stahllaenge, StabDaten.Freigabe, LosNamen.Freigabe, LosNamen.Fertig, StabDaten.Fertig, LosNamen.Stornierung, StabDaten.Stornierung "
    ''' <summary>
    ''' The statement ends with a semicolon, so this fragment must be the last one appended after
    ''' the optional HAVING clause.
    ''' </summary>
    Const teilOrder As String = " ORDER BY TeileDaten.TeileLaenge DESC; "
    'mit Verschnittkorrektur
    Const teilSqlV As String = "SELECT StabDaten.LosName, StabDaten.StabNr, TeileDaten.TeileNr, Teiledaten.Stahlanwahl, StabDaten.Laufbahn, StabDaten.ProfilName, Stabdaten.Farbe, TeileDaten.TeileLaenge, TeileDaten.StahlNr, Teiledaten.Stahllaenge, Teiledaten.VerschnKorr, Count(TeileDaten.TeileLaenge) AS Anzahl FROM (LosNamen INNER JOIN TeileDaten ON LosNamen.LosName = TeileDaten.LosName) INNER JOIN StabDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName) AND (LosNamen.LosName = StabDaten.LosName) "
    ''' <summary>
    ''' Same grouping as teilGroup plus VerschnKorr, so it pairs only with teilSqlV, whose select
    ''' list is the one that includes that column.
    ''' </summary>
    Const teilGroupV As String = " GROUP BY StabDaten.LosName, StabDaten.StabNr, StabDaten.Laufbahn, StabDaten.ProfilName, Stabdaten.Farbe, TeileDaten.TeileNr, Teiledaten.Stahlanwahl, TeileDaten.TeileLaenge, TeileDaten.StahlNr, Teiledaten.Stahllaenge, Teiledaten.VerschnKorr, StabDaten.Freigabe, LosNamen.Freigabe, LosNamen.Fertig, StabDaten.Fertig, LosNamen.Stornierung, StabDaten.Stornierung "

    ''' <summary>
    ''' One row per bar and steel number. First(StahlNr) is used by the HAVING filter on steel.
    ''' </summary>
    Const stabSql As String = "SELECT StabDaten.ID, StabDaten.LosName, StabDaten.StabNr, StabDaten.Laufbahn, StabDaten.Bezeichnung, StabDaten.ProfilName, Stabdaten.Farbe, StabDaten.RohLaenge, First(Teiledaten.StahlNr) as FirstStahlNr FROM (LosNamen INNER JOIN TeileDaten ON LosNamen.LosName = TeileDaten.LosName) INNER JOIN StabDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName) AND (LosNamen.LosName = StabDaten.LosName) "
    ''' <summary>
    ''' The grouping includes Teiledaten.StahlNr, so a bar whose parts carry several steel numbers
    ''' yields one row per number. This is why every later walk over stabDat skips all rows with the
    ''' same StabNr before taking the next bar.
    ''' </summary>
    Const stabGroup As String = " GROUP BY StabDaten.ID, StabDaten.LosName, StabDaten.StabNr, StabDaten.Laufbahn, StabDaten.Bezeichnung, StabDaten.ProfilName, Stabdaten.Farbe, StabDaten.RohLaenge, StabDaten.Freigabe, LosNamen.Freigabe, LosNamen.Fertig, StabDaten.Fertig, LosNamen.Stornierung, StabDaten.Stornierung, Teiledaten.StahlNr "
    ''' <summary>
    ''' Keeps bars that are neither finished nor cancelled and that have a release entry. Every bar
    ''' and part query in the method starts its WHERE part with this text and appends further
    ''' conditions with " and (...)".
    ''' </summary>
    Const stabWhere As String = " WHERE (((StabDaten.Fertig) Is Null) AND ((StabDaten.Stornierung) Is Null) AND ((StabDaten.Freigabe) Is Not Null)) "
    ''' <summary>
    ''' The StabNr order decides which existing bar receives which cutting plan: the first row gets
    ''' the rest-length plan, the following bars get plans 1, 2 and so on.
    ''' </summary>
    Const stabOrder As String = " ORDER BY StabDaten.StabNr "

    ''' <summary>
    ''' One row per bar and part, ordered by ID and StabNr. It is used to find the steel number of
    ''' the lot.
    ''' </summary>
    Const stabSqlOrg As String = "SELECT StabDaten.ID, StabDaten.LosName, StabDaten.StabNr, StabDaten.Laufbahn, StabDaten.Bezeichnung, StabDaten.ProfilName, Stabdaten.Farbe, StabDaten.RohLaenge, Teiledaten.StahlNr, Teiledaten.TeileNr FROM (LosNamen INNER JOIN TeileDaten ON LosNamen.LosName = TeileDaten.LosName) INNER JOIN StabDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName) AND (LosNamen.LosName = StabDaten.LosName) "
    Const stabGroupOrg As String = " GROUP BY StabDaten.ID, StabDaten.LosName, StabDaten.StabNr, StabDaten.Laufbahn, StabDaten.Bezeichnung, StabDaten.ProfilName, Stabdaten.Farbe, StabDaten.RohLaenge, Teiledaten.StahlNr, teileDaten.TeileNr, StabDaten.Freigabe, LosNamen.Freigabe, LosNamen.Fertig, StabDaten.Fertig, LosNamen.Stornierung, StabDaten.Stornierung "
    Const stabWhereOrg As String = " WHERE (((StabDaten.Fertig) Is Null) AND ((StabDaten.Stornierung) Is Null) AND ((StabDaten.Freigabe) Is Not Null)) "
    ''' <summary>
    ''' Ordering by ID first makes the first returned row the one with the lowest ID, which is the
    ''' row the steel lookup reads.
    ''' </summary>
    Const stabOrderOrg As String = " ORDER BY StabDaten.ID, StabDaten.StabNr "

    ''' <summary>
    ''' Returns the open steel parts with their bar, part length, steel name, raw length and rest
    ''' length. After cutting, these rows supply the ID and StabNr written into the lot's
    ''' StahlTeiledaten rows.
    ''' </summary>
    Const stahlSql As String = "SELECT StahlTeiledaten.ID AS ID, StahlStabdaten.LosName, StahlStabdaten.StabNr, StahlTeiledaten.TeileNr AS TeileNr, StahlTeiledaten.Teilelaenge, StahlStabdaten.StahlName, StahlStabdaten.Rohlaenge, StahlStabdaten.ResteLaenge FROM (StahlLosNamen INNER JOIN StahlStabdaten ON StahlLosNamen.LosName = StahlStabdaten.LosName) INNER JOIN StahlTeiledaten ON (StahlStabdaten.StabNr = StahlTeiledaten.StabNr) AND (StahlStabdaten.LosName = StahlTeiledaten.LosName) "
    Const stahlGroup As String = " GROUP BY StahlTeiledaten.ID, StahlStabdaten.LosName, StahlStabdaten.StabNr, StahlTeiledaten.TeileNr, StahlTeiledaten.Teilelaenge, StahlStabdaten.StahlName, StahlStabdaten.Rohlaenge, StahlStabdaten.ResteLaenge, StahlTeiledaten.Fertig, StahlTeiledaten.Freigabe, StahlTeiledaten.Stornierung "
    Const stahlWhere As String = " Where (((StahlTeiledaten.Fertig) Is Null) And ((StahlTeiledaten.Freigabe) Is Not Null) And ((StahlTeiledaten.Stornierung) Is Null)) "
    ''' <summary>
    ''' The steel matching loop depends on this order, because it walks the rows once from the first
    ''' and compares each row's StabNr with the previous one to restart the running length.
    ''' </summary>
    Const stahlOrder As String = " ORDER BY StahlTeiledaten.ID, StahlStabdaten.StabNr "

    ''' <summary>
    ''' Replaced for every job: the first with the passed rest length as bar length, the second with
    ''' the full raw length.
    ''' </summary>
    Private schneideAuftrag As clsSchneideauftraege
    ''' <summary>
    ''' Created anew before each call to Zuschneiden, so plans from an earlier cut never mix into
    ''' the next one.
    ''' </summary>
    Private schneideTisch As clsSchneidetisch

    ''' <summary>
    ''' Builds an OLE DB connection string for the Jet 4.0 provider, which opens Access database
    ''' files. The file name is inserted as it is, and the method serves both the profile database
    ''' path and the server database path.
    ''' </summary>
    Public Function getConString(ByRef fileName As String) As String
        getConString = _
   "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fileName & ";Persist Security Info=False"
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a '...' SQL literal, e.g. A'B becomes A''B.
    ''' </summary>
    Private Function sqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Takes over config and product data and starts a run with the product's raw length as the
    ''' first bar's rest. Returns an empty string on success, otherwise the error text.
    ''' </summary>
    Public Function doOptimize(configDat As clsNetOpti.struct_config, prodDat As clsNetOpti.struct_prodDat) As String
        ' Anything raised while copying the structures is skipped. A failed run reaches the caller
        ' only through errorOpti, because the bar number returned by optiTeilelaengen is discarded
        ' here.
        On Error Resume Next
        prod = prodDat
        conf = configDat
        errorOpti = ""
        ' The product's raw length is passed as restlaenge, so the first bar of this run is cut
        ' from that length and not from the profile's raw length.
        Call optiTeilelaengen(prod.rohLaenge, prod.losName, prod.profilName, prod.farbe, prod.laufbahn, prod.stahlName)
        Return errorOpti
    End Function

    'Optimierung Run
    Public Function optiTeilelaengen(restlaenge As Integer, _
       ByRef los As String, ByRef profil As String, _
       Optional ByRef farbe As String = "", Optional ByRef laufbahn As Short = 0, _
       Optional ByRef stahl As String = "") As Integer
        'mit Restübergabe
        Dim Sqls As String
        ' Holds the optional HAVING clause for the steel filter. It stays empty when steel mode is
        ' off or no steel number was found.
        Dim Sqls1 As String
        ' Points first to the best plan for the rest length and later to each plan i3 of the
        ' full-length cut while that plan is written to the database.
        Dim zPlan As clsZuschnittplan
        Dim i1 As Int16
        Dim i2 As Int16
        ' i1 walks the distinct lengths of a plan, i2 repeats for the number of pieces of that
        ' length, and i3 walks the plans of the second cut. i1 is also reused in the steel
        ' matching loop.
        Dim i3 As Int16
        ' The bar that currently receives a plan. It starts at the first bar row, moves along
        ' stabDat, and becomes MAX(StabNr)+1 for every inserted bar.
        Dim StabNr As Integer
        ' Taken from the first bar and written into every bar update and insert. The steel step
        ' later reuses this variable for StahlTeiledaten IDs.
        Dim ID As Integer
        Dim teileNr As Integer
        Dim profilcon As ADODB.Connection
        Dim lamDat As ADODB.Recordset
        Dim lamDat1 As ADODB.Recordset
        Dim stabDat As ADODB.Recordset
        Dim stahlDat As ADODB.Recordset
        Dim stahlTeileDat As ADODB.Recordset
        ' Parts are removed once they are placed, so after the first bar this collection holds
        ' exactly the parts still to be cut on full raw lengths.
        Dim colLamellen As New Collection    'hält alle Lamellen

        ' Errors never stop this method. Each step that matters clears Err before the call and
        ' checks Err.Number after it.
        On Error Resume Next

        ' Without registration the method returns 0 before opening any database.
        If conf.regOk = False Then
            errorOpti = "Error: Registration not found!"
            ' The message is shown through conf.app and stored directly in errorOpti. Unlike the
            ' con_close path, no date or lot details are added.
            conf.app.msgBoxComm(errorOpti)
            Return optiTeilelaengen
        End If

        ' These parameters are ByRef, so clearing them also clears the caller's variable. An empty
        ' value drops that condition out of every WHERE clause built below.
        If conf.flagOptiFarbe = False Then
            farbe = ""
        End If
        If conf.flagOptiLaufbahn = False Then
            laufbahn = 0
        End If
        If conf.flagStahl = False Then
            stahl = ""
        End If

        Dim lamm As clsLamellenballen
        Dim lamm1 As clsLamellenballen
        ' The value written to ResteKennung, derived from restAbsolut by the 500 mm threshold.
        Dim restStatus As Short
        Dim restAbsolut As Integer
        ' Number of the first bar written in this run. A value above 0 is one of the two
        ' conditions for success at con_close.
        Dim optiStabNr As Integer
        ' Collects the error text. Any non-empty value makes the result 0, even if later steps
        ' still ran and wrote data.
        Dim Fehler As String
        ' The full raw length used from the second job on. It keeps the 6000 default only when no
        ' profile database path is configured.
        Dim rohLaenge As Integer
        Dim profilDicke As Double
        ' The OptiVerschnitt value from the profile row. When it is positive, it overrides the
        ' allowance derived from the configuration.
        Dim verschnAbzug As Double
        Dim i As Integer
        ' Running sum of steel part lengths on the current steel bar in the matching loop. It
        ' restarts with the first part of each new StabNr.
        Dim left As Integer
        ' Starts True before the matching loop and is set to False at the first row whose part
        ' number is in colStahl. Nothing in the loop sets it back.
        Dim newTp As Boolean
        Dim StahlTeileNr As Integer
        Dim verschnitt As Integer
        ' Set only if the server's Stabdaten table has a ResteTeileNr column. It decides which of
        ' the two bar UPDATE texts is built.
        Dim flagResteTeileNr As Boolean = False

        'init
        optiMinRestErr = False
        ' Fields and locals are reset here because the same instance can run several
        ' optimisations, and values from an earlier run must not leak into this one.
        optiStabNr = 0
        Fehler = ""
        optiNewRest = False
        optiNewRestMsg = ""
        optiL = 0
        restL = 0

        'init first schneideauftrag
        schneideAuftrag = Nothing
        ' A new job object per run, built with the current conf, so parts from an earlier run are
        ' not carried over.
        schneideAuftrag = New clsSchneideauftraege(conf)

        'daten aus stammdaten holen
        rohLaenge = 6000
        profilDicke = 0.0
        verschnAbzug = 0.0
        StahlTeileNr = 0

        ' The first job uses the passed rest length. The full raw length is used only from the
        ' second job on.
        schneideAuftrag.rohLaenge = restlaenge
        schneideAuftrag.los = los
        schneideAuftrag.profil = profil

        'profil am profil-dbase
        profilcon = Nothing
        lamDat1 = Nothing
        stabDat = Nothing
        stahlDat = Nothing
        ' The profile database is optional. If a path is set, though, a failed query or a missing
        ' profile row ends the run before the server database is opened.
        If Len(conf.profilPath) > 0 Then
            profilcon = New ADODB.Connection
            profilcon.Open(Me.getConString(conf.profilPath))
            lamDat = New ADODB.Recordset
            ' The profile name must match ProfilName exactly. Only the first matching row is read.
            Sqls = "Select * from [ProfilListe] where ProfilName='" & sqlText(profil) & "'"

            Err.Clear()
            lamDat.Open(Sqls, profilcon)
            If Err.Number <> 0 Then
                Fehler = "Keine Profildaten gefunden ! " & vbCrLf & Err.Description
                profilcon.Close()
                GoTo con_close
            Else
                If lamDat.EOF = True Then
                    Fehler = "Keine Profildaten gefunden ! "
                    profilcon.Close()
                    GoTo con_close
                End If
                rohLaenge = lamDat.Fields("rohLaenge").Value
                profilDicke = lamDat.Fields("Profilhoehe").Value
                verschnAbzug = lamDat.Fields("OptiVerschnitt").Value
            End If

            ' The recordset is closed so the same object can be opened again for the colour
            ' lookup.
            lamDat.Close()

            ' A row in FarbKorrekturListe replaces the raw length. A missing row keeps the profile
            ' value.
            If farbe <> "" Then
                ' The lookup filters on ProfilName only. The colour value itself is not part of
                ' the query, so any colour uses the first row found for the profile.
                Sqls = "Select Rohlaenge from [FarbKorrekturListe] where ProfilName='" & sqlText(profil) & "'"
                Err.Clear()
                lamDat.Open(Sqls, profilcon)
                If Err.Number = 0 Then
                    If lamDat.EOF = False Then
                        rohLaenge = lamDat.Fields("rohLaenge").Value
                    End If
                End If
            End If
            ' When no colour query was opened, Close on the already closed recordset raises an
            ' error. Resume Next skips it and Err is cleared so later checks start clean.
            Err.Clear()
            lamDat.Close()

            profilcon.Close()
            Err.Clear()
        End If

        ' The server database at serverPath holds LosNamen, StabDaten, TeileDaten and the Stahl
        ' tables. The connection variable is reused for it after the profile connection has been
        ' closed.
        profilcon = New ADODB.Connection
        profilcon.Open(Me.getConString(conf.serverPath))
        ' lamDat runs every action query and the small lookups, stabDat walks the bars, lamDat1
        ' holds the parts and stahlDat serves the steel lookup.
        lamDat = New ADODB.Recordset
        stahlDat = New ADODB.Recordset
        stabDat = New ADODB.Recordset
        lamDat1 = New ADODB.Recordset

        ' This checks whether Stabdaten has a ResteTeileNr column. Reading the field leaves
        ' Err.Number at 0 only if it exists, and only then do the bar updates also reset
        ' ResteTeileNr to 0.
        lamDat.Open("Stabdaten", profilcon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        If Err.Number = 0 Then
            lamDat.MoveFirst()
            ' i1 receives the value only to probe for the column. The value itself is not used,
            ' and i1 is overwritten later in the plan loops.
            i1 = lamDat.Fields("ResteTeileNr").Value
            If Err.Number = 0 Then
                flagResteTeileNr = True
            End If
            ' Closed so lamDat can later run the update and insert statements.
            lamDat.Close()
        End If

        ' In steel mode the stahl argument is always replaced. It is taken from the first bar row,
        ' ordered by ID and StabNr, whose part has Stahlanwahl=2 and a steel number. If there is
        ' no such row, stahl stays empty and no steel filter is applied.
        If conf.flagStahl Then
            'stahlnummer holen
            Sqls = ""
            stahl = ""
            If farbe = "" Then
                ' Four filter variants are built: lot and profile, plus track when laufbahn is
                ' above 0, plus colour when farbe is set, or both. The same pattern is repeated
                ' for the bar query and the part query below.
                Sqls = stabWhere & " and (StabDaten.LosName='" & sqlText(los) & "' and StabDaten.ProfilName='" & sqlText(profil) & "')"
                If laufbahn > 0 Then
                    Sqls = stabWhere & " and (StabDaten.LosName='" & sqlText(los) & "' and StabDaten.ProfilName='" & sqlText(profil) & "' and StabDaten.Laufbahn=" & laufbahn & ")"
                End If
            Else
                Sqls = stabWhere & " and (StabDaten.LosName='" & sqlText(los) & "' and StabDaten.ProfilName='" & sqlText(profil) & "' and StabDaten.Farbe='" & sqlText(farbe) & "')"
                If laufbahn > 0 Then
                    Sqls = stabWhere & " and (StabDaten.LosName='" & sqlText(los) & "' and StabDaten.ProfilName='" & sqlText(profil) & "' and StabDaten.Farbe='" & sqlText(farbe) & "' and StabDaten.Laufbahn=" & laufbahn & ")"
                End If
            End If

            ' stahl was cleared just above, so in steel mode this branch always runs.
            If stahl = "" Then
                ' The value 2 in Stahlanwahl is the same value the part loop checks for a steel
                ' length and the plan loops check before adding a part to colStahl.
                Sqls = Sqls & " and (Teiledaten.StahlNr Is Not Null) and Teiledaten.Stahlanwahl=2 "
                Sqls = stabSqlOrg & Sqls & " GROUP BY StabDaten.ID, StabDaten.LosName, StabDaten.StabNr, StabDaten.Laufbahn, StabDaten.Bezeichnung, StabDaten.ProfilName, Stabdaten.Farbe, StabDaten.RohLaenge, Teiledaten.StahlNr, teileDaten.TeileNr, StabDaten.Freigabe, LosNamen.Freigabe, LosNamen.Fertig, StabDaten.Fertig, LosNamen.Stornierung, StabDaten.Stornierung " & _
                " ORDER BY StabDaten.ID, StabDaten.StabNr "

                Err.Clear()
                stahlDat.Open(Sqls, profilcon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If Err.Number <> 0 Then
                    Fehler = "Keine Stabdaten gefunden ! "
                    Fehler = Fehler & vbCrLf & Err.Description
                    GoTo con_close
                End If
                If stahlDat Is Nothing Then
                    Fehler = "Keine Stabdaten gefunden ! "
                    profilcon.Close()
                    GoTo con_close
                End If
                ' MoveFirst on an empty recordset raises an error that is ignored. The EOF check
                ' then leaves stahl empty.
                stahlDat.MoveFirst()
                If stahlDat.EOF = False Then
                    ' Trim removes surrounding spaces before the value is compared in both HAVING
                    ' filters and in the StahlTeiledaten query.
                    stahl = Trim(stahlDat.Fields("stahlNr").Value)
                    StahlTeileNr = stahlDat.Fields("teileNr").Value
                End If
            End If
        End If

        'stabdaten holen
        Sqls = ""
        Sqls1 = ""

        If farbe = "" Then
            Sqls = stabWhere & " and (StabDaten.LosName='" & sqlText(los) & "' and StabDaten.ProfilName='" & sqlText(profil) & "')"
            If laufbahn > 0 Then
                Sqls = stabWhere & " and (StabDaten.LosName='" & sqlText(los) & "' and StabDaten.ProfilName='" & sqlText(profil) & "' and StabDaten.Laufbahn=" & laufbahn & ")"
            End If
        Else
            Sqls = stabWhere & " and (StabDaten.LosName='" & sqlText(los) & "' and StabDaten.ProfilName='" & sqlText(profil) & "' and StabDaten.Farbe='" & sqlText(farbe) & "')"
            If laufbahn > 0 Then
                Sqls = stabWhere & " and (StabDaten.LosName='" & sqlText(los) & "' and StabDaten.ProfilName='" & sqlText(profil) & "' and StabDaten.Farbe='" & sqlText(farbe) & "' and StabDaten.Laufbahn=" & laufbahn & ")"
            End If
        End If
        ' The HAVING clause keeps bars whose first steel number equals stahl or that have no steel
        ' number at all.
        If conf.flagStahl Then
            If stahl <> "" Then
                Sqls1 = " Having (((First(Teiledaten.StahlNr))='" & sqlText(stahl) & "') or ((First(Teiledaten.StahlNr))is Null))"
            End If
        End If

        Err.Clear()
        ' Fragments are joined in SQL clause order: select list, WHERE with the added conditions,
        ' GROUP BY, the optional HAVING, then ORDER BY.
        Sqls = stabSql & Sqls & stabGroup & Sqls1 & stabOrder
        stabDat.Open(Sqls, profilcon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        ' From here on most error cases set Fehler without a jump. The nested Else branches then
        ' skip all remaining work, and control reaches con_close by falling through.
        If Err.Number <> 0 Then
            Fehler = "Keine Stabdaten gefunden ! "
            Fehler = Fehler & vbCrLf & Err.Description
        Else
            If stabDat Is Nothing Then
                Fehler = "Keine Stabdaten gefunden ! "
                profilcon.Close()
            Else
                'teiledaten holen
                Sqls = ""
                Sqls1 = ""

                If farbe = "" Then
                    ' Parts are selected through their bar's status, so only parts of open,
                    ' released bars matching the same lot, profile, colour and track filters are
                    ' loaded.
                    Sqls = stabWhere & " and (StabDaten.LosName='" & sqlText(los) & "' and StabDaten.ProfilName='" & sqlText(profil) & "') "
                    If laufbahn > 0 Then
                        Sqls = stabWhere & " and (StabDaten.LosName='" & sqlText(los) & "' and StabDaten.ProfilName='" & sqlText(profil) & "' and StabDaten.Laufbahn=" & laufbahn & ")"
                    End If
                Else
                    Sqls = stabWhere & " and (StabDaten.LosName='" & sqlText(los) & "' and StabDaten.ProfilName='" & sqlText(profil) & "' and StabDaten.Farbe='" & sqlText(farbe) & "')"
                    If laufbahn > 0 Then
                        Sqls = stabWhere & " and (StabDaten.LosName='" & sqlText(los) & "' and StabDaten.ProfilName='" & sqlText(profil) & "' and StabDaten.Farbe='" & sqlText(farbe) & "'  and StabDaten.Laufbahn=" & laufbahn & ")"
                    End If
                End If
                If conf.flagStahl Then
                    If stahl <> "" Then
                        ' Parts are kept if their own steel number equals stahl or is Null, which
                        ' matches the bar filter above.
                        Sqls1 = " Having (Teiledaten.StahlNr='" & sqlText(stahl) & "' Or Teiledaten.StahlNr is Null)"
                    End If
                End If

                Err.Clear()
                ' flagVerschnKorr selects the query variant that also returns the VerschnKorr
                ' column.
                If conf.flagVerschnKorr Then
                    Sqls = teilSqlV & Sqls & teilGroupV & Sqls1 & teilOrder
                Else
                    Sqls = teilSql & Sqls & teilGroup & Sqls1 & teilOrder
                End If
                lamDat1.Open(Sqls, profilcon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If Err.Number <> 0 Then
                    Fehler = "Keine Teiledaten gefunden ! "
                    ' The failing SQL text is appended to the message, so the logged error shows
                    ' the exact statement that was sent.
                    Fehler = Fehler & vbCrLf & Err.Description & vbCrLf & Sqls
                Else
                    If lamDat1 Is Nothing Then
                        Fehler = "Keine Teiledaten gefunden ! "
                        profilcon.Close()
                    Else
                        ' An empty recordset makes MoveFirst fail silently. The EOF checks below
                        ' report the empty case.
                        lamDat1.MoveFirst()
                        ' Puts stabDat on the first bar, the one that receives the rest-length
                        ' plan and whose ID is copied to every written bar.
                        stabDat.MoveFirst()
                        If stabDat.EOF = True Then  'keine Stäbe
                            Fehler = "Keine Stabdaten gefunden ! "
                            profilcon.Close()
                        Else
                            If lamDat1.EOF = True Then  'keine Teile
                                Fehler = "Keine Teiledaten gefunden ! "
                                profilcon.Close()
                            Else
                                ' The first bar in StabNr order receives the cut made from the
                                ' passed rest length.
                                StabNr = stabDat.Fields("stabNr").Value
                                If StabNr = 0 Then
                                    Fehler = "Stabnummer=0 nicht erlaubt !"
                                    profilcon.Close()
                                Else
                                    ' The ID of the first bar is written to every bar updated or
                                    ' inserted in this run.
                                    ID = stabDat.Fields("id").Value

                                    ' Every part row is validated and turned into an object before
                                    ' anything is written. Any invalid row jumps to con_close with
                                    ' the database still unchanged.
                                    Do Until lamDat1.EOF
                                        ' Each part object is built with the run's configuration.
                                        lamm = New clsLamellenballen(Me.conf)

                                        lamm.teileNr = lamDat1.Fields("teileNr").Value
                                        If lamm.teileNr = 0 Then
                                            Fehler = "TeileNr=0 nicht erlaubt !"
                                            profilcon.Close()
                                            GoTo con_close
                                        End If
                                        If lamDat1.Fields("teilelaenge").Value = 0 Then
                                            Fehler = "Teilelänge=0 nicht erlaubt !"
                                            profilcon.Close()
                                            GoTo con_close
                                        End If
                                        ' Allowance rules: with no profile height the config value
                                        ' is used as is. A config value above 1 counts as
                                        ' millimetres. A value of 1 or less is a factor on the
                                        ' profile height, e.g. height 80 and factor 0.25 give 20.
                                        ' The result is stored as Integer, so fractions are
                                        ' rounded.
                                        If profilDicke = 0 Then
                                            ' verschnitt is an Integer, so configured or derived
                                            ' fractional values are rounded when they are stored.
                                            verschnitt = conf.optiVerschnitt
                                        Else
                                            If conf.optiVerschnitt = 0 Then
                                                verschnitt = 0
                                            Else
                                                If conf.optiVerschnitt > 1 Then
                                                    verschnitt = conf.optiVerschnitt
                                                Else
                                                    verschnitt = profilDicke * conf.optiVerschnitt
                                                End If
                                            End If
                                        End If
                                        ' A positive allowance from the profile database overrides
                                        ' every rule above.
                                        If verschnAbzug > 0 Then
                                            verschnitt = verschnAbzug
                                        End If
                                        ' A positive allTeileVerschnitt is added to every part and
                                        ' the per-part allowance becomes 0. Otherwise, with
                                        ' flagVerschn off the allowance is added to the length,
                                        ' e.g. 1200 + 4 = 1204. With flagVerschn on the length
                                        ' stays and the allowance is kept in defVerschnitt, with
                                        ' at least 10 mm.
                                        If conf.allTeileVerschnitt > 0 Then
                                            lamm.Lamellenlaenge = lamDat1.Fields("teilelaenge").Value + conf.allTeileVerschnitt
                                            verschnitt = 0
                                        Else
                                            If conf.flagVerschn = False Then
                                                lamm.Lamellenlaenge = lamDat1.Fields("teilelaenge").Value + verschnitt
                                            Else
                                                lamm.Lamellenlaenge = lamDat1.Fields("teilelaenge").Value
                                                If verschnitt = 0 Then verschnitt = 10 'mindestens 10 mm
                                            End If
                                        End If

                                        ' defVerschnitt is 0 when allTeileVerschnitt is used,
                                        ' because the allowance is then already inside
                                        ' Lamellenlaenge.
                                        lamm.defVerschnitt = verschnitt
                                        ' The start cut is the configured fixed value, or 10 mm
                                        ' when none is set.
                                        If conf.optiAnschnitt > 0 Then
                                            lamm.anschnitt = conf.optiAnschnitt 'festeingabe
                                        Else
                                            lamm.anschnitt = 10
                                        End If

                                        ' Cleared here so that only a valid VerschnKorr string can
                                        ' set the four combination values.
                                        lamm.anKombi = ""
                                        lamm.abKombi = ""
                                        lamm.anFolgeKombi = ""
                                        lamm.abFolgeKombi = ""

                                        ' Anzahl is the grouped count per part row. A value of 0
                                        ' is treated as 1. More than 1 means the same part number
                                        ' is listed twice and stops the run.
                                        lamm.AnzahlLamellen = lamDat1.Fields("Anzahl").Value
                                        If lamm.AnzahlLamellen = 0 Then
                                            lamm.AnzahlLamellen = 1
                                        Else
                                            If lamm.AnzahlLamellen > 1 Then
                                                Fehler = "Teileanzahl > 1 nicht erlaubt !"
                                                profilcon.Close()
                                                GoTo con_close
                                            End If
                                        End If

                                        lamm.StahlAnwahl = lamDat1.Fields("StahlAnwahl").Value
                                        lamm.stahlLaenge = lamDat1.Fields("stahlLaenge").Value
                                        If conf.flagVerschn Then 'soll verschnittkorrektur benutzt werden?
                                            Dim fehlerCor As String
                                            ' fehlerCor is set to an empty string first. If
                                            ' VerschnKorr is Null, the failing assignment is
                                            ' skipped under Resume Next and the part keeps its
                                            ' defaults.
                                            fehlerCor = ""
                                            fehlerCor = lamDat1.Fields("VerschnKorr").Value
                                            If fehlerCor <> "" Then
                                                Dim aFehler
                                                ' VerschnKorr must hold at least five fields
                                                ' separated by "~", otherwise it is ignored. Field 0
                                                ' is anschnitt, 1 anKombi, 2 anFolgeKombi, 3 abKombi
                                                ' and 4 abFolgeKombi, so "12~A~B~C~D" gives
                                                ' anschnitt 12 and anFolgeKombi "B".
                                                aFehler = Split(fehlerCor, "~")
                                                If UBound(aFehler) >= 4 Then
                                                    ' Text that cannot be converted raises an error that
                                                    ' is skipped, so anschnitt keeps the value set above
                                                    ' and the 0 check then applies to that value.
                                                    lamm.anschnitt = aFehler(0)
                                                    ' An anschnitt of 0 from the correction string falls
                                                    ' back to the configured value or 10, as for
                                                    ' uncorrected parts.
                                                    If lamm.anschnitt = 0 Then
                                                        If conf.optiAnschnitt > 0 Then
                                                            lamm.anschnitt = conf.optiAnschnitt 'festeingabe
                                                        Else
                                                            lamm.anschnitt = 10
                                                        End If
                                                    End If
                                                    lamm.anKombi = aFehler(1)
                                                    lamm.abKombi = aFehler(3)
                                                    lamm.anFolgeKombi = aFehler(2)
                                                    lamm.abFolgeKombi = aFehler(4)
                                                End If
                                            End If
                                        End If
                                        ' In steel mode a part with Stahlanwahl=2 must have a
                                        ' steel length above 0.
                                        If conf.flagStahl Then
                                            ' The field is read from the row again rather than
                                            ' from lamm.StahlAnwahl, and the value 2 marks parts
                                            ' that need a steel length.
                                            If lamDat1.Fields("StahlAnwahl").Value = 2 Then
                                                If lamm.stahlLaenge = 0 Then
                                                    Fehler = "Stahllaenge=0 nicht erlaubt !"
                                                    profilcon.Close()
                                                    GoTo con_close
                                                End If
                                            End If
                                        End If
                                        Err.Clear()
                                        ' The key "#"+TeileNr makes Collection.Add raise an error
                                        ' on a second part with the same number. Err is cleared
                                        ' just before so the check below sees only this Add.
                                        colLamellen.Add(lamm, "#" & CStr(lamm.teileNr))

                                        If Err.Number <> 0 Then
                                            Fehler = "Doppelte Teilenummern ! Los:" & los & "  TeileNr:" & lamm.teileNr
                                            profilcon.Close()
                                            GoTo con_close
                                        End If
                                        ' Without this call the loop would never reach EOF. The
                                        ' GoTo exits above leave lamDat1 open, and it is not
                                        ' closed again.
                                        lamDat1.MoveNext()
                                    Loop

                                    Dim Bezeichnung As String

                                    ' Every part must fit on a full raw bar. Only parts that fit
                                    ' in the first bar's rest together with the start cut are
                                    ' offered to the first job, e.g. rest 1500 with anschnitt 10
                                    ' excludes a part of 1495.
                                    For Each lamm In colLamellen
                                        If rohLaenge < lamm.Lamellenlaenge Then
                                            Fehler = "Teilelänge ist > Rohlänge !" & vbCrLf & "Teilelänge:" & lamm.Lamellenlaenge
                                            profilcon.Close()
                                            GoTo con_close
                                        End If
                                        If lamm.Lamellenlaenge + lamm.anschnitt <= schneideAuftrag.rohLaenge Then
                                            ' Hinzufuegen only registers the part with the job.
                                            ' The part stays in colLamellen until a plan actually
                                            ' places it.
                                            schneideAuftrag.Hinzufuegen(lamm)
                                        End If
                                    Next

                                    ' If no part fits the rest, optiMinRestErr is set and nothing
                                    ' is written to the database.
                                    If schneideAuftrag.AnzahlUngeschnitteneLamellen = 0 Then
                                        optiMinRestErr = True
                                        Fehler = "Keine Teiledaten für Optimierung ! Mindestrestlaenge > " & schneideAuftrag.rohLaenge
                                        profilcon.Close()
                                    Else
                                        'Zuschneidevorgang starten

                                        schneideTisch = Nothing
                                        ' The cutting table is built with the same conf as the
                                        ' jobs and parts.
                                        schneideTisch = New clsSchneidetisch(Me.conf)

                                        ' Collects the parts with Stahlanwahl=2 that were placed
                                        ' on any bar in this run, keyed by Str(teileNr), for the
                                        ' steel matching step.
                                        Dim colStahl As New Collection 'für die stahllamellen
                                        i = 1
                                        ' The job is cut against its own rohLaenge, which for this
                                        ' first job is the passed rest length.
                                        schneideTisch.Zuschneiden(schneideAuftrag, schneideAuftrag.rohLaenge)

                                        ' Only the best plan is used for the first bar. All parts
                                        ' not in it stay in colLamellen for the following bars.
                                        zPlan = schneideTisch.bestZuschnittplan

                                        ' A best plan without lengths counts as an error even
                                        ' though the job held parts, and nothing is written.
                                        If zPlan.AnzahlLaengen = 0 Then
                                            Fehler = "Keine Opti-Teiledaten gefunden !"
                                            profilcon.Close()
                                        Else

                                            If zPlan.AnzahlLaengen > 0 Then
                                                For i1 = 1 To zPlan.AnzahlLaengen
                                                    ' zPlan(i1) is the piece count of the i1-th length,
                                                    ' and LamellenBallen(i1) gives the part it came
                                                    ' from, so each piece moves that part's row to the
                                                    ' current bar.
                                                    For i2 = 1 To zPlan(i1) 'mehrere Lamellen möglich
                                                        Err.Clear()
                                                        teileNr = zPlan.LamellenBallen(i1).teileNr
                                                        lamm1 = Nothing
                                                        ' The part is looked up before it is removed,
                                                        ' because the steel collection needs the same
                                                        ' object. After removal, colLamellen holds only the
                                                        ' parts still to be placed.
                                                        lamm1 = colLamellen.Item("#" & CStr(teileNr))
                                                        If conf.flagStahl Then
                                                            If Not lamm1 Is Nothing Then
                                                                If lamm1.StahlAnwahl = 2 Then
                                                                    Err.Clear()
                                                                    ' Str puts a leading space before a positive number,
                                                                    ' so Str(25) gives " 25". The later Contains lookup
                                                                    ' also uses Str, so both sides must keep building
                                                                    ' the key the same way.
                                                                    colStahl.Add(lamm1, Str(teileNr))
                                                                    If Err.Number <> 0 Then
                                                                        Fehler = "Doppelte Stahlteilenummern !" & vbCrLf & Err.Description
                                                                        Err.Clear()
                                                                    End If
                                                                    i = i + 1
                                                                End If
                                                            End If
                                                        End If
                                                        colLamellen.Remove("#" & CStr(teileNr))

                                                        'teiledaten. setzen
                                                        Sqls = "Update Teiledaten set StabNr=" & StabNr & _
                                                        " Where (LosName='" & sqlText(schneideAuftrag.los) & "' and TeileNr=" & teileNr & ");"
                                                        Err.Clear()
                                                        lamDat.Open(Sqls, profilcon)
                                                        If Err.Number <> 0 Then
                                                            Fehler = "Update Teiledaten !" & vbCrLf & Err.Description & vbCrLf & Sqls
                                                            Err.Clear()
                                                        End If
                                                    Next i2
                                                Next i1

                                                restAbsolut = zPlan.RestAbsolut 'daten zurückgeben

                                                ' ResteKennung is 1 when the rest is over 500 mm and
                                                ' 2 otherwise, e.g. 620 gives 1 and 500 gives 2.
                                                If restAbsolut > 500 Then
                                                    restStatus = 1
                                                Else
                                                    restStatus = 2
                                                End If
                                                'stabdaten(neu) schreiben
                                                If flagResteTeileNr Then
                                                    ' For the first bar, RohLaenge is set to the rest
                                                    ' length it was cut from. The bars that follow get
                                                    ' the full raw length.
                                                    Sqls = "Update Stabdaten set ID=" & ID & "," & _
                                                    "RohLaenge=" & schneideAuftrag.rohLaenge & "," & _
                                                    "ResteLaenge=" & restAbsolut & ", " & _
                                                    "ResteKennung=" & restStatus & ", ResteTeileNr=0 " & _
                                                    " Where (LosName='" & sqlText(schneideAuftrag.los) & "' and StabNr=" & StabNr & ");"
                                                Else
                                                    Sqls = "Update Stabdaten set ID=" & ID & "," & _
                                                    "RohLaenge=" & schneideAuftrag.rohLaenge & "," & _
                                                    "ResteLaenge=" & restAbsolut & ", " & _
                                                    "ResteKennung=" & restStatus & " " & _
                                                    " Where (LosName='" & sqlText(schneideAuftrag.los) & "' and StabNr=" & StabNr & ");"
                                                End If

                                                Err.Clear()
                                                lamDat.Open(Sqls, profilcon)
                                                If Err.Number <> 0 Then
                                                    Fehler = "Update Stabdaten !" & vbCrLf & Err.Description & vbCrLf & Sqls
                                                    Err.Clear()
                                                End If
                                                ' Set only here, after the first bar's update has
                                                ' been sent, and it marks the run as successful
                                                ' provided no message is recorded.
                                                optiStabNr = StabNr
                                            End If
                                            'restverarbeitung
                                            schneideAuftrag = Nothing
                                            ' The second job uses the full raw length and receives
                                            ' every part not placed on the first bar, with no
                                            ' length filter because the raw-length check already
                                            ' covered all parts.
                                            schneideAuftrag = New clsSchneideauftraege(conf)

                                            schneideAuftrag.rohLaenge = rohLaenge
                                            schneideAuftrag.los = los
                                            schneideAuftrag.profil = profil

                                            For Each lamm In colLamellen
                                                schneideAuftrag.Hinzufuegen(lamm)
                                            Next
                                            schneideTisch = Nothing
                                            schneideTisch = New clsSchneidetisch(Me.conf)

                                            ' Each plan produced by this cut is written to exactly
                                            ' one bar in the i3 loop below.
                                            schneideTisch.Zuschneiden(schneideAuftrag, schneideAuftrag.rohLaenge)

                                            ' stabSql groups by Teiledaten.StahlNr, so one bar can
                                            ' fill several rows. This loop skips every row of the
                                            ' current StabNr before taking the next bar for
                                            ' cutting plan i3.
                                            For i3 = 1 To schneideTisch.AnzahlZuschnittplaene
                                                If stabDat.EOF = False Then
                                                    ' For example, with rows for StabNr 3, 3 and 5 and a
                                                    ' current StabNr of 3, both rows for 3 are skipped
                                                    ' and StabNr becomes 5.
                                                    Do While StabNr = stabDat.Fields("stabNr").Value
                                                        stabDat.MoveNext()
                                                        If stabDat.EOF = True Then Exit Do
                                                    Loop
                                                    If stabDat.EOF = False Then
                                                        StabNr = stabDat.Fields("stabNr").Value
                                                    End If
                                                End If

                                                ' When the existing bars run out, a new bar is
                                                ' inserted with number MAX(StabNr)+1 of the lot. The
                                                ' recordset stays at EOF, so every further plan also
                                                ' gets a new bar.
                                                If stabDat.EOF = True Then
                                                    ' The plan is read here for the new-material message
                                                    ' and read again below for writing, where both
                                                    ' branches meet.
                                                    zPlan = schneideTisch(i3)

                                                    ' With flagNewMat set, the cut lengths of every new
                                                    ' bar are summed in optiL and a message for new
                                                    ' material is built. It keeps only the figures of
                                                    ' the last new bar.
                                                    If conf.flagNewMat <> 0 Then
                                                        'teilnummer im text für neues material
                                                        optiL = optiL + CInt(zPlan.Zuschnittlaenge)
                                                        optiNewRest = True
                                                        optiNewRestMsg = "Neues Rohmaterial erforderlich!"
                                                        optiNewRestMsg = optiNewRestMsg & " Profil:" & profil
                                                        optiNewRestMsg = optiNewRestMsg & " Summe der Teilelängen=" & zPlan.Zuschnittlaenge
                                                        optiNewRestMsg = optiNewRestMsg & ", Rest=" & zPlan.RestAbsolut

                                                    End If

                                                    ' If the lot has no bars, reading the maximum fails
                                                    ' under Resume Next and StabNr stays 0, which stops
                                                    ' the run.
                                                    Sqls = "SELECT MAX(StabNr) as StabNr from StabDaten where (LosName='" & sqlText(schneideAuftrag.los) & "');"
                                                    ' A SELECT returns a row, so lamDat is open here and
                                                    ' is closed right after reading so that it can run
                                                    ' the insert.
                                                    lamDat.Open(Sqls, profilcon)
                                                    StabNr = 0
                                                    StabNr = lamDat.Fields("stabNr").Value
                                                    lamDat.Close()
                                                    If StabNr = 0 Then
                                                        Fehler = "Keine Max Stabnummer gefunden !"
                                                        profilcon.Close()
                                                        GoTo con_close
                                                    End If
                                                    ' For example, a lot whose highest bar number is 12
                                                    ' gets the new bar 13, the next inserted bar then
                                                    ' 14, and so on.
                                                    StabNr = StabNr + 1
                                                    Err.Clear()
                                                    ' Descriptive fields of the new bar are copied from
                                                    ' the last row of the bar recordset.
                                                    stabDat.MoveLast()
                                                    If Err.Number <> 0 Then
                                                        Fehler = "Move Last !" & vbCrLf & Err.Description
                                                        Err.Clear()
                                                    End If

                                                    Bezeichnung = stabDat.Fields("Bezeichnung").Value
                                                    ' Single quotes are doubled so the description
                                                    ' can sit inside the SQL literal.
                                                    Bezeichnung = Replace(Bezeichnung, "'", "''")

                                                    If farbe = "" Then
                                                        ' The new bar starts with RohLaenge -1 and
                                                        ' ResteLaenge 0. The update below, for the same
                                                        ' StabNr, then writes the real raw length and rest.
                                                        Sqls = "Insert into StabDaten (ID,LosName, StabNr, Laufbahn, Bezeichnung, ProfilName, RohLaenge, ResteLaenge,ResteKennung, Freigabe) " _
                                                               & "Values (" & ID & ",'" _
                                                               & sqlText(stabDat.Fields("LosName").Value) & "'," _
                                                               & StabNr & "," _
                                                               & stabDat.Fields("Laufbahn").Value & ",'" _
                                                               & Bezeichnung & "','" _
                                                               & sqlText(stabDat.Fields("ProfilName").Value) & "',-1,0,0,'" _
                                                               & Now() & "')"
                                                    Else
                                                        Sqls = "Insert into StabDaten (ID,LosName, StabNr, Laufbahn, Bezeichnung, ProfilName, Farbe, RohLaenge, ResteLaenge,ResteKennung, Freigabe) " _
                                                               & "Values (" & ID & ",'" _
                                                               & sqlText(stabDat.Fields("LosName").Value) & "'," _
                                                               & StabNr & "," _
                                                               & stabDat.Fields("Laufbahn").Value & ",'" _
                                                               & Bezeichnung & "','" _
                                                               & sqlText(stabDat.Fields("ProfilName").Value) & "','" _
                                                               & sqlText(stabDat.Fields("Farbe").Value) & "',-1,0,0,'" _
                                                               & Now() & "')"
                                                    End If

                                                    Err.Clear()
                                                    lamDat.Open(Sqls, profilcon)
                                                    If Err.Number <> 0 Then
                                                        Fehler = "Insert Stabdaten !" & vbCrLf & Err.Description
                                                        Err.Clear()
                                                    End If
                                                    ' MoveNext after MoveLast returns the recordset to
                                                    ' EOF, so the next plan again finds no existing bar
                                                    ' and inserts another one.
                                                    stabDat.MoveNext()
                                                End If
                                                ' Reached for both an existing bar and a freshly
                                                ' inserted one. StabNr already points to the bar
                                                ' that receives this plan.
                                                zPlan = schneideTisch(i3)
                                                If zPlan.AnzahlLaengen > 0 Then
                                                    For i1 = 1 To zPlan.AnzahlLaengen
                                                        For i2 = 1 To zPlan(i1)

                                                            Err.Clear()
                                                            teileNr = zPlan.LamellenBallen(i1).teileNr
                                                            lamm1 = Nothing
                                                            lamm1 = colLamellen.Item("#" & CStr(teileNr))
                                                            If conf.flagStahl Then
                                                                If Not lamm1 Is Nothing Then
                                                                    If lamm1.StahlAnwahl = 2 Then
                                                                        colStahl.Add(lamm1, Str(teileNr))
                                                                        If Err.Number <> 0 Then
                                                                            Fehler = "Doppelte Stahlteilenummern !" & vbCrLf & Err.Description
                                                                            Err.Clear()
                                                                        End If
                                                                        i = i + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            ' After removal the part cannot be found again, so
                                                            ' each part is written to one bar only.
                                                            colLamellen.Remove("#" & CStr(teileNr))
                                                            'teiledaten. setzen
                                                            Sqls = "Update Teiledaten set StabNr=" & StabNr & _
                                                            " Where (LosName='" & sqlText(schneideAuftrag.los) & "' and TeileNr=" & teileNr & ");"
                                                            Err.Clear()
                                                            lamDat.Open(Sqls, profilcon)
                                                            If Err.Number <> 0 Then
                                                                Fehler = "Update Teiledaten !" & vbCrLf & Err.Description & vbCrLf & Sqls
                                                                Err.Clear()
                                                            End If
                                                        Next i2
                                                    Next i1

                                                    ' Same threshold as for the first bar: over 500
                                                    ' gives ResteKennung 1, otherwise 2.
                                                    restAbsolut = zPlan.RestAbsolut 'daten zurückgeben
                                                    'rest weiterbearbeiten
                                                    If restAbsolut > 500 Then
                                                        restStatus = 1
                                                    Else
                                                        restStatus = 2
                                                    End If
                                                    'stabdaten(neu) schreiben
                                                    If flagResteTeileNr Then
                                                        ' Here RohLaenge is the full raw length of the
                                                        ' second job, which also replaces the -1 written by
                                                        ' the insert.
                                                        Sqls = "Update Stabdaten set ID=" & ID & ", " & _
                                                        "RohLaenge=" & schneideAuftrag.rohLaenge & ", " & _
                                                        "ResteLaenge=" & restAbsolut & ", " & _
                                                        "ResteKennung=" & restStatus & ", ResteTeileNr=0 " & _
                                                        " Where (LosName='" & sqlText(schneideAuftrag.los) & "' and StabNr=" & StabNr & ");"
                                                    Else
                                                        Sqls = "Update Stabdaten set ID=" & ID & ", " & _
                                                        "RohLaenge=" & schneideAuftrag.rohLaenge & ", " & _
                                                        "ResteLaenge=" & restAbsolut & ", " & _
                                                        "ResteKennung=" & restStatus & " " & _
                                                        " Where (LosName='" & sqlText(schneideAuftrag.los) & "' and StabNr=" & StabNr & ");"
                                                    End If

                                                    Err.Clear()
                                                    lamDat.Open(Sqls, profilcon)
                                                    If Err.Number <> 0 Then
                                                        Fehler = "Update Stabdaten !" & vbCrLf & Err.Description & vbCrLf & Sqls
                                                        Err.Clear()
                                                    End If

                                                End If
                                            Next i3
                                            ' After the last plan, skip the rows of the bar that
                                            ' was just filled. Every bar left after that received
                                            ' no plan and is deleted in the loop below.
                                            If stabDat.EOF = False Then
                                                Do While StabNr = stabDat.Fields("stabNr").Value
                                                    stabDat.MoveNext()
                                                    If stabDat.EOF = True Then Exit Do
                                                Loop
                                                If stabDat.EOF = False Then
                                                    StabNr = stabDat.Fields("stabNr").Value
                                                End If
                                            End If
                                            ' Only StabDaten rows are deleted here, one bar per
                                            ' iteration, again skipping all rows that share the
                                            ' same StabNr.
                                            Do Until stabDat.EOF
                                                StabNr = stabDat.Fields("stabNr").Value

                                                ' The filter uses the lot and StabNr only, so every
                                                ' StabDaten row of that bar in the lot is deleted,
                                                ' whatever its profile or colour.
                                                Sqls = "Delete from StabDaten where (LosName='" & sqlText(schneideAuftrag.los) & "' and StabNr=" & StabNr & ");"
                                                Err.Clear()

                                                lamDat.Open(Sqls, profilcon)
                                                If Err.Number <> 0 Then
                                                    Fehler = "Delete Stabdaten !" & vbCrLf & Err.Description
                                                    Err.Clear()
                                                End If

                                                If stabDat.EOF = False Then
                                                    Do While StabNr = stabDat.Fields("stabNr").Value
                                                        stabDat.MoveNext()
                                                        If stabDat.EOF = True Then Exit Do
                                                    Loop
                                                    If stabDat.EOF = False Then
                                                        StabNr = stabDat.Fields("stabNr").Value
                                                    End If
                                                End If
                                            Loop

                                            ' Runs only in steel mode and only when a steel number
                                            ' was found. It links the steel parts placed in this
                                            ' run to rows of StahlTeiledaten with the same steel
                                            ' name.
                                            If conf.flagStahl Then
                                                If stahl <> "" Then
                                                    'daten für posi aufbereitung (tauschnummer holen)
                                                    stahlTeileDat = New ADODB.Recordset

                                                    Sqls = ""
                                                    Sqls1 = ""

                                                    ' StahlName is compared with the trimmed steel
                                                    ' number taken from the first bar row.
                                                    Sqls = stahlWhere & " and (StahlTeiledaten.StahlName='" & sqlText(stahl) & "')"
                                                    Sqls = stahlSql & Sqls & stahlGroup & stahlOrder

                                                    stahlTeileDat.Open(Sqls, profilcon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                                                    If Err.Number <> 0 Then
                                                        Fehler = "Keine Stahldaten gefunden ! "
                                                        Fehler = Fehler & vbCrLf & Err.Description
                                                    Else
                                                        If stahlTeileDat Is Nothing Then
                                                            Fehler = "Keine Stahldaten gefunden ! "
                                                            profilcon.Close()
                                                        Else
                                                            ' The matching walk: rows are read in ID and StabNr
                                                            ' order, and once a row's part number is in
                                                            ' colStahl, every later row goes through the inner
                                                            ' loop over the colStahl entries.
                                                            stahlTeileDat.MoveFirst()
                                                            newTp = True
                                                            left = 0
                                                            StabNr = 0
                                                            Do Until stahlTeileDat.EOF
                                                                If colStahl.Contains(Str(stahlTeileDat.Fields("teileNr").Value)) Then
                                                                    newTp = False
                                                                End If
                                                                If newTp = False Then
                                                                    'schauen ob teiledaten dazugehören
                                                                    For i1 = 1 To colStahl.Count
                                                                        lamm1 = Nothing
                                                                        lamm1 = colStahl(i1)
                                                                        ' The test uses the row's part number, not lamm1.
                                                                        ' When it holds, the row's ID and StabNr are written
                                                                        ' to the lot's StahlTeiledaten row with lamm1's part
                                                                        ' number, and both the row and the entry advance.
                                                                        If colStahl.Contains(Str(stahlTeileDat.Fields("teileNr").Value)) Then
                                                                            ID = stahlTeileDat.Fields("id").Value
                                                                            StabNr = stahlTeileDat.Fields("stabNr").Value
                                                                            teileNr = lamm1.teileNr
                                                                            ' The update uses los as passed to this method,
                                                                            ' whereas the Teiledaten and Stabdaten updates take
                                                                            ' the lot from schneideAuftrag.los.
                                                                            Sqls = "Update StahlTeiledaten set ID=" & ID & ", StabNr=" & StabNr & " " & _
                                                                            " Where (LosName='" & sqlText(los) & "' and TeileNr=" & teileNr & ");"
                                                                            Err.Clear()
                                                                            lamDat.Open(Sqls, profilcon)
                                                                            If Err.Number <> 0 Then
                                                                                Fehler = "Update StahlTeiledaten !" & vbCrLf & Err.Description & vbCrLf & Sqls
                                                                                Err.Clear()
                                                                            End If
                                                                            stahlTeileDat.MoveNext()
                                                                        Else
                                                                            'neuer Stab
                                                                            If stahlTeileDat.Fields("stabNr").Value <> StabNr Then
                                                                                ' A row with a new StabNr restarts left with its own
                                                                                ' length; a row on the same bar adds to it.
                                                                                left = stahlTeileDat.Fields("teilelaenge").Value
                                                                                StabNr = stahlTeileDat.Fields("stabNr").Value
                                                                            Else
                                                                                left = left + stahlTeileDat.Fields("teilelaenge").Value
                                                                            End If
                                                                            stahlTeileDat.MoveNext()
                                                                            ' Stepping i1 back keeps the same colStahl entry for
                                                                            ' the next row, so only matching rows use up
                                                                            ' entries.
                                                                            i1 = i1 - 1
                                                                        End If
                                                                    Next
                                                                Else
                                                                    'stab ist neu
                                                                    If stahlTeileDat.Fields("stabNr").Value <> StabNr Then
                                                                        left = stahlTeileDat.Fields("teilelaenge").Value
                                                                        StabNr = stahlTeileDat.Fields("stabNr").Value
                                                                    Else
                                                                        left = left + stahlTeileDat.Fields("teilelaenge").Value
                                                                    End If
                                                                    stahlTeileDat.MoveNext()
                                                                End If

                                                            Loop
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
' Single exit point. The run succeeds only if no message was recorded and a first bar was written.
' Any message, even from a step after which the run continued, makes the result 0 while earlier
' database writes stay in place.
con_close:
        ' Reached both by the GoTo jumps and by falling out of the nested blocks, so the cleanup
        ' and the result logic below run for every path after the registration check.
        On Error Resume Next
        ' The connection may already be closed here. The error from a second Close is ignored by
        ' Resume Next.
        profilcon.Close()
        If Fehler = "" And optiStabNr > 0 Then
            optiTeilelaengen = optiStabNr
        Else
            ' farbe, laufbahn and stahl are logged as they stand after the config flags and steel
            ' lookup changed them.
            Fehler = Today() & " " & TimeOfDay() & " Error optimizing ! " & vbCrLf _
            & "Los:'" & los & "'  Profil:'" & profil & "'   Farbe:'" & farbe & "'" _
            & "  Laufbahn:" & laufbahn & "  restlaenge:" & restlaenge & "  Stahl:" & stahl _
            & vbCrLf & Fehler
            errorOpti = Fehler
            ' 0 is the failure signal. A successful run returns the first bar's number, which is
            ' always above 0.
            optiTeilelaengen = 0
        End If

    End Function

    'Optimierung Init
    Public Sub New()
    End Sub
End Class
