' Reads and rewrites bar rows (the Stabdaten table) and their pieces (Teiledaten) in an OleDb
' production database, building all SQL by string concatenation with an optional table-name
' prefix. set_BarCutLengths is reached through SetBarCutLengths or SetBarDisplaydata. It loads the
' listed bars' pieces, works out each piece's cut distance and running length, and keeps these,
' with loc_MaxStabNr, loc_MinBarLength and loc_MaxBarLength, in shared fields. SetBarLength then
' uses those fields to write a new raw length for the first listed bar, moving pieces between the
' listed bars or onto a new one, and resets loc_MaxStabNr to 0 after a run without exception, so
' each SetBarLength call needs a fresh SetBarCutLengths first. Other public methods move dragged
' bar blocks by rewriting ID columns, and query minimum lengths, block ranges and the next free
' bar number.
Imports System.Data.OleDb
Public Class clsBardata

  ''' <summary>
  ''' Per-piece data built by set_BarCutLengths and stored in loc_DicPieceInfo under TeileNr;
  ''' SetSingleBarLength and SetMultiBarLength read it to decide which bar each piece goes on.
  ''' </summary>
  Structure pieceInfo
    Dim StabNr As Long
    Dim Stablaenge As Double
    Dim TeileNr As Long
    Dim Teilelaenge As Double
    ''' <summary>
    ''' Cut distance charged for this piece: the profile's CutDistance, or the saw-correction
    ''' formula's result when one matches the previous piece's off-cut angle and this piece's on-cut
    ''' angle.
    ''' </summary>
    Dim CutDist As Double
    ''' <summary>
    ''' Running total of Teilelaenge plus CutDist over this piece and every earlier one in read
    ''' order, i.e. the bar length needed to hold them all. Example: two 1000 pieces with cut
    ''' distance 4 give 1004 and 2008.
    ''' </summary>
    Dim MinStab As Double
  End Structure

  ''' <summary>
  ''' Display text: the caption from SetCaption followed by TextMinBarList, assembled by
  ''' SetBarDisplaydata.
  ''' </summary>
  Public TextInfo As String
  ''' <summary>
  ''' One line per piece with its length and the running length, rebuilt by each set_BarCutLengths
  ''' run; running lengths above loc_MaxBarLength get a trailing ' !!'.
  ''' </summary>
  Public TextMinBarList As String
  Dim loc_appPath As String
  Dim loc_prodDBPath As String
  ''' <summary>
  ''' Prefix put in front of the Stabdaten and Teiledaten table names in the SQL of SetBarLength;
  ''' empty means the plain tables.
  ''' </summary>
  Dim loc_TabName As String
  Dim loc_LosName As String
  ''' <summary>
  ''' Bar numbers being worked on; element 0 is the bar whose length SetBarLength writes, and
  ''' SetMultiBarLength may append a newly created bar number.
  ''' </summary>
  Dim loc_Staebe() As Long
  Dim loc_ProfData As clsProfildata
  Dim loc_Farbe As String
  ''' <summary>
  ''' Together with loc_DataSetList and loc_DataAdapter, names a caller's table that checkDBGetOver
  ''' clears and refills after a length write has been read back.
  ''' </summary>
  Dim loc_DataSet As DataSet
  Dim loc_DataSetList As String
  ''' <summary>
  ''' Keyed by TeileNr; replaced by each set_BarCutLengths run and Nothing before the first one.
  ''' </summary>
  Dim loc_DicPieceInfo As Dictionary(Of Long, pieceInfo)
  Dim loc_DataAdapter As OleDbDataAdapter
  Dim loc_Caption As String
  Dim loc_MinBars As String
  ''' <summary>
  ''' Next free bar number (the highest StabNr of the LosName plus one), set by set_BarCutLengths;
  ''' it numbers any bar created by a split, and a value of 0 makes SetSingleBarLength and
  ''' SetMultiBarLength do nothing.
  ''' </summary>
  Dim loc_MaxStabNr As Integer
  ''' <summary>
  ''' Total running length of all pieces of the listed bars, i.e. the last MinStab; a requested
  ''' length at or above it means every piece fits on the first bar.
  ''' </summary>
  Dim loc_MinBarLength As Double
  ''' <summary>
  ''' The larger of the profile's Normbar and the first bar's stored Rohlaenge; shown in the caption
  ''' and used to flag overlong running lengths.
  ''' </summary>
  Dim loc_MaxBarLength As Double
  Dim loc_WithOpti As Boolean
  ''' <summary>
  ''' Variable context for saw-correction formulas; set_BarCutLengths resets it per run and carries
  ''' the previous piece's off-cut values (arcAb, arcAbID, khAb) into the next piece's evaluation.
  ''' </summary>
  Dim fIp_Context As New F_IP.Context(Nothing)
  Dim fIp_Calculator As F_IP.Expression

  ''' <summary>
  ''' Profile-only setup: profile data is loaded, but the production database path stays empty, so
  ''' the parameterless SetBarCutLengths and SetBarDisplaydata return False.
  ''' </summary>
  Public Sub New(ByVal appPath As String,
                 ByVal profilName As String,
                 ByVal firstCut As Double,
                 ByVal cutDist As Double,
                 Optional ByVal withOpti As Boolean = False)
    Try
      loc_ProfData = New clsProfildata
      loc_ProfData.LoadDataFromDB(appPath, profilName, firstCut, cutDist)

      loc_Farbe = ""
      loc_appPath = appPath
      loc_prodDBPath = ""
      loc_LosName = ""
      loc_TabName = ""
      loc_DataSet = Nothing
      loc_DataSetList = ""
      loc_WithOpti = withOpti
      loc_Staebe = Nothing
      loc_DicPieceInfo = Nothing

    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Sets up database access without loading profile data and without bars or a LosName;
  ''' GetLosBlock and MoveDragedBar need only the stored path and their own arguments, so they work
  ''' from this setup.
  ''' </summary>
  Public Sub New(ByVal appPath As String, ByVal prodDBPath As String,
                 ByVal profilName As String)
    Try
      loc_ProfData = New clsProfildata
      loc_Farbe = ""
      loc_appPath = appPath
      loc_prodDBPath = prodDBPath
      loc_LosName = ""
      loc_TabName = ""
      loc_DataSet = Nothing
      loc_DataSetList = ""
      loc_WithOpti = False
      loc_Staebe = Nothing
      loc_DicPieceInfo = Nothing

      loc_DataAdapter = Nothing

    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Full setup for cutting-length work: profile data is loaded with firstCut and cutDist, and the
  ''' LosName, colour, bar numbers and table prefix are kept for later calls. ds, dsL and
  ''' dataAdapter are only used by checkDBGetOver to refill a displayed table after a write.
  ''' </summary>
  Public Sub New(ByVal appPath As String,
                 ByVal prodDBPath As String,
                 ByVal profilName As String,
                 ByVal farbe As String,
                 ByVal losName As String,
                 ByVal staebe() As Long,
                 ByVal firstCut As Double,
                 ByVal cutDist As Double,
                 Optional ByVal ds As DataSet = Nothing,
                 Optional ByVal dsL As String = "",
                 Optional ByVal tabName As String = "",
                 Optional ByVal withOpti As Boolean = False, Optional ByVal dataAdapter As OleDbDataAdapter = Nothing)
    Try
      loc_ProfData = New clsProfildata
      loc_ProfData.LoadDataFromDB(appPath, profilName, firstCut, cutDist)

      loc_Farbe = farbe
      loc_appPath = appPath
      loc_prodDBPath = prodDBPath
      loc_LosName = losName
      loc_TabName = tabName
      loc_DataSet = ds
      loc_DataSetList = dsL
      loc_WithOpti = withOpti
      ' The array reference is kept; SetMultiBarLength's ReDim Preserve later replaces loc_Staebe
      ' with a new array, so the caller's array stays as passed.
      loc_Staebe = staebe
      loc_DicPieceInfo = Nothing

      loc_DataAdapter = dataAdapter

    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Doubles every single quote so a value can sit inside a '...' SQL literal, e.g. A'1 becomes
  ''' A''1; Nothing is passed back unchanged.
  ''' </summary>
  Private Shared Function SqlText(ByVal value As String) As String
    If value Is Nothing Then Return value
    Return value.Replace("'", "''")
  End Function

  ''' <summary>
  ''' Uses the path, LosName, bars and table prefix given to the constructor.
  ''' </summary>
  Public Function SetBarCutLengths() As Boolean
    Try

      Return set_BarCutLengths(loc_prodDBPath, loc_LosName, loc_Staebe, loc_TabName)

    Catch ex As Exception
      Return False
    End Try
  End Function
  ''' <summary>
  ''' The arguments are not stored. The piece dictionary, loc_MaxStabNr and the length fields are
  ''' computed from them, while SetBarLength afterwards still uses the constructor's LosName, bars
  ''' and path.
  ''' </summary>
  Public Function SetBarCutLengths(ByVal prodDBPath As String,
                                   ByVal losName As String,
                                   ByVal staebe() As Long,
                                   Optional ByVal tabName As String = "") As Boolean

    Try

      Return set_BarCutLengths(prodDBPath, losName, staebe, tabName)

    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Builds the header text from loc_MaxBarLength, so SetBarCutLengths must run first. Example:
  ''' bars {5, 6, 7} and LosName L1 give the line 'headerStr2: 5 - 7 / L1'. With loc_Staebe Nothing
  ''' the indexing throws, the catch takes it and TextInfo keeps its old value.
  ''' </summary>
  Public Sub SetCaption(ByVal headerStr1 As String,
                        ByVal headerStr2 As String,
                        ByVal tblHeaderStr1 As String,
                        ByVal tblHeaderStr2 As String)
    Try
      loc_Caption = headerStr1 & " (Max.: " & loc_MaxBarLength & ")" & vbCrLf & vbCrLf &
                                 headerStr2 & ": " & loc_Staebe(0).ToString
      If loc_Staebe.Count > 1 Then
        loc_Caption &= " - " & loc_Staebe(loc_Staebe.Count - 1).ToString
      End If
      loc_Caption &= " / " & loc_LosName & vbCrLf & vbCrLf
      loc_Caption &= tblHeaderStr1 & "        " & tblHeaderStr2 & vbCrLf
      loc_Caption &= "--------------------------------------------------------------------------------" & vbCrLf
      TextInfo = loc_Caption
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Chooses the one-bar or several-bar routine from the number of listed bars; returns False when
  ''' no bars were given or when the chosen routine returns False.
  ''' </summary>
  Public Function SetBarLength(ByVal inpLen As Double,
                               Optional ByVal bPVCBar As Boolean = True,
                               Optional ByVal restekennung As Integer = 1) As Boolean
    Dim bRet As Boolean = False
    Try
      If Not loc_Staebe Is Nothing Then
        If loc_Staebe.Count = 1 Then
          bRet = SetSingleBarLength(inpLen, bPVCBar, restekennung)
        Else
          bRet = SetMultiBarLength(inpLen, bPVCBar, restekennung)
        End If
      End If
    Catch ex As Exception
    End Try

    Return bRet
  End Function

  ''' <summary>
  ''' Writes inpLen as the first bar's Rohlaenge. If all pieces fit (inpLen at least
  ''' loc_MinBarLength), only the bar row is updated. Otherwise the leading pieces that fit stay,
  ''' and the rest move to a new bar numbered loc_MaxStabNr, placed directly after it by ID. All
  ''' writes run in one ReadCommitted transaction, and the result is then read back through
  ''' checkDBGetOver.
  ''' </summary>
  Private Function SetSingleBarLength(ByVal inpLen As Double,
                                      Optional ByVal bPVCBar As Boolean = True,
                                      Optional ByVal restekennung As Integer = 1) As Boolean
    Dim bRet As Boolean = False
    Try
      If loc_MaxStabNr > 0 Then
        Using conDB As New OleDbConnection
        Dim cMD As New OleDbCommand
        Dim DBTrans As OleDbTransaction
        conDB.ConnectionString = DB_GetConString(loc_prodDBPath, False)
        conDB.Open()
        DBTrans = conDB.BeginTransaction(IsolationLevel.ReadCommitted)

        cMD.Connection = conDB
        cMD.Transaction = DBTrans

        ' Selects the first listed bar of the LosName; the same clause serves the updates and both
        ' SELECTs below.
        Dim strWhere As String = " Where (LosName='" & SqlText(loc_LosName) & "' and StabNr=" & loc_Staebe(0) & ")"
        If inpLen >= loc_MinBarLength Then
          strWhere &= ";"
          ' ToString follows the current culture, so a decimal comma is turned into a point for
          ' SQL, e.g. 6000,5 becomes 6000.5.
          cMD.CommandText = "Update " &
                            loc_TabName & "Stabdaten " &
                            "Set Rohlaenge=" & inpLen.ToString.Replace(",", ".") & strWhere
          cMD.ExecuteNonQuery()
          ' The remnant is what the bar length leaves after all pieces and cut distances: inpLen
          ' 6000 with loc_MinBarLength 5508 stores 492.
          cMD.CommandText = "Update " &
                            loc_TabName & "Stabdaten " &
                            "Set ResteLaenge=" & (inpLen - loc_MinBarLength).ToString.Replace(",", ".") & strWhere
          cMD.ExecuteNonQuery()
          If bPVCBar Then
            ' Each optional column update has its own catch, so a failing statement is skipped and
            ' the remaining updates and the Commit still run.
            Try
              '----------------------------
              '08xx.12 für Kennung toggeln
              cMD.CommandText = "Update " & loc_TabName & "Stabdaten " &
                                "Set ResteKennung=" & restekennung & strWhere
              cMD.ExecuteNonQuery()

            Catch ex As Exception

            End Try
            Try
              cMD.CommandText = "Update " & loc_TabName & "Stabdaten " &
                                "Set ResteTeileNr=0 " & strWhere
              cMD.ExecuteNonQuery()

            Catch ex As Exception

            End Try
            If loc_WithOpti Then
              Try
                cMD.CommandText = "Update " & loc_TabName & "Stabdaten " &
                                  "Set FlagOpti=1 " & strWhere
                cMD.ExecuteNonQuery()

              Catch ex As Exception

              End Try
            End If
          End If

          DBTrans.Commit()
          bRet = True
        Else
          ' Split path: both tables are loaded through the transaction's command, changed in
          ' memory, and written back with command-builder updates.
          Dim dtStabdaten As New DataTable
          Dim dtTeiledaten As New DataTable
          Dim daAdapter As New OleDbDataAdapter
          cMD.CommandText = "SELECT * FROM " & loc_TabName & "Stabdaten " & strWhere & ";"
          daAdapter.SelectCommand = cMD
          daAdapter.Fill(dtStabdaten)
          cMD.CommandText = "SELECT * FROM " & loc_TabName & "Teiledaten " & strWhere
          cMD.CommandText &= " ORDER BY TeilePos, TeileNr;"
          daAdapter.SelectCommand = cMD
          daAdapter.Fill(dtTeiledaten)

          ' bTakeNext turns true at the first piece that no longer fits; since MinStab only grows,
          ' every later piece also goes to the new bar. sumCnt counts the pieces kept on the first
          ' bar.
          Dim bTakeNext As Boolean = False
          Dim sumLen As Double
          Dim sumCnt As Integer = 0
          For Each dr As DataRow In dtTeiledaten.Rows
            Try
              ' The TeileNr text is converted to the dictionary's Long key; a piece missing from
              ' the dictionary throws, and the catch skips that row.
              Dim piece As pieceInfo = loc_DicPieceInfo(dr("TeileNr").ToString)
              If bTakeNext Then
                dr("StabNr") = loc_MaxStabNr
                ' Later pieces add up the new bar's length, each with its own cut distance.
                sumLen += (piece.Teilelaenge + piece.CutDist)
              Else
                '-----------------------------------------
                If piece.MinStab > inpLen Then
                  ' When not even the first piece fits, sumCnt is 0 and the loop stops: nothing is
                  ' moved, bRet stays False and the transaction is not committed.
                  If sumCnt > 0 Then
                    dr("StabNr") = loc_MaxStabNr
                    If Not bTakeNext Then
                      bTakeNext = True
                      ' Clones the first bar's row for the new bar, then closes the first bar at
                      ' inpLen with the remnant left after the last kept piece. Example: inpLen
                      ' 3000, kept pieces at MinStab 1004 and 2008, and a third at 3012, give
                      ' ResteLaenge 992, and the third piece moves.
                      Dim newRow As DataRow = dtStabdaten.NewRow
                      For Each dCol As DataColumn In dtStabdaten.Columns
                        newRow(dCol.ColumnName) = dtStabdaten.Rows(0).Item(dCol.ColumnName)
                      Next
                      newRow("StabNr") = loc_MaxStabNr
                      newRow("Rohlaenge") = loc_ProfData.Normbar
                      newRow("ResteKennung") = restekennung
                      ' The new row takes the ID right after the first bar; the UPDATE below frees
                      ' that ID by shifting later rows.
                      newRow("ID") = CInt(newRow("ID")) + 1
                      dtStabdaten.Rows(0).Item("Rohlaenge") = inpLen
                      dtStabdaten.Rows(0).Item("ResteLaenge") = inpLen - sumLen
                      dtStabdaten.Rows(0).Item("ResteKennung") = restekennung
                      dtStabdaten.Rows.Add(newRow)
                      ' The new bar's length restarts at the profile's FirstCutRest plus the moved
                      ' piece, without its cut distance.
                      sumLen = loc_ProfData.FirstCutRest + piece.Teilelaenge
                    End If
                  Else
                    Exit For
                  End If
                Else
                  sumLen = piece.MinStab
                  sumCnt += 1
                End If
              End If
            Catch ex As Exception

            End Try

          Next
          If bTakeNext Then

            ' The new bar gets the Normbar length when its pieces fit, e.g. Normbar 6000 and
            ' sumLen 1010 give ResteLaenge 4990; otherwise its length is exactly sumLen with no
            ' remnant.
            If sumLen <= loc_ProfData.Normbar Then
              dtStabdaten.Rows(1).Item("Rohlaenge") = loc_ProfData.Normbar
              dtStabdaten.Rows(1).Item("ResteLaenge") = loc_ProfData.Normbar - sumLen
            Else
              dtStabdaten.Rows(1).Item("Rohlaenge") = sumLen
              dtStabdaten.Rows(1).Item("ResteLaenge") = 0
            End If
            ' Puts a leading # on the new bar's Bezeichnung, checking first so a name that already
            ' starts with # is not changed.
            If Left(dtStabdaten.Rows(1).Item("Bezeichnung").ToString, 1) <> "#" Then
              dtStabdaten.Rows(1).Item("Bezeichnung") = "#" & dtStabdaten.Rows(1).Item("Bezeichnung").ToString
            End If
            Try
              ' Shifts the ID of every Stabdaten row after the first bar, in all LosNames, so the
              ' new row's ID (the first bar's ID plus one) is free before the adapter inserts it.
              cMD.CommandText = "UPDATE " & loc_TabName & "Stabdaten SET ID=ID+1 WHERE ((ID>" & CInt(dtStabdaten.Rows(0).Item("ID")) & "));"
              cMD.ExecuteNonQuery()
            Catch ex As Exception
              ' Rethrown to the method's outer catch, which skips the Commit, so the split is not
              ' committed.
              Throw
            End Try
            Try
              ' The adapter's SelectCommand is cMD itself, so its text must be the Stabdaten
              ' SELECT again; the command builder then generates the UPDATE, and the INSERT for
              ' the added row, against that table.
              cMD.CommandText = "SELECT * FROM " & loc_TabName & "Stabdaten " & strWhere & ";"
              Dim cB As New OleDbCommandBuilder(daAdapter)
              daAdapter.UpdateCommand = cB.GetUpdateCommand
              daAdapter.Update(dtStabdaten)
            Catch ex As Exception
              Throw
            End Try
            Try
              ' Same for Teiledaten, writing back the StabNr of moved pieces.
              cMD.CommandText = "SELECT * FROM " & loc_TabName & "Teiledaten " & strWhere
              cMD.CommandText &= " ORDER BY TeilePos, TeileNr;"
              Dim cB As New OleDbCommandBuilder(daAdapter)
              daAdapter.UpdateCommand = cB.GetUpdateCommand
              daAdapter.Update(dtTeiledaten)
              bRet = True
            Catch ex As Exception
              Throw
            End Try

            DBTrans.Commit()
          End If
        End If

        ' Re-reads the first bar's Rohlaenge until the database returns inpLen, then refreshes any
        ' bound display table.
        If bRet Then
          strWhere = " Where (LosName='" & SqlText(loc_LosName) & "' And StabNr=" & loc_Staebe(0) & ");"
          cMD.CommandText = "SELECT Rohlaenge FROM " & loc_TabName & "Stabdaten" & strWhere
          checkDBGetOver(cMD, "Rohlaenge", inpLen)
        End If
        conDB.Close()
        End Using
      End If
      ' Cleared after every run without exception, so the next SetBarLength needs a new
      ' SetBarCutLengths.
      loc_MaxStabNr = 0
    Catch ex As Exception

    End Try
    Return bRet
  End Function

  ''' <summary>
  ''' Like SetSingleBarLength, but for several listed bars. If every piece fits on the first bar,
  ''' all pieces move onto it and the emptied bars are deleted afterwards. Otherwise the pieces are
  ''' laid out in position order across the listed bars: the first bar takes inpLen, the others
  ''' their stored Rohlaenge, and a new bar numbered loc_MaxStabNr is added when the listed ones run
  ''' out.
  ''' </summary>
  Private Function SetMultiBarLength(ByVal inpLen As Double,
                                      Optional ByVal bPVCBar As Boolean = True,
                                      Optional ByVal restekennung As Integer = 1) As Boolean
    Dim bRet As Boolean = False
    Try
      If loc_MaxStabNr > 0 Then
        Using conDB As New OleDbConnection
        Dim cMD As New OleDbCommand
        Dim DBTrans As OleDbTransaction
        conDB.ConnectionString = DB_GetConString(loc_prodDBPath, False)
        conDB.Open()
        DBTrans = conDB.BeginTransaction(IsolationLevel.ReadCommitted)

        cMD.Connection = conDB
        cMD.Transaction = DBTrans

        'Teiledaten der Stäbe, wenn ein Rest nun doch ausreicht
        Dim strWhere As String
        If inpLen >= loc_MinBarLength Then
          ' Only the first bar gets the new length and remnant; the updates below then gather all
          ' pieces onto it.
          strWhere = " Where (LosName='" & SqlText(loc_LosName) & "' and StabNr=" & loc_Staebe(0) & ");"
          cMD.CommandText = "Update " &
                            loc_TabName & "Stabdaten " &
                            "Set Rohlaenge=" & inpLen.ToString.Replace(",", ".") & strWhere
          cMD.ExecuteNonQuery()
          cMD.CommandText = "Update " &
                            loc_TabName & "Stabdaten " &
                            "Set ResteLaenge=" & (inpLen - loc_MinBarLength).ToString.Replace(",", ".") & strWhere
          cMD.ExecuteNonQuery()
          If bPVCBar Then
            Try
              '----------------------------
              '08xx.12 für Kennung toggeln
              cMD.CommandText = "Update " & loc_TabName & "Stabdaten " &
                                "Set ResteKennung=" & restekennung & strWhere
              cMD.ExecuteNonQuery()

            Catch ex As Exception

            End Try
            Try
              cMD.CommandText = "Update " & loc_TabName & "Stabdaten " &
                                "Set ResteTeileNr=0 " & strWhere
              cMD.ExecuteNonQuery()

            Catch ex As Exception

            End Try
            If loc_WithOpti Then
              Try
                cMD.CommandText = "Update " & loc_TabName & "Stabdaten " &
                                  "Set FlagOpti=1 " & strWhere
                cMD.ExecuteNonQuery()

              Catch ex As Exception

              End Try
            End If
          End If
          ' Each piece read from another listed bar gets the first bar's StabNr, selected by
          ' LosName and TeileNr.
          For Each p As pieceInfo In loc_DicPieceInfo.Values
            If p.StabNr <> loc_Staebe(0) Then
              strWhere = " WHERE (LosName='" & SqlText(loc_LosName) & "' AND TeileNr=" & p.TeileNr & ");"
              cMD.CommandText = "UPDATE " & loc_TabName & "Teiledaten " &
                                "SET StabNr=" & loc_Staebe(0) & strWhere
              cMD.ExecuteNonQuery()
            End If
          Next

          DBTrans.Commit()
          bRet = True
        Else
          Dim dtStabdaten As New DataTable
          Dim dtTeiledaten As New DataTable
          Dim daAdapter As New OleDbDataAdapter
          ' Covers all listed bars, e.g. bars {5, 6} give WHERE (LosName='...' AND (StabNr=5 OR
          ' StabNr=6)).
          strWhere = " WHERE (LosName='" & SqlText(loc_LosName) & "' AND (StabNr=" & loc_Staebe(0)
          For i As Integer = 1 To loc_Staebe.Count - 1
            strWhere &= " OR StabNr=" & loc_Staebe(i)
          Next
          strWhere &= "))"
          cMD.CommandText = "SELECT * FROM " & loc_TabName & "Stabdaten " & strWhere
          cMD.CommandText &= " ORDER BY ID;"
          daAdapter.SelectCommand = cMD
          daAdapter.Fill(dtStabdaten)
          cMD.CommandText = "SELECT * FROM " & loc_TabName & "Teiledaten " & strWhere
          cMD.CommandText &= " ORDER BY TeilePos, TeileNr;"
          daAdapter.SelectCommand = cMD
          daAdapter.Fill(dtTeiledaten)

          ' staebeIndex points at the bar being filled, selBarLength is that bar's usable length
          ' (inpLen for the first bar), and sumLen is its running length, starting at
          ' FirstCutRest.
          Dim staebeIndex As Integer = 0
          Dim selBarLength As Double = inpLen
          Dim sumLen As Double = loc_ProfData.FirstCutRest
          For Each dr As DataRow In dtTeiledaten.Rows
            Try
              Dim piece As pieceInfo = loc_DicPieceInfo(dr("TeileNr").ToString)
              ' The fit test adds only the piece length; the cut distance is added once the piece
              ' is placed. Example: FirstCutRest 10, inpLen 2500, 1000 pieces with cut 4: sums
              ' 1014 and 2018 fit, the third (3018) overflows, and the first bar closes with
              ' ResteLaenge 482.
              If sumLen + piece.Teilelaenge > selBarLength Then
                ' No listed bar left: a new bar row is cloned from the first row, given
                ' loc_MaxStabNr and Normbar, and placed after the last loaded row by ID.
                If Not staebeIndex + 1 < loc_Staebe.Length Then
                  Dim newRow As DataRow = dtStabdaten.NewRow
                  For Each dCol As DataColumn In dtStabdaten.Columns
                    newRow(dCol.ColumnName) = dtStabdaten.Rows(0).Item(dCol.ColumnName)
                  Next
                  newRow("StabNr") = loc_MaxStabNr
                  newRow("Rohlaenge") = loc_ProfData.Normbar
                  newRow("ResteKennung") = restekennung
                  newRow("ID") = CInt(dtStabdaten.Rows(dtStabdaten.Rows.Count - 1).Item("ID")) + 1
                  ' Frees the ID after the last loaded row at once, inside the transaction, before
                  ' the new row is added in memory.
                  cMD.CommandText = "UPDATE " & loc_TabName & "Stabdaten SET ID=ID+1 WHERE ((ID>" & CInt(dtStabdaten.Rows(dtStabdaten.Rows.Count - 1).Item("ID")) & "));"
                  cMD.ExecuteNonQuery()
                  dtStabdaten.Rows(staebeIndex).Item("Rohlaenge") = selBarLength
                  dtStabdaten.Rows(staebeIndex).Item("ResteLaenge") = selBarLength - sumLen
                  dtStabdaten.Rows(staebeIndex).Item("ResteKennung") = restekennung
                  dtStabdaten.Rows.Add(newRow)
                  ' Grows the array by one (the new upper bound is the old count), so the new bar
                  ' becomes the next target.
                  ReDim Preserve loc_Staebe(loc_Staebe.Count)
                  loc_Staebe(loc_Staebe.Count - 1) = loc_MaxStabNr
                  staebeIndex += 1
                  dr("StabNr") = loc_Staebe(staebeIndex)
                  sumLen = loc_ProfData.FirstCutRest + piece.Teilelaenge
                Else
                  '-- kein neuer Stab in der Liste, algo neu ausfüllen
                  dtStabdaten.Rows(staebeIndex).Item("Rohlaenge") = selBarLength
                  dtStabdaten.Rows(staebeIndex).Item("ResteLaenge") = selBarLength - sumLen
                  dtStabdaten.Rows(staebeIndex).Item("ResteKennung") = restekennung
                  ' Moves to the next listed bar and restarts its length with this piece.
                  staebeIndex += 1
                  sumLen = loc_ProfData.FirstCutRest + piece.Teilelaenge
                  ' A piece already on the target bar keeps its StabNr, but if that bar's stored
                  ' Rohlaenge is shorter than the restarted sum, the cursor skips one more bar;
                  ' otherwise the piece is reassigned to the target bar.
                  If dr("StabNr") = loc_Staebe(staebeIndex) Then
                    If dtStabdaten.Rows(staebeIndex).Item("Rohlaenge") < sumLen Then
                      staebeIndex += 1
                    End If
                  Else
                    dr("StabNr") = loc_Staebe(staebeIndex)
                  End If
                  ' Later fit tests use the target bar's stored Rohlaenge as its length.
                  selBarLength = dtStabdaten.Rows(staebeIndex).Item("Rohlaenge")
                End If
              Else
                ' A fitting piece is assigned to the current bar if it sits on another one.
                If dr("StabNr") <> loc_Staebe(staebeIndex) Then
                  dr("StabNr") = loc_Staebe(staebeIndex)
                End If
                sumLen += (piece.Teilelaenge + piece.CutDist)
              End If

            Catch ex As Exception

            End Try

          Next

          Try
            ' As in the single-bar path, cMD is the adapter's SelectCommand, so its text is reset
            ' for each table before the command builder makes the update commands.
            cMD.CommandText = "SELECT * FROM " & loc_TabName & "Stabdaten " & strWhere & ";"
            Dim cB As New OleDbCommandBuilder(daAdapter)
            daAdapter.UpdateCommand = cB.GetUpdateCommand
            daAdapter.Update(dtStabdaten)
          Catch ex As Exception
            Throw
          End Try
          Try
            cMD.CommandText = "SELECT * FROM " & loc_TabName & "Teiledaten " & strWhere
            cMD.CommandText &= " ORDER BY TeilePos, TeileNr;"
            Dim cB As New OleDbCommandBuilder(daAdapter)
            daAdapter.UpdateCommand = cB.GetUpdateCommand
            daAdapter.Update(dtTeiledaten)
            bRet = True
          Catch ex As Exception
            Throw
          End Try

          DBTrans.Commit()
        End If

        If bRet Then
          ' Deletes the Stabdaten row of every bar other than the first that pieces came from,
          ' once it has no Teiledaten rows left; a bar is checked once per piece it held, and a
          ' repeated DELETE matches nothing.
          For Each p As pieceInfo In loc_DicPieceInfo.Values
            If p.StabNr <> loc_Staebe(0) Then
              strWhere = " WHERE (LosName='" & SqlText(loc_LosName) & "' AND StabNr=" & p.StabNr & ");"
              cMD.CommandText = "SELECT * FROM " & loc_TabName & "Teiledaten" & strWhere
              Dim sdr As OleDbDataReader = cMD.ExecuteReader
              ' HasRows tells whether the bar still holds any piece; the Read result itself is not
              ' used.
              sdr.Read()
              If Not sdr.HasRows Then
                sdr.Close()
                cMD.CommandText = "DELETE FROM " & loc_TabName & "Stabdaten " & strWhere
                cMD.ExecuteNonQuery()
              Else
                sdr.Close()
              End If
            End If
          Next

          ' Checks the first bar's new Rohlaenge, as the single-bar routine does.
          strWhere = " WHERE (LosName='" & SqlText(loc_LosName) & "' And StabNr=" & loc_Staebe(0) & ");"
          cMD.CommandText = "SELECT Rohlaenge FROM " & loc_TabName & "Stabdaten" & strWhere
          checkDBGetOver(cMD, "Rohlaenge", inpLen)
        End If
        conDB.Close()
        End Using
      End If
      loc_MaxStabNr = 0
    Catch ex As Exception

    End Try
    Return bRet
  End Function

  ''' <summary>
  ''' Loads the cut data, then builds the caption and appends the piece list; the load comes first
  ''' because the caption shows loc_MaxBarLength, which the load sets. Returns False without a
  ''' production database path or when the load fails.
  ''' </summary>
  Public Function SetBarDisplaydata(ByVal headerStr1 As String,
                                    ByVal headerStr2 As String,
                                    ByVal tblHeaderStr1 As String,
                                    ByVal tblHeaderStr2 As String) As Boolean
    Try
      SetBarDisplaydata = False
      If loc_prodDBPath.Length > 0 Then
        If SetBarCutLengths() Then
          SetCaption(headerStr1, headerStr2, tblHeaderStr1, tblHeaderStr2)
          TextInfo &= TextMinBarList
          SetBarDisplaydata = True
        End If

      End If
    Catch ex As Exception
      SetBarDisplaydata = False
    End Try
  End Function

  ''' <summary>
  ''' Passes the drag data, with the stored database path, to move_DragedBar.
  ''' </summary>
  Public Sub MoveDragedBar(ByVal dragLosName As String,
                           ByVal dragStabNr As Long,
                           ByVal dragLosID As Long,
                           ByVal dragStabID As Long,
                           ByVal zielLosId As Long,
                           ByVal zielStabId As Long,
                           ByVal blockEndID As Long,
                           ByVal bVorziehen As Boolean,
                           Optional ByVal bWriteIncIndex As Boolean = False)
    Try
      move_DragedBar(loc_prodDBPath,
                     dragLosName, dragStabNr,
                     dragLosID, dragStabID, zielLosId, zielStabId, blockEndID, bVorziehen, bWriteIncIndex)
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Returns the shortest piece length, plus FirstCutRest, among bars of the stored LosName,
  ''' profile and colour that have Stornierung and Fertig empty and Freigabe set, raised to at least
  ''' minBarlength. Example: shortest piece 800, FirstCutRest 10 and minBarlength 1000 give 1000.
  ''' With no matching row the result is minBarlength; a connection or query failure returns -1.
  ''' </summary>
  Public Function GetMinBarLength(ByVal specialSel As Integer, ByVal minBarlength As Double, Optional ByVal tabName As String = "") As Double
    Dim dRet As Double = -1
    Try
      Dim conDB As New OleDbConnection
      Dim cMD As New OleDbCommand
      Dim daReader As OleDbDataReader
      Dim cmdString As String = ""
      Try
        conDB.ConnectionString = DB_GetConString(loc_prodDBPath, False)
        conDB.Open()

        cMD.Connection = conDB

        ' #SF# and #SS# are placeholders in the GROUP BY, replaced below before the HAVING clause
        ' is closed.
        cmdString = "Select Min(TeileDaten.TeileLaenge) As MinVonTeileLaenge " _
                  & "FROM StabDaten INNER JOIN TeileDaten On (StabDaten.StabNr = TeileDaten.StabNr) And " _
                  & "(StabDaten.LosName = TeileDaten.LosName) " _
                  & "WHERE (((StabDaten.Stornierung) Is Null) And ((StabDaten.Fertig) Is Null) And ((StabDaten.Freigabe) Is Not Null)) " _
                  & "GROUP BY StabDaten.LosName, StabDaten.ProfilName #SF# #SS# " _
                  & " HAVING (((StabDaten.LosName)='" & SqlText(loc_LosName) & "') AND ((StabDaten.ProfilName)='" & SqlText(loc_ProfData.Name) & "')"

        ' A colour groups by Farbe and matches it; an empty colour matches only bars whose Farbe
        ' is Null.
        If loc_Farbe.Length > 0 Then
          cmdString = Replace(cmdString, "#SF#", ",StabDaten.Farbe")
          cmdString &= " AND ((StabDaten.Farbe)='" & SqlText(loc_Farbe) & "')"
        ElseIf loc_Farbe.Length = 0 Then
          cmdString = Replace(cmdString, "#SF#", ",StabDaten.Farbe")
          cmdString &= " AND ((StabDaten.Farbe) Is Null)"
        Else
          cmdString = Replace(cmdString, "#SF#", "")
        End If

        ' #SS# is always removed, then the HAVING clause's outer bracket is closed.
        cmdString = Replace(cmdString, "#SS#", "")
        cmdString &= ");"

        Dim minLength As Double = minBarlength
        cMD.CommandText = cmdString
        daReader = cMD.ExecuteReader
        daReader.Read()
        Try
          ' Reading the column throws when no row came back or the minimum is Null, and the catch
          ' keeps minBarlength.
          minLength = CDbl(daReader.Item("MinVonTeileLaenge").ToString)

          minLength += loc_ProfData.FirstCutRest

          If minLength < minBarlength Then
            minLength = minBarlength
          End If
        Catch

        End Try
        daReader.Close()
        dRet = minLength

      Catch ex As Exception

        Throw

      Finally
        conDB.Close()
      End Try
    Catch ex As Exception

    End Try
    Return dRet
  End Function

  ''' <summary>
  ''' Counts consecutive rows of tabName with ID from selStartID on, in the order the source returns
  ''' them, whose LosName equals losName, and stops at the first other name. blockEndID gets the
  ''' last counted ID and is unchanged when none is counted. A read error ends counting with what
  ''' was counted so far.
  ''' </summary>
  Public Function GetLosBlock(ByVal losName As String,
                              ByVal selStartID As Long,
                              ByRef blockEndID As Long,
                              Optional ByVal tabName As String = "BeLadeProdMenge") As Long
    Dim lBlockCnt As Long = 0
    Try
      Dim conDB As New OleDbConnection
      Dim cMD As New OleDbCommand
      Dim daReader As OleDbDataReader
      Dim cmdString As String = ""
      Try
        conDB.ConnectionString = DB_GetConString(loc_prodDBPath, False)
        conDB.Open()

        cMD.Connection = conDB

        cmdString = "SELECT LosName, StabDaten.ID From " &
                    tabName & " WHERE ( (StabDaten.ID)>=" &
                        selStartID & ");"

        cMD.CommandText = cmdString
        Try

          daReader = cMD.ExecuteReader
          While daReader.Read
            If daReader.Item("LosName") = losName Then
              lBlockCnt += 1
              blockEndID = daReader.Item("ID").ToString
            Else
              Exit While
            End If
          End While
          daReader.Close()

        Catch

        End Try

        conDB.Close()

      Catch ex As Exception

        Throw

      End Try
    Catch ex As Exception

    End Try
    Return lBlockCnt
  End Function

  ''' <summary>
  ''' Counts the same way over the rows of LosNamen ID selStartID, grouped and ordered by
  ''' StabDaten.ID; stabStartID and stabEndID get the first and last counted IDs, and stabStartID
  ''' stays -1 when none is counted. With chkBarInput, only rows whose BarInput is Null or empty are
  ''' counted, but any other LosName still ends the scan.
  ''' </summary>
  Public Function GetLosBlock(ByVal losName As String,
                              ByVal selStartID As Long,
                              ByRef stabStartID As Long,
                              ByRef stabEndID As Long,
                              Optional ByVal tabName As String = "BeLadeProdMenge",
                              Optional ByVal chkBarInput As Boolean = False) As Long
    Dim lBlockCnt As Long = 0
    Try
      Dim conDB As New OleDbConnection
      Dim cMD As New OleDbCommand
      Dim daReader As OleDbDataReader
      Dim cmdString As String = ""
      Try
        conDB.ConnectionString = DB_GetConString(loc_prodDBPath, False)
        conDB.Open()

        cMD.Connection = conDB

        If chkBarInput Then
          cmdString = "SELECT LosName, LosNamen.ID, StabDaten.ID, BarInput From " &
                      tabName & " GROUP BY LosName, LosNamen.ID, StabDaten.ID, BarInput HAVING ( (LosNamen.ID)=" &
                          selStartID & ") ORDER BY StabDaten.ID;"
        Else
          cmdString = "SELECT LosName, LosNamen.ID, StabDaten.ID From " &
                      tabName & " GROUP BY LosName, LosNamen.ID, StabDaten.ID HAVING ( (LosNamen.ID)=" &
                          selStartID & ") ORDER BY StabDaten.ID;"
        End If

        cMD.CommandText = cmdString
        Try
          ' -1 marks stabStartID as not yet set, so the first counted row fills it.
          stabStartID = -1
          daReader = cMD.ExecuteReader
          While daReader.Read
            If daReader.Item("LosName") = losName Then
              If Not chkBarInput Then
                lBlockCnt += 1
                If stabStartID < 0 Then
                  stabStartID = daReader.Item("StabDaten.ID").ToString
                End If
                stabEndID = daReader.Item("StabDaten.ID").ToString
              Else
                If daReader.Item("BarInput") Is DBNull.Value OrElse daReader.Item("BarInput").ToString.Length = 0 Then
                  lBlockCnt += 1
                  If stabStartID < 0 Then
                    stabStartID = daReader.Item("StabDaten.ID").ToString
                  End If
                  stabEndID = daReader.Item("StabDaten.ID").ToString
                End If
              End If
            Else
              Exit While
            End If
          End While
          daReader.Close()

        Catch

        End Try

        conDB.Close()

      Catch ex As Exception

        Throw

      End Try
    Catch ex As Exception

    End Try
    Return lBlockCnt
  End Function

  ''' <summary>
  ''' Returns the highest StabNr of the LosName within startNr..endNr plus one, e.g. 13 when bars 1
  ''' to 12 exist. With no bar in range, Max gives Null, the conversion throws and the result is
  ''' startNr. With an empty path or a failing query the result is 0.
  ''' </summary>
  Public Function GetMaxBarNrFromLos(ByVal losName As String,
                                     ByVal prodDBPath As String,
                                     Optional ByVal startNr As Integer = 1,
                                     Optional ByVal endNr As Integer = 10000) As ULong
    Dim lMaxStabnr As ULong = 0
    Dim con As New OleDbConnection
    Dim dr As OleDbDataReader = Nothing
    Try
      Dim cmd As New OleDbCommand
      If prodDBPath.Length > 0 Then
        con.ConnectionString = DB_GetConString(prodDBPath, False)
        con.Open()
        cmd.Connection = con
        cmd.CommandText = "SELECT Max(StabNr) AS MaxvonStabNr " & vbCrLf &
                          "                                   From StabDaten" & vbCrLf &
                          "                                   Where (((LosName)='" & SqlText(losName) & "') And (StabNr Between " & startNr & " And " & endNr & "));"
        dr = cmd.ExecuteReader
        dr.Read()
        Try
          lMaxStabnr = Convert.ToUInt64(CULng(dr.Item("MaxVonStabNr").ToString) + 1)
        Catch
          lMaxStabnr = startNr
        End Try
      End If
    Catch ex As Exception

    Finally
      If Not IsNothing(dr) Then
        dr.Close()
      End If
      con.Close()
    End Try
    Return lMaxStabnr
  End Function

  ''' <summary>
  ''' Loads what the length setters need, in this order: Normbar from the first bar's Normlaenge,
  ''' loc_MaxBarLength, loc_MaxStabNr, then the pieces of all listed bars with their cut distances,
  ''' running lengths and text list. With several bars it then renumbers TeilePos across the whole
  ''' LosName. Returns True only when it runs to the end; an empty path returns False.
  ''' </summary>
  Private Function set_BarCutLengths(ByVal prodDBPath As String,
                                     ByVal losName As String,
                                     ByVal staebe() As Long,
                                     ByVal tabName As String) As Boolean
    Dim bRet As Boolean = False
    Try
      Dim conDB As New OleDbConnection
      Dim cMD As New OleDbCommand
      Dim daReader As OleDbDataReader
      Try
        If prodDBPath.Length > 0 Then
          conDB.ConnectionString = DB_GetConString(prodDBPath, False)
          conDB.Open()
          cMD.Connection = conDB


          cMD.CommandText = "Select Normlaenge FROM " & tabName & "StabDaten " &
                            " WHERE (LosName='" & SqlText(losName) & "' AND StabNr=" & staebe(0) & ");"

          Try
            daReader = cMD.ExecuteReader
            daReader.Read()
            Try
              Dim normLaenge As Double = CDbl(daReader.Item("Normlaenge").ToString)

              ' A stored Normlaenge of 0 or less, or one that cannot be read, leaves the profile's
              ' Normbar as loaded.
              If normLaenge > 0 Then
                loc_ProfData.Normbar = normLaenge
              End If
            Catch
            End Try
            daReader.Close()
          Catch
          End Try

          Try
            cMD.CommandText = "Select Rohlaenge FROM " & tabName & "StabDaten " &
                          " WHERE (LosName='" & SqlText(losName) & "' AND StabNr=" & staebe(0) & ");"
            daReader = cMD.ExecuteReader
            daReader.Read()
            Try
              ' loc_MaxBarLength is the larger of Normbar and the stored Rohlaenge: Normbar 6000
              ' and Rohlaenge 6500 give 6500. A failing query falls back to Normbar.
              If loc_ProfData.Normbar >= CDbl(daReader.Item("Rohlaenge").ToString) Then
                loc_MaxBarLength = loc_ProfData.Normbar
              Else
                loc_MaxBarLength = CDbl(daReader.Item("Rohlaenge").ToString)
              End If
            Catch ex As Exception
            End Try
            daReader.Close()
          Catch
            loc_MaxBarLength = loc_ProfData.Normbar
          End Try

          ' Searches bar numbers 1 to 10000 for the highest one.
          loc_MaxStabNr = GetMaxBarNrFromLos(losName, prodDBPath, 1, 10000)

          cMD.CommandText = "SELECT * FROM " & tabName & "TeileDaten " &
                              " WHERE (LosName='" & SqlText(losName) & "' AND (StabNr=" & staebe(0)
          If staebe.Count > 1 Then
            For i As Integer = 1 To staebe.Count - 1
              cMD.CommandText &= " OR StabNr=" & staebe(i)
            Next
          End If
          ' Position order fixes the order of the running lengths and of the piece list.
          cMD.CommandText &= ")) ORDER BY TeilePos, TeileNr;"
          daReader = cMD.ExecuteReader
          Dim lCnt As Integer
          Try
            lCnt = 0
            Dim lastLen As Double = 0
            Dim tmpPieceInfo As pieceInfo
            Dim cutDist As Double
            Dim piecelength As Double
            ' Saw-correction variables are only prepared when the profile has correction rows;
            ' profile height and width are fixed per run, and the angle and height variables start
            ' at 0.
            If loc_ProfData.dtSawCorr.Rows.Count > 0 Then
              fIp_Context.Reset()
              fIp_Context.InsertVar("PH", loc_ProfData.ProfilHeight)
              fIp_Context.InsertVar("PW", loc_ProfData.ProfilWidth)
              fIp_Context.InsertVar("khAn", 0)
              fIp_Context.InsertVar("khAb", 0)
              fIp_Context.InsertVar("arcAn", 0)
              fIp_Context.InsertVar("arcAb", 0)
              fIp_Context.InsertVar("arcAnID", 0)
              fIp_Context.InsertVar("arcAbID", 0)
            End If
            loc_DicPieceInfo = New Dictionary(Of Long, pieceInfo)
            TextMinBarList = ""
            Dim pC As String = "    "
            While daReader.Read
              cutDist = loc_ProfData.CutDistance
              ' The first piece always gets the plain CutDistance; each later piece looks up a
              ' formula by the previous piece's off-cut angle (arcAb) and its own AnGehrung.
              If loc_ProfData.dtSawCorr.Rows.Count > 0 And lCnt > 0 Then
                Dim searchFor As String = "Gehrung=" & fIp_Context.GetVarValue("arcAb").ToString &
                                          " AND FolgeGehrung=" & daReader.Item("AnGehrung").ToString
                Dim sawCutFormula As String = loc_ProfData.getSawCutFormula(searchFor)

                If sawCutFormula <> Nothing AndAlso sawCutFormula.Length > 0 Then

                  Try
                    ' Each variable falls back to 0 when reading or setting it fails.
                    fIp_Context.SetVar("arcAn", daReader.Item("AnGehrung"))
                  Catch
                    fIp_Context.SetVar("arcAn", 0)
                  End Try
                  Try
                    fIp_Context.SetVar("arcAnID", daReader.Item("AngleOnCutID"))
                  Catch
                    fIp_Context.SetVar("arcAnID", 0)
                  End Try
                  Try
                    fIp_Context.SetVar("khAn", daReader.Item("KapphoeheAnschnitt"))
                  Catch
                    fIp_Context.SetVar("khAn", 0)
                  End Try

                  Try
                    fIp_Calculator = New F_IP.Expression(sawCutFormula, fIp_Context)
                    ' A formula that fails to parse or evaluate leaves the plain CutDistance.
                    If fIp_Calculator.Errors.Count = 0 Then

                      cutDist = fIp_Calculator.Eval()
                      If fIp_Calculator.Errors.Count <> 0 Then
                        cutDist = loc_ProfData.CutDistance
                      End If
                    End If
                  Catch
                    cutDist = loc_ProfData.CutDistance
                  End Try

                End If
              End If
              lCnt += 1
              piecelength = CDbl(daReader.Item("Teilelaenge").ToString)
              ' The cut distance is added together with the piece, so MinStab includes the cut
              ' charged for this piece.
              lastLen = lastLen + piecelength + cutDist
              tmpPieceInfo.StabNr = daReader.Item("StabNr").ToString
              tmpPieceInfo.TeileNr = daReader.Item("TeileNr").ToString
              tmpPieceInfo.Teilelaenge = CDbl(daReader.Item("Teilelaenge").ToString)
              tmpPieceInfo.CutDist = cutDist
              tmpPieceInfo.MinStab = lastLen
              ' Add throws on a duplicate TeileNr. The catch then ends the read loop, and the
              ' method returns False.
              loc_DicPieceInfo.Add(tmpPieceInfo.TeileNr, tmpPieceInfo)

              Dim pTL As String = Format(CDbl(daReader.Item("TeileLaenge").ToString), "0.0")
              ' Pads the length text to line up the column: A is 6 minus the text length, doubled,
              ' plus 1 for piece numbers below 10. Piece 3 with 800.0 (5 characters) gets 3
              ' spaces; piece 3 with 1000.0 gets 1.
              Dim A As Integer = 6 - pTL.Length
              If A Then A = A * 2
              If lCnt < 10 Then A += 1
              ' The first line gets four spaces in front of the length and every later line ' + ',
              ' so the list reads as a running sum.
              TextMinBarList &= " " & lCnt & ". " & pC & Space(A) & pTL & "           : " & Format(lastLen, "0.0")
              If lastLen > loc_MaxBarLength Then
                TextMinBarList &= " !!"
              End If
              TextMinBarList &= vbCrLf
              pC = " + "
              ' Stores this piece's off-cut values so the next piece's formula lookup and
              ' evaluation see them.
              If loc_ProfData.dtSawCorr.Rows.Count > 0 Then
                Try
                  fIp_Context.SetVar("arcAb", daReader.Item("AbGehrung"))
                Catch
                  fIp_Context.SetVar("arcAb", 0)
                End Try
                Try
                  fIp_Context.SetVar("arcAbID", daReader.Item("AngleOffCutID"))
                Catch
                  fIp_Context.SetVar("arcAbID", 0)
                End Try
                Try
                  fIp_Context.SetVar("khAb", daReader.Item("KapphoeheAbschnitt"))
                Catch
                  fIp_Context.SetVar("khAb", 0)
                End Try
              End If

            End While
            If lCnt > 2 Then
              TextMinBarList &= vbCrLf
            End If
            ' The final running length is the total of all pieces with their cut distances.
            loc_MinBarLength = lastLen
          Catch
            daReader.Close()
            conDB.Close()
            Return False
          End Try
          daReader.Close()

          ' With several bars, TeilePos is rewritten 1, 2, 3 ... over all bars of the LosName,
          ' ordered by bar ID and then old position, so positions run on from one bar to the next.
          If staebe.Count > 1 Then
            Dim itemTeileNr As Integer = 1
            Dim sdt As New DataTable
            Dim daAdapter As New OleDbDataAdapter
            cMD.CommandText = "SELECT StabDaten.ID, TeileDaten.TeilePos, TeileDaten.TeileNr, " &
                              "StabDaten.LosName " &
                              "FROM " & tabName & "StabDaten AS StabDaten INNER Join " & tabName & "TeileDaten AS TeileDaten On " &
                              "(StabDaten.StabNr = TeileDaten.StabNr) And " &
                              "(StabDaten.LosName = TeileDaten.LosName) " &
                              "WHERE ((StabDaten.LosName)='" & SqlText(losName) & "') " &
                              "ORDER BY StabDaten.ID, TeileDaten.TeilePos;"
            daAdapter.SelectCommand = cMD
            daAdapter.Fill(sdt)

            For Each dr As DataRow In sdt.Rows
              Try
                cMD.CommandText = "UPDATE " & tabName & "Teiledaten " &
                                  "Set TeilePos=" & itemTeileNr & " " &
                                  "WHERE (([LosName]='" & SqlText(losName) & "' )" &
                                  " AND ([TeileNr]=" & dr("TeileNr") & "));"
                cMD.ExecuteNonQuery()
                itemTeileNr += 1
              Catch ex As Exception

              End Try
            Next
          End If

          conDB.Close()

          bRet = True
        End If
      Catch ex As Exception

      End Try
    Catch ex As Exception

    End Try
    Return bRet
  End Function

  ''' <summary>
  ''' Moves a dragged LosName and its block of Stabdaten rows (IDs stabID to blockEndID) to a target
  ''' position by rewriting IDs in one transaction. LosNamen IDs from zielLosId on move up by one,
  ''' and the dragged LosName takes zielLosId. Stabdaten IDs are then shifted to open a gap the size
  ''' of the block, and the block's rows are moved into it. Any failing statement is rethrown to the
  ''' outer catch, so nothing is committed.
  ''' </summary>
  Private Sub move_DragedBar(ByVal prodDBPath As String,
                             ByVal dragLos As String,
                             ByVal dragStabNr As Long,
                             ByVal losID As Long,
                             ByVal stabID As Long,
                             ByVal zielLosId As Long,
                             ByVal zielStabId As Long,
                             ByVal blockEndID As Long,
                             ByVal bVorziehen As Boolean,
                             ByVal bWriteIncIndex As Boolean)
    Try
      If prodDBPath.Length > 0 Then
        Using conDB As New OleDbConnection
        Dim cMD As New OleDbCommand
        Dim DBTrans As OleDbTransaction
        conDB.ConnectionString = DB_GetConString(prodDBPath, False)
        conDB.Open()
        DBTrans = conDB.BeginTransaction(IsolationLevel.ReadCommitted)

        cMD.Connection = conDB
        cMD.Transaction = DBTrans

        Try
          cMD.CommandText = "UPDATE LosNamen " &
                            "Set LosNamen.ID=LosNamen.ID+1 " &
                            "WHERE (([LosNamen.ID]>=" & zielLosId & "));"
          cMD.ExecuteNonQuery()
        Catch ex As Exception
          Throw
        End Try

        Try
          cMD.CommandText = "UPDATE LosNamen " &
                            "Set LosNamen.ID=" & zielLosId & " " &
                            "WHERE (([LosName]='" & SqlText(dragLos) & "' ));"
          cMD.ExecuteNonQuery()
        Catch ex As Exception
          Throw
        End Try

        Try
          ' The block size is blockEndID - stabID + 1. With bVorziehen, only IDs from zielStabId
          ' up to just before the block move, e.g. moving block 20-22 to 10 turns rows 10-19 into
          ' 13-22; otherwise every ID above zielStabId moves up, opening a gap right after the
          ' target.
          If bVorziehen Then
            cMD.CommandText = "UPDATE Stabdaten " &
                              "Set Stabdaten.ID=Stabdaten.ID+" & blockEndID - stabID + 1 & " " &
                              "WHERE (([Stabdaten.ID]>=" & zielStabId &
                              " And [Stabdaten.ID]<" & stabID & "));"
          Else
            cMD.CommandText = "UPDATE Stabdaten " &
                              "Set Stabdaten.ID=Stabdaten.ID+" & blockEndID - stabID + 1 & " " &
                              "WHERE (([Stabdaten.ID]>" & zielStabId & "));"
          End If
          cMD.ExecuteNonQuery()
        Catch ex As Exception
          Throw
        End Try

        If blockEndID <> stabID Then
          ' bWriteIncIndex numbers the block's rows consecutively from zielStabId, closing any
          ' gaps between block IDs: offSetId grows only when an UPDATE matched a row. i runs up to
          ' blockEndID, but only values up to blockEndID - stabID can match.
          If bWriteIncIndex Then
            Dim offSetId As Integer = 0
            For i As Integer = 0 To blockEndID
              cMD.CommandText = "UPDATE Stabdaten " &
                                "Set Stabdaten.ID=" & zielStabId + offSetId & " " &
                                "WHERE (([LosName]='" & SqlText(dragLos) & "' AND [Stabdaten.ID]=" & stabID + i & " AND [Stabdaten.ID]<=" & blockEndID & "));"
              Dim cnt As Integer
              Try
                cnt = cMD.ExecuteNonQuery
              Catch ex As Exception
                Throw
              End Try
              If cnt > 0 Then
                offSetId += 1
              End If
            Next
          Else
            ' Otherwise each row keeps its offset within the block: ID becomes zielStabId + ID -
            ' stabID with bVorziehen (20-22 becomes 10-12), or starts from zielStabId + 1
            ' otherwise.
            If bVorziehen Then
              cMD.CommandText = "UPDATE Stabdaten " &
                                "SET Stabdaten.ID=" & zielStabId & "+Stabdaten.ID-" & stabID & " " &
                                "WHERE (([LosName]='" & SqlText(dragLos) & "' AND [Stabdaten.ID]>=" & stabID & " AND [Stabdaten.ID]<=" & blockEndID & "));"

            Else
              cMD.CommandText = "UPDATE Stabdaten " &
                                "SET Stabdaten.ID=" & zielStabId + 1 & "+Stabdaten.ID-" & stabID & " " &
                                "WHERE (([LosName]='" & SqlText(dragLos) & "' AND [Stabdaten.ID]>=" & stabID & " AND [Stabdaten.ID]<=" & blockEndID & "));"

            End If
            Try
              cMD.ExecuteNonQuery()
            Catch ex As Exception
              Throw
            End Try

          End If
        Else
          ' A single bar is found by StabNr and LosName and gets zielStabId with bVorziehen, or
          ' zielStabId + 1 otherwise.
          If bVorziehen Then
            cMD.CommandText = "UPDATE Stabdaten " &
                              "SET Stabdaten.ID=" & zielStabId & " " &
                              "WHERE (([StabNr]=" & dragStabNr & ") and ([LosName]='" & SqlText(dragLos) & "' ));"
          Else
            cMD.CommandText = "UPDATE Stabdaten " &
                              "SET Stabdaten.ID=" & zielStabId + 1 & " " &
                              "WHERE (([StabNr]=" & dragStabNr & ") and ([LosName]='" & SqlText(dragLos) & "' ));"
          End If
          Try
            cMD.ExecuteNonQuery()

          Catch ex As Exception
            Throw
          End Try
        End If
        ' The transaction is committed only when every statement succeeded.
        DBTrans.Commit()
        conDB.Close()
        End Using

      End If

    Catch ex As Exception

    End Try
  End Sub


  ''' <summary>
  ''' Re-runs cmd until its chkColName value equals chkColValue, up to 200000 reads, and returns
  ''' once the database reports the value or the limit is reached. The comparison follows
  ''' chkColValue's runtime type (Boolean, Integer or Double); a value of any other type never
  ''' matches, so the loop runs to the limit. A missing row or a reader error ends the loop through
  ''' the catch.
  ''' </summary>
  Private Sub checkDBGetOver(ByVal cmd As OleDbCommand,
                             ByVal chkColName As String,
                             ByVal chkColValue As Object)
    Try

      Dim daReader As OleDbDataReader
      daReader = cmd.ExecuteReader
      Dim bRead As String, bValue As Boolean
      Dim lLoops As Long = 0
      bValue = False
      Do
        daReader.Read()
        bRead = daReader(chkColName).ToString
        daReader.Close()

        Dim dValue As Double
        Select Case chkColValue.GetType()
          Case GetType(Boolean)
            If CBool(bRead) = chkColValue Then
              bValue = True
            End If
          Case GetType(Integer)
            If CInt(bRead) = chkColValue Then
              bValue = True
            End If
          Case GetType(Double)
            dValue = CDbl(bRead)
            If CDbl(bRead) = chkColValue Then
              bValue = True
            End If
        End Select
        lLoops += 1

        If bValue Then
          Exit Do
        Else
          ' A failing re-run ends the loop; otherwise the command runs once more, and that reader
          ' is used on the next pass.
          Try
            daReader = cmd.ExecuteReader
          Catch ex As Exception
            Exit Do
          End Try
          daReader.Close()
          daReader = cmd.ExecuteReader
        End If
      Loop Until lLoops >= 200000
    Catch ex As Exception

    Finally
      ' Runs whether or not the value matched: the named table of the caller's DataSet is emptied
      ' and, when an adapter was given, filled again from the database.
      If loc_DataSet IsNot Nothing Then
        loc_DataSet.Tables(loc_DataSetList).Clear()
        If loc_DataAdapter IsNot Nothing Then
          loc_DataAdapter.Fill(loc_DataSet, loc_DataSetList)
        End If
      End If
    End Try
  End Sub

End Class
