' Holds the shared state of the production program and the helpers that work on its Access
' database. The state includes the OleDb connection conn, the data sets, adapters and views for
' the product, recut, reorder-job and edit lists, the open form instances, paths and option flags.
' The helpers build a Jet connection string and update one column, retrying with three quoting
' styles. They renumber the IDs of released, unfinished Stabdaten rows and delete rows by date or
' by job across the PVC and steel tables. callBackReCut answers recut requests read from a PLC: it
' looks the parts up through the stored NachfertigungsListe query, hands the rows to the recut
' form, then writes an error code, an error text and a cleared request flag back. conn, app, cAds,
' clsP, fNachf, plcRecut and flagGenStahl must be assigned before these helpers run, because they
' are used without null checks.
Imports System.Data.OleDb
Imports ProjNetMain
Imports C1.Win.C1FlexGrid


Module modNetProd


#Region "Global Consts and Var's"

    '**********   Global Consts and Var ****************
    '****************************************************
    Friend Const RESNAMEADS As String = "CtrlProd"
    ''' <summary>
    ''' delSelectedTermin and delJob call clsP.prodChanged(1) after deleting, and callBackReCut
    ''' calls clsP.showNachf, so clsP must be set before any of them is called.
    ''' </summary>
    Friend clsP As clsNetProd

    '   Das GRID-Set wird mit der Konstanten erzeugt, anschliessend wird die Definition bei Bedarf geladen
    Friend dsProdListe As DataSet
    Friend dsProdView As DataView
    Friend adapProd As OleDbDataAdapter
    Friend adapProdUpd As OleDbDataAdapter
    ''' <summary>
    ''' OleDbCommandBuilder generates the insert, update and delete commands for the adapter it is
    ''' bound to, from that adapter's select command.
    ''' </summary>
    Friend updListe As OleDbCommandBuilder

    '   Das GRID-Set wird mit der Konstanten erzeugt, anschliessend wird die Definition bei Bedarf geladen
    Friend dsNachfListe As DataSet
    Friend adapNachf As OleDbDataAdapter
    Friend dsNachfView As DataView
    Friend dsProdNachf As DataSet

    Friend dsReorderJobListe As DataSet
    Friend adapReorderJob As OleDbDataAdapter
    Friend dsReorderJobView As DataView
    Friend dsReorderJob As DataSet

    Friend adapEditListe As OleDbDataAdapter
    Friend dsEditListe As DataSet
    Friend dsEditView As DataView
    Friend dsEditProd As DataSet

    ''' <summary>
    ''' The one connection used by every helper here. Each helper opens it when it is not open, and
    ''' the two delete routines close and reopen it when they finish, so callers must not hold a
    ''' reader on it across those calls.
    ''' </summary>
    Friend conn As OleDbConnection

    Friend appPath As String
    Friend fRefresh As frmRefresh
    Friend fProdDaten As projNetProd.frmNetProd
    Friend fEditProd As frmEditProd
    Friend fNachf As projNetProd.frmNachfertigung
    Friend fReorderJob As projNetProd.frmReorderJob
    Friend fFlexProdanzeige As frmFlexProdanzeige
    Friend fListDir As frmListDir

    Friend nachfFilterMark As String = " - "
    Friend flagFachNr As Integer
    Friend flagProfBildZelle As Integer = 0
    ''' <summary>
    ''' Prefix of the PLC variable names. callBackReCut appends ".Value", ".errNumber", ".errText"
    ''' and ".bReq" to it to read the command and to write the answer.
    ''' </summary>
    Friend plcRecut As String
    ''' <summary>
    ''' When greater than 0, delSelectedTermin and delJob also delete from StahlTeiledaten and
    ''' StahlLosNamen besides the PVC tables.
    ''' </summary>
    Friend flagGenStahl As Integer
    Friend flagOptiRecut As Integer
    Friend flagConvertRecut As Integer
    Friend cadPath As String
    Friend cadExtension As String
    Friend prodBakNCDir As String

    Friend genErr As Boolean = False
    Friend terminNCDaten As Integer
    Friend terminCADImages As Integer
    Friend terminProgBak As Integer

    Friend connProf As OleDbConnection

    Friend qProdListe As String = "Stabdaten"

    Friend inputMsgSelectReorder As String = " Selected Pieces: "

    Friend prodFile As String
    Friend prodDir As String
    Friend prodBakDir As String
    Friend prodBakDirReload As String
    Friend sysDir As String
    Friend avDir As String
    Friend profFile As String
    Friend profDir As String


    Friend app As clsAppData
    Friend cAds As clsADS

    ''' <summary>
    ''' Binds the ANSI entry point of the Win32 GetDriveType function. It takes a root path and
    ''' returns one of the DRIVE_ codes declared below.
    ''' </summary>
    Friend Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal RootDir As String) As Int32

    Friend Const DRIVE_UNKNOWN As Integer = 0
    Friend Const DRIVE_NO_ROOT_DIR As Integer = 1
    Friend Const DRIVE_REMOVABLE As Integer = 2
    Friend Const DRIVE_FIXED As Integer = 3
    Friend Const DRIVE_REMOTE As Integer = 4
    Friend Const DRIVE_CDROM As Integer = 5
    Friend Const DRIVE_RAMDISK As Integer = 6

    ''' <summary>
    ''' Mirrors the numeric DRIVE_ constants so that the result of GetDriveType can be compared as a
    ''' typed value.
    ''' </summary>
    Friend Enum DRIVE_TYPE
        DRIVE_UNKNOWN = modNetProd.DRIVE_UNKNOWN
        DRIVE_NO_ROOT_DIR = modNetProd.DRIVE_NO_ROOT_DIR
        DRIVE_REMOVABLE = modNetProd.DRIVE_REMOVABLE
        DRIVE_FIXED = modNetProd.DRIVE_FIXED
        DRIVE_REMOTE = modNetProd.DRIVE_REMOTE
        DRIVE_CDROM = modNetProd.DRIVE_CDROM
        DRIVE_RAMDISK = modNetProd.DRIVE_RAMDISK
    End Enum
    '****************************************************
    '****************************************************

#End Region

#Region "General Helper Functions"

    ''' <summary>
    ''' Keeps a set of distinct (los, stabNr) pairs, each stored as the string "los#stabNr" that is
    ''' also its key in a VB Collection. Repeated pairs are therefore kept once. The public los and
    ''' stabNr fields are not touched by the methods of this class.
    ''' </summary>
    Friend Class clsStabdaten
        Public col As New Collection
        Public los As String
        Public stabNr As Integer
        Public Sub add(ByVal los As String, ByVal stabNr As Integer)
            Try
                ' Example: los "A12" and stabNr 7 give the key "A12#7". item later splits this key
                ' on "#" again, so a los containing "#" would not come back whole.
                Dim t As String = los & "#" & stabNr
                ' Contains is checked by key, so a duplicate is skipped instead of raising the
                ' duplicate-key error. Any other failure is swallowed.
                If Not col.Contains(t) Then col.Add(t, t)
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' i is zero-based, while Collection indexes start at 1, hence col.Item(i + 1). The method
        ''' returns True with los and stab filled in on success. For an index out of range it
        ''' returns False with los "" and stab 0.
        ''' </summary>
        Function item(ByVal i As Integer, ByRef los As String, ByRef stab As Integer) As Boolean
            Dim ret As Boolean = False
            Dim p As String()

            los = ""
            stab = 0

            Try
                Dim tmp As String = col.Item(i + 1)
                ' "A12#7" splits into "A12" and "7". stab gets 7 through an implicit
                ' string-to-Integer conversion.
                p = tmp.Split("#")
                los = p(0)
                ' A non-numeric second part throws here, after los is already set. The method then
                ' returns False but leaves los holding the first part.
                stab = p(1)
                ret = True
            Catch ex As Exception

            End Try

            Return ret
        End Function
        ''' <summary>
        ''' Returns the number of stored pairs, or 0 if reading the count fails.
        ''' </summary>
        Function Count() As Integer
            Dim ret As Integer = 0
            Try
                ret = col.Count
            Catch ex As Exception
                ret = 0
            End Try
            Return ret
        End Function
        ''' <summary>
        ''' Empties the set. Errors are ignored.
        ''' </summary>
        Sub Clear()
            Try
                col.Clear()
            Catch ex As Exception

            End Try
        End Sub

    End Class


    ''' <summary>
    ''' Builds a Jet 4.0 OLE DB connection string for the database file given. fileName is taken
    ''' ByRef but is not changed.
    ''' </summary>
    Public Function getConString(ByRef fileName As String) As String
        getConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fileName & ";Persist Security Info=False"
    End Function

    ''' <summary>
    ''' Sets one column of the rows matched by the where text to val, with no result reported. It
    ''' tries three SQL forms in turn: val in single quotes as a text literal, then val bare as a
    ''' number, then val in double quotes. Each later form runs only if the previous one threw. A
    ''' failure of all three is silently dropped.
    ''' </summary>
    Public Sub updateAccess(ByVal conn As OleDbConnection, ByVal table As String, ByVal where As String, ByVal Column As String, ByVal val As String)
        Dim cmd As OleDbCommand
        Dim sql As String
        Dim ret As Integer

        Try
            ' Example: Column "Status", val "OK" and where "ID=5" give: Update t Set Status='OK'
            ' Where ID=5.
            sql = "Update " & table & " Set " & Column & "='" & val & "' Where " & where
            If conn.State <> ConnectionState.Open Then conn.Open()
            cmd = New OleDbCommand(sql, conn)
            ret = cmd.ExecuteNonQuery

        Catch ex As Exception

            ' Wenn ein Einfaches Hochkommata schon vorhanden ist, versuchen wir es noch mit einem doppelten HK
            Try
                ' Reached when the quoted form fails, for example for a numeric column or a val
                ' that contains a single quote. val "12" gives Set Menge=12.
                sql = "Update " & table & " Set " & Column & "=" & val & " Where " & where
                If conn.State <> ConnectionState.Open Then conn.Open()

                cmd = New OleDbCommand(sql, conn)
                ret = cmd.ExecuteNonQuery
            Catch ex1 As Exception

                Try
                    ' The last attempt wraps val in double quotes, which Jet SQL also accepts as a
                    ' string delimiter. This lets a val containing a single quote through.
                    sql = "Update " & table & " Set " & Column & "=""" & val & """ Where " & where
                    If conn.State <> ConnectionState.Open Then conn.Open()
                    cmd = New OleDbCommand(sql, conn)
                    ret = cmd.ExecuteNonQuery
                Catch ex2 As Exception

                End Try
            End Try

        End Try
    End Sub

    ''' <summary>
    ''' Gives the rows chosen by where fresh consecutive IDs, continuing after the highest ID of
    ''' released, unfinished Stabdaten rows, and applies setVal in the same statement. If tabName is
    ''' "Staebe", each update uses where alone. Otherwise it narrows the update to the current
    ''' StabNr. A row update count other than 1 is reported through app.msgBoxComm.
    ''' </summary>
    Public Sub updateAccessSetit(ByVal conn As OleDbConnection, ByVal table As String, ByVal setVal As String, ByVal where As String, ByVal art As Integer, ByVal tabName As String)
        Dim cmd As OleDbCommand
        Dim adap As OleDbDataAdapter
        Dim ds As DataSet
        Dim sql As String = ""
        Dim ret As Integer
        Dim newid As Long
        Dim idTxt As String
        Dim id As Long


        Try
            newid = 0
            ' Only rows with Freigabe set and Fertig empty count toward the starting ID.
            sql = "SELECT MAX(ID) as Anzahl from StabDaten WHERE (StabDaten.Freigabe is Not Null) and (StabDaten.Fertig is Null);"
            If conn.State <> ConnectionState.Open Then conn.Open()
            adap = New OleDbDataAdapter(sql, conn)
            ds = New DataSet
            adap.Fill(ds)
            ' On an empty match, MAX still returns one row whose value is Null. Its ToString is
            ' "", so newid stays 0 and numbering starts at 1.
            If ds.Tables(0).Rows.Count > 0 Then
                idTxt = ""
                idTxt = ds.Tables(0).Rows(0)("Anzahl").ToString
                If idTxt <> "" Then newid = CLng(idTxt)
            End If
        Catch ex As Exception
            ' If the query fails, numbering also starts at 1.
            newid = 0
        End Try
        newid = newid + 1  ' jetzt holen wir uns den nächsten freien Index

        Dim lstId As Integer = 0
        Try
            ' where is inserted into this SELECT and again into each UPDATE, so it must be valid
            ' for both Stabdaten and table. Ordering by ID keeps the new IDs in the same order as
            ' the old ones.
            sql = String.Concat("Select ID, StabNr from Stabdaten Where ", where, " Order By ID")

            If conn.State <> ConnectionState.Open Then conn.Open()
            adap = New OleDbDataAdapter(sql, conn)
            ds = New DataSet
            adap.Fill(ds)

            ' Only rows whose StabNr parses to a value greater than 0 are updated.
            For Each row As DataRow In ds.Tables(0).Rows
                idTxt = ""
                idTxt = row("StabNr").ToString
                If idTxt <> "" Then
                    id = CLng(idTxt)
                    If id > 0 Then
                        If tabName = "Staebe" Then
                            sql = String.Concat("Update ", table, " Set ID=", newid, ", ", setVal, " Where ", where)
                        Else
                            sql = String.Concat("Update ", table, " Set ID=", newid, ", ", setVal, " Where ", where, " and StabNr=", id)
                        End If

                        cmd = New OleDbCommand(sql, conn)
                        ret = cmd.ExecuteNonQuery
                        If ret <> 1 Then
                            app.msgBoxComm("Update Error: No Record updated!" & vbCrLf & "SQL:" & sql)
                        End If
                        lstId = lstId + 1
                    End If
                End If
                ' newid advances for every row, including skipped ones. Example: with a maximum of
                ' 40 and rows with StabNr 3, empty and 5, the first row gets 41, the second is
                ' skipped and the third gets 43.
                newid = newid + 1 ' hier holen wir uns keine IDs von ACCESS Felder im Tag
            Next

        Catch ex As Exception
            ' Any error aborts the remaining rows and shows the last SQL text built.
            app.msgBoxComm(ex, "Update Error:" & vbCrLf & "SQL:" & sql)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes finished rows whose Fertig date is on or before Termin, and with all=True also job
    ''' rows whose LadeDatum is on or before it. Errors do not stop the routine: each failed
    ''' statement is reported and the next one still runs. The closing change notice and message are
    ''' shown even if the date check fails.
    ''' </summary>
    Friend Sub delSelectedTermin(ByVal Termin As Date, ByVal all As Boolean)

        Dim sql As String
        Dim cmd As OleDbCommand
        Dim meldung As String
        Dim Year As Long
        Dim Month As Long
        Dim Day As Long

        ' From here on, a failing statement sets Err instead of throwing. That is why Err is
        ' cleared before each statement and checked after it.
        On Error Resume Next

        meldung = Termin.ToShortDateString
        Year = Termin.Year
        Month = Termin.Month
        Day = Termin.Day

        ' Because the comparison is split into year, month and day parts, the time of day in
        ' Termin plays no role.
        If meldung <> "" And Year > 0 And Month > 0 And Day > 0 Then
            On Error Resume Next
            Err.Clear()
            If conn.State <> ConnectionState.Open Then conn.Open()

            ' The date range is covered by three deletes. The first takes earlier years, the
            ' second earlier months of the same year, the third days up to and including Termin's
            ' day in the same month. Example: for day 15 of month 3 in year Y they remove years
            ' below Y, months 1 to 2 of Y, and days 1 to 15 of month 3 of Y. For rows with an
            ' empty Fertig, Year() yields Null and no comparison holds, so unfinished rows stay.
            sql = "DELETE * from Stabdaten "
            sql = sql & "WHERE (Year([Fertig]) < " & Year & ")"

            cmd = New OleDbCommand(sql, conn)
            cmd.ExecuteNonQuery()
            If Err.Number <> 0 Then
                app.msgBoxComm("delSelTerm PVC: " & Err.Description, False)
            End If

            Err.Clear()
            sql = "DELETE * from Stabdaten "
            sql = sql & "WHERE (Year([Fertig]) = " & Year & ") And  (Month([FERTIG]) < " & Month & ")"

            cmd = New OleDbCommand(sql, conn)
            cmd.ExecuteNonQuery()
            If Err.Number <> 0 Then
                app.msgBoxComm("delSelTerm PVC: " & Err.Description, False)
            End If

            Err.Clear()
            sql = "DELETE * from Stabdaten "
            sql = sql & "WHERE (Year([Fertig]) = " & Year & ") And  (Month([FERTIG]) = " & Month & ") And  (Day([FERTIG]) <= " & Day & ")"

            cmd = New OleDbCommand(sql, conn)
            cmd.ExecuteNonQuery()
            If Err.Number <> 0 Then
                app.msgBoxComm("delSelTerm PVC: " & Err.Description, False)
            End If

            ' The steel tables are purged with the same three-part date test.
            If flagGenStahl > 0 Then

                Err.Clear()
                sql = "DELETE * from StahlTeiledaten "
                sql = sql & "WHERE (Year([Fertig]) < " & Year & ")"

                cmd = New OleDbCommand(sql, conn)
                cmd.ExecuteNonQuery()
                If Err.Number <> 0 Then
                    app.msgBoxComm("delSelTerm Stahl: " & Err.Description, False)
                End If

                Err.Clear()
                sql = "DELETE * from StahlTeiledaten "
                sql = sql & "WHERE (Year([Fertig]) = " & Year & ") And  (Month([FERTIG]) < " & Month & ")"

                cmd = New OleDbCommand(sql, conn)
                cmd.ExecuteNonQuery()
                If Err.Number <> 0 Then
                    app.msgBoxComm("delSelTerm Stahl: " & Err.Description, False)
                End If

                Err.Clear()
                sql = "DELETE * from StahlTeiledaten "
                sql = sql & "WHERE (Year([Fertig]) = " & Year & ") And  (Month([FERTIG]) = " & Month & ") And  (Day([FERTIG]) <= " & Day & ")"

                cmd = New OleDbCommand(sql, conn)
                cmd.ExecuteNonQuery()
                If Err.Number <> 0 Then
                    app.msgBoxComm("delSelTerm Stahl: " & Err.Description, False)
                End If
            End If

            ' With all set, job header rows in LosNamen and StahlLosNamen are purged too, by their
            ' LadeDatum instead of Fertig.
            If all = True Then
                On Error Resume Next
                Err.Clear()
                If conn.State <> ConnectionState.Open Then conn.Open()

                sql = "DELETE * from LosNamen "
                sql = sql & "WHERE (Year([LadeDatum]) < " & Year & ")"

                cmd = New OleDbCommand(sql, conn)
                cmd.ExecuteNonQuery()
                If Err.Number <> 0 Then
                    app.msgBoxComm("delSelTerm PVC: " & Err.Description, False)
                End If

                Err.Clear()
                sql = "DELETE * from LosNamen "
                sql = sql & "WHERE (Year([LadeDatum]) = " & Year & ") And  (Month([LadeDatum]) < " & Month & ")"

                cmd = New OleDbCommand(sql, conn)
                cmd.ExecuteNonQuery()
                If Err.Number <> 0 Then
                    app.msgBoxComm("delSelTerm PVC: " & Err.Description, False)
                End If

                Err.Clear()
                sql = "DELETE * from LosNamen "
                sql = sql & "WHERE (Year([LadeDatum]) = " & Year & ") And  (Month([LadeDatum]) = " & Month & ") And  (Day([LadeDatum]) <= " & Day & ")"

                cmd = New OleDbCommand(sql, conn)
                cmd.ExecuteNonQuery()
                If Err.Number <> 0 Then
                    app.msgBoxComm("delSelTerm PVC: " & Err.Description, False)
                End If

                If flagGenStahl > 0 Then

                    Err.Clear()
                    sql = "DELETE * from StahlLosNamen "
                    sql = sql & "WHERE (Year([LadeDatum]) < " & Year & ")"

                    cmd = New OleDbCommand(sql, conn)
                    cmd.ExecuteNonQuery()
                    If Err.Number <> 0 Then
                        app.msgBoxComm("delSelTerm Stahl: " & Err.Description, False)
                    End If

                    Err.Clear()
                    sql = "DELETE * from StahlLosNamen "
                    sql = sql & "WHERE (Year([LadeDatum]) = " & Year & ") And  (Month([LadeDatum]) < " & Month & ")"

                    cmd = New OleDbCommand(sql, conn)
                    cmd.ExecuteNonQuery()
                    If Err.Number <> 0 Then
                        app.msgBoxComm("delSelTerm Stahl: " & Err.Description, False)
                    End If

                    Err.Clear()
                    sql = "DELETE * from StahlLosNamen "
                    sql = sql & "WHERE (Year([LadeDatum]) = " & Year & ") And  (Month([LadeDatum]) = " & Month & ") And  (Day([LadeDatum]) <= " & Day & ")"

                    cmd = New OleDbCommand(sql, conn)
                    cmd.ExecuteNonQuery()
                    If Err.Number <> 0 Then
                        app.msgBoxComm("delSelTerm Stahl: " & Err.Description, False)
                    End If
                End If


            End If

            ' The connection is closed and reopened after the deletes, before the change is
            ' signalled.
            conn.Close()
            conn.Open()

        End If


        ' Runs whether or not any delete was attempted, followed by the confirmation message.
        clsP.prodChanged(1)
        app.msgBoxComm("Termin: " & meldung & " deleted !", False)
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Removes every row of one job, matched by LosName, from LosNamen, Stabdaten and Druckdaten.
    ''' When flagGenStahl is greater than 0 it also clears StahlLosNamen and StahlTeiledaten. The
    ''' job name is passed as a positional OleDb parameter, so names containing quotes need no
    ''' escaping. Each failing delete is reported, and the remaining ones still run.
    ''' </summary>
    Friend Sub delJob(ByVal job As String)
        Dim sql As String
        Dim cmd As OleDbCommand

        On Error Resume Next

        ' With an empty job no rows are deleted, but prodChanged(1) and the "deleted" message
        ' still follow.
        If job <> "" Then
            On Error Resume Next
            Err.Clear()
            If conn.State <> ConnectionState.Open Then conn.Open()

            sql = "DELETE * from LosNamen "
            sql = sql & "WHERE LosName=?"

            cmd = New OleDbCommand(sql, conn)
            cmd.Parameters.AddWithValue("@LosName", job)
            cmd.ExecuteNonQuery()
            If Err.Number <> 0 Then
                app.msgBoxComm("delSelJob PVC: " & Err.Description, False)
            End If

            Err.Clear()
            sql = "DELETE * from Stabdaten "
            sql = sql & "WHERE LosName=?"

            cmd = New OleDbCommand(sql, conn)
            cmd.Parameters.AddWithValue("@LosName", job)
            cmd.ExecuteNonQuery()
            If Err.Number <> 0 Then
                app.msgBoxComm("delSelJob PVC: " & Err.Description, False)
            End If

            Err.Clear()
            sql = "DELETE * from Druckdaten "
            sql = sql & "WHERE LosName=?"

            cmd = New OleDbCommand(sql, conn)
            cmd.Parameters.AddWithValue("@LosName", job)
            cmd.ExecuteNonQuery()
            If Err.Number <> 0 Then
                app.msgBoxComm("delSelJob PVC: " & Err.Description, False)
            End If

            Err.Clear()

            If flagGenStahl > 0 Then

                Err.Clear()
                sql = "DELETE * from StahlLosNamen "
                sql = sql & "WHERE LosName=?"

                cmd = New OleDbCommand(sql, conn)
                cmd.Parameters.AddWithValue("@LosName", job)
                cmd.ExecuteNonQuery()
                If Err.Number <> 0 Then
                    app.msgBoxComm("delSelJob Stahl: " & Err.Description, False)
                End If

                Err.Clear()
                sql = "DELETE * from StahlTeiledaten "
                sql = sql & "WHERE LosName=?"

                cmd = New OleDbCommand(sql, conn)
                cmd.Parameters.AddWithValue("@LosName", job)
                cmd.ExecuteNonQuery()
                If Err.Number <> 0 Then
                    app.msgBoxComm("delSelJob Stahl: " & Err.Description, False)
                End If

            End If

            ' The connection is closed and reopened after the deletes, as in delSelectedTermin.
            conn.Close()
            conn.Open()

        End If

        clsP.prodChanged(1)
        app.msgBoxComm("Job: " & job & " deleted !", False)

    End Sub

    ''' <summary>
    ''' Handles a recut request coming from the PLC. It acts only when userHdl is 1 and Data
    ''' converts to True. It then reads a "#"-separated command from the PLC variable plcRecut.Value
    ''' and answers through errNumber, errText and bReq=False. The return value stays 0 in every
    ''' case.
    ''' </summary>
    Friend Function callBackReCut(ByVal userHdl As Integer, ByVal Data As Object) As Integer
        Dim ret As Integer = 0

        Try
            Dim sCmd As String
            Dim res As Long
            Dim fields() As String
            Dim barCode As String
            Dim errNumber As Integer
            Dim errText As String
            Dim cmd As OleDbCommand
            Dim CutSql As String = ""
            Dim rd As OleDbDataReader

            Dim sql As String


            If userHdl = 1 Then
                If CBool(Data) Then
                    ' Preset answer. If the command word is unknown, if the read fails (res <> 0)
                    ' or if too few fields follow, errNumber 1 with this text is written back
                    ' unchanged.
                    errNumber = 1
                    errText = "Function not implemented!"
                    Try
                        sCmd = ""
                        barCode = ""
                        Dim doFunc As String = ""

                        ' The Boolean argument False is passed as-is to cAds.ReadFromPLC. sCmd
                        ' receives the command text, and a result of 0 counts as success.
                        res = cAds.ReadFromPLC(plcRecut & ".Value", sCmd, False)
                        If res = 0 Then
                            fields = sCmd.Split("#"c)
                            ' The "...ANDOPENFORM" words first show the recut form through
                            ' clsP.showNachf. The "...IFVISIBLE" words only act if the form is
                            ' already visible. Example: "ADDPIECEANDOPENFORM#L17#4" shows the form
                            ' and then runs InsPiece with Losname "L17" and TeileNr 4.
                            Select Case fields(0).ToUpper
                                Case "ADDPIECEBARCODEANDOPENFORM"
                                    clsP.showNachf()
                                    doFunc = "InsBarcode"
                                    Exit Select
                                Case "ADDPIECEBARCODEIFVISIBLE"
                                    doFunc = "InsBarcode"
                                    Exit Select
                                Case "ADDPIECEANDOPENFORM"
                                    clsP.showNachf()
                                    doFunc = "InsPiece"
                                    Exit Select
                                Case "ADDPIECEIFVISIBLE"
                                    doFunc = "InsPiece"
                                    Exit Select
                                Case "ADDWINDOWIFVISIBLE"
                                    doFunc = "InsWindow"
                                    Exit Select
                                Case "ADDWINDOWBARCODEIFVISIBLE"
                                    doFunc = "WindowInsBarcode"
                                    Exit Select
                                Case Else
                            End Select

                            ' Answer codes: 2 means the recut form is not visible, 3 means no
                            ' matching row was found, 4 means an exception while reading or
                            ' querying the window rows, 5 means the found part has no window
                            ' number above 0.
                            Select Case doFunc.ToUpper
                                Case "INSBARCODE"
                                    ' An upper bound above 0 means a barcode field follows the
                                    ' command word.
                                    If fields.GetUpperBound(0) > 0 Then
                                        barCode = fields(1)

                                        If fNachf.Visible = True Then
                                            If fNachf.WindowState = FormWindowState.Minimized Then fNachf.WindowState = FormWindowState.Maximized
                                            If conn.State <> ConnectionState.Open Then conn.Open()
                                            ' The stored NachfertigungsListe query is used as the
                                            ' base select. Its ";" is removed, and getSql is given
                                            ' the base SQL and the WHERE clause to build the
                                            ' command text. Only the first matching row is added.
                                            CutSql = GetQuery("NachfertigungsListe", conn)
                                            CutSql = CutSql.Replace(";", "")
                                            sql = " Where Teiledaten.Barcode=?"
                                            CutSql = getSql(CutSql, sql)
                                            cmd = New OleDbCommand(CutSql, conn)
                                            cmd.Parameters.AddWithValue("@Barcode", barCode)
                                            rd = cmd.ExecuteReader
                                            CutSql = ""
                                            If rd.HasRows Then
                                                rd.Read()
                                                fNachf.addNachfRow(rd, errNumber, errText)
                                            Else
                                                errNumber = 3
                                                errText = "No Data found!"
                                            End If
                                            rd.Close()

                                        Else
                                            errNumber = 2
                                            errText = "ReCut is not activ!"
                                        End If

                                    End If

                                    Exit Select
                                Case "INSPIECE"
                                    ' An upper bound above 1 means both a job name and a part
                                    ' number follow the command word.
                                    If fields.GetUpperBound(0) > 1 Then
                                        If fNachf.Visible = True Then
                                            If fNachf.WindowState = FormWindowState.Minimized Then fNachf.WindowState = FormWindowState.Maximized
                                            If conn.State <> ConnectionState.Open Then conn.Open()
                                            CutSql = GetQuery("NachfertigungsListe", conn)
                                            CutSql = CutSql.Replace(";", "")
                                            sql = " Where Teiledaten.Losname=? and Teiledaten.TeileNr=?"
                                            CutSql = getSql(CutSql, sql)
                                            cmd = New OleDbCommand(CutSql, conn)
                                            cmd.Parameters.AddWithValue("@Losname", fields(1))
                                            ' CLng throws on a non-numeric part number. That
                                            ' exception goes to the outer handler below, which
                                            ' answers with the exception text.
                                            cmd.Parameters.AddWithValue("@TeileNr", CLng(fields(2)))
                                            rd = cmd.ExecuteReader
                                            CutSql = ""
                                            If rd.HasRows Then
                                                rd.Read()
                                                fNachf.addNachfRow(rd, errNumber, errText)
                                            Else
                                                errNumber = 3
                                                errText = "No Data found!"
                                            End If
                                            rd.Close()
                                        Else
                                            errNumber = 2
                                            errText = "ReCut is not activ!"
                                        End If
                                    End If
                                    Exit Select
                                ' Finds the named part first, takes its FensterNr, then adds every
                                ' part of the same job and window to the recut list.
                                Case "INSWINDOW"

                                    If fields.GetUpperBound(0) > 1 Then
                                        If fNachf.Visible = True Then
                                            If fNachf.WindowState = FormWindowState.Minimized Then fNachf.WindowState = FormWindowState.Maximized
                                            If conn.State <> ConnectionState.Open Then conn.Open()
                                            CutSql = GetQuery("NachfertigungsListe", conn)
                                            CutSql = CutSql.Replace(";", "")
                                            sql = " Where Teiledaten.Losname=? and Teiledaten.TeileNr=?"
                                            CutSql = getSql(CutSql, sql)
                                            cmd = New OleDbCommand(CutSql, conn)
                                            cmd.Parameters.AddWithValue("@Losname", fields(1))
                                            cmd.Parameters.AddWithValue("@TeileNr", CLng(fields(2)))
                                            rd = cmd.ExecuteReader
                                            CutSql = ""
                                            If rd.HasRows Then
                                                rd.Read()
                                                Dim fensterNr As Integer = 0
                                                Try
                                                    fensterNr = CInt(rd("FensterNr"))
                                                    If fensterNr > 0 Then
                                                        CutSql = GetQuery("NachfertigungsListe", conn)
                                                        CutSql = CutSql.Replace(";", "")
                                                        sql = " Where Teiledaten.Losname=? and Teiledaten.FensterNr=?"
                                                        CutSql = getSql(CutSql, sql)
                                                        cmd = New OleDbCommand(CutSql, conn)
                                                        cmd.Parameters.AddWithValue("@Losname", fields(1))
                                                        cmd.Parameters.AddWithValue("@FensterNr", fensterNr)
                                                        ' rd is replaced by the second reader, and the
                                                        ' rd.Close further down closes this one.
                                                        rd = cmd.ExecuteReader
                                                        CutSql = ""
                                                        If rd.HasRows Then
                                                            While rd.Read
                                                                fNachf.addNachfRow(rd, errNumber, errText)
                                                            End While
                                                        Else
                                                            errNumber = 3
                                                            errText = "No Data found!"
                                                        End If
                                                    Else
                                                        errNumber = 5
                                                        errText = "No WindowData found! "
                                                    End If

                                                Catch ex As Exception
                                                    errNumber = 4
                                                    errText = "No Data found! " & ex.ToString
                                                End Try
                                            Else
                                                errNumber = 3
                                                errText = "No Data found!"
                                            End If
                                            rd.Close()
                                        Else
                                            errNumber = 2
                                            errText = "ReCut is not activ!"
                                        End If
                                    End If

                                    Exit Select
                                ' Like INSWINDOW, but the part is found by barcode, and its
                                ' LosName comes from the found row instead of the command.
                                Case "WINDOWINSBARCODE"
                                    If fields.GetUpperBound(0) > 0 Then
                                        barCode = fields(1)

                                        If fNachf.Visible = True Then
                                            If fNachf.WindowState = FormWindowState.Minimized Then fNachf.WindowState = FormWindowState.Maximized
                                            If conn.State <> ConnectionState.Open Then conn.Open()
                                            CutSql = GetQuery("NachfertigungsListe", conn)
                                            CutSql = CutSql.Replace(";", "")
                                            sql = " Where Teiledaten.Barcode=?"
                                            CutSql = getSql(CutSql, sql)
                                            cmd = New OleDbCommand(CutSql, conn)
                                            cmd.Parameters.AddWithValue("@Barcode", barCode)
                                            rd = cmd.ExecuteReader
                                            CutSql = ""
                                            If rd.HasRows Then
                                                rd.Read()

                                                Dim fensterNr As Integer = 0
                                                Dim losName As String = ""
                                                Try
                                                    fensterNr = CInt(rd("FensterNr"))
                                                    losName = rd("LosName").ToString
                                                    If fensterNr > 0 Then
                                                        CutSql = GetQuery("NachfertigungsListe", conn)
                                                        CutSql = CutSql.Replace(";", "")
                                                        sql = " Where Teiledaten.Losname=? and Teiledaten.FensterNr=?"
                                                        CutSql = getSql(CutSql, sql)
                                                        cmd = New OleDbCommand(CutSql, conn)
                                                        cmd.Parameters.AddWithValue("@Losname", losName)
                                                        cmd.Parameters.AddWithValue("@FensterNr", fensterNr)
                                                        rd = cmd.ExecuteReader
                                                        CutSql = ""
                                                        If rd.HasRows Then
                                                            While rd.Read
                                                                fNachf.addNachfRow(rd, errNumber, errText)
                                                            End While

                                                        Else
                                                            errNumber = 3
                                                            errText = "No Data found!"
                                                        End If
                                                    Else
                                                        errNumber = 5
                                                        errText = "No WindowData found! "
                                                    End If


                                                Catch ex As Exception
                                                    errNumber = 4
                                                    errText = "No Data found! " & ex.ToString
                                                End Try

                                            Else
                                                errNumber = 3
                                                errText = "No Data found!"
                                            End If
                                            rd.Close()
                                        Else
                                            errNumber = 2
                                            errText = "ReCut is not activ!"
                                        End If

                                    End If
                                    Exit Select
                                Case Else
                            End Select

                        End If
                        ' The answer is always written, and clearing bReq tells the PLC that the
                        ' request has been handled.
                        cAds.WriteToPLC(plcRecut & ".errNumber", errNumber, False)
                        cAds.WriteToPLC(plcRecut & ".errText", errText, False)
                        cAds.WriteToPLC(plcRecut & ".bReq", False, False)
                    Catch ex As Exception
                        ' On an exception the answer text holds the exception text and any pending
                        ' SQL, plus the database source when SQL was pending. errNumber takes the
                        ' VB Err number if one is set, otherwise -1. The answer is written back
                        ' with its own guard so that a PLC failure here is ignored, and the error
                        ' is also shown to the user.
                        errText = ex.ToString & vbCrLf & CutSql
                        If CutSql <> "" Then errText = errText & vbCrLf & conn.DataSource
                        If Err.Number <> 0 Then
                            errNumber = Err.Number
                        Else
                            errNumber = -1
                        End If
                        Try
                            cAds.WriteToPLC(plcRecut & ".errNumber", errNumber, False)
                            cAds.WriteToPLC(plcRecut & ".errText", errText, False)
                            cAds.WriteToPLC(plcRecut & ".bReq", False, False)
                        Catch ex1 As Exception

                        End Try
                        app.msgBoxComm("ReCutError:" & errNumber & vbCrLf & errText, False)
                    End Try

                End If
            End If
        Catch ex As Exception
            app.msgBoxComm(ex, "Error Scann ReCut:")
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Returns the SQL text of a saved query by searching the Views schema rowset for a name that
    ''' matches ignoring case. It returns "" if the name is not found or the schema read fails. The
    ''' three-element Nothing array means no restriction on catalog, schema or name.
    ''' </summary>
    Public Function GetQuery(ByVal qName As String, ByVal conn As OleDbConnection) As String
        Dim ret As String = ""
        Dim row As DataRow
        Dim tabelle As DataTable
        Try
            tabelle = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Views, New Object(2) {})
            For Each row In tabelle.Rows
                If row.Item("TABLE_NAME").ToString.ToUpper = qName.ToUpper Then
                    ret = row.Item("VIEW_DEFINITION").ToString
                    Exit For
                End If
            Next
        Catch ex As Exception
            ret = ""
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Fetches an image by name from app.getImageDef with an empty second argument. It returns
    ''' Nothing if that call throws.
    ''' </summary>
    Friend Function getFktImage(ByVal imgName As String) As Image
        Dim img As Image = Nothing

        Try
            img = app.getImageDef(imgName, "")
        Catch ex As Exception

        End Try

        Return img
    End Function

#End Region

End Module
