' Holds the Access SQL text used for production data, plus helpers that store a query in the
' database, splice in a new filter and remove empty records. The queries join LosNamen, StabDaten
' and TeileDaten on LosName and StabNr, using Jet functions such as First and Format(…, "Short
' Date"). setQuery saves a named query through DAO and hands back the stored text. getSql puts a
' caller's WHERE clause in front of a query's GROUP BY/ORDER BY tail. deleteLeereDatensaetze works
' on the shared conn OleDb connection, removing Stäbe without parts and then Lose without Stäbe.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports ProjNetMain.mod_Sql
Imports projNetProd.modNetProd

Module modQuery

#Region "Query"

  ''' <summary>
  ''' Lists each Stab that has at least one part in TeileDaten, once per Stab through GROUP BY,
  ''' keeping only those with neither Freigabe nor Fertig set. Freigabe and Fertig appear in the
  ''' GROUP BY so that HAVING may test them.
  ''' </summary>
  Friend Const ReorderJobQueryOrg As String = "SELECT StabDaten.LosName, " & _
                                           "StabDaten.StabNr, " & _
                                           "StabDaten.Bezeichnung, " & _
                                           "StabDaten.ProfilName, " & _
                                           "StabDaten.Farbe, " & _
                                           "StabDaten.Rohlaenge " & _
                                           "FROM StabDaten " & _
                                           "INNER JOIN TeileDaten " & _
                                           "ON (StabDaten.StabNr = TeileDaten.StabNr) " & _
                                           "AND (StabDaten.LosName = TeileDaten.LosName) " & _
                                           "GROUP BY StabDaten.LosName, " & _
                                           "StabDaten.StabNr, " & _
                                           "StabDaten.Bezeichnung, " & _
                                           "StabDaten.ProfilName, " & _
                                           "StabDaten.Farbe, " & _
                                           "StabDaten.Rohlaenge, " & _
                                           "StabDaten.Freigabe, " & _
                                           "StabDaten.Fertig " & _
                                           "HAVING (((StabDaten.Freigabe) Is Null) " & _
                                           "AND ((StabDaten.Fertig) Is Null)) " & _
                                           "ORDER BY StabDaten.LosName, " & _
                                           "StabDaten.ProfilName, " & _
                                           "StabDaten.Farbe, " & _
                                           "StabDaten.Rohlaenge"

  ''' <summary>
  ''' Every part row with its Los and Stab, neither filtered nor ordered. getSql cuts the trailing
  ''' semicolon before it inserts a WHERE clause.
  ''' </summary>
  Friend nachfertigungsliste As String = "SELECT LosNamen.LosName, StabDaten.StabNr, TeileDaten.TeileNr, StabDaten.Bezeichnung, StabDaten.ProfilName, StabDaten.Farbe " & _
                                                        "FROM (LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName) INNER JOIN TeileDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName);"

  ''' <summary>
  ''' Parts of Stäbe that are released but neither cancelled nor finished, ordered by StabDaten.ID
  ''' and then TeileNr. Passed through getSql, this WHERE is replaced by the caller's and the ORDER
  ''' BY is kept.
  ''' </summary>
  Friend EditProdDaten As String = "SELECT LosNamen.LosName, StabDaten.StabNr, TeileDaten.TeileNr, StabDaten.Bezeichnung, " & _
                                              "StabDaten.Rohlaenge, StabDaten.ProfilName, StabDaten.Farbe, TeileDaten.TeileLaenge, " & _
                                              "TeileDaten.AnGehrung, TeileDaten.AbGehrung " & _
                                              "FROM (LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName) " & _
                                              "INNER JOIN TeileDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName) " & _
                                              "WHERE (((StabDaten.Freigabe) Is Not Null) " & _
                                              "AND ((StabDaten.Stornierung) Is Null) " & _
                                              "AND ((StabDaten.Fertig) Is Null)) " & _
                                              "ORDER BY StabDaten.ID, TeileDaten.TeileNr"

  ''' <summary>
  ''' Same text as the constant ReorderJobQueryOrg, but as a variable it can be passed ByRef to
  ''' setQuery, which may overwrite it with the text stored in the database.
  ''' </summary>
  Friend ReorderJobQuery As String = "SELECT StabDaten.LosName, " & _
                                          "StabDaten.StabNr, " & _
                                          "StabDaten.Bezeichnung, " & _
                                          "StabDaten.ProfilName, " & _
                                          "StabDaten.Farbe, " & _
                                          "StabDaten.Rohlaenge " & _
                                          "FROM StabDaten " & _
                                          "INNER JOIN TeileDaten " & _
                                          "ON (StabDaten.StabNr = TeileDaten.StabNr) " & _
                                          "AND (StabDaten.LosName = TeileDaten.LosName) " & _
                                          "GROUP BY StabDaten.LosName, " & _
                                          "StabDaten.StabNr, " & _
                                          "StabDaten.Bezeichnung, " & _
                                          "StabDaten.ProfilName, " & _
                                          "StabDaten.Farbe, " & _
                                          "StabDaten.Rohlaenge, " & _
                                          "StabDaten.Freigabe, " & _
                                          "StabDaten.Fertig " & _
                                          "HAVING (((StabDaten.Freigabe) Is Null) " & _
                                          "AND ((StabDaten.Fertig) Is Null)) " & _
                                          "ORDER BY StabDaten.LosName, " & _
                                          "StabDaten.ProfilName, " & _
                                          "StabDaten.Farbe, " & _
                                          "StabDaten.Rohlaenge"

  ''' <summary>
  ''' One row per Los and per distinct combination of the four formatted dates, so a Los whose Stäbe
  ''' carry different dates appears several times. First picks one StabNr of the group and Count
  ''' gives the number of Stäbe. The GROUP BY repeats the same Format expressions, so times of day
  ''' are ignored. HAVING keeps groups whose formatted Fertig is the empty string.
  ''' </summary>
  Friend FreigabeLos As String = "SELECT StabDaten.LosName, " & _
          "First(StabDaten.StabNr) as StabNr, " & _
          "Count(StabDaten.StabNr) AS Stäbe, " & _
          "Format([StabDaten].[Freigabe],""Short Date"") as Freigabe, " & _
          "Format([StabDaten].[Stornierung],""Short Date"") as Stornierung, " & _
          "Format([StabDaten].[Fertig],""Short Date"") as Fertig, " & _
          "Format([LosNamen].[LadeDatum],""Short Date"") as LadeDatum " & _
          "FROM LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName " & _
          "GROUP BY Stabdaten.LosName, " & _
          "Format([LosNamen].[LadeDatum],""Short Date""), " & _
          "Format([StabDaten].[Freigabe],""Short Date""), " & _
          "Format([StabDaten].[Stornierung],""Short Date""), " & _
          "Format([StabDaten].[Fertig],""Short Date"") " & _
          "HAVING (Format([StabDaten].[Fertig],""Short Date"")='') " & _
          "Order By  Format([LosNamen].[LadeDatum],""Short Date""), " & _
          " StabDaten.LosName, First(StabDaten.StabNr)"

  ''' <summary>
  ''' FreigabeLos without the HAVING, so groups with a Fertig date are listed too.
  ''' </summary>
  Friend FreigabeAllLos As String = "SELECT StabDaten.LosName, " & _
          "First(StabDaten.StabNr) as StabNr, " & _
          "Count(StabDaten.StabNr) AS Stäbe, " & _
          "Format([StabDaten].[Freigabe],""Short Date"") as Freigabe, " & _
          "Format([StabDaten].[Stornierung],""Short Date"") as Stornierung, " & _
          "Format([StabDaten].[Fertig],""Short Date"") as Fertig, " & _
          "Format([LosNamen].[LadeDatum],""Short Date"") as LadeDatum " & _
          "FROM LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName " & _
          "GROUP BY Stabdaten.LosName, " & _
          "Format([LosNamen].[LadeDatum],""Short Date""), " & _
          "Format([StabDaten].[Freigabe],""Short Date""), " & _
          "Format([StabDaten].[Stornierung],""Short Date""), " & _
          "Format([StabDaten].[Fertig],""Short Date"") " & _
          "Order By  Format([LosNamen].[LadeDatum],""Short Date""), " & _
          " StabDaten.LosName, First(StabDaten.StabNr)"

  Friend descFreigabe As String = ""
  Friend colDescFreigabe As Collection = New Collection

  ''' <summary>
  ''' Like FreigabeLos, but also grouped by ProfilName and Farbe, giving one row per Los, profile,
  ''' colour and date combination.
  ''' </summary>
  Friend FreigabeProfil As String = "SELECT StabDaten.LosName, " & _
          "StabDaten.ProfilName, " & _
          "StabDaten.Farbe, " & _
          "First(StabDaten.StabNr) as StabNr, " & _
          "Count(StabDaten.StabNr) AS Stäbe, " & _
          "Format([StabDaten].[Freigabe],""Short Date"") AS Freigabe, " & _
          "Format([StabDaten].[Stornierung],""Short Date"") AS Stornierung, " & _
          "Format([StabDaten].[Fertig],""Short Date"") AS Fertig, " & _
          "Format([LosNamen].[LadeDatum],""Short Date"") AS LadeDatum  " & _
          "FROM LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName " & _
          "GROUP BY Stabdaten.LosName, " & _
          "Format([LosNamen].[LadeDatum],""Short Date""), " & _
          "Format([StabDaten].[Freigabe],""Short Date""), " & _
          "Format([StabDaten].[Stornierung],""Short Date""), " & _
          "Format([StabDaten].[Fertig],""Short Date""), " & _
          "StabDaten.ProfilName, " & _
          "StabDaten.Farbe " & _
          "HAVING (Format([StabDaten].[Fertig],""Short Date"")='') " & _
          "Order By  Format([LosNamen].[LadeDatum],""Short Date""), " & _
          "StabDaten.LosName, " & _
          "StabDaten.ProfilName, " & _
          "StabDaten.Farbe, " & _
           "First(StabDaten.StabNr) " & _
           ""
  ''' <summary>
  ''' FreigabeProfil without the Fertig filter.
  ''' </summary>
  Friend FreigabeAllProfil As String = "SELECT StabDaten.LosName, " & _
          "StabDaten.ProfilName, " & _
          "StabDaten.Farbe, " & _
          "First(StabDaten.StabNr) as StabNr, " & _
          "Count(StabDaten.StabNr) AS Stäbe, " & _
          "Format([StabDaten].[Freigabe],""Short Date"") AS Freigabe, " & _
          "Format([StabDaten].[Stornierung],""Short Date"") AS Stornierung, " & _
          "Format([StabDaten].[Fertig],""Short Date"") AS Fertig, " & _
          "Format([LosNamen].[LadeDatum],""Short Date"") AS LadeDatum  " & _
          "FROM LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName " & _
          "GROUP BY Stabdaten.LosName, " & _
          "Format([LosNamen].[LadeDatum],""Short Date""), " & _
          "Format([StabDaten].[Freigabe],""Short Date""), " & _
          "Format([StabDaten].[Stornierung],""Short Date""), " & _
          "Format([StabDaten].[Fertig],""Short Date""), " & _
          "StabDaten.ProfilName, " & _
          "StabDaten.Farbe " & _
          "Order By  Format([LosNamen].[LadeDatum],""Short Date""), " & _
          "StabDaten.LosName, " & _
          "StabDaten.ProfilName, " & _
          "StabDaten.Farbe, " & _
           "First(StabDaten.StabNr) " & _
           ""

  ''' <summary>
  ''' Groups on every selected column, so it yields one row per distinct Stab record with raw,
  ''' unformatted dates. That is why HAVING tests Fertig for Null here.
  ''' </summary>
  Friend FreigabeStab As String = "SELECT StabDaten.LosName, " & _
          "StabDaten.ProfilName, " & _
          "StabDaten.Farbe, " & _
          "StabDaten.StabNr, " & _
          " " & _
          "StabDaten.Freigabe, " & _
          "StabDaten.Stornierung, " & _
          "StabDaten.Fertig, " & _
          "LosNamen.LadeDatum  " & _
          "FROM LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName " & _
          "GROUP BY Stabdaten.LosName, " & _
          "LosNamen.LadeDatum, " & _
          "StabDaten.Freigabe, " & _
          "StabDaten.Stornierung, " & _
          "StabDaten.Fertig, " & _
          "StabDaten.ProfilName, " & _
          "StabDaten.Farbe, " & _
          "StabDaten.StabNr " & _
          "HAVING (StabDaten.Fertig is Null) " & _
          "Order By LosNamen.LadeDatum, " & _
          "StabDaten.LosName, " & _
          "StabDaten.StabNr"

  ''' <summary>
  ''' FreigabeStab without the Fertig filter.
  ''' </summary>
  Friend FreigabeAllStab As String = "SELECT StabDaten.LosName, " & _
          "StabDaten.ProfilName, " & _
          "StabDaten.Farbe, " & _
          "StabDaten.StabNr, " & _
          " " & _
          "StabDaten.Freigabe, " & _
          "StabDaten.Stornierung, " & _
          "StabDaten.Fertig, " & _
          "LosNamen.LadeDatum  " & _
          "FROM LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName " & _
          "GROUP BY Stabdaten.LosName, " & _
          "LosNamen.LadeDatum, " & _
          "StabDaten.Freigabe, " & _
          "StabDaten.Stornierung, " & _
          "StabDaten.Fertig, " & _
          "StabDaten.ProfilName, " & _
          "StabDaten.Farbe, " & _
          "StabDaten.StabNr " & _
          "Order By LosNamen.LadeDatum, " & _
          "StabDaten.LosName, " & _
          "StabDaten.StabNr"

#End Region
#Region "neue Query anlegen"

  ''' <summary>
  ''' Stores a query named query in the database file dbName through DAO. A missing query is created
  ''' from sql; an existing one is deleted and recreated only when replace is True. For an existing
  ''' query, sql and desc are then overwritten with the stored text and its Description, so without
  ''' replace the database's version wins over the caller's text.
  ''' </summary>
  Friend Sub setQuery(ByVal dbName As String, ByVal query As String, ByRef sql As String, Optional ByRef desc As String = "", Optional ByVal replace As Boolean = False)
    ' Errors are resumed, and each later check reads Err.Number right after clearing it.
    On Error Resume Next
    Dim con As DAO.DBEngine
    con = New DAO.DBEngine
    If con Is Nothing Then Exit Sub
    Err.Clear()
    Dim DB As DAO.Database = con.OpenDatabase(dbName)
    Dim qd As DAO.QueryDef
    Dim sqlOrg As String = ""
    ' Cleared first, so desc stays empty on every path unless a Description is read.
    desc = ""
    Err.Clear()
    ' Looking up a missing name in QueryDefs raises an error, which the test below treats as not
    ' found.
    qd = DB.QueryDefs(query)
    If Err.Number Then
      'Query exisitiert nicht
      On Error GoTo fehler1
      ' If creating fails, fehler1 closes the database. On success, sql keeps the caller's text
      ' and desc stays empty.
      qd = DB.CreateQueryDef(query, sql)
      On Error Resume Next

    Else
      If replace Then
        ' After this, On Error GoTo fehler1 stays active, so a missing Description below jumps to
        ' fehler1, which closes the database and leaves desc empty.
        DB.DeleteQueryDef(query)
        On Error GoTo fehler1
        qd = DB.CreateQueryDef(query, sql)
      End If

      sql = qd.SQL
      Err.Clear()
      ' Description is a user-defined DAO property that exists only once it has been set, so
      ' reading it can raise an error.
      desc = CStr(qd.Properties("Description").Value)
      If Err.Number Then
        desc = ""
        Err.Clear()
      End If
    End If
    DB.Close()
    qd = Nothing
    Exit Sub
fehler1:
    On Error Resume Next
    DB.Close()
    qd = Nothing
  End Sub

  ''' <summary>
  ''' Rebuilds query with where as its filter. Text from the first semicolon is cut from both
  ''' strings, any old WHERE condition is dropped, and the GROUP BY/HAVING/ORDER BY tail is kept
  ''' after the new filter. where must carry its own WHERE keyword. Example: 'SELECT * FROM T WHERE
  ''' A=1 ORDER BY B' with 'WHERE C=2' gives 'SELECT * FROM T WHERE C=2 ORDER BY B;'. An empty query
  ''' returns empty.
  ''' </summary>
  Public Function getSql(ByRef query As String, ByRef where As String) As String
    On Error Resume Next
    getSql = query
    Dim sqlStr As String = query
    Dim order As String = ""
    ' where is ByRef, so cutting it here also changes the caller's variable.
    If InStr(where, ";") > 0 Then where = Left(where, InStr(where, ";") - 1)
    Dim where1 As String = " " & where & " "
    If Len(sqlStr) > 0 Then
      If InStr(sqlStr, ";") > 0 Then sqlStr = Left(sqlStr, InStr(sqlStr, ";") - 1)
      Dim part As String = UCase(sqlStr)
      ' UCase keeps the length, so a position found in part also indexes sqlStr. The first WHERE
      ' anywhere in the text counts.
      Dim pos As Short = InStr(part, "WHERE")
      If pos > 0 Then
        ' WHERE occupies pos to pos+4, so taking from pos+6 onward skips it and the following
        ' space, leaving the old condition plus any tail.
        part = Right(sqlStr, Len(sqlStr) - pos - 5)
        sqlStr = Left(sqlStr, pos - 1)

        ' part keeps its original case here, so GROUP or ORDER is searched without regard to case.
        pos = InStr(1, part, "GROUP", CompareMethod.Text)
        If pos = 0 Then pos = InStr(1, part, "ORDER", CompareMethod.Text)
        If pos > 0 Then
          order = Right(part, Len(part) - pos + 1)
          part = Left(part, pos - 1)
        End If

        ' An empty part makes both searches below return 0, so the tail found here is not cut
        ' again. If the old condition had no GROUP or ORDER, order stays empty and the condition
        ' is simply dropped.
        part = ""
      End If

      ' Without a WHERE, part is still the uppercase query. Taking from GROUP keeps HAVING and
      ' ORDER BY, which follow it, and clearing part skips the ORDER search; ReorderJobQuery thus
      ' gets the filter ahead of its GROUP BY.
      pos = InStr(part, "GROUP")
      If pos > 0 Then
        order = Right(sqlStr, Len(sqlStr) - pos + 1)
        sqlStr = Left(sqlStr, pos - 1)
        part = ""
      End If

      'order by suchen
      pos = InStr(part, "ORDER")
      ' Reached only without WHERE and GROUP: 'SELECT * FROM T ORDER BY B' splits into 'SELECT *
      ' FROM T ' and 'ORDER BY B'.
      If pos > 0 Then
        order = Right(sqlStr, Len(sqlStr) - pos + 1)
        sqlStr = Left(sqlStr, pos - 1)
      End If

      'add where and order
      sqlStr = sqlStr.Trim
      order = order.Trim
      ' The result always ends with a semicolon, which a later getSql call on it cuts off again.
      sqlStr = sqlStr & where1 & order & ";"
      getSql = sqlStr

    End If
  End Function


  ''' <summary>
  ''' Runs two passes on the shared conn. First, each Stab in cStab that has no TeileDaten rows is
  ''' deleted from StabDaten. Then each LosNamen entry without StabDaten rows is deleted. The order
  ''' matters: a Los whose last Stab was just removed goes as well.
  ''' </summary>
  Friend Sub deleteLeereDatensaetze(ByVal cStab As clsStabdaten)
    Dim sqlStr As String
    Dim i As Integer
    Dim los As String
    Dim StabNr As Integer = 0
    Dim lostr As String = ""
    Dim conn1 As System.Data.OleDb.OleDbConnection = Nothing
    Dim reader As System.Data.OleDb.OleDbDataReader = Nothing
    Dim reader1 As System.Data.OleDb.OleDbDataReader = Nothing
    Dim command As System.Data.OleDb.OleDbCommand = Nothing

    Try
      ' A connection that is not open is closed first, so that Open starts from a closed state. An
      ' open conn is left as it is.
      If conn.State <> ConnectionState.Open Then conn.Close()
    Catch ex As Exception
    End Try
    Try
      If conn.State <> ConnectionState.Open Then conn.Open()
    Catch ex As Exception
    End Try

    Try
      ' An exception anywhere in this loop ends it, leaving the later entries of cStab unchecked.
      For i = 0 To cStab.Count - 1
        ' Only entries for which item returns True are used, with lostr and StabNr as the key.
        If cStab.item(i, lostr, StabNr) Then
          ' OleDb parameters are positional, so ? takes the first added parameter whatever its
          ' name. StabNr is an Integer and is concatenated as a number. If(lostr, "") passes an
          ' empty string when lostr is Nothing.
          sqlStr = "SELECT * from TeileDaten where LosName=? and StabNr=" & StabNr
          command = New System.Data.OleDb.OleDbCommand(sqlStr, conn)
          command.Parameters.AddWithValue("@LosName", If(lostr, ""))
          ' Each branch closes the reader before another command runs on the same connection.
          reader = command.ExecuteReader
          If reader.HasRows Then
            'mit Datensatz Löschen aufhören
            reader.Close()
          Else
            'ohne rows=>leeren Datensatz aus Stabdaten löschen
            reader.Close()
            sqlStr = "Delete * from StabDaten where LosName=? and StabNr=" & StabNr
            command = New System.Data.OleDb.OleDbCommand(sqlStr, conn)
            command.Parameters.AddWithValue("@LosName", If(lostr, ""))
            command.ExecuteNonQuery()
          End If

        End If
      Next
    Catch ex As Exception
    End Try

    Try
      'jetzt alle Losbezeichnungen ohne Inhalt Löschen
      'Beim kopieren von Data kann es leere Datensätze geben.
      sqlStr = "SELECT * from LosNamen"
      command = New System.Data.OleDb.OleDbCommand(sqlStr, conn)
      ' This reader over LosNamen stays open while reader1 and the delete commands run inside the
      ' loop.
      reader = command.ExecuteReader
      If reader.HasRows Then
        While reader.Read = True
          Try
            los = reader("LosName").ToString
          Catch ex As Exception
            los = ""
          End Try
          Try
            ' Empty or unreadable names are skipped rather than used as a filter.
            If los <> "" Then
              sqlStr = "SELECT * from StabDaten where LosName=?"
              command = New System.Data.OleDb.OleDbCommand(sqlStr, conn)
              command.Parameters.AddWithValue("@LosName", los)
              reader1 = command.ExecuteReader
              If reader1.HasRows = False Then
                sqlStr = "Delete * from LosNamen where LosName=?"
                command = New System.Data.OleDb.OleDbCommand(sqlStr, conn)
                command.Parameters.AddWithValue("@LosName", los)
                command.ExecuteNonQuery()
              End If
              reader1.Close()
            End If
          Catch ex As Exception
            ' reader1 is closed on failure too, so the next Los can open a new one. A failure for
            ' one Los does not stop the rest.
            Try
              reader1.Close()
            Catch
            End Try
          End Try
        End While
      End If
    Catch ex As Exception
    End Try
    ' The outer reader is closed even if the pass above failed.
    Try : reader.Close() : Catch : End Try
    Try
      ' Same reset as at the start, leaving conn open on return when it can be opened.
      If conn.State <> ConnectionState.Open Then conn.Close()
    Catch ex As Exception
    End Try
    Try
      If conn.State <> ConnectionState.Open Then conn.Open()
    Catch ex As Exception
    End Try
  End Sub


#End Region

End Module
