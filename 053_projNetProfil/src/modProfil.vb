' Keeps one shared OleDb connection to the profile database and offers functions that read and
' write its tables: manufacturers (HerstellerListe), profiles (ProfilListe), machinings
' (NC-ProgrammeListe), the Bearbeitungsdaten rows that link a profile and a machining to a tool
' and machining number, and the parameter tables NC-ParameterNamen, NC-ParameterListe and
' NC-StdParameter. A Bearbeitungsdaten row's IDParameter is the key of a parameter set in
' NC-ParameterListe, and NC-StdParameter holds default values per IDBearbeitung that insPara,
' insAllStdPara and reorgAllStdPara use to fill or trim such a set. Most functions return 0 for
' success and 1 for failure, call openProf first, work through the shared cTmp, rTmp and sql
' fields, and finish by closing and reopening connProf. insProfBearb drives the chain: insProfil
' and insKontur supply missing keys, and insPara and insAllStdPara write the parameter values.
' hintDownload is separate and only toggles a menu item's colour.
Imports ADODB
Imports projProfilDXFVisu
Imports projStyleIcons
Imports System.Drawing
Imports System.Windows.Forms

Module modProfil

#Region "Declarations"
    'Profildatenbank
    Friend connProf As System.Data.OleDb.OleDbConnection    'Connection zur Profildatenbank
    ''' <summary>
    ''' cTmp, rTmp and sql are shared by all functions here and are overwritten by each query, so a
    ''' function closes its reader in rTmp before it calls another function of this module, as
    ''' insProfBearb does before insPara and insStdPara does before its own insPara call.
    ''' </summary>
    Friend cTmp As System.Data.OleDb.OleDbCommand           'tempor. Command - Objekt
    Friend rTmp As System.Data.OleDb.OleDbDataReader        'tempor. Objekt für ein DataReader-Objekt
    'tempor. Objekte
    Friend sql As String                                    'tempor. Variable für SQL-Statements
    Friend cProf As clsNetProfil = Nothing
    Friend showExportSpaceNotAllowed As Boolean = False


    <Flags()>
    Friend Enum enumDeleteUpdateKonturTyp
        none = 0
        bez = 1
        upr = 2
        id = 3
        bnr = 4
    End Enum

    <Flags()>
    Friend Enum enumCopyExportKind
        none = 0
        Kopiere = 1
        Export = 2
        MultiExport = 3
    End Enum

    <Flags()>
    Friend Enum enumCopyExportValueKinds
        none = 0
        Bearbeitungswert = 1
        Bearbeitungszeile = 2
        AlleBearbeitungen = 3
        KopfWert = 4
        AlleKopfwerte = 5
        KomplettesProfil = 6
        Parameterwert = 7
        AlleParameterwerte = 8
    End Enum
#End Region

#Region "Profildatenbank"

    ''' <summary>
    ''' Returns 0 when connProf is open and 1 otherwise. Failures are passed to app.msgBoxComm with
    ''' the connection string appended rather than thrown, so every caller tests the result and
    ''' leaves at once on anything but 0.
    ''' </summary>
    Friend Function openProf() As Long
        openProf = 1
        Dim msg As String = profDBConnString
        Try
            ' The first call builds the connection from profDBConnString through getConnString;
            ' later calls reuse the same object and only reopen it if it is not open.
            If connProf Is Nothing Then
                connProf = New System.Data.OleDb.OleDbConnection
                connProf.ConnectionString = getConnString(profDBConnString)
                connProf.Open()
                openProf = 0
            Else
                ' A reopen that does not throw but still leaves the state other than Open is
                ' reported and returns 1.
                If Not connProf.State = ConnectionState.Open Then connProf.Open()
                If connProf.State = ConnectionState.Open Then
                    openProf = 0
                Else
                    app.msgBoxComm(app.resStr("Datenbank nicht geoeffnet !", "DatenbankNichtGeoeffnet") & " " & msg)
                End If
            End If
        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("Datenbank nicht geoeffnet !", "DatenbankNichtGeoeffnet") & " " & msg)
        End Try
    End Function

    'Command zur Profildatenbank mit Parametern (?) für die Werte
    Private Function profCmd(ByVal sqlText As String, ByVal ParamArray values() As Object) As System.Data.OleDb.OleDbCommand
        ' OleDb binds "?" placeholders by position, not by name, so the values must be passed in
        ' the order the placeholders appear in sqlText; for example, profCmd("... Values (?,?,
        ' 5)", p, p) binds p to both placeholders.
        Dim cmd As New System.Data.OleDb.OleDbCommand(sqlText, connProf)
        For Each v As Object In values
            ' A Nothing value is bound as an empty string, so an unset argument still fills its
            ' placeholder.
            If v Is Nothing Then
                cmd.Parameters.AddWithValue("?", "")
            Else
                cmd.Parameters.AddWithValue("?", v)
            End If
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Returns 0 and the manufacturer's IDHersteller through idHersteller, creating a
    ''' HerstellerListe row when the name is new. It returns 1 when the database cannot be opened or
    ''' a query throws. With msg True, an already existing name is also reported.
    ''' </summary>
    Friend Function insHersteller(ByVal hersteller As String, Optional ByRef idHersteller As Long = Nothing, Optional ByVal msg As Boolean = True) As Long
        insHersteller = 1

        Try
            ' If openProf fails, the function ends with 1, before the final close-and-reopen step.
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try
        Dim idHer As Long

        Try
            'suchen,obPROFILBEHANDLUNGSDATEN unter hersteller angelegt ist:
            sql = "Select * from HerstellerListe where Profilhersteller=?"
            cTmp = profCmd(sql, hersteller)
            rTmp = cTmp.ExecuteReader
            ' A new name gets its key from this code, not from the database: MAX(IDHersteller)+1,
            ' so a table whose highest key is 7 gives the new manufacturer 8.
            If rTmp.HasRows = False Then
                'get idHersteller neu
                sql = "Select MAX(IDHersteller) as newIDHersteller from Herstellerliste"
                cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                rTmp = Nothing
                rTmp = cTmp.ExecuteReader
                ' An aggregate query without GROUP BY returns one row even on an empty table. MAX
                ' is then NULL, CLng throws and the key falls back to 1.
                If rTmp.HasRows Then
                    rTmp.Read()
                    Try
                        idHer = CLng(rTmp("newIDHersteller")) + 1
                    Catch ex As Exception
                        idHer = 1
                    End Try
                    rTmp.Close()
                Else
                    app.msgBoxComm(app.resStr("Hersteller nicht angelegt !", "HerstellerNichtAngelegt") & " " & hersteller)
                    Exit Function
                End If


                'anlegen tabelle PROFILBEHANDLUNGSDATEN unter hersteller und 
                'sofort d prim keys profListe.idProfilName und  PROFILBEHANDLUNGSDATEN.idProfilname 
                'anlegen dass eintrag für alle bearbb vorhanden
                sql = "Insert into HerstellerListe (Profilhersteller,IDHersteller) Values (?, " & idHer & ")"
                ' The computed key is placed in the statement text and the name is bound as the
                ' single parameter.
                cTmp = profCmd(sql, hersteller)
                cTmp.ExecuteNonQuery()
                'prim key idhersteller zurück
                idHersteller = idHer


                insHersteller = 0
            Else
                ' An existing name returns its stored key, and the result is 0 just as for a newly
                ' created one.
                rTmp.Read()
                idHersteller = rTmp("IDHersteller")
                insHersteller = 0
                If msg Then app.msgBoxComm("Entry allready existing:" & hersteller)
            End If
            rTmp.Close()
        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("Hersteller nicht angelegt !", "HerstellerNichtAngelegt") & " " & hersteller)
        End Try

        ' Closing and reopening leaves connProf freshly open for the next caller; most functions
        ' below end with the same step.
        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

    End Function


    'anlage hersteller, profil etc in profildb
    Friend Function insProfil(ByVal hersteller As String, _
                        ByVal profil As String, _
                        Optional ByRef idHersteller As Long = Nothing, _
                        Optional ByRef idProfil As Long = Nothing) As Long
        ' Makes sure there is a HerstellerListe row for hersteller and a ProfilListe row for
        ' profil pointing to it, and returns both keys through the ByRef arguments. The result is
        ' 0 only once the profile row has been found or created. If no manufacturer key is
        ' obtained, idHer stays 0 and the profile step is skipped.
        insProfil = 1
        Dim idHer As Long = Nothing
        Try
            ' Unlike in insHersteller, an exception from openProf is swallowed here and execution
            ' continues with the queries.
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
        End Try

        Try
            'suchen,obPROFILBEHANDLUNGSDATEN unter hersteller angelegt ist:
            sql = "Select * from HerstellerListe where Profilhersteller=?"
            cTmp = profCmd(sql, hersteller)
            rTmp = cTmp.ExecuteReader
            If rTmp.HasRows = False Then
                'get idHersteller neu
                sql = "Select MAX(IDHersteller) as newIDHersteller from Herstellerliste"
                ' The manufacturer key is computed as in insHersteller, MAX+1 or 1 on an empty
                ' table. Here it is handed back through idHersteller before the insert runs.
                cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                rTmp = cTmp.ExecuteReader
                If rTmp.HasRows Then
                    rTmp.Read()
                    Try
                        idHer = CLng(rTmp("NewIDHersteller")) + 1
                    Catch ex As Exception
                        idHer = 1
                    End Try
                    idHersteller = idHer
                    rTmp.Close()
                Else
                    app.msgBoxComm(app.resStr("Hersteller nicht angelegt !", "HerstellerNichtAngelegt") & " " & hersteller)
                    Exit Function
                End If


                'anlegen tabelle PROFILBEHANDLUNGSDATEN unter hersteller und 
                'sofort d prim keys profListe.idProfilName und  PROFILBEHANDLUNGSDATEN.idProfilname 
                'anlegen dass eintrag für alle bearbb vorhanden
                sql = "Insert into HerstellerListe (Profilhersteller,IDHersteller) Values (?, " & idHer & ")"
                cTmp = profCmd(sql, hersteller)
                cTmp.ExecuteNonQuery()
            Else
                rTmp.Read()
                idHer = rTmp("IDHersteller")
                idHersteller = idHer
            End If
            rTmp.Close()

            ' For a Long, Nothing compares as 0, so the profile work runs only when a manufacturer
            ' key was found or allocated.
            If Not idHer = Nothing Then
                'Profil
                sql = "Select * from ProfilListe where Profilname=?"
                cTmp = profCmd(sql, profil)
                rTmp = cTmp.ExecuteReader
                ' A new profile is inserted with the manufacturer key only. IDProfilname is not
                ' part of the insert, so the row is selected again by name to read the key the
                ' database gave it.
                If rTmp.HasRows = False Then

                    'rec anlegen
                    sql = "Insert into ProfilListe (Profilname,IDHersteller) Values (?, " & idHer & ")"
                    cTmp = profCmd(sql, profil)
                    cTmp.ExecuteNonQuery()
                    'get prim key
                    sql = "Select * from ProfilListe where Profilname=?"
                    cTmp = profCmd(sql, profil)
                    rTmp.Close()
                    rTmp = cTmp.ExecuteReader
                    If rTmp.HasRows Then
                        rTmp.Read()
                        idProfil = CLng(rTmp("IDProfilname"))
                        insProfil = 0
                    End If
                Else
                    ' An existing profile keeps its key but is reassigned to the given
                    ' manufacturer by rewriting IDHersteller.
                    rTmp.Read()
                    idProfil = CLng(rTmp("IDProfilname"))

                    'update idhersteller
                    sql = "Update ProfilListe Set IDHersteller=" & idHer & " Where ProfilName=?"
                    cTmp = profCmd(sql, profil)
                    cTmp.ExecuteNonQuery()

                    insProfil = 0
                End If
                rTmp.Close()
            End If

        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("Profil nicht angelegt !", "ProfilNichtAngelegt") & " " & profil)
        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

    End Function

    ''' <summary>
    ''' Removes a profile in two steps: first its formulas, through cFormel.deleteFormel with only
    ''' the profile name filled in, and then its ProfilListe row. Errors from the formula step are
    ''' swallowed so that the row delete still runs. The result is 0 once the delete statement has
    ''' executed, even if no row matched.
    ''' </summary>
    Friend Function delProfil(ByVal profil As String) As Long
        delProfil = 1
        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try
        Try

            If Not cFormel Is Nothing Then cFormel.deleteFormel("", 0, 0, "", profil, "", clsProfilFormeln.enumFormelDelStatus.delProfilBearbCell)

        Catch
        End Try


        Try
            sql = "Delete * FROM ProfilListe where Profilname=?;"
            cTmp = profCmd(sql, profil)
            cTmp.ExecuteNonQuery()
            delProfil = 0

        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("Profil nicht gelöscht !", "ProfilrNichtGeloescht") & " " & hersteller)
        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the one NC-ParameterListe row for parameter name key idParamName within parameter
    ''' set idParam; param only appears in the error text.
    ''' </summary>
    Friend Function delParam(ByVal param As String, ByVal idParam As Long, ByVal idParamName As Long) As Long
        delParam = 1
        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try
        Try
            sql = "Delete * FROM [NC-ParameterListe] where IDParameterName=" & idParamName & " and IDParameter=" & idParam
            cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
            cTmp.ExecuteNonQuery()
            delParam = 0

        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("Parameter nicht gelöscht !", "ParameterNichtGeloescht") & " " & param)
        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    ''' <summary>
    ''' Deletes one machining entry: its formulas through cFormel, then every NC-ParameterListe row
    ''' of set idParam, then the Bearbeitungsdaten row with matching Wkz, BNr and IDParameter. Both
    ''' deletes run in one Try, so if the first one throws, the Bearbeitungsdaten row stays and the
    ''' result is 1.
    ''' </summary>
    Friend Function delBearb(ByVal bearb As String, _
                                   ByVal Wkz As Long, _
                                   ByVal BNr As Long, _
                                   ByVal idParam As Long, _
                                   ByVal profil As String) As Long
        delBearb = 1
        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try


        Try
            If Not cFormel Is Nothing Then cFormel.deleteFormel(bearb, Wkz, BNr, "", profil, "", clsProfilFormeln.enumFormelDelStatus.delProfilBearbCell)
        Catch
        End Try


        Try
            sql = "Delete * FROM [NC-ParameterListe] where IDParameter=" & idParam
            cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
            cTmp.ExecuteNonQuery()
            sql = "Delete * FROM [Bearbeitungsdaten] where Wkz=" & Wkz & " and BNr=" & BNr & " and IDParameter=" & idParam
            cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
            cTmp.ExecuteNonQuery()
            delBearb = 0

        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("Bearbeitung nicht gelöscht !", "BearbeitungNichtGeloescht") & " " & bearb)
        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes one named value into parameter set idParameter. It finds or creates the name in
    ''' NC-ParameterNamen, reads the default for (idBearbeitung, name) from NC-StdParameter, then
    ''' inserts or updates the NC-ParameterListe row. With anlegen False nothing is created: a
    ''' missing name or a missing row simply returns 0.
    ''' </summary>
    Friend Function insPara(ByVal Parameter As String, _
                             ByRef idParameter As Long, _
                             ByVal idBearbeitung As Long, _
                             ByVal value As String, _
                             ByVal zusatzBem As String, _
                             ByVal anlegen As Boolean) As Long
        insPara = 1
        Dim idParaName As Long
        Dim idPara As Long
        Dim val As Double
        Dim stdVal As Double = 0
        Dim stdZusBem As String = ""
        Try
            ' Bezeichnung and Zusatzbemerkung are not stored as parameters; they count as success
            ' without touching the database.
            Select Case Parameter
                Case "Bezeichnung"
                    insPara = 0
                    Exit Function
                Case "Zusatzbemerkung"
                    insPara = 0
                    Exit Function

            End Select
        Catch
        End Try


        ' Non-numeric text, including an empty string, becomes 0 here. Whether a value was given
        ' at all is decided later by testing value itself, not val.
        Try
            val = CDbl(value)
        Catch
            val = 0
        End Try

        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try
        Try
            'suchen,ob Parameter unter Parameternamen angelegt ist:
            sql = "Select * from [NC-ParameterNamen] where ParameterName=?"
            cTmp = profCmd(sql, Parameter)
            rTmp = cTmp.ExecuteReader
            ' A new name gets key MAX(IDParameterName)+1, or 1 on an empty table, by the same rule
            ' as manufacturers and machinings.
            If rTmp.HasRows = False Then
                If Not anlegen Then
                    insPara = 0
                    Exit Function
                End If
                'anlegen als std wenn nicht vorhanden
                sql = "Select MAX(IDParameterName) as newIDParameterName from [NC-ParameterNamen]"
                cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                rTmp.Close()
                rTmp = cTmp.ExecuteReader
                If rTmp.HasRows Then
                    rTmp.Read()
                    Try
                        idParaName = CLng(rTmp("newIDParameterName")) + 1
                    Catch ex As Exception
                        idParaName = 1
                    End Try
                    rTmp.Close()
                Else
                    app.msgBoxComm(app.resStr("Parameter nicht angelegt !", "ParameterNichtAngelegt") & " " & Parameter)
                    Exit Function
                End If


                'sofort d prim keys 
                sql = "Insert into [NC-ParameterNamen] (Bezeichnung,ParameterName,IDParameterName) Values (?,?, " & idParaName & ")"
                ' The name is stored as both Bezeichnung and ParameterName, so the same value
                ' fills both placeholders in that order.
                cTmp = profCmd(sql, Parameter, Parameter)
                cTmp.ExecuteNonQuery()
            Else
                rTmp.Read()
                idParaName = rTmp("IDParameterName")
            End If
            rTmp.Close()

            'test ob es einen Standardwert gibt
            sql = "Select * from [NC-StdParameter] where IDBearbeitung=" & idBearbeitung & " and IdParameterName=" & idParaName
            ' The default Wert and Zusatzbemerkung are read only to fill gaps when a new row is
            ' inserted. A missing or non-numeric default becomes 0, and a missing remark becomes
            ' empty text.
            cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
            rTmp = cTmp.ExecuteReader
            If rTmp.HasRows Then
                rTmp.Read()
                Try
                    stdVal = CDbl(rTmp("Wert"))
                Catch
                    stdVal = 0
                End Try
                Try
                    stdZusBem = rTmp("Zusatzbemerkung").ToString
                Catch
                    stdZusBem = ""
                End Try
            End If
            rTmp.Close()

            'Parameter 
            sql = "Select * from [NC-ParameterListe] where IDParameter=" & idParameter & " and IdParameterName=" & idParaName
            cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
            rTmp = cTmp.ExecuteReader
            If rTmp.HasRows = False Then

                ' Without anlegen, a missing row is not created, and the function returns 0 from
                ' here.
                If Not anlegen Then
                    insPara = 0
                    Exit Function
                End If

                'für paranam unter bearbeitung std wert anlegen
                If value = "" Then val = stdVal
                Try
                    If zusatzBem = "" Then zusatzBem = stdZusBem
                Catch
                End Try
                ' Wert is written as the text of val inside quotes, and only the remark is bound
                ' as a parameter.
                sql = "Insert into [NC-ParameterListe] (IDParameter,IDParameterName,Wert,Zusatzbemerkung) Values (" & idParameter & "," & idParaName & ",'" & val & "',?)"
                cTmp = profCmd(sql, zusatzBem)
                cTmp.ExecuteNonQuery()
                insPara = 0
            Else
                'vorhanden:update  
                rTmp.Read()
                idPara = rTmp("IDParameter")
                ' An existing row keeps its stored Wert or remark when the new one is empty, so a
                ' caller can pass "" to change only one of the two.
                If Not value = "" Then
                    sql = "Update [NC-ParameterListe] Set Wert='" & val & "' Where IDParameter=" & idParameter & " and IDParameterName=" & idParaName
                    cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                    cTmp.ExecuteNonQuery()
                End If

                If Not zusatzBem = "" Then
                    zusatzBem = zusatzBem.Trim

                    sql = "Update [NC-ParameterListe] Set Zusatzbemerkung=? Where IDParameter=" & idParameter & " and IDParameterName=" & idParaName
                    cTmp = profCmd(sql, zusatzBem)
                    cTmp.ExecuteNonQuery()

                End If

                insPara = 0
            End If
            rTmp.Close()
        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("Parameter nicht angelegt !", "ParameterNichtAngelegt") & " " & Parameter)
        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    'Anlage Bearbeitung zu diesem profil und wzk nr,BNr
    Friend Function insProfBearb(ByVal hersteller As String, _
                                    ByVal profil As String, _
                                    ByVal kontur As String, _
                                    ByVal idProfil As Long, _
                                    ByVal idBearb As Long, _
                                    ByVal wkzNr As Long, _
                                    ByVal bNr As Long, _
                                    ByVal colBearb As Dictionary(Of String, String), _
                                    ByRef idParameter As Long, _
                                    ByVal delPara As Boolean, _
                                    Optional ByVal colParaWerte As Dictionary(Of String, String) = Nothing) As Long

        ' Finds or creates the Bearbeitungsdaten row that links a profile, a machining
        ' (IDBearbeitung), tool number wkzNr and machining number bNr, and returns its
        ' IDParameter, the key of its parameter set. Profile or machining keys that are 0 are
        ' first created through insProfil and insKontur. The values in colBearb are then written
        ' to the row's columns, keys that are not columns go to NC-ParameterListe through insPara,
        ' and insAllStdPara finally adds the defaults. notPara collects the colBearb entries that
        ' are known parameter names but have no column.
        Dim notPara As New Dictionary(Of String, String)
        Dim vgl As String = ""
        Dim v2 As String = ""
        ' Nothing ever sets the result to anything but 0. A caller learns of a cancel through
        ' overwriteMsg and of a failed insPara through DBErr.
        insProfBearb = 0


        Try
            'Profil anlegen
            If idProfil = Nothing Then
                If Not insProfil(hersteller, profil, , idProfil) = 0 Then Exit Function
            End If

            'bearbeitung
            If idBearb = Nothing Then
                'bearbeitung anlegen
                If Not insKontur(kontur, idBearb) = 0 Then Exit Function
            End If

            ' flagImportBNr decides which existing row counts as the same entry. With 0 the match
            ' is on profile, tool and number, plus the machining when its key is known. With 1 the
            ' machining is ignored. With 2 the match is on profile and BNr only, so an import with
            ' Wkz 3 and BNr 10 reuses a row stored under Wkz 5 and BNr 10.
            Select Case flagImportBNr
                Case 0
                    If idBearb > 0 Then
                        sql = "Select * From Bearbeitungsdaten Where IDProfilname=" & idProfil & " and IDBearbeitung=" & idBearb & " and Wkz=" & wkzNr & "  and BNr=" & bNr
                    Else
                        sql = "Select * From Bearbeitungsdaten Where IDProfilname=" & idProfil & " and Wkz=" & wkzNr & "  and BNr=" & bNr
                    End If

                Case 1
                    sql = "Select * From Bearbeitungsdaten Where IDProfilname=" & idProfil & " and Wkz=" & wkzNr & "  and BNr=" & bNr

                Case 2
                    sql = "Select * From Bearbeitungsdaten Where IDProfilname=" & idProfil & "  and BNr=" & bNr
            End Select


            cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
            rTmp = cTmp.ExecuteReader

            Dim idParam As Long
            If rTmp.HasRows Then

                'If vorhanden: msgbox überschreiben ?, für next logik feststellen
                Select Case overwriteMsg
                    Case enumXMLLoadState.none
                    Case enumXMLLoadState.testOverwrite
                        ' AbortRetryIgnore (2) plus OkCancel (1) gives style 3, which is
                        ' YesNoCancel, so the dialog offers Yes, No and Cancel.
                        Select Case MsgBox(app.resStr("Daten überschreiben?"), _
                                                MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal)
                            Case MsgBoxResult.Abort

                            Case MsgBoxResult.Cancel
                                overwriteMsg = enumXMLLoadState.abbruch
                                Exit Function

                            Case MsgBoxResult.Ignore

                            Case MsgBoxResult.No
                                overwriteMsg = enumXMLLoadState.doNotOverwrite
                                insProfBearb = 0
                                Exit Function

                            Case MsgBoxResult.Ok

                            Case MsgBoxResult.Retry

                            Case MsgBoxResult.Yes
                                overwriteMsg = enumXMLLoadState.overwrite

                        End Select

                    Case enumXMLLoadState.abbruch
                        Exit Function

                    Case enumXMLLoadState.doNotOverwrite
                        insProfBearb = 0
                        Exit Function

                    Case enumXMLLoadState.overwrite

                End Select
                ' The reader stays open on this row, because the colBearb loop below reads its
                ' columns to learn their types.
                rTmp.Read()
                idParam = CLng(rTmp("IDParameter"))
                idParameter = idParam

            Else
                'wenn nicht vorhanden und noch nicht gefragt werden, ob überschreiben dann 
                'neuanlage in def. Tabelle
                'wenn schon gefragt dann n bedeutet nichts machen
                'sonst neu anlage
                If Not delPara Then
                    insProfBearb = 0
                    Exit Function
                End If

                sql = "Insert into [Bearbeitungsdaten] (IDProfilname,IDBearbeitung,Wkz,BNr) Values (" & idProfil & "," & idBearb & "," & wkzNr & ", " & bNr & ")"
                cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                cTmp.ExecuteNonQuery()

                'neuen idParam holen
                sql = "Select * From Bearbeitungsdaten Where IDProfilname=" & idProfil & " and IDBearbeitung=" & idBearb & " and Wkz=" & wkzNr & "  and BNr=" & bNr
                ' IDParameter is not part of the insert, so the new row is selected again by all
                ' four keys. This reads the key the database assigned and leaves rTmp on that row
                ' for the loop below.
                cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                rTmp.Close()
                rTmp = cTmp.ExecuteReader

                If rTmp.HasRows Then
                    rTmp.Read()
                    idParam = CLng(rTmp("IDParameter"))
                    idParameter = idParam
                Else
                    app.msgBoxComm(app.resStr("Bearbeitung nicht angelegt !", "BearbeitungNichtAngelegt") & " " & kontur & " (No Records)")
                    Exit Function
                End If
            End If

            'colBerb nicht Nothing (übergabe aus ProfilXMLLoad)

            If Not colBearb Is Nothing Then
                ' With delPara, all existing values of the set are deleted first; the set then
                ' holds only what this call and insAllStdPara write back.
                If delPara Then
                    'evtl. eintrag in para listen löschen, dass keine leichen vorhanden
                    Try
                        sql = "Delete * from [NC-ParameterListe] where IDParameter=" & idParameter
                        cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                        cTmp.ExecuteNonQuery()
                    Catch ex As Exception
                        app.msgBoxComm(ex, app.resStr("Bearbeitung nicht angelegt !", "BearbeitungNichtAngelegt") & " " & kontur & " (Del Parameter)")
                    End Try
                End If

                Dim sqlVal As String = ""
                Dim sqlValues As New List(Of Object)
                Dim WertCount As Integer = 0
                'update Bearbeitungsdaten mit colBerb 
                For Each el As KeyValuePair(Of String, String) In colBearb
                    Try
                        ' Wkz and BNr identify the row and are not rewritten.
                        Select Case el.Key.ToUpper  'sollte beim einlesen XML selbst werden
                            Case "WKZ"
                            Case "BNR"

                            Case Else
                                Dim value As Object = Nothing

                                ' Indexing the reader with a key that is not a column throws. The
                                ' Catch below then treats that key as a parameter name.
                                value = rTmp(el.Key)
                                If Not value Is Nothing Then
                                    v2 = ""
                                    ' The text is shaped by the column's current value type. On a
                                    ' Boolean column, "True" becomes "1". On a Double column, the
                                    ' text passes through CDbl, so non-numeric text throws into
                                    ' the Catch. An empty column (DBNull) takes the text as it is.
                                    Select Case value.GetType.Name
                                        Case "Boolean"
                                            If CBool(el.Value) Then
                                                v2 = "1"
                                            Else
                                                v2 = "0"
                                            End If

                                        Case "String"
                                            v2 = el.Value.ToString
                                        Case "Double"
                                            v2 = CDbl(el.Value.ToString).ToString


                                        Case "DBNull"
                                            v2 = el.Value

                                            'ggf falsche benamung
                                        Case Else
                                            v2 = el.Value.ToString


                                    End Select

                                    ' The SET list gets one placeholder per column, kept in step
                                    ' with sqlValues. For example, keys Tiefe and Aktiv give
                                    ' "Tiefe=?,Aktiv=?" with the values {"2","1"} bound in that
                                    ' order.
                                    If WertCount > 0 Then
                                        sqlVal = sqlVal & "," & el.Key & "=?"
                                    Else
                                        sqlVal = sqlVal & el.Key & "=?"
                                    End If
                                    sqlValues.Add(v2)
                                    WertCount += 1

                                End If


                        End Select
                    Catch
                        Try
                            ' Only keys found in colNCParaNamen, compared in upper case, are kept
                            ' for insPara; other unknown keys are dropped. A repeated key throws
                            ' in notPara.Add and is ignored.
                            If colNCParaNamen.Contains(el.Key.ToUpper) Then
                                If colNCParaNamen.Contains(el.Key.ToUpper) Then
                                    notPara.Add(el.Key, el.Value)
                                End If
                            End If
                        Catch
                        End Try

                    End Try
                Next
                ' The row reader is closed before insPara and insAllStdPara run, because both
                ' reuse rTmp.
                rTmp.Close()

                If Not sqlVal = "" Then
                    sql = "Update [Bearbeitungsdaten] Set " & sqlVal & " where IDProfilname=" & idProfil & " and IDParameter=" & idParameter
                    cTmp = profCmd(sql, sqlValues.ToArray)
                    Try
                        cTmp.ExecuteNonQuery()
                    Catch ex As Exception
                        app.msgBoxComm(ex, app.resStr("Bearbeitung nicht angelegt !", "BearbeitungNichtAngelegt") & " " & kontur & " (Update new Values)" & vbCrLf & sql)
                    End Try
                    insProfBearb = 0
                End If

                'für para die nicht in bearbeitungsdaten d Db sind aber in XML 
                'insert oder update in NC-ParameterLsite mit idPara.
                If notPara.Count > 0 Then
                    For Each el In notPara
                        ' insPara creates missing names and rows only when delPara is set, because
                        ' delPara is passed on as its anlegen flag.
                        If Not insPara(el.Key, idParameter, idBearb, el.Value, "", delPara) = 0 Then
                            'flg um alles zurückzurollen bei fehler
                            DBErr = 1
                            Exit Function
                        End If
                    Next
                End If
            End If

            'std parameter anlegen mit idBearb wenn Std vorhanden 
            insAllStdPara(idBearb, idParameter, colParaWerte)

            insProfBearb = 0
        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("Bearbeitung nicht angelegt !", "BearbeitungNichtAngelegt") & " " & kontur & " (1) ")
        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    Public Function fillStdParam(ByVal dt As System.Data.DataTable, _
                                 ByVal IDBearbeitung As Long, _
                                 ByRef colPara As Collection) As Long
        ' Copies the default values of machining IDBearbeitung into the grid table dt and lists
        ' their parameter names in colPara. Each NC-StdParameter row, joined to its name, is
        ' written into the first dt row whose ParameterName matches: StdWert, StdZusatz, and Sort
        ' (from the name key when it is above 0). Names without a dt row are only added to
        ' colPara.
        fillStdParam = 1
        Try
            'std wwerte in datatable eintragen
            Dim bemerk As String
            Dim wert As Double
            Dim paraNamen As String
            Dim count, sort As Integer
            Try
                If Not openProf() = 0 Then Exit Function
            Catch
                Exit Function
            End Try

            Try
                ' colPara is created if needed and emptied, so it holds only this machining's
                ' names. Each name is also its own key, so a repeated name makes Add throw and is
                ' skipped.
                If colPara Is Nothing Then colPara = New Collection
                colPara.Clear()
                sql = "SELECT * FROM [NC-ParameterNamen] INNER JOIN [NC-StdParameter] ON [NC-ParameterNamen].IDParameterName = [NC-StdParameter].IDParameterName where IDBearbeitung=" & IDBearbeitung
                cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                rTmp = cTmp.ExecuteReader
                ' When there are no defaults, the result is 0 and colPara is left empty.
                If rTmp.HasRows = False Then
                    fillStdParam = 0
                    rTmp.Close()
                    'paramnamen nicht gfnd
                    Exit Function
                End If

                'Para zu folg. Bearbeitung 
                While rTmp.Read
                    paraNamen = rTmp("ParameterName").ToString
                    Try
                        colPara.Add(paraNamen, paraNamen)
                    Catch ex As Exception
                    End Try
                    Try
                        ' The column is qualified with its table because both joined tables have
                        ' an IDParameterName column.
                        sort = CInt(rTmp("NC-StdParameter.IDParameterName"))
                    Catch
                        sort = 0
                    End Try

                    'std bez
                    Try
                        bemerk = rTmp("Zusatzbemerkung").ToString
                    Catch
                        bemerk = ""
                    End Try

                    'wert
                    Try
                        ' Failures in reading the value fall back to 0, and a missing remark falls
                        ' back to empty text, so one bad row does not stop the loop.
                        wert = rTmp("Wert")
                    Catch
                        wert = 0
                    End Try

                    'zeile suchen und eintragen
                    For count = 0 To dt.Rows.Count - 1
                        'Wert iim Datagrid suchen entspr. ParaNamen 
                        If dt.Rows(count)("ParameterName").ToString = paraNamen Then
                            dt.Rows(count)("StdWert") = wert
                            dt.Rows(count)("StdZusatz") = bemerk
                            If sort > 0 Then dt.Rows(count)("Sort") = sort
                            Exit For
                        End If
                    Next
                End While
                fillStdParam = 0
                rTmp.Close()

            Catch ex As Exception
                app.msgBoxComm(ex)
            End Try

        Catch ex As Exception
        End Try
    End Function

    Public Function updateStdParam(ByVal IDBearbeitung As Long, _
                                 ByVal IDParameterName As Long, _
                                 ByVal spalte As String, _
                                 ByVal wert As String) As Long
        ' Writes a column of NC-ParameterNamen for one name key. With both keys above 0 and spalte
        ' "Dim", wert is bound into the update. The result is 0 only when a statement was built
        ' and executed.
        updateStdParam = 1
        Try
            Try
                If Not openProf() = 0 Then Exit Function
            Catch ex As Exception
                Exit Function
            End Try

            Try
                sql = ""

                'test ob spalte und wert in add  Berabeitungsdaten übereinstimmen mit def  
                If IDBearbeitung > 0 And IDParameterName > 0 Then
                    Select Case spalte
                        'std bez
                        Case "Zusatzbemerkung", "StdZusatz"

                            'wert
                        Case "Wert", "StdWert"
                            If wert = "" Then wert = "0"

                            'paramnamen
                        Case "Dim"
                            sql = "Update [NC-ParameterNamen] Set Dim=? where IDParameterName=" & IDParameterName

                    End Select
                End If

                If Not sql = "" Then
                    cTmp = profCmd(sql, wert)
                    cTmp.ExecuteNonQuery()
                    updateStdParam = 0
                End If
            Catch ex As Exception
                app.msgBoxComm(ex, "Error update StdParameter (1)!")
            End Try


        Catch ex As Exception
            app.msgBoxComm(ex, "Error update StdParameter (2)!")

        End Try
    End Function

    Public Function fillParam(ByVal dt As System.Data.DataTable, _
                                 ByVal IDPara As Long, _
                                 ByRef colPara As Collection) As Long
        ' Works like fillStdParam but for the stored values of parameter set IDPara from
        ' NC-ParameterListe, filling the Wert, Zusatz and Sort columns of dt.
        fillParam = 1
        Try
            'std wwerte in datatable eintragen
            Dim bemerk As String
            Dim wert As Double
            Dim paraNamen As String
            Dim count, sort As Integer
            Try
                If Not openProf() = 0 Then Exit Function
            Catch
                Exit Function
            End Try

            Try
                If colPara Is Nothing Then colPara = New Collection
                colPara.Clear()
                sql = "SELECT * FROM [NC-ParameterNamen] INNER JOIN [NC-ParameterListe] ON [NC-ParameterNamen].IDParameterName = [NC-ParameterListe].IDParameterName where IDParameter=" & IDPara
                cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                rTmp = cTmp.ExecuteReader
                If rTmp.HasRows = False Then
                    rTmp.Close()
                    fillParam = 0
                    'paramnamen nicht gfnd
                    Exit Function
                End If

                'Para zu folg. Bearbeitung 
                While rTmp.Read
                    paraNamen = rTmp("ParameterName").ToString
                    Try
                        ' A name that appears twice in one set is reported, and the later row is
                        ' deleted by its ID. paraNamen then holds that ID, so the dt lookup below
                        ' compares against the ID text instead of the name.
                        colPara.Add(paraNamen, paraNamen)

                    Catch ex As Exception
                        app.msgBoxComm(ex, "Double Parameternames!")

                        'doubletten löschen
                        Try
                            paraNamen = rTmp("ID").ToString
                            sql = "Delete * FROM [NC-ParameterListe] where ID=" & paraNamen
                            cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                            cTmp.ExecuteNonQuery()
                        Catch ex2 As Exception
                            app.msgBoxComm(ex2, "Delete Double Parameternames!")

                        End Try

                        'del end
                    End Try
                    Try
                        sort = CInt(rTmp("NC-ParameterNamen.IDParameterName"))
                    Catch
                        sort = 0
                    End Try

                    'std bez
                    Try
                        bemerk = rTmp("Zusatzbemerkung").ToString
                    Catch
                        bemerk = ""
                    End Try

                    'wert
                    Try
                        wert = rTmp("Wert")
                    Catch
                        wert = 0
                    End Try

                    'zeile suchen und eintragen
                    For count = 0 To dt.Rows.Count - 1
                        'Wert iim Datagrid suchen entspr. ParaNamen 
                        If dt.Rows(count)("ParameterName").ToString = paraNamen Then
                            dt.Rows(count)("Wert") = wert 'std val
                            dt.Rows(count)("Zusatz") = bemerk
                            If sort > 0 Then dt.Rows(count)("Sort") = sort 'aus del val
                            Exit For
                        End If
                    Next
                End While
                fillParam = 0
                rTmp.Close()

            Catch ex As Exception
                app.msgBoxComm(ex)
            End Try

        Catch ex As Exception
        End Try
    End Function

    'anlage pr std para
    Friend Function insStdPara(ByVal Parameter As String, _
                               ByVal idParameter As Long, _
                               ByVal IDBearbeitung As Long, _
                               ByVal wert As Double, _
                               ByVal bez As String, _
                               ByVal del As Boolean) As Long

        'per autoexec std val
        insStdPara = 1
        ' Sets the default value of one parameter name for machining IDBearbeitung in
        ' NC-StdParameter. When idParameter and IDBearbeitung are both above 0 and a new default
        ' was inserted, it also makes sure set idParameter has a row for that name, through
        ' insPara. With del True, every default of the machining is deleted first, so passing del
        ' True on each call of a loop would keep only the last default. The name must already
        ' exist: an empty or unknown name returns 1.
        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try

        'StdParamAlle löschen
        Try
            If del Then
                sql = "Delete * from [NC-StdParameter] where IDBearbeitung=" & IDBearbeitung
                cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                cTmp.ExecuteNonQuery()
            End If
        Catch
        End Try

        'IDPara zu PName evtl anlegen
        Dim idPN As Long
        ' An empty name exits after the optional delete, so del True with an empty name only
        ' clears the machining's defaults.
        If Parameter = "" Then
            Exit Function 'kein std möglich
        Else
            'get idPN
            Try
                sql = "Select * from [NC-ParameterNamen] where ParameterName=?"
                cTmp = profCmd(sql, Parameter)
                rTmp = cTmp.ExecuteReader
                If rTmp.HasRows Then
                    rTmp.Read()
                    idPN = CLng(rTmp("IDParameterName"))
                    rTmp.Close()
                Else
                    insStdPara = 1
                    rTmp.Close()
                    Exit Function
                End If
            Catch
            End Try

            Try
                sql = "Select * from [NC-StdParameter] where IDBearbeitung=" & IDBearbeitung & " and IDParameterName=" & idPN
                cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                rTmp = cTmp.ExecuteReader
                ' An existing default is overwritten and the function returns here. The insPara
                ' step and the connection reset below therefore run only when a new default was
                ' inserted.
                If rTmp.HasRows Then
                    'update
                    sql = "Update [NC-StdParameter] Set Wert='" & wert & "', Zusatzbemerkung=? Where IDBearbeitung=" & IDBearbeitung & " and IDParameterName=" & idPN
                    cTmp = profCmd(sql, bez)
                    cTmp.ExecuteNonQuery()
                    insStdPara = 0
                    rTmp.Close()
                    Exit Function
                End If

                rTmp.Close()
                'neu
                sql = "Insert into [NC-StdParameter] (IDParameterName,IDBearbeitung,Wert,Zusatzbemerkung) Values (" & idPN & "," & IDBearbeitung & ", '" & wert & "',?)"
                cTmp = profCmd(sql, bez)
                cTmp.ExecuteNonQuery()
                insStdPara = 0
            Catch ex As Exception
                app.msgBoxComm(ex, app.resStr("StdParameter nicht angelegt !", "StdParameterNichtAngelegt") & " " & Parameter)
            End Try


            'Anlage in Parameterliste unter idBearb aller Para als Nullwert
            'Kopfdaten
            Try
                If idParameter > 0 And IDBearbeitung > 0 Then
                    ' With an empty value and remark, insPara inserts a missing row using this
                    ' default and leaves an existing row's values unchanged.
                    If insPara(Parameter, idParameter, IDBearbeitung, "", "", True) > 0 Then Exit Function
                End If
            Catch ex As Exception
                app.msgBoxComm(ex, app.resStr("Parameter nicht angelegt !", "ParameterNichtAngelegt") & " " & Parameter)
            End Try


            Try
                'schliessen connection
                If connProf.State = ConnectionState.Open Then connProf.Close()
                connProf.Open()
            Catch ex As Exception
                app.msgBoxComm(ex)
            End Try
        End If

    End Function

    'anlegen in tabelle ParameterListe alle stdParamNamen
    Friend Function insAllStdPara(ByVal IDBearbeitung As Long, _
                                  ByVal IDParameter As Long, _
                                  Optional ByVal colParaWerte As Dictionary(Of String, String) = Nothing) As Long
        ' For each default of machining IDBearbeitung, makes sure parameter set IDParameter has a
        ' row. A missing row is inserted with the default Wert and Zusatzbemerkung, or with the
        ' value from colParaWerte when one is given. An existing row is updated, and only its
        ' Wert, when colParaWerte has an entry for that name. Negative keys make the function exit
        ' at once.
        insAllStdPara = 1
        Try
            If IDBearbeitung < 0 Then Exit Function
            If IDParameter < 0 Then Exit Function
        Catch ex As Exception
        End Try

        Dim IDParameterName As Long
        Dim bez As String
        Dim wert As Double

        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try

        '!!!!!!!! feld aktiv? 
        Dim isactive As Boolean = False
        'idParaName dazu holen
        Try
            'StdParamAlle holen bei diesem IDBearbeitung.
            'für jede std paraName:paraliste insert
            sql = "Select * from [NC-StdParameter] where IDBearbeitung=" & IDBearbeitung
            cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
            rTmp = cTmp.ExecuteReader

            If rTmp.HasRows Then
                Dim rTmpNr As System.Data.OleDb.OleDbDataReader
                'std nr ok  paramName bezeichn evtl dim vel mit paramName rausfinden

                While rTmp.Read
                    isactive = False
                    ' A second reader, rTmpNr, does the per-name lookups, so that rTmp stays
                    ' positioned on the default being processed.
                    IDParameterName = rTmp("IDParameterName")

                    'Wert
                    Try
                        wert = CDbl(rTmp("Wert"))
                    Catch ex As Exception
                        wert = 0
                    End Try
                    'Bez:nur wenn pargrp+para vorhanden
                    Try
                        If Not colParaWerte Is Nothing Then
                            ' colParaWerte is keyed by the name key as text. For example, a
                            ' default of 5 with colParaWerte {"12":"7.5"} writes 7.5 for name 12,
                            ' while name 13 keeps its default or stored value. A non-numeric entry
                            ' throws inside this Try and leaves the default with isactive False.
                            If colParaWerte.Keys.Contains(IDParameterName.ToString) Then
                                wert = CDbl(colParaWerte(IDParameterName.ToString))
                                isactive = True
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        bez = rTmp("Zusatzbemerkung").ToString
                    Catch
                        bez = ""
                    End Try

                    'test ob paraname dazu gibt
                    'insert intoParaliste oderr update 
                    sql = "Select * from [NC-ParameterNamen] where IDParameterName=" & IDParameterName
                    cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                    rTmpNr = cTmp.ExecuteReader
                    ' A default whose name key no longer exists in NC-ParameterNamen is skipped.
                    If rTmpNr.HasRows Then
                        'prüfen ob schon ein eintrag unter idbearb
                        sql = "Select * from [NC-ParameterListe] where IDParameterName=" & IDParameterName & " and IDParameter=" & IDParameter
                        cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                        rTmpNr.Close()
                        rTmpNr = cTmp.ExecuteReader
                        If rTmpNr.HasRows = False Then
                            'Insert in ParameterListe
                            Try
                                sql = "Insert into [NC-ParameterListe] (IDParameterName,IDParameter,Wert,Zusatzbemerkung) Values (" & IDParameterName & "," & IDParameter & ", '" & wert & "',?)"
                                cTmp = profCmd(sql, bez)
                                cTmp.ExecuteNonQuery()
                            Catch ex As Exception
                                app.msgBoxComm(ex, app.resStr("StdParameter nicht angelegt !", "StdParameterNichtAngelegt") & "  " & IDParameterName)
                            End Try
                        Else
                            'Update 
                            If isactive Then
                                Try
                                    sql = "Update [NC-ParameterListe] Set Wert='" & wert & "' where IDParameterName=" & IDParameterName & " and IDParameter=" & IDParameter
                                    cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                                    cTmp.ExecuteNonQuery()
                                Catch ex As Exception
                                    app.msgBoxComm(ex, app.resStr("StdParameter Wert nicht geschrieben !", "StdParameterWertNichtGeschrieben") & "  " & IDParameterName & vbCrLf & sql)
                                End Try
                            End If
                        End If
                    End If
                    rTmpNr.Close()
                End While
            End If
            rTmp.Close()
        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("StdParameter nicht angelegt !", "StdParameterNichtAngelegt"))
        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    Friend Function reorgAllStdPara(ByVal IDBearbeitung As Long, _
                              ByVal IDParameter As Long) As Long
        'del obsolete paralinen bei update(zB wenn reorg muss namen in std )
        Dim colStd As New Collection
        Dim colPara As New Collection
        Dim IDParameterName As Long
        ' Makes set IDParameter match the defaults of machining IDBearbeitung. insAllStdPara first
        ' adds rows for every default, then rows whose name has no default are deleted. For
        ' example, defaults for names {3,5} and rows for {3,5,9} delete only the row for 9.
        reorgAllStdPara = 1

        Try
            If IDBearbeitung < 0 Then Exit Function
            If IDParameter < 0 Then Exit Function
        Catch
        End Try

        'ergänze alle std wert  std dazu id V paraListe 
        Try
            ' insAllStdPara opens, closes and reopens connProf itself, so openProf is called again
            ' afterwards.
            insAllStdPara(IDBearbeitung, IDParameter)

        Catch
        End Try

        Try
            If Not openProf() = 0 Then Exit Function
        Catch
            Exit Function
        End Try

        'std namen zu bearbeitung
        Try
            sql = "Select * from [NC-StdParameter] where IDBearbeitung=" & IDBearbeitung
            cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
            rTmp = cTmp.ExecuteReader

            If rTmp.HasRows Then

                While rTmp.Read
                    IDParameterName = rTmp("IDParameterName")
                    Try
                        ' Collections keyed by the name key as text serve as sets; adding a
                        ' repeated key throws and is ignored.
                        colStd.Add(IDParameterName, IDParameterName.ToString)
                    Catch
                    End Try
                End While
            End If
            rTmp.Close()

            'nun paralist durchgehn
            sql = "Select * from [NC-ParameterListe] where IDParameter=" & IDParameter
            cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
            rTmp = cTmp.ExecuteReader

            If rTmp.HasRows Then

                While rTmp.Read
                    'gibts noch id im std, delrec sonst 
                    IDParameterName = rTmp("IDParameterName")
                    Try
                        colPara.Add(IDParameterName, IDParameterName.ToString)
                    Catch
                    End Try
                End While
            End If
            rTmp.Close()

            ' The deletes run only after both readers are closed, comparing two in-memory lists
            ' rather than live rows.
            For Each IDParameterName In colPara
                Try
                    If colStd.Contains(IDParameterName.ToString) Then
                    Else
                        sql = "Delete * from [NC-ParameterListe] where IDParameterName=" & IDParameterName & " and IDParameter=" & IDParameter
                        cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                        cTmp.ExecuteNonQuery()
                    End If
                Catch
                End Try
            Next


        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("StdParameter nicht angelegt !", "StdParameterNichtAngelegt"))
        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    Friend Function delKontur(ByVal valueName As String, ByVal typ As enumDeleteUpdateKonturTyp) As Long

        ' Deletes every NC-ProgrammeListe row that matches valueName in the column chosen by typ,
        ' and removes formulas that use its Bezeichnung through cFormel.deleteBezeichnung. For id,
        ' valueName must be numeric text, otherwise CInt throws and the error is reported. The
        ' result is 0 once at least one row has been deleted.
        Dim idBearb As Integer = -1
        delKontur = 1

        Dim konturStr As String

        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try
        Try
            Dim keyValue As Object = Nothing
            Select Case typ
                Case enumDeleteUpdateKonturTyp.bez
                    sql = "Select * from [NC-ProgrammeListe] where Bezeichnung=?"
                    keyValue = valueName
                Case enumDeleteUpdateKonturTyp.upr
                    sql = "Select * from [NC-ProgrammeListe] where Upr=?"
                    keyValue = valueName
                Case enumDeleteUpdateKonturTyp.id
                    sql = "Select * from [NC-ProgrammeListe] where IDBearbeitung=?"
                    keyValue = CInt(valueName)

            End Select
            cTmp = profCmd(sql, keyValue)
            rTmp = cTmp.ExecuteReader

            If rTmp.HasRows Then
                While rTmp.Read
                    'idbearbfinden und löschen
                    Try
                        idBearb = rTmp("IDBearbeitung")
                    Catch
                        idBearb = -1
                    End Try

                    Try
                        konturStr = rTmp("Bezeichnung").ToString
                    Catch
                        konturStr = ""
                    End Try

                    ' Rows without a positive IDBearbeitung or with an empty Bezeichnung are left
                    ' in place.
                    If idBearb > 0 And Not konturStr = "" Then

                        'delete
                        sql = ("Delete * from [NC-ProgrammeListe] Where IDBearbeitung=" & idBearb)
                        cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                        cTmp.ExecuteNonQuery()
                        If Not cFormel Is Nothing Then cFormel.deleteBezeichnung(konturStr)

                        delKontur = 0
                    End If
                End While
            End If
            rTmp.Close()
        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("Kontur nicht gelöscht !", "KonturNichtGeloescht") & " " & valueName)
        End Try
        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    Friend Function renKontur(ByVal parent As Form, _
                              ByRef valueName As String, _
                              ByVal typ As enumDeleteUpdateKonturTyp) As Long

        ' Asks for a new value of the column chosen by typ, offering the current valueName as the
        ' default, then writes it to every NC-ProgrammeListe row found by the old value. An empty
        ' answer ends with 1 before the database is opened. After a run that reaches the end,
        ' valueName holds the entered value; the exits for an already taken name or key leave it
        ' unchanged.
        Dim idBearb As Integer = -1
        Dim konturStr As String
        Dim newValue As String = ""
        Dim altValue As String = ""
        Dim Pos As Integer = -1
        renKontur = 1

        'get newVAlue
        Try
            Select Case typ
                Case enumDeleteUpdateKonturTyp.bez
                    newValue = myInputBox(parent, app.resStr("Rename Bezeichnung") & " (" & valueName & "):", valueName)
                    If newValue = "" Then Exit Function

                Case enumDeleteUpdateKonturTyp.upr
                    newValue = myInputBox(parent, app.resStr("Rename Upr") & " (" & valueName & "):", valueName)
                    If newValue = "" Then Exit Function

                Case enumDeleteUpdateKonturTyp.id
                    newValue = myInputBox(parent, app.resStr("Rename IDBearbeitung") & " (" & valueName & "):", valueName)
                    If newValue = "" Then Exit Function

                Case enumDeleteUpdateKonturTyp.bnr
                    newValue = myInputBox(parent, app.resStr("Rename BNr") & " (" & valueName & "):", valueName)
                    If newValue = "" Then Exit Function

            End Select

        Catch
        End Try


        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try
        Try
            Dim keyValue As Object = Nothing
            Select Case typ
                Case enumDeleteUpdateKonturTyp.bez
                    sql = "Select * from [NC-ProgrammeListe] where Bezeichnung=?"
                    keyValue = valueName
                    ' For bez, altValue starts as the old name. For the other types it takes
                    ' each row's Bezeichnung, so formulas are renamed only when the Bezeichnung
                    ' itself changes.
                    altValue = valueName 'getVal
                Case enumDeleteUpdateKonturTyp.upr
                    sql = "Select * from [NC-ProgrammeListe] where Upr=?"
                    keyValue = valueName
                Case enumDeleteUpdateKonturTyp.id
                    sql = "Select * from [NC-ProgrammeListe] where IDBearbeitung=?"
                    keyValue = CInt(valueName)
                Case enumDeleteUpdateKonturTyp.bnr

                    sql = "Select * from [NC-ProgrammeListe] where BNr=?"
                    keyValue = CInt(valueName)
            End Select
            ' For id and bnr, the old value must be numeric text, since CInt converts it before
            ' binding.
            cTmp = profCmd(sql, keyValue)
            rTmp = cTmp.ExecuteReader

            If rTmp.HasRows Then
                While rTmp.Read
                    'idbearbfinden und umbenennen
                    Try
                        idBearb = rTmp("IDBearbeitung")
                    Catch
                        idBearb = -1
                    End Try

                    Try
                        konturStr = rTmp("Bezeichnung").ToString
                    Catch
                        konturStr = ""
                    End Try

                    Try
                        ' Pos is the row's old BNr. It is needed later to find the matching
                        ' Bearbeitungsdaten rows when BNr changes.
                        Pos = rTmp("BNr")
                    Catch
                        Pos = -1
                    End Try

                    Try
                        If Not typ = enumDeleteUpdateKonturTyp.bez Then altValue = konturStr
                    Catch
                    End Try

                    If Not idBearb = Nothing And Not konturStr = "" Then

                        Dim setValue As Object = Nothing
                        Select Case typ
                            Case enumDeleteUpdateKonturTyp.bez
                                ' The new Bezeichnung must not be in use yet. Entering the current
                                ' name unchanged finds the row itself and also stops here.
                                sql = "Select * from [NC-ProgrammeListe] where Bezeichnung=?"
                                'anlegn oder
                                cTmp = profCmd(sql, newValue)
                                Dim rTmp2 As System.Data.OleDb.OleDbDataReader = cTmp.ExecuteReader
                                If rTmp2.HasRows Then
                                    app.msgBoxComm(app.resStr("Neue Bezeichnung existiert bereits!") & " (" & newValue & ")")
                                    rTmp.Close()
                                    rTmp2.Close()
                                    Exit Function
                                End If
                                rTmp2.Close()

                                sql = "Update [NC-ProgrammeListe] Set Bezeichnung=? Where IDBearbeitung=" & idBearb
                                setValue = newValue
                                altValue = newValue 'zwischenspeichern im rename fall

                            Case enumDeleteUpdateKonturTyp.upr
                                sql = "Update [NC-ProgrammeListe] Set Upr=? Where IDBearbeitung=" & idBearb
                                setValue = newValue
                            Case enumDeleteUpdateKonturTyp.bnr
                                sql = "Update [NC-ProgrammeListe] Set BNr=? Where IDBearbeitung=" & idBearb
                                setValue = CInt(newValue)
                            Case enumDeleteUpdateKonturTyp.id
                                ' For id, the new key must be free; the update then changes this
                                ' row's own key.
                                sql = "Select * from [NC-ProgrammeListe] where IDBearbeitung=?"
                                'anlegen oder
                                cTmp = profCmd(sql, CInt(newValue))
                                Dim rTmp2 As System.Data.OleDb.OleDbDataReader = cTmp.ExecuteReader
                                If rTmp2.HasRows Then
                                    app.msgBoxComm(app.resStr("Neue IDBearbeitung existiert bereits!") & " (" & newValue & ")")
                                    rTmp.Close()
                                    rTmp2.Close()
                                    Exit Function
                                End If
                                rTmp2.Close()
                                sql = "Update [NC-ProgrammeListe] Set IDBearbeitung=? Where IDBearbeitung=" & idBearb
                                setValue = CInt(newValue)
                        End Select


                        cTmp = profCmd(sql, setValue)
                        cTmp.ExecuteNonQuery()

                        Try
                            If typ = enumDeleteUpdateKonturTyp.bnr Then
                                If Not Pos < 0 Then
                                    ' For example, a row with BNr 4 renamed to 7 also changes
                                    ' every Bearbeitungsdaten row of that IDBearbeitung with BNr 4
                                    ' to 7, keeping both tables in step.
                                    sql = "Update [Bearbeitungsdaten] Set BNr=? Where IDBearbeitung=" & idBearb & " And BNr=" & Pos
                                    cTmp = profCmd(sql, CInt(newValue))
                                    cTmp.ExecuteNonQuery()
                                End If

                            End If

                        Catch ex As Exception
                            app.msgBoxComm(ex, app.resStr("Bearbeitungsnummer nicht umbenannt !", "BearbNrNichtUmbenannt") & " " & valueName)
                        End Try

                        If Not konturStr = altValue Then
                            If Not cFormel Is Nothing Then cFormel.renameBezeichnung(konturStr, altValue)
                        End If

                        renKontur = 0
                    End If
                End While
            End If
            rTmp.Close()

        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("Kontur nicht umbenannt !", "KonturNichtUmbenannt") & " " & valueName)

        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Try
            If Not newValue = "" Then valueName = newValue 'refresh für rencommand mit val
        Catch
        End Try
    End Function

    'korrigert angefügten Bezeichnungen
    Friend Function setKontur(ByVal idB As Integer, _
                              ByVal bez As String, _
                              ByVal upr As String, _
                              ByVal typ As enumDeleteUpdateKonturTyp) As Long
        ' Looks up NC-ProgrammeListe rows by the column that typ selects, but writes only for typ
        ' id. Then the rows with key idB get Bezeichnung bez and Upr upr, and formulas follow a
        ' changed name through cFormel.renameBezeichnung. For the other types nothing is written
        ' and the result stays 1.
        Dim idBearb As Integer = -1
        Dim konturStr As String
        setKontur = 1

        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try
        Try
            Dim keyValue As Object = Nothing
            Select Case typ
                Case enumDeleteUpdateKonturTyp.bez
                    sql = "Select * from [NC-ProgrammeListe] where Bezeichnung=?"
                    keyValue = bez
                Case enumDeleteUpdateKonturTyp.upr
                    sql = "Select * from [NC-ProgrammeListe] where Upr=?"
                    keyValue = upr
                Case enumDeleteUpdateKonturTyp.id
                    sql = "Select * from [NC-ProgrammeListe] where IDBearbeitung=?"
                    keyValue = idB

            End Select
            cTmp = profCmd(sql, keyValue)
            rTmp = cTmp.ExecuteReader

            If rTmp.HasRows Then
                While rTmp.Read
                    'idbearbfinden
                    Try
                        idBearb = rTmp("IDBearbeitung")
                    Catch
                        idBearb = -1
                    End Try

                    Try
                        konturStr = rTmp("Bezeichnung").ToString
                    Catch
                        konturStr = ""
                    End Try

                    ' Rows without a positive key or with an empty Bezeichnung are passed over, as
                    ' in delKontur.
                    If idBearb > 0 And Not konturStr = "" Then


                        Select Case typ
                            Case enumDeleteUpdateKonturTyp.id
                                sql = "Update [NC-ProgrammeListe] Set Bezeichnung=? Where IDBearbeitung=" & idBearb
                                cTmp = profCmd(sql, bez)
                                cTmp.ExecuteNonQuery()

                                sql = "Update [NC-ProgrammeListe] Set Upr=? Where IDBearbeitung=" & idBearb
                                cTmp = profCmd(sql, upr)
                                cTmp.ExecuteNonQuery()
                                If Not konturStr = bez Then
                                    If Not cFormel Is Nothing Then cFormel.renameBezeichnung(konturStr, bez)
                                End If


                                setKontur = 0
                        End Select

                    End If
                End While
            End If
            rTmp.Close()
        Catch ex As Exception
            app.msgBoxComm(app.resStr("renKontur Error !", "KonturErr") & " " & bez)
        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    'ggf auch idBearb ist nicht sinnvoll wegen profilkopf
    'anlegen oderupdate bearb unter idparam ...
    Friend Function insKontur(ByVal kontur As String, _
                              ByRef idBearb As Long) As Long
        ' Returns through idBearb the IDBearbeitung of the NC-ProgrammeListe row named kontur.
        ' When no such row exists, it creates one with key MAX+1 (1 for an empty table) and Upr
        ' equal to the name. The result is 0 when the key was found or created.
        insKontur = 1

        Dim newidBearb As Long
        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try


        'idBearbeitung zu bezeinsert 
        Try
            sql = "Select * from [NC-ProgrammeListe] where Bezeichnung=?"
            cTmp = profCmd(sql, kontur)
            rTmp = cTmp.ExecuteReader

            If rTmp.HasRows = False Then
                'wenn unter dieser Bezeichnung nicht vorhanden: neue idBearbeitung geben und rename        
                sql = "Select MAX(IDBearbeitung) as newIDBearbeitung from [NC-ProgrammeListe]"
                cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                rTmp.Close()
                rTmp = cTmp.ExecuteReader
                If rTmp.HasRows Then
                    rTmp.Read()
                    Try
                        newidBearb = CLng(rTmp("newIDBearbeitung")) + 1
                    Catch ex As Exception
                        newidBearb = 1
                    End Try
                Else
                    app.msgBoxComm(app.resStr("Kontur nicht angelegt !", "KonturNichtAngelegt") & " " & kontur)
                    rTmp.Close()
                    Exit Function
                End If

                rTmp.Close()
                'sofort d prim keys bearb und kontur 
                sql = "Insert into [NC-ProgrammeListe] (Bezeichnung,Upr,IDBearbeitung) Values (?,?, " & newidBearb & ")"
                ' The name fills both placeholders, so a new machining starts with Upr equal to
                ' its Bezeichnung.
                cTmp = profCmd(sql, kontur, kontur)
                cTmp.ExecuteNonQuery()
                idBearb = newidBearb
                insKontur = 0
            Else
                rTmp.Read()
                newidBearb = CLng(rTmp("IDBearbeitung"))

                idBearb = newidBearb
                insKontur = 0
                rTmp.Close()
            End If
        Catch ex As Exception
            app.msgBoxComm(app.resStr("Kontur nicht angelegt !", "KonturNichtAngelegt") & " " & kontur)
        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    'ggf auch idBearb ist nicht sinnvoll wegen profilkopf
    'anlegen oderupdate bearb unter idparam ...
    Friend Function insKontur(ByVal bez As String, _
                              ByVal upr As String, _
                              ByRef idBearbeitung As Integer) As Long
        ' Variant in which the caller supplies the key. A new name bez is inserted under
        ' idBearbeitung with upr and marked Visible, but only if that key is free; otherwise the
        ' clash is reported and the result is 1. If bez already exists, its key is returned
        ' through idBearbeitung, the row is made visible, and the result is 0 although nothing was
        ' created.
        insKontur = 1
        Dim newidBearb As Integer = -1

        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try


        'idBearbeitung zu bezeinsert 
        Try
            sql = "Select * from [NC-ProgrammeListe] where Bezeichnung=?"
            cTmp = profCmd(sql, bez)
            rTmp = cTmp.ExecuteReader


            If rTmp.HasRows = False Then

                'wenn unter dieser Bezeichnung nicht vorhanden: neue idBearbeitung vorgegebeb
                'zuerst find ob idBearbeitung existiert
                sql = "Select * from [NC-ProgrammeListe] where IDBearbeitung=" & idBearbeitung
                cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                rTmp.Close()
                rTmp = cTmp.ExecuteReader
                If rTmp.HasRows Then
                    app.msgBoxComm(app.resStr("IDBearbeitung existiert bereits", "IDBearbeitungExist") & " (" & idBearbeitung & ")!")
                Else
                    'sofort d prim keys bearb und kontur 
                    sql = "Insert into [NC-ProgrammeListe] (Bezeichnung,Upr,IDBearbeitung) Values (?,?, " & idBearbeitung & ")"
                    cTmp = profCmd(sql, bez, upr)
                    cTmp.ExecuteNonQuery()
                    'set visible
                    Try
                        ' Visible is set in a separate statement whose failure is ignored, so the
                        ' insert still counts if this update throws.
                        sql = "Update [NC-ProgrammeListe] Set Visible=True Where IDBEarbeitung=" & idBearbeitung
                        cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                        cTmp.ExecuteNonQuery()
                    Catch ex2 As Exception
                    End Try
                    insKontur = 0

                End If
                rTmp.Close()
            Else
                rTmp.Read()
                newidBearb = CInt(rTmp("IDBearbeitung"))

                Try
                    idBearbeitung = newidBearb
                Catch ex As Exception
                End Try
                'eintrag gibt es schon
                app.msgBoxComm(app.resStr("Kontur existiert bereits !", "KonturExist") & " " & bez)
                'set visible
                Try
                    sql = "Update [NC-ProgrammeListe] Set Visible=True Where IDBearbeitung=" & newidBearb
                    cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
                    cTmp.ExecuteNonQuery()

                Catch ex2 As Exception
                End Try
                insKontur = 0
                rTmp.Close()
            End If


        Catch ex As Exception
            app.msgBoxComm(app.resStr("Kontur nicht angelegt !", "KonturNichtAngelegt") & " " & bez)
        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    'parameternamen in profildb(parameternamen) löschen
    Friend Function delParaName(ByVal Para As String) As Long
        ' Deletes the NC-ParameterNamen row named Para. This function deletes from that table
        ' only.
        delParaName = 1
        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try
        Try
            sql = "Delete * from [NC-ParameterNamen] where ParameterName=?"
            cTmp = profCmd(sql, Para)
            cTmp.ExecuteNonQuery()

        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("Parameter nicht gelöscht !", "ParameterNichtGeloescht") & " " & Para)
        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    Friend Function renParaName(ByVal id As Integer, _
                                ByVal newVal As String) As Long
        ' Renames name key id to newVal only when no row uses newVal yet; a clash is reported and
        ' nothing is written. Errors from the lookup itself are swallowed.
        renParaName = 1

        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try
        Try
            'paramnamen
            sql = "Select * from [NC-ParameterNamen] where ParameterName=?"
            cTmp = profCmd(sql, newVal)
            rTmp = cTmp.ExecuteReader
            If rTmp.HasRows = False Then

                Try
                    sql = "Update [NC-ParameterNamen] Set ParameterName=? Where IDParameterName=" & id
                    cTmp = profCmd(sql, newVal)
                    cTmp.ExecuteNonQuery()

                Catch ex As Exception
                    app.msgBoxComm(ex, app.resStr("Parametername nicht geschrieben !", "ParameterNichtGeschrieben") & " " & newVal)
                End Try
            Else
                app.msgBoxComm(app.resStr("Parametername existiert bereits !", "ParameternameExist") & " " & newVal)

            End If
            rTmp.Close()

        Catch ex As Exception
        End Try
        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    'parameter-id in profildb(parameternamen) updaten
    Friend Function renParaId(ByVal id As Integer, _
                              ByVal newVal As String) As Long
        ' Moves a name from key id to newVal, which must be numeric text and not already in use.
        ' Non-numeric input throws in CInt and ends silently in the outer Catch.
        renParaId = 1
        'mit bezeichnung gleich setzen
        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try
        Try
            'paramnamen
            sql = "Select * from [NC-ParameterNamen] where IDParameterName=?"
            cTmp = profCmd(sql, CInt(newVal))
            rTmp = cTmp.ExecuteReader
            If rTmp.HasRows = False Then

                Try
                    sql = "Update [NC-ParameterNamen] Set IDParameterName=? Where IDParameterName=" & id
                    cTmp = profCmd(sql, CInt(newVal))
                    cTmp.ExecuteNonQuery()
                Catch ex As Exception
                    app.msgBoxComm(ex, app.resStr("IDParametername nicht geschrieben !", "IDParameterNichtGeschrieben") & " " & newVal)
                End Try
            Else
                app.msgBoxComm(app.resStr("IDParametername existiert bereits !", "IDParameternameExist") & " " & newVal)

            End If
            rTmp.Close()

        Catch ex As Exception
        End Try
        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    Friend Function renParaBez(ByVal id As Integer, _
                             ByVal newVal As String) As Long
        ' Changes the Bezeichnung of name key id to newVal only when no row already carries that
        ' Bezeichnung; a clash is reported instead.
        renParaBez = 1
        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try
        Try
            'paramnamen
            sql = "Select * from [NC-ParameterNamen] where Bezeichnung=?"
            cTmp = profCmd(sql, newVal)
            rTmp = cTmp.ExecuteReader
            If rTmp.HasRows = False Then

                Try
                    sql = "Update [NC-ParameterNamen] Set Bezeichnung=? Where IDParameterName=" & id
                    cTmp = profCmd(sql, newVal)
                    cTmp.ExecuteNonQuery()

                Catch ex As Exception
                    app.msgBoxComm(ex, app.resStr("Parameterbezeichnung nicht geschrieben !", "ParameterBezNichtGeschrieben") & " " & newVal)
                End Try
            Else
                app.msgBoxComm(app.resStr("Parameterbezeichnung existiert bereits !", "ParameterbezeichnungExist") & " " & newVal)

            End If
            rTmp.Close()

        Catch ex As Exception
        End Try
        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function

    'für alle parameterlisten (PgrpPara und Kopf und alle gleich wie std (also std wert rein)
    Public Function updateAllZusatzbemerkung() As Long

        ' Copies each default remark onto the stored values. For every NC-StdParameter row with a
        ' non-empty Zusatzbemerkung, the NC-ParameterListe rows of that name get the remark, but
        ' only in sets belonging to that machining. The join runs through Bearbeitungsdaten
        ' because a set is tied to a machining only by the Bearbeitungsdaten row with the same
        ' IDParameter. The result is 0 from the start; failures are reported per row and the loop
        ' continues.
        Dim msg As String = ""
        updateAllZusatzbemerkung = 0
        Dim IDParameterName, IDBearbeitung As Long
        ' This local sql hides the module field of the same name, so the shared field keeps its
        ' last value.
        Dim sql As String

        'open DB
        Try
            If Not openProf() = 0 Then Exit Function
        Catch ex As Exception
            Exit Function
        End Try

        Try

            sql = "Select * from [NC-StdParameter]"
            'command
            cTmp = New System.Data.OleDb.OleDbCommand(sql, connProf)
            'execute : do your job
            rTmp = cTmp.ExecuteReader

            If rTmp.HasRows Then
                While rTmp.Read
                    Try
                        msg = ""

                        'bez
                        msg = rTmp("Zusatzbemerkung").ToString

                        IDParameterName = CInt(rTmp("IDParameterName"))
                        IDBearbeitung = CInt(rTmp("IDBearbeitung"))

                        ' Rows with an empty remark or a zero key are skipped, so an empty default
                        ' never clears remarks that are already stored.
                        If Not msg = "" And IDParameterName <> 0 And IDBearbeitung <> 0 Then
                            'join bearb und parameterl set wert
                            sql = "UPDATE Bearbeitungsdaten INNER JOIN [NC-ParameterListe] ON Bearbeitungsdaten.IDParameter = [NC-ParameterListe].IDParameter" & _
                                  " SET [NC-ParameterListe].Zusatzbemerkung =? where  [NC-ParameterListe].IDParametername=" & IDParameterName & " and [Bearbeitungsdaten].IDBearbeitung=" & IDBearbeitung & ";"

                            cTmp = profCmd(sql, msg)
                            cTmp.ExecuteNonQuery()

                        End If
                    Catch ex As Exception
                        app.msgBoxComm(ex, app.resStr("Zusatzbemerkung nicht geschrieben !", "ZusatzbemerkungNichtGeschrieben") & " " & msg)
                    End Try
                End While
            End If
            rTmp.Close()


        Catch
        End Try

        Try
            'schliessen connection
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

    End Function

    Public Function GetTables(ByVal conn As System.Data.OleDb.OleDbConnection) As DataTable
        ' The four restrictions are catalog, schema, table name and table type. Only the type is
        ' set, so only user tables (type TABLE) are returned.
        Return conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

    End Function

    Public Function GetQuerys(ByVal conn As System.Data.OleDb.OleDbConnection) As DataTable
        ' Three empty restrictions filter nothing, so every view the provider reports is returned.
        Return conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Views, New Object(2) {})

    End Function

    Public Function GetDBObjects(ByVal conn As System.Data.OleDb.OleDbConnection) As DataTable
        ' Same schema as GetTables but without the type filter, so every table type the provider
        ' lists under Tables is included.
        Return conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object(2) {})


    End Function

#End Region


    ''' <summary>
    ''' Makes a menu item blink while downloadBit is True. Each call swaps its BackColor between
    ''' Tomato and the original colour, which the first call saves as an ARGB integer in Tag, so
    ''' three True calls give Tomato, original, Tomato. A call with False restores the saved colour
    ''' and clears Tag; without a saved colour it does nothing.
    ''' </summary>
    Public Sub hintDownload(ByVal mnuButton As System.Windows.Forms.ToolStripMenuItem, ByVal downloadBit As Boolean)
        Try
            If Not mnuButton Is Nothing Then
                If downloadBit Then
                    If mnuButton.Tag Is Nothing Then mnuButton.Tag = mnuButton.BackColor.ToArgb
                    If mnuButton.BackColor = System.Drawing.Color.Tomato Then
                        mnuButton.BackColor = System.Drawing.Color.FromArgb(CInt(mnuButton.Tag))
                    Else
                        mnuButton.BackColor = System.Drawing.Color.Tomato
                    End If
                ElseIf downloadBit = False Then
                    If Not mnuButton.Tag Is Nothing Then
                        mnuButton.BackColor = System.Drawing.Color.FromArgb(CInt(mnuButton.Tag))
                        mnuButton.Tag = Nothing

                    End If
                End If
            End If
        Catch

        End Try
    End Sub
End Module
