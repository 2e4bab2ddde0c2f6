' Copies, moves or deletes the rows of DAO database tables into a destination database file, and
' exportActive guards against a second run starting meanwhile. DBCopyMove opens the source and
' picks either the named table or, when none is named, each visible non-system table in turn. For
' each table it opens or creates the destination, recreates the table structure there if it is
' missing, and walks the source records. It can filter them by a MsgDate range taken from
' flagDuration, durStart and durEnd, and for actions 2 and 3 it removes the source rows. Progress
' ticks go to a clsProcess object, and errors report through app.msgBoxComm and lead to exit_ for
' cleanup.
Imports C1.Win.C1TrueDBGrid

Module modExport
   ''' <summary>
   ''' Set while DBCopyMove runs; a second call during that time only shows a message and returns.
   ''' </summary>
   Friend exportActive As Boolean
   ''' <summary>
   ''' When True, DBCopyMove copies only records whose MsgDate lies between durStart and durEnd,
   ''' both days inclusive.
   ''' </summary>
   Friend flagDuration As Boolean
   Friend durStart As Object
   Friend durEnd As Object

   Public Declare Function GetInputState Lib "user32" () As Long

   ''' <summary>
   ''' aktion 1 copies; 2 and 3 both copy and then delete source rows, differing only in the final
   ''' message. An empty quellDBTable means every visible table.
   ''' </summary>
   Public Sub DBCopyMove(ByVal quellDBName As String, ByVal quellDBTable As String, _
                         ByVal zielDBPath As String, ByVal aktion As Integer)
      Dim quellDB As DAO.Database = Nothing
      Dim quellTD As DAO.TableDef
      Dim quellField As DAO.Field
      Dim zielDB As DAO.Database = Nothing
      Dim zielTD As DAO.TableDef
      Dim zielField As DAO.Field
      Dim quellDS As DAO.Recordset
      Dim zielDS As DAO.Recordset
      Dim dao_prop As Object
      Dim dao_ind As DAO.Index
      Dim i1_ind As DAO.Index
      Dim i1_field As DAO.Field
      Dim zielDBName As String
      Dim zielDaoTable As String
      Dim o_proc As clsProcess = Nothing
      Dim quelltableNo As Integer
      Dim bRecordOK As Boolean
      Dim vMsgDate As Object
      Dim lMsgDateDur As Long
      Dim iCount As Integer

      Dim oDaoEngine As DAO.DBEngine
      ' Locale connect string used by CreateDatabase when the destination file does not exist yet.
      Const DB_VERSION30 As String = ";LANGID=0x0409;CP=1252;COUNTRY=0"
      Dim wr As Short = 0

      If exportActive Then
         app.msgBoxComm("Export is active!", True)
         Exit Sub
      End If
      iCount = 0
      oDaoEngine = Nothing
      oDaoEngine = New DAO.DBEngineClass
      If oDaoEngine Is Nothing Then
         app.msgBoxComm("Dataengine not found!", True)
         Exit Sub
      End If
      exportActive = True
      quellDB = Nothing
      zielDB = Nothing
      zielDaoTable = quellDBTable

      o_proc = New clsProcess

      zielDBName = ""
      quelltableNo = -1
      ' The extracted name is only checked for being non-empty; zielDBPath itself is used as the
      ' target file.
      Call getfileName(quellDBName, zielDBName)
      If Len(zielDBName) = 0 Then
         app.msgBoxComm("Quell-Name fehlerhaft " & quellDBName, True)
         GoTo exit_
      End If
      zielDBName = zielDBPath
      ' From here DAO failures set Err instead of throwing, so calls are followed by Err.Number or
      ' Nothing checks.
      On Error Resume Next
      Err.Clear()

      o_proc.tick()
      quellDB = Nothing
      quellDB = oDaoEngine.OpenDatabase(quellDBName)
      If Err.Number <> 0 Or quellDB Is Nothing Then
         app.msgBoxComm("Error Open Source: " & Err.Description & vbCrLf & quellDBName, True)
         GoTo exit_
      End If

      o_proc.tick()

      If zielDaoTable <> "" Then
         quellTD = Nothing
         quellTD = quellDB.TableDefs(zielDaoTable)
         If Err.Number <> 0 Or quellTD Is Nothing Then
            app.msgBoxComm("Error open Source Table: " & Err.Description & vbCrLf & zielDaoTable, True)
            GoTo exit_
         End If
         If quellTD Is Nothing Then Exit Sub
         GoTo loop_table
      End If
get_table:
      ' Advances the table index and skips system and hidden tables. wr counts the tables
      ' processed, so "no Table found" appears only when none qualified; end_do returns here after
      ' each table.
      On Error Resume Next
      quelltableNo = quelltableNo + 1
      If quelltableNo >= quellDB.TableDefs.Count Then
         If wr = 0 Then
            app.msgBoxComm("Error Source no Table found: ", True)
         End If
         GoTo loop_exit
      End If
      quellTD = Nothing
      quellTD = quellDB.TableDefs(quelltableNo)
      If Err.Number <> 0 Or quellTD Is Nothing Then
         app.msgBoxComm("Error open Source Table:" & Err.Description, True)
         GoTo exit_
      End If
      If quellTD Is Nothing Then GoTo get_table_err
      If (quellTD.Attributes And DAO.TableDefAttributeEnum.dbSystemObject) <> 0 Then GoTo get_table
      If (quellTD.Attributes And DAO.TableDefAttributeEnum.dbHiddenObject) = DAO.TableDefAttributeEnum.dbHiddenObject Then GoTo get_table
      zielDaoTable = quellTD.Name
      wr += 1

loop_table:
      o_proc.tick()
      ' Closes the recordsets and the destination database left open by the previous table before
      ' reopening.
      If quellDS IsNot Nothing Then quellDS.Close()
      If zielDS IsNot Nothing Then zielDS.Close()
      If zielDB IsNot Nothing Then zielDB.Close()
      zielDB = Nothing
      ' Under Resume Next, opening a missing file leaves zielDB as Nothing, which triggers its
      ' creation.
      zielDB = oDaoEngine.OpenDatabase(zielDBName)
      If zielDB Is Nothing Then
         Err.Clear()
         zielDB = oDaoEngine.CreateDatabase(zielDBName, DB_VERSION30)
         If Err.Number <> 0 Then
            quellDB.Close()
            app.msgBoxComm("Error create destination:" & Err.Description, True)
            GoTo exit_
         End If
      End If
      If zielDB Is Nothing Then GoTo exit_

      o_proc.tick()
      zielTD = Nothing
      zielTD = zielDB.TableDefs(zielDaoTable)

      ' The structure is copied only when the destination lacks the table: fields with type, size,
      ' attributes and properties, then the table properties, then indexes with their fields and
      ' flags. An existing table is reused and rows are appended to it.
      If zielTD Is Nothing Then
         Err.Clear()
         zielTD = zielDB.CreateTableDef(zielDaoTable)
         For Each quellField In quellTD.Fields
            o_proc.tick()
            zielField = zielTD.CreateField(quellField.Name, quellField.Type, quellField.Size)
            zielField.Attributes = quellField.Attributes
            zielField.Required = quellField.Required
            zielField.AllowZeroLength = quellField.AllowZeroLength
            zielField.Type = quellField.Type
            For Each dao_prop In quellField.Properties
               zielField.Properties.Append(dao_prop)
            Next
            zielTD.Fields.Append(zielField)
         Next
         zielTD.Attributes = quellTD.Attributes
         For Each dao_prop In quellTD.Properties
            zielTD.Properties.Append(dao_prop)
            o_proc.tick()
         Next
         For Each dao_ind In quellTD.Indexes
            o_proc.tick()
            i1_ind = zielTD.CreateIndex(dao_ind.Name)
            For Each i1_field In dao_ind.Fields
               zielField = i1_ind.CreateField(i1_field.Name)
               o_proc.tick()
               For Each dao_prop In i1_field.Properties
                  zielField.Properties.Append(dao_prop)
               Next
               zielField.Attributes = i1_field.Attributes
               i1_ind.Fields.Append(zielField)
            Next
            i1_ind.Primary = dao_ind.Primary
            i1_ind.IgnoreNulls = dao_ind.IgnoreNulls
            i1_ind.Required = dao_ind.Required
            For Each dao_prop In dao_ind.Properties
               i1_ind.Properties.Append(dao_prop)
            Next
            zielTD.Indexes.Append(i1_ind)
         Next
         zielTD.Indexes.Refresh()
         ' From here any error jumps to get_table_err, which reports it and ends the run.
         On Error GoTo get_table_err
         zielDB.TableDefs.Append(zielTD)

      End If
      ' The destination is closed and reopened after the table definition is appended, before a
      ' recordset is opened on it.
      zielDB.Close()
      On Error GoTo get_table_err

      o_proc.tick()
      zielDB = oDaoEngine.OpenDatabase(zielDBName)

      o_proc.tick()
      ' quellDS is opened on the destination and zielDS on the source; rows are read from zielDS
      ' and added to quellDS.
      quellDS = zielDB.OpenRecordset(zielDaoTable)
      If quellDS Is Nothing Then GoTo exit_

      o_proc.tick()
      zielDS = quellDB.OpenRecordset(zielDaoTable)
      If zielDS Is Nothing Then GoTo exit_
      If zielDS.EOF And zielDS.BOF Then GoTo end_do
      zielDS.MoveFirst()
      Do While Not zielDS.EOF
         o_proc.tick()
         ' Keeps a record only if MsgDate is on or after durStart and on or before durEnd, counted
         ' in whole days. E.g. with durStart 3 days before MsgDate and durEnd 2 days after, the
         ' differences are 3 and -2, so the record is copied. A failing MsgDate read leaves Err
         ' set and the record is skipped.
         If flagDuration Then
            Err.Clear()
            bRecordOK = False
            vMsgDate = zielDS.Fields("MsgDate").Value
            lMsgDateDur = DateDiff("d", durStart, vMsgDate)
            If lMsgDateDur >= 0 Then
               lMsgDateDur = DateDiff("d", durEnd, vMsgDate)
               If lMsgDateDur <= 0 Then
                  If Err.Number = 0 Then bRecordOK = True
               End If
            End If
         Else
            bRecordOK = True
         End If
         If bRecordOK Then
            quellDS.AddNew()
            ' Values are copied by field name, so the destination table needs every source field
            ' name.
            For Each zielField In zielDS.Fields
               quellDS.Fields(zielField.Name).Value = zielField.Value
            Next
            quellDS.Update(1, False)
            o_proc.tick()
            If aktion = 2 Or aktion = 3 Then
               ' Rows of a table named TOOLREADY, in any letter case, are copied but never deleted
               ' from the source.
               If UCase(zielDaoTable) = "TOOLREADY" Then
               Else
                  zielDS.Delete()
               End If
            End If
         End If
         zielDS.MoveNext()
         iCount += 1
         ' Fires after 101 records and resets the counter; if the export form is hidden, the run
         ' is stopped.
         If iCount > 100 Then
            iCount = 0
            If fExport.Visible Then
               fExport.doEvents()
            Else
               fExport.stopExport = True
            End If
            If fExport.stopExport Then
               Exit Do
            End If
         End If
      Loop
end_do:
      ' With no table named, control returns to pick the next source table; with a named table the
      ' run ends here.
      If fExport.stopExport = False Then
         If quellDBTable = "" Then GoTo get_table
      End If
loop_exit:
      If fExport.stopExport Then
         app.msgBoxComm("Export stopped!", True)
         GoTo exit_
      End If
      If aktion = 1 Then
         app.msgBoxComm(zielDBName & " copied !", True)
      End If
      If aktion = 2 Then
         app.msgBoxComm(zielDBName & " moved !", True)
      End If
      If aktion = 3 Then
         app.msgBoxComm(zielDBName & " deleted !", True)
      End If
      GoTo exit_
' Reached through On Error GoTo or when a picked table is Nothing; reports the Err text or a
' generic message.
get_table_err:
      If Err.Number <> 0 Then
         app.msgBoxComm("Export Error:" & Err.Description, True)
      Else
         app.msgBoxComm("Export Error! Nothing exported!", True)
      End If
exit_:
      ' Errors are ignored here so that closing objects that were never opened does not stop
      ' exportActive from being reset.
      On Error Resume Next
      zielDB.Close()
      quellDB.Close()
      o_proc.close()
      o_proc = Nothing
      exportActive = False
   End Sub

   ''' <summary>
   ''' Returns the base file name without directory or extension: text from the first dot on is cut
   ''' off, then slen walks back to the last backslash. E.g. "C:\data\msg.mdb" becomes
   ''' "C:\data\msg", slen stops at 8 and the result is "msg". A name without a backslash gives an
   ''' empty result.
   ''' </summary>
   Private Sub getfileName(ByVal s As String, ByRef fileName As String)
      Dim ss As String
      Dim slen As Integer
      If InStr(s, ".") <> 0 Then
         ss = Right(s, Len(s) - InStr(s, ".") + 1)
         s = Left(s, InStr(s, ".") - 1)
      End If
      slen = Len(s)
      If InStr(s, "\") <> 0 Then
         Do Until Mid(s, slen, 1) = "\"
            slen = slen - 1
         Loop
      End If
      Dim s1 As String
      s1 = Left(s, slen)
      ss = Right(s, Len(s) - slen)
      fileName = ss
   End Sub
End Module
