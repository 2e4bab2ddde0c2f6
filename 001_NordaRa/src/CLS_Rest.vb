' Moves leftover bar pieces between the ResteverwaltungSYRINEX table, a DataGridView and bar data.
' Most database methods exist twice. One overload opens its own Jet connection from
' Settings.Path_Prog, calls the overload that takes an open connection, and closes the connection
' in Finally. Callers that batch work can pass one open connection straight to the second
' overload. Rows are read into the backing fields through FormatedDataReader and written back with
' parameters built by CLS_SQLStringBuilder. toStab turns a piece into bar data cloned from a
' prototype.
Option Strict On
Imports System.Data.OleDb
''' <summary>
''' One leftover bar piece, stored as a row of table ResteverwaltungSYRINEX. A piece counts as
''' planned when VerplantLos is not empty or VerplantStabNr is not 0. It counts as used as soon as
''' Benutzt holds any text.
''' </summary>
Public Class CLS_Rest

    ''' <summary>
    ''' ID stays 0 for pieces built in code; AddRestToDatabase returns the new row ID but does not
    ''' write it back into the piece.
    ''' </summary>
    Property ID As Integer = 0
    Property ProfilName As String = ""
    Property ProfilFarbe As String = ""
    Property Laenge As Double = 0
    Property VerplantLos As String = ""
    Property VerplantStabNr As Integer = 0
    Property Benutzt As String = ""

    ''' <summary>
    ''' Standard-Konstruktor
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()

    End Sub


    ''' <summary>
    ''' A piece built this way has no lot, bar number 0 and empty Benutzt, so after insertion it is
    ''' free and matches every filter in GetReste.
    ''' </summary>
    Sub New(Profilname As String, ProfilFarbe As String, Laenge As Double)
        _ProfilName = Profilname
        _ProfilFarbe = ProfilFarbe
        _Laenge = Laenge
    End Sub

    ''' <summary>
    ''' Initialisiert den Rest aus den angegebenen Daten des Datareaders
    ''' </summary>
    ''' <param name="dr"></param>
    ''' <remarks></remarks>
    Sub New(dr As OleDbDataReader)
        ' Each call reads the named column into the matching backing field, so these names must
        ' equal the table's column names.
        FormatedDataReader(dr, "ID", _ID)
        FormatedDataReader(dr, "ProfilName", _ProfilName)
        FormatedDataReader(dr, "ProfilFarbe", _ProfilFarbe)
        FormatedDataReader(dr, "Laenge", _Laenge)
        FormatedDataReader(dr, "VerplantLos", _VerplantLos)
        FormatedDataReader(dr, "VerplantStabNr", _VerplantStabNr)
        FormatedDataReader(dr, "Benutzt", _Benutzt)
    End Sub

    ''' <summary>
    ''' Expects grid cells named like the table columns. A cell whose Value is Nothing converts to 0
    ''' for numbers and Nothing for texts, so VerplantLos or Benutzt can come back as Nothing
    ''' instead of empty text.
    ''' </summary>
    Sub New(Row As DataGridViewRow)
        _ID = CInt(Row.Cells("ID").Value)
        _ProfilName = CStr(Row.Cells("ProfilName").Value)
        _ProfilFarbe = CStr(Row.Cells("ProfilFarbe").Value)
        _Laenge = CDbl(Row.Cells("Laenge").Value)
        _VerplantLos = CStr(Row.Cells("VerplantLos").Value)
        _VerplantStabNr = CInt(Row.Cells("VerplantStabNr").Value)
        _Benutzt = CStr(Row.Cells("Benutzt").Value)
    End Sub

    Public Sub ToDataGridView(ByRef DGV As DataGridView)
        Dim Row As Integer
        ' Values are added by position, so the grid's columns must be in this order: ID,
        ' ProfilName, ProfilFarbe, Laenge, VerplantLos, VerplantStabNr, Benutzt.
        Row = DGV.Rows.Add(_ID, _ProfilName, _ProfilFarbe, _Laenge, _VerplantLos, _VerplantStabNr, _Benutzt)

        ' Both conditions are checked, so a row with an empty lot but VerplantStabNr 3 is still
        ' coloured as planned.
        If Not String.IsNullOrEmpty(_VerplantLos) Or _VerplantStabNr <> 0 Then
            DGV.Rows.Item(Row).DefaultCellStyle.BackColor = Color.Red
            DGV.Rows.Item(Row).DefaultCellStyle.SelectionBackColor = Color.DarkBlue
        End If
    End Sub

    ''' <summary>
    ''' Fügt Reste in die Datenbank ein
    ''' </summary>
    ''' <param name="Profilname"></param>
    ''' <param name="Profilfarbe"></param>
    ''' <param name="Reste"></param>
    ''' <remarks></remarks>
    Public Shared Sub AddResteToDatabase(ByVal Profilname As String, ByVal Profilfarbe As String, ByVal Reste As List(Of Double))
        Dim conn As OleDbConnection

        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Settings.Path_Prog)
        conn = New OleDbConnection(ConnStr)

        conn.Open()
        Try
            ' Each length becomes its own row with the same profile and colour; an empty list
            ' opens and closes the connection without inserting anything.
            For Each Lnge As Double In Reste
                Dim Rest As New CLS_Rest(Profilname, Profilfarbe, Lnge)
                AddRestToDatabase(conn, Rest)
            Next
        Finally
            conn.Close()
        End Try
    End Sub

    Public Shared Sub AddRestToDatabase(Rest As CLS_Rest)
        Dim conn As OleDbConnection

        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Settings.Path_Prog)
        conn = New OleDbConnection(ConnStr)

        conn.Open()
        Try
            AddRestToDatabase(conn, Rest)
        Finally
            conn.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Returns the AutoNumber of the inserted row, or 0 if the identity query yields no row.
    ''' </summary>
    Public Shared Function AddRestToDatabase(conn As OleDbConnection, Rest As CLS_Rest) As Integer
        Dim strSQL As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader

        Dim NewId As Integer = 0

        Dim SQLBuilder As New CLS_SQLStringBuilder
        SQLBuilder.AddValueParameter("ProfilName", Rest.ProfilName)
        SQLBuilder.AddValueParameter("ProfilFarbe", Rest.ProfilFarbe)
        SQLBuilder.AddValueParameter("Laenge", Rest.Laenge)
        SQLBuilder.AddValueParameter("VerplantLos", Rest.VerplantLos)
        SQLBuilder.AddValueParameter("VerplantStabNr", Rest.VerplantStabNr)
        SQLBuilder.AddValueParameter("Benutzt", Rest.Benutzt)

        cmd = New OleDbCommand(SQLBuilder.GetInsertString("ResteverwaltungSYRINEX"), conn)

        cmd.Parameters.AddRange(SQLBuilder.Parameters)
        cmd.ExecuteNonQuery()
        cmd.Dispose()
        SQLBuilder.Clear()

        ' @@Identity reports the last identity generated on this connection, so it has to run
        ' right after the insert on the same open connection.
        strSQL = "SELECT @@Identity"

        cmd = New OleDbCommand(strSQL, conn)
        dr = cmd.ExecuteReader()

        If dr.Read Then
            NewId = dr.GetInt32(0)
        End If
        dr.Close()
        cmd.Dispose()

        Return NewId

    End Function

    ''' <summary>
    ''' Gibt eine Liste aller noch vorhandenen Reste für das angegebene Profil, Farbe wieder
    ''' </summary>
    ''' <param name="Profilname"></param>
    ''' <param name="ProfilFarbe"></param>
    ''' <param name="IncludeVerplant">gibt an ob auch die Reste, die bereits verplant sind, zurückgegeben werden sollen.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetReste(ByVal Profilname As String, ByVal ProfilFarbe As String, ByVal IncludeVerplant As Boolean) As List(Of CLS_Rest)
        Dim conn As OleDbConnection

        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Settings.Path_Prog)
        conn = New OleDbConnection(ConnStr)

        conn.Open()
        Try
            Dim Reste As List(Of CLS_Rest) = GetReste(conn, Profilname, ProfilFarbe, IncludeVerplant)

            Return Reste
        Finally
            conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Chooses one of three filters. An empty Profilname ignores colour and ShowVerpant and returns
    ''' every unused piece of every profile. With a profile, ShowVerpant True also returns planned
    ''' pieces, while False returns only pieces with no lot and bar number 0. Unused always means
    ''' Benutzt is empty or Null.
    ''' </summary>
    Public Shared Function GetReste(ByVal Conn As OleDbConnection, ByVal Profilname As String, ByVal ProfilFarbe As String, ByVal ShowVerpant As Boolean) As List(Of CLS_Rest)
        Dim Reste As New List(Of CLS_Rest)
        Dim strSQL As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader


        strSQL = "SELECT *"
        strSQL = strSQL & " FROM ResteverwaltungSYRINEX"
        If String.IsNullOrEmpty(Profilname) Then
            'Alle Reste die unbenutzt sind
            strSQL = strSQL & String.Format(" WHERE ((((Benutzt)="""") Or ((Benutzt) Is Null)))")
        Else
            If ShowVerpant Then
                'Voll differenzierung
                strSQL = strSQL & " WHERE (((ProfilName)=?) AND ((ProfilFarbe)=?) AND (((Benutzt)="""") Or ((Benutzt) Is Null)))"
            Else
                'Nur freie (unverplante und unbenutzte Reste anzeigen)
                strSQL = strSQL & " WHERE (((ProfilName)=?) AND ((ProfilFarbe)=?) AND (((VerplantLos)="""") OR ((VerplantLos) Is Null)) AND ((VerplantStabNr)=0) AND (((Benutzt)="""") Or ((Benutzt) Is Null)))"
            End If
        End If
        ' Sorting by ID returns the pieces in ascending ID order, whichever filter was chosen.
        strSQL += " ORDER BY ID;"

        cmd = New OleDbCommand(strSQL, Conn)
        ' OleDb binds these by position, so ProfilName must be added before ProfilFarbe to match
        ' the two placeholders. A Nothing colour becomes "" and so matches only stored empty
        ' colours, not Null.
        If Not String.IsNullOrEmpty(Profilname) Then
            cmd.Parameters.AddWithValue("@ProfilName", Profilname)
            cmd.Parameters.AddWithValue("@ProfilFarbe", If(ProfilFarbe, ""))
        End If

        ' One CLS_Rest is built per row; no match gives an empty list, never Nothing.
        dr = cmd.ExecuteReader()
        While dr.Read
            Reste.Add(New CLS_Rest(dr))
        End While
        dr.Close()

        Return Reste
    End Function

    ''' <summary>
    ''' Gibt den Rest mit der angegebenen ID zurück. Wenn der Rest nicht gefunden wurde, wird Null zurückgegeben
    ''' </summary>
    ''' <param name="ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRest(ID As Integer) As CLS_Rest
        Dim conn As OleDbConnection

        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Settings.Path_Prog)
        conn = New OleDbConnection(ConnStr)

        conn.Open()
        Try
            Dim Rest As CLS_Rest = GetRest(conn, ID)

            Return Rest
        Finally
            conn.Close()
        End Try
    End Function


    ''' <summary>
    ''' Gibt den Rest mit der angegebenen ID zurück. Wenn der Rest nicht gefunden wurde, wird Null zurückgegeben
    ''' </summary>
    ''' <param name="Conn"></param>
    ''' <param name="ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRest(ByVal Conn As OleDbConnection, ByVal ID As Integer) As CLS_Rest
        ' Stays Nothing when no row has the given ID, which is what the callers receive in that
        ' case.
        Dim Rest As CLS_Rest = Nothing
        Dim strSQL As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        strSQL = "SELECT *"
        strSQL = strSQL & " FROM ResteverwaltungSYRINEX"
        ' The ID is an Integer, so it is formatted straight into the statement as a number instead
        ' of being passed as a parameter.
        strSQL = strSQL & String.Format(" WHERE (((ID)={0}));", ID)

        cmd = New OleDbCommand(strSQL, Conn)

        dr = cmd.ExecuteReader()
        If dr.Read Then
            Rest = New CLS_Rest(dr)
        End If
        dr.Close()
        Return Rest
    End Function

    ''' <summary>
    ''' Gibt eine Liste aller Farben für das angegebene Profil wieder
    ''' </summary>
    ''' <param name="ProfilName">Profilname</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFarben(ProfilName As String) As List(Of String)
        Dim conn As OleDbConnection
        Dim dr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim Farben As New List(Of String)

        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Settings.Path_Prog)
        conn = New OleDbConnection(ConnStr)

        conn.Open()
        Try

            Dim strSQL As String
            strSQL = "SELECT ProfilFarbe"
            strSQL = strSQL & " FROM ResteverwaltungSYRINEX"
            strSQL = strSQL & " WHERE (((ResteverwaltungSYRINEX.ProfilName)=?));"

            cmd = New OleDbCommand(strSQL, conn)
            ' A Nothing profile name is sent as "" and so matches only rows whose stored name is
            ' empty.
            cmd.Parameters.AddWithValue("@ProfilName", If(ProfilName, ""))

            dr = cmd.ExecuteReader()
            While dr.Read
                Dim s As String = ""
                FormatedDataReader(dr, "ProfilFarbe", s)
                ' The list check keeps each colour once even though the query returns one row per
                ' piece.
                If Not Farben.Contains(s) Then
                    Farben.Add(s)
                End If

            End While

            dr.Close()
            cmd.Dispose()
        Finally
            conn.Close()
        End Try

        ' Sorting happens after the connection is closed, so the caller always gets the colours in
        ' alphabetical order.
        Farben.Sort()

        Return Farben
    End Function


    Public Sub Update()
        Dim conn As OleDbConnection

        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Settings.Path_Prog)
        conn = New OleDbConnection(ConnStr)

        conn.Open()
        Try
            Update(conn)
        Finally
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes all six data columns back to the row whose ID equals _ID. A piece built in code still
    ''' has ID 0 and so updates only a row with that ID, if one exists.
    ''' </summary>
    Public Sub Update(Conn As OleDbConnection)
        Dim cmd As OleDbCommand

        Dim SQLBuilder As New CLS_SQLStringBuilder

        SQLBuilder.AddValueParameter("ProfilName", _ProfilName)
        SQLBuilder.AddValueParameter("ProfilFarbe", _ProfilFarbe)
        SQLBuilder.AddValueParameter("Laenge", _Laenge)
        SQLBuilder.AddValueParameter("VerplantLos", _VerplantLos)
        SQLBuilder.AddValueParameter("VerplantStabNr", _VerplantStabNr)
        SQLBuilder.AddValueParameter("Benutzt", _Benutzt)


        SQLBuilder.AddWhereParameter("ID", _ID)

        cmd = New OleDbCommand(SQLBuilder.GetUpdateString("ResteverwaltungSYRINEX"), Conn)

        cmd.Parameters.AddRange(SQLBuilder.Parameters)
        cmd.ExecuteNonQuery()
        cmd.Dispose()
        SQLBuilder.Clear()


        cmd.Dispose()

    End Sub

    ''' <summary>
    ''' Löscht die Reste mit den angegebenen Ids. Zusätzlich werden alle Reste gelöscht, deren Benutzt nicht leer ist...
    ''' </summary>
    ''' <param name="ResteIds">IDs der Reste, die Gelöscht werden sollen</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteReste(ResteIds As List(Of Integer))
        Dim conn As OleDbConnection

        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Settings.Path_Prog)
        conn = New OleDbConnection(ConnStr)

        conn.Open()
        Try
            DeleteReste(conn, ResteIds)
        Finally
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' An empty list deletes only used pieces. Otherwise the IDs are joined with OR and the used
    ''' pieces are added. Example: IDs 4 and 7 give WHERE (((ID)=4) OR ((ID)=7) OR
    ''' ((Benutzt)&lt;&gt;"")). Rows with Null in Benutzt do not satisfy &lt;&gt; "" in SQL and
    ''' stay.
    ''' </summary>
    Public Shared Sub DeleteReste(conn As OleDbConnection, ResteIds As List(Of Integer))
        Dim cmd As OleDbCommand
        Dim SQL As String

        If ResteIds.Count = 0 Then
            SQL = "Delete FROM ResteverwaltungSYRINEX WHERE (((Benutzt)<>""""));"
        Else
            SQL = "Delete FROM ResteverwaltungSYRINEX WHERE ("

            For i As Integer = 0 To ResteIds.Count - 1
                SQL += String.Format("((ID)={0})", ResteIds(i))
                If i < ResteIds.Count - 1 Then
                    SQL += " OR "
                End If
            Next
            SQL += " OR ((Benutzt)<>""""));"

        End If

        cmd = New OleDbCommand(SQL, conn)
        cmd.ExecuteNonQuery()
    End Sub


    Public Shared Sub ChangeVerplanung(ResteID As Integer, Losname As String, StabNr As Integer)
        Dim conn As OleDbConnection

        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Settings.Path_Prog)
        conn = New OleDbConnection(ConnStr)

        conn.Open()
        Try
            ChangeVerplanung(conn, ResteID, Losname, StabNr)
        Finally
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Changes only the lot and bar number; passing "" and 0 makes the piece free again under the
    ''' planned rule that ToDataGridView and GetReste use.
    ''' </summary>
    Public Shared Sub ChangeVerplanung(conn As OleDbConnection, ResteID As Integer, Losname As String, StabNr As Integer)

        Dim cmd As OleDbCommand

        Dim SQLBuilder As New CLS_SQLStringBuilder
        SQLBuilder.AddValueParameter("VerplantLos", Losname)
        SQLBuilder.AddValueParameter("VerplantStabNr", StabNr)
        SQLBuilder.AddWhereParameter("ID", ResteID)

        cmd = New OleDbCommand(SQLBuilder.GetUpdateString("ResteverwaltungSYRINEX"), conn)

        cmd.Parameters.AddRange(SQLBuilder.Parameters)
        cmd.ExecuteNonQuery()
        cmd.Dispose()
        SQLBuilder.Clear()

        cmd.Dispose()

    End Sub


    Public Shared Sub SetRestBenutzt(ResteID As Integer)
        Dim conn As OleDbConnection

        Dim ConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Settings.Path_Prog)
        conn = New OleDbConnection(ConnStr)

        conn.Open()
        Try
            SetRestBenutzt(conn, ResteID)
        Finally
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Stores the current time as text in Benutzt. Any text counts as used, so the piece drops out
    ''' of every GetReste result and is removed by the next DeleteReste call.
    ''' </summary>
    Public Shared Sub SetRestBenutzt(conn As OleDbConnection, ResteID As Integer)

        Dim cmd As OleDbCommand

        Dim SQLBuilder As New CLS_SQLStringBuilder
        SQLBuilder.AddValueParameter("Benutzt", Now.ToString)
        SQLBuilder.AddWhereParameter("ID", ResteID)

        cmd = New OleDbCommand(SQLBuilder.GetUpdateString("ResteverwaltungSYRINEX"), conn)

        cmd.Parameters.AddRange(SQLBuilder.Parameters)
        cmd.ExecuteNonQuery()
        cmd.Dispose()
        SQLBuilder.Clear()

        cmd.Dispose()
    End Sub



    ''' <summary>
    ''' Wandelt einen Restposten in einen Stab um...
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function toStab(Prototype As CLS_Stabdaten) As CLS_Stabdaten
        ' The bar comes from the prototype's CloneOnlyStab. Its raw length is replaced by the
        ' piece length, and ResteID links it back to this row.
        Dim Stab As CLS_Stabdaten

        Stab = Prototype.CloneOnlyStab
        Stab.Rohlaenge = _Laenge
        Stab.ResteID = _ID

        Return Stab
    End Function
End Class
