Imports ProjNetMain.clsConnBuilder

''' <summary>
''' Resource Klasse für Mehrsprachigkeit im Programm<br></br>
''' The texts of every screen, grid, message and function button by language, from the table
''' Resources of System\LanguageStrings.mdb (ResourceKey, Area, LastAccess, German and one column a
''' language). A text not found is recorded with its German text for later translation. It also keeps
''' the register of open screens (addFrmRes) and of user functions (addUserFkt).
'''  <revisionHistory>
''' <revision date="06.07.07">Created</revision>
'''  </revisionHistory>
''' </summary>
Public Class clsResource

#Region "Variables"
    ''' <summary>
    ''' Language used when the current language (modLanguage.aktLanguageStr) has no text.
    ''' </summary>
    Friend prefLanguageStr As String = "German"
    ''' <summary>
    ''' Resource name (screen or area) of the next lookups; written to the Area column of new texts and
    ''' used in keys of the name types of clsResourceKeys.
    ''' </summary>
    Public Property resName As String = ""
#Region "Private"
    Private resErr As Boolean
    Private saveRes As Boolean
    ''' <summary>
    ''' Two-level cache: the outer key is the first 9 characters of the upper-case resource key, the
    ''' inner key the whole upper-case key. The rows are the DataRow objects of resDataSet, so
    ''' changes made through the cache are what Save writes.
    ''' </summary>
    Private dicRes As Dictionary(Of String, Dictionary(Of String, DataRow))
    Private resPath As String = ""
    ''' <summary>
    ''' Registered user functions (userFktData), keyed "function~subfunction".
    ''' </summary>
    Private mColFktList As New Collection
#End Region
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Maps the current culture to the fallback column (English, or German for English cultures).
    ''' The current language starts as German until a user or the language menu sets it.
    ''' applicationPath empty means the program's appPath.
    ''' </summary>
    Public Sub New(ByVal applicationPath As String)
        Try
            Select Case System.Globalization.CultureInfo.CurrentCulture.LCID
                Case &H409, &H809, &H407 'English (United States, United Kingdom), German
                    prefLanguageStr = "German"
                Case Else
                    prefLanguageStr = "English"
            End Select
            If aktLanguageStr = "" Then aktLanguageStr = "German"
        Catch ex As Exception

        End Try
        Try
            clearDicRes()
            dicRes = New Dictionary(Of String, Dictionary(Of String, DataRow))
            If applicationPath = "" Then
                resPath = ProjNetMain.appPath
            Else
                resPath = applicationPath
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Inner dictionaries are cleared before the outer one; a missing cache is ignored.
    ''' </summary>
    Private Sub clearDicRes()
        Try
            If dicRes Is Nothing Then Exit Sub
            For Each itm As KeyValuePair(Of String, Dictionary(Of String, DataRow)) In dicRes
                itm.Value.Clear()
            Next
            dicRes.Clear()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Pending texts are saved before the cache is emptied.
    ''' </summary>
    Public Sub close()
        Try
            Save()
        Catch ex As Exception

        End Try
        Try
            clearDicRes()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Destructor"
    Private Sub FinalizeResource()
        Try
            Save()
        Catch ex As Exception
            Try
                MsgBox(" Update Resource: " & ex.ToString, MsgBoxStyle.SystemModal)
            Catch exc As Exception

            End Try
        End Try
    End Sub
#End Region

#Region "Methoden"
    ''' <summary>
    ''' The language name of a language id, as modLanguage.getLangStr gives it, for programs that ask
    ''' their resource object (projAutostart).
    ''' </summary>
    Public Function getLangStr(ByRef langId As clsConnBuilder.enumLanguageID, Optional ByVal msg As Boolean = False) As String
        Return modLanguage.getLangStr(langId, msg)
    End Function

    ''' <summary>
    ''' Writes only when something set saveRes; a failure is shown, not thrown.
    ''' </summary>
    Public Sub Save()
        Try
            If saveRes Then saveResourceDB() 'Missing Resource in language speichern
        Catch ex As Exception
            Try
                MsgBox(" Update Resource: " & ex.ToString, MsgBoxStyle.SystemModal)
            Catch exc As Exception

            End Try
        End Try
    End Sub


    ''' <summary>
    ''' loadResourceDB replaces this dataset, so a binding made before a reload keeps the old one.
    ''' </summary>
    Public Function LangResDataSource() As DataSet
        Try
            Return resDataSet
        Catch ex As Exception

        End Try
    End Function
    Public Function LangResDataMember() As String
        Try
            Return "Resources"
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns 0 only after a successful update and 1 otherwise, including when no adapter exists
    ''' because the database file was missing. With testflagSave nothing is written unless saveRes
    ''' is set. saveRes is cleared only on success.
    ''' </summary>
    Public Function saveResourceDB(Optional ByVal testflagSave As Boolean = False) As Long
        saveResourceDB = 1
        Try
            'Aenderungen in ResourceDB zurückschreiben
            If adapRes Is Nothing Then
                Exit Function
            ElseIf testflagSave Then
                If Not saveRes Then Exit Function
            End If
            adapRes.Update(resDataSet.Tables("Resources"))
            saveResourceDB = 0
            saveRes = False
        Catch exb As Exception
            Try
                cLog.msgBoxComm(exb, "!*** Error update LanguageResources!")
                ' Only a DBConcurrencyException gets past the cast below. Any other exception
                ' skips the row report and the delete and goes straight to the retry with
                ' ContinueUpdateOnError.
                Dim dt As DataTable = resDataSet.Tables("Resources").GetChanges(DataRowState.Modified)
                ' When a concurrency exception occurs, log all the relevant data.
                Dim ex As DBConcurrencyException = CType(exb, DBConcurrencyException)
                ' Include all exception information. You may need to remove sensitive the sensitive information such as data.
                Dim allDetails As String = ex.ToString
                Dim idfields As String = ""
                Dim id As Integer = 0
                ' The first column of the conflicting row is read as its numeric ID. An empty or
                ' non-numeric value gives 0 through Val and skips the delete.
                id = Val(ex.Row.Item(0))
                For i As Short = 0 To ex.Row.ItemArray.Count - 1
                    idfields &= dt.Columns(i).ColumnName & "=" & ex.Row.Item(i).ToString & "  "
                Next i
                allDetails &= vbCrLf & idfields
                cLog.msgBoxComm("Delete Line:" & idfields, True)
                Try 'delete problem from LanguageStrings.mdb the name starting with number
                    If id > 0 Then 'vorhanden werte lieber anhand von id löschen.
                        If connRes Is Nothing = False Then
                            If connRes.State <> ConnectionState.Open Then
                                connRes.Open()
                            End If
                            ' Deletes the conflicting row directly in the database by ID, outside
                            ' the adapter, before the retry below.
                            Dim sb As String = String.Format("Delete from Resources where ID={0}", id)
                            Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(sb, connRes)
                            cmd.ExecuteNonQuery()
                        End If
                    End If
                Catch exc As Exception

                End Try
            Catch exd As Exception

            End Try

            Try
                ' From here on a failing row gets a RowError instead of stopping the update, so
                ' the remaining changes are still written. saveRes stays set on this path, so the
                ' next Save tries again.
                adapRes.ContinueUpdateOnError = True
                adapRes.Update(resDataSet.Tables("Resources"))
            Catch eb As Exception
                'Error error at update ???
                Try
                    cLog.msgBoxComm(eb, "Error update LanguageResources (1)!")
                Catch ex As Exception

                End Try
            End Try
        End Try
    End Function
    ''' <summary>
    ''' Normalises the key in place through ByRef. A key longer than 250 characters is cut to 249,
    ''' and "~" is appended if missing, so a 260-character key becomes 250 characters. The cache is
    ''' bucketed by the first 9 characters of the upper-case key (the whole key when shorter), so
    ''' all keys of one clsResourceKeys prefix share one bucket.
    ''' </summary>
    Private Function getResDic(ByRef orgKey As String, ByRef Key As String) As Dictionary(Of String, DataRow)
        Try
            If orgKey.Length > 250 Then orgKey = orgKey.Substring(0, 249)
            If orgKey.EndsWith("~") = False Then orgKey &= "~"
            Key = orgKey.ToUpper
            Dim subKey As String = Key.Substring(0, Math.Min(9, Key.Length))
            If dicRes.ContainsKey(subKey) Then
                getResDic = dicRes(subKey)
            Else
                dicRes.Add(subKey, New Dictionary(Of String, DataRow))
                getResDic = dicRes(subKey)
            End If
        Catch ex As Exception

        End Try
    End Function

    Public Function loadResourceDB() As Integer
        loadResourceDB = 0
        ' Pending changes are saved first, since everything below discards the cache, the adapter
        ' and the connection.
        Call FinalizeResource()
        Call colLangStr.Clear()
        Dim DBFilePath As String
        Try
            clearDicRes()
            dicRes = New Dictionary(Of String, Dictionary(Of String, DataRow))
        Catch ex As Exception

        End Try
        Try
            If adapRes Is Nothing = False Then
                adapRes.Dispose()
                adapRes = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            If connRes Is Nothing = False Then
                ' State converts to True for every state except Closed.
                If connRes.State Then
                    connRes.Close()
                End If
                connRes.Dispose()
                connRes = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            'Get a new dataset and fill it with data from the table
            DBFilePath = resPath & ConstDefLangDB
            ' Without the database file an in-memory table is used. No adapter exists, so Save
            ' writes nothing, colLangStr stays empty, and recorded texts are kept only in memory.
            If Not System.IO.File.Exists(DBFilePath) Then
                resDataSet = createLangDataset()
                Exit Function
            End If

            Try
                If resDataSet Is Nothing = False Then
                    If resDataSet.Tables.Contains("Resources") Then resDataSet.Tables("Resources").Clear()
                End If
                resDataSet = New DataSet("Resource")
                If resDataSet.Tables.Contains("Resources") Then resDataSet.Tables("Resources").Clear()
            Catch ex As Exception
            End Try
            connRes = New OleDb.OleDbConnection(getConnString(DBFilePath))
            adapRes = New OleDb.OleDbDataAdapter("Select * from Resources", connRes)
            Try
                ' FillSchema before Fill takes the keys from the table, which the generated update
                ' and delete commands depend on. Rows.Find in addResourceVal searches ResourceKey,
                ' the primary key Modmdb gives the table, also where the file keys the table by ID.
                adapRes.FillSchema(resDataSet, SchemaType.Source, "Resources")
                With resDataSet.Tables("Resources")
                    .PrimaryKey = New DataColumn() {.Columns("ResourceKey")}
                End With
            Catch exa As Exception
                Call cLog.msgBoxComm(exa, "")
            End Try
            Try
                adapRes.Fill(resDataSet, "Resources")
            Catch exa As Exception
                Call cLog.msgBoxComm(exa, "")
            End Try
            Try
                ' The command builder derives the insert, update and delete statements from the
                ' select; commands already set are kept.
                Dim cmdBuilder As New OleDb.OleDbCommandBuilder(adapRes)
                If adapRes.UpdateCommand Is Nothing Then adapRes.UpdateCommand = cmdBuilder.GetUpdateCommand
                If adapRes.InsertCommand Is Nothing Then adapRes.InsertCommand = cmdBuilder.GetInsertCommand
                If adapRes.DeleteCommand Is Nothing Then adapRes.DeleteCommand = cmdBuilder.GetDeleteCommand
            Catch exa As Exception
                Call cLog.msgBoxComm(exa, "")
            End Try
            Dim sKey As String
            Try
                Dim dTab As DataTable = resDataSet.Tables("Resources")
                sKey = dTab.Columns("ResourceKey").ColumnName
            Catch exb As Exception
                Try
                    Dim dTab As DataTable = resDataSet.Tables("Resources")
                    sKey = dTab.Columns("ResourceKey").ColumnName
                Catch exd As Exception
                    resErr = True
                    cLog.msgBoxComm("Column ResourceKey could Not be created !", True)
                    Exit Function
                End Try
            End Try
            ' German is always listed first. Other columns are listed when getLangID maps their
            ' name to a language other than German, so ID, ResourceKey and LastAccess are left
            ' out.
            colLangStr.Add("German", "German")
            For Each cols As DataColumn In resDataSet.Tables("Resources").Columns

                Dim lID As enumLanguageID = getLangID(cols.ColumnName)
                If lID <> enumLanguageID.LG_German And lID <> enumLanguageID.LG_Neutral Then
                    colLangStr.Add(cols.ColumnName, cols.ColumnName)
                End If
            Next


            Dim keyStr As String
            ' Rows with an empty LastAccess are stamped now and set saveRes, so the first load of
            ' such a database writes back. When two rows share the same upper-case key only the
            ' first is cached; the later one is reported and stays in the table.
            For Each row As DataRow In resDataSet.Tables("Resources").Rows
                keyStr = ""
                Try
                    Try
                        keyStr = row.Item("ResourceKey").ToString
                        'The native language has also be updated, else if field is empty
                        If keyStr = "" Then
                            sKey = row.Item("German").ToString
                        Else
                            sKey = row.Item("German").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        sKey = row.Item("LastAccess").ToString
                    Catch ex As Exception
                        sKey = ""
                    End Try
                    Try
                        If sKey = "" Then
                            row.Item("LastAccess") = Now
                            saveRes = True
                        End If
                    Catch ex As Exception

                    End Try
                    If keyStr <> "" Then
                        Dim sresKey As String = ""
                        Try
                            Dim dic As Dictionary(Of String, DataRow) = getResDic(keyStr, sresKey)
                            If dic.ContainsKey(sresKey) = False Then
                                dic.Add(sresKey, row)
                            Else
                                cLog.msgBoxComm("Double Resource Key: " & keyStr & "  Resource:" & sresKey & "   LastAccess:" & sKey & vbNewLine & row.ToString, True)

                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            ' keyStr was normalised by getResDic, so a stored key that was too
                            ' long or lacked the trailing "~" is rewritten and saved.
                            If row.Item("ResourceKey").ToString <> keyStr Then
                                row.Item("ResourceKey") = keyStr
                                saveRes = True
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception
            Call cLog.msgBoxComm(ex, "")
        End Try
    End Function
    ''' <summary>
    ''' Checks the column names found by loadResourceDB. Without a database file the list is empty,
    ''' and even German gives False.
    ''' </summary>
    Public Function langImplemeted(ByVal lang As String) As Boolean
        langImplemeted = False
        Try
            If colLangStr.Contains(lang) Then Return True

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' German is always first, even when no database was loaded.
    ''' </summary>
    Public Function getImplemetedLaguages() As Collection
        Dim langStr As String
        getImplemetedLaguages = New Collection
        getImplemetedLaguages.Add("German", "German")
        Try
            For Each langStr In colLangStr
                If getImplemetedLaguages.Contains(langStr) = False Then
                    getImplemetedLaguages.Add(langStr, langStr)
                End If
            Next

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Looks up one named language, falling back to German and then orgVal, without the
    ''' preferred-language step. A language name that is not a column ends in the outer catch and
    ''' returns an empty string.
    ''' </summary>
    Public Function getLanguageResStr(ByVal orgVal As String, ByVal key As String, Optional ByVal languageName As String = "German") As String
        getLanguageResStr = ""

        Dim keyStr As String = ""
        Dim row As DataRow
        Dim resDic As Dictionary(Of String, DataRow) = getResDic(key, keyStr)
        If resErr Then
            Return orgVal
        End If
        Try
            If resDic.ContainsKey(keyStr) Then
                row = resDic(keyStr)
                If row Is Nothing = False Then
                    getLanguageResStr = ""
                    getLanguageResStr = row.Item(languageName).ToString
                    If getLanguageResStr = "" Then getLanguageResStr = row.Item("German").ToString
                    If getLanguageResStr = "" Then getLanguageResStr = orgVal
                End If
            Else

                'Schreiben in die DB, Übersetzer müssen dies normalerweise übersetzen
                getLanguageResStr = orgVal
                Try
                    addResourceVal(getLanguageResStr, key)
                Catch ex As Exception
                    Call cLog.msgBoxComm(ex, "")
                End Try

            End If
        Catch ex As Exception
            Call cLog.msgBoxComm(ex, "GetLanguageResStr: ")
        End Try
    End Function
    ''' <summary>
    ''' Fills a language cell only when it is empty or null, and returns its previous text, or an
    ''' empty string when it was filled. An unknown key is reported, not added.
    ''' </summary>
    Public Function setLanguageResStr(ByVal text As String, ByVal key As String, ByVal languageName As String) As String
        setLanguageResStr = ""
        Dim keyStr As String = ""
        Dim row As DataRow
        Dim resDic As Dictionary(Of String, DataRow) = getResDic(key, keyStr)
        If resErr Then
            Return text
        End If
        Try
            If resDic.ContainsKey(keyStr) Then
                row = resDic(keyStr)
                If row Is Nothing = False Then
                    Try
                        setLanguageResStr = CStr(row.Item(languageName))
                    Catch ex As Exception
                        setLanguageResStr = ""
                    End Try
                    Try
                        If setLanguageResStr = "" Then 'If language don't exist then value set orgValue
                            row.Item(languageName) = text
                            saveRes = True
                        End If
                    Catch ex As Exception
                        Try
                            cLog.msgBoxComm("SetLanguageStr LanguageName not found: " & languageName & "  Key:" & key, True)
                        Catch exc As Exception

                        End Try
                    End Try
                End If
            Else
                cLog.msgBoxComm("SetLanguageStr Key not found: " & setLanguageResStr & "  Key:" & key, True)
            End If
        Catch ex As Exception
            Call cLog.msgBoxComm(ex, "SetLanguageResStr: ")
        End Try
        Exit Function
    End Function
    ''' <summary>
    ''' Liefert den Text in der aktuellen Sprache.
    ''' </summary>
    ''' <param name="orgVal">Ist ein String im Programmtext der mit mehrsprachigen Sätzen ersetzt werden soll.</param>
    ''' <returns>Tragen Sie dann entsprechende Sätze für die Sprache in die Resourcedatenbank ein.</returns>
    ''' <remarks>Plain program texts are message texts (clsResourceKeys.msgText).</remarks>
    Public Overridable Function resStr(ByVal orgVal As String) As String
        Dim k As String = orgVal
        Try
            k = resStr(orgVal, clsResourceKeys.msgText)
        Catch ex As Exception

        End Try
        Return k
    End Function

    Public Overridable Function resStr(ByVal orgVal As String, ByVal typ As clsResourceKeys) As String
        Dim k As String = orgVal
        Try
            k = resStr(orgVal, typ.ToString(resName, orgVal))
        Catch ex As Exception

        End Try
        Return k
    End Function
    ''' <summary>
    ''' The text stored under a fixed name, e.g. msgText with "VerfolgungFrageInitPos" gives the key
    ''' "~msg.txt~VerfolgungFrageInitPos"; orgVal is its German text.
    ''' </summary>
    Public Overridable Function resStr(ByVal orgVal As String, ByVal typ As clsResourceKeys, ByVal keyName As String) As String
        Dim k As String = orgVal
        Try
            k = resStr(orgVal, typ.ToString(resName, keyName))
        Catch ex As Exception

        End Try
        Return k
    End Function
    Public Overridable Function resStr(ByVal orgVal As String, ByVal typ As clsResourceKeys, ByVal setGermanToOrgVal As Boolean) As String
        Dim k As String = orgVal
        Try
            k = resStr(orgVal, typ.ToString(resName, orgVal), setGermanToOrgVal)
        Catch ex As Exception

        End Try
        Return k
    End Function
    ''' <summary>
    ''' Lookup order is device language, preferred language, German, then orgVal, and a missing
    ''' language column counts as empty. An unknown key is recorded with orgVal as its German text
    ''' for later translation.
    ''' </summary>
    Public Overridable Function resStr(ByVal orgVal As String, ByVal key As String) As String
        resStr = ""
        Dim row As DataRow
        Dim keyStr As String = ""

        Dim resDic As Dictionary(Of String, DataRow) = getResDic(key, keyStr)
        If resErr Then
            Return orgVal
        End If
        Try
            If resDic.ContainsKey(keyStr) Then
                row = resDic(keyStr)
                If row Is Nothing = False Then
                    Try
                        resStr = row.Item(aktLanguageStr).ToString
                    Catch ex As Exception
                        resStr = ""
                    End Try
                    Try
                        If resStr = "" Then resStr = row.Item(prefLanguageStr).ToString
                    Catch ex As Exception
                        resStr = ""
                    End Try
                    If resStr = "" Then resStr = row.Item("German").ToString
                    If resStr = "" Then resStr = orgVal
                    ' Stamping LastAccess changes the row but does not set saveRes, so it reaches
                    ' the database only when another change triggers a save.
                    Try
                        row.Item("LastAccess") = Now
                    Catch ex As Exception
                    End Try
                End If
            Else
                Try
                    'Schreiben in die DB, Übersetzer müssen dies normalerweise übersetzen
                    addResourceVal(orgVal, key)
                    resStr = orgVal
                Catch ex As Exception
                    Call cLog.msgBoxComm(ex, "")
                End Try

            End If
        Catch ex As Exception
            Call cLog.msgBoxComm(ex, "Get ResStr: ")
        End Try
        Exit Function
    End Function
    Public Overridable Function resStr(ByVal orgVal As String, ByVal key As String, ByVal setGermanToOrgVal As Boolean) As String
        resStr = ""
        Dim row As DataRow
        Dim keyStr As String = ""

        ' getResDic rewrites key through ByRef, so the ResourceKey written below is the truncated,
        ' "~"-terminated form.
        Dim resDic As Dictionary(Of String, DataRow) = getResDic(key, keyStr)
        If resErr Then
            Return orgVal
        End If

        Try
            If resDic.ContainsKey(keyStr) Then
                row = resDic(keyStr)
                If row Is Nothing = False Then

                    Try
                        'German setzen falls neu uebebrsetzt ist 
                        resStr = row.Item("German").ToString
                        ' German is replaced by orgVal when it is empty, or when it differs and
                        ' setGermanToOrgVal is set. A difference only in letter case never causes
                        ' a write.
                        If resStr = "" Or (resStr <> orgVal And setGermanToOrgVal) Then
                            If orgVal.ToUpper <> resStr.ToUpper Then
                                row.Item("German") = orgVal
                                row.Item("ResourceKey") = If(key Is Nothing, "", key)
                                saveRes = True
                                resDic.Remove(keyStr)
                                resDic.Add(keyStr, row)
                            End If

                        End If
                        Try
                            row.Item("LastAccess") = Now
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception

                    End Try
                    Try
                        resStr = row.Item(aktLanguageStr).ToString 'get wenn nicht da Return german
                    Catch ex As Exception
                        resStr = ""
                    End Try
                    Try
                        If resStr = "" Then resStr = row.Item(prefLanguageStr).ToString
                    Catch ex As Exception
                        resStr = ""
                    End Try
                    If resStr = "" Then resStr = row.Item("German").ToString
                    If resStr = "" Then resStr = orgVal
                End If
            Else
                Try
                    'Schreiben in die DB, Übersetzer müssen dies normalerweise übersetzen
                    addResourceVal(orgVal, key)
                Catch ex As Exception
                    Call cLog.msgBoxComm(ex, "")
                End Try

            End If
        Catch ex As Exception
            Call cLog.msgBoxComm(ex, "Get ResStr: ")
        End Try
        Exit Function
    End Function
    ''' <summary>
    ''' Replaces the text oldVal by newVal under keys of the given type (built with resName).
    ''' </summary>
    Public Overridable Function resStr(ByVal oldVal As String, ByVal newVal As String, ByVal typ As clsResourceKeys) As String
        resStr = newVal
        Try
            resStr = resStr(oldVal, typ.ToString(resName, oldVal), newVal, typ.ToString(resName, newVal))
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Moves the row of oldKey to newKey and sets its German text to newVal. newKey is cut to 100
    ''' characters before "~" is appended, a shorter limit than the 249 in getResDic.
    ''' </summary>
    Public Overridable Function resStr(ByVal oldVal As String, ByVal oldKey As String, ByVal newVal As String, ByVal newKey As String) As String
        resStr = ""
        Dim row As DataRow
        Dim keyStr As String = ""

        Dim newKeyUp As String

        If newKey.Length > 100 Then newKey = newKey.Substring(0, 100)
        If newKey.EndsWith("~") = False Then newKey &= "~"
        newKeyUp = newKey.ToUpper


        Dim resDic As Dictionary(Of String, DataRow) = getResDic(oldKey, keyStr)
        If resErr Then
            Return newVal
        End If

        Try
            If resDic.ContainsKey(keyStr) Then
                row = resDic(keyStr)
                If row Is Nothing = False Then
                    row.Item("German") = newVal
                    row.Item("ResourceKey") = If(newKey Is Nothing, "", newKey)
                    resDic.Remove(keyStr)

                    Try
                        ' An entry already cached under the new key is dropped so the moved row
                        ' takes its place; the dropped row stays in the table.
                        If resDic.ContainsKey(newKeyUp) Then resDic.Remove(newKeyUp)
                    Catch exc As Exception

                    End Try
                    resDic.Add(newKeyUp, row)


                    saveRes = True
                    Try
                        resStr = row.Item(aktLanguageStr).ToString 'get wenn nicht da Return german
                    Catch ex As Exception
                        resStr = ""
                    End Try
                    Try
                        If resStr = "" Then resStr = row.Item(prefLanguageStr).ToString
                    Catch ex As Exception
                        resStr = ""
                    End Try
                    If resStr = "" Then resStr = row.Item("German").ToString
                    If resStr = "" Then resStr = newVal
                    Try
                        row.Item("LastAccess") = Now
                    Catch ex As Exception
                    End Try
                End If
            Else
                Try
                    'Schreiben in die DB, Übersetzer müssen dies normalerweise übersetzen
                    addResourceVal(newVal, newKey)
                Catch ex As Exception
                    Call cLog.msgBoxComm(ex, "")
                End Try

            End If
        Catch ex As Exception
            Call cLog.msgBoxComm(ex, "Get ResStr: ")
        End Try
        Exit Function
    End Function

    ''' <summary>
    ''' Records val as the German text of key. An empty key or a missing dataset does nothing. key
    ''' is normalised in place by getResDic, so the stored ResourceKey ends with "~".
    ''' </summary>
    Public Function addResourceVal(ByVal val As String, ByVal key As String, Optional ByVal changeVal As Boolean = False) As Integer
        Dim boolnew As Boolean, boolChanged As Boolean
        Dim pKeyValues(0) As Object

        Dim rKeyStr As String = ""
        addResourceVal = 1
        If key = "" Then Exit Function
        If resDataSet Is Nothing Then Exit Function
        Dim resDic As Dictionary(Of String, DataRow) = getResDic(key, rKeyStr)

        Try
            Dim row As DataRow
            If resDic.ContainsKey(rKeyStr) Then
                row = resDic(rKeyStr)
                If row Is Nothing = False Then
                    ' An already cached row keeps its German text unless that text is empty or
                    ' changeVal is set. LastAccess is stamped either way.
                    If row.Item("German").ToString = "" Or changeVal Then
                        If row.Item("German").ToString <> val Then
                            row.Item("German") = val
                            boolChanged = True
                            saveRes = True
                        End If
                        If row.Item("ResourceKey").ToString <> If(key Is Nothing, "", key) Then
                            row.Item("ResourceKey") = If(key Is Nothing, "", key)
                            boolChanged = True
                            saveRes = True
                        End If
                        resDic.Remove(rKeyStr)
                        resDic.Add(rKeyStr, row)
                    End If
                    Try
                        row.Item("LastAccess") = Now
                    Catch ex As Exception
                    End Try
                Else
                    cLog.msgBoxComm("Rowsset not found " & key, True)
                End If
            Else

                Try
                Catch ex As Exception

                End Try
                ' Rows.Find searches the primary key, which is ResourceKey in the table from
                ' createLangDataset. A row found here is in the table but not cached, and its
                ' German text is overwritten without the checks above.
                row = resDataSet.Tables("Resources").Rows.Find(If(key Is Nothing, "", key))
                If row Is Nothing Then
                    row = resDataSet.Tables("Resources").NewRow
                    row.Item("German") = val
                    row.Item("ResourceKey") = If(key Is Nothing, "", key)
                    Try
                        row.Item("Area") = resName
                    Catch ex As Exception
                    End Try
                    resDataSet.Tables("Resources").Rows.Add(row)
                    If resDic.ContainsKey(rKeyStr) Then resDic.Remove(rKeyStr)
                    resDic.Add(rKeyStr, row)
                    Try
                        row.Item("LastAccess") = Now
                    Catch ex As Exception
                    End Try
                Else
                    row.Item("German") = val
                    row.Item("ResourceKey") = If(key Is Nothing, "", key)
                    If resDic.ContainsKey(rKeyStr) Then resDic.Remove(rKeyStr)
                    resDic.Add(rKeyStr, row)
                    Try
                        row.Item("LastAccess") = Now
                    Catch ex As Exception
                    End Try

                End If
                boolnew = True
                saveRes = True
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "addResourceVal: " & val.ToString & " Key: " & key)
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Schema used when the database file is missing. ResourceKey is the primary key so Rows.Find
    ''' works. ID and LastAccess have no type given and so hold strings.
    ''' </summary>
    Friend Function createLangDataset() As DataSet
        Dim dtResources As DataTable
        Dim dc As DataColumn
        Dim pKey(1) As DataColumn
        createLangDataset = New DataSet
        Try
            dtResources = New DataTable("Resources")
            dc = New DataColumn("ID")
            dtResources.Columns.Add(dc)
            dc = New DataColumn("LastAccess")
            dtResources.Columns.Add(dc)
            dc = New DataColumn("Area", System.Type.GetType("System.String"))
            dtResources.Columns.Add(dc)
            dc = New DataColumn("ResourceKey", System.Type.GetType("System.String"))
            dtResources.Columns.Add(dc)
            pKey(0) = dc
            dc = New DataColumn("German", System.Type.GetType("System.String"))
            dtResources.Columns.Add(dc)
            dc = New DataColumn("English", System.Type.GetType("System.String"))
            dtResources.Columns.Add(dc)
            dc = New DataColumn("French", System.Type.GetType("System.String"))
            dtResources.Columns.Add(dc)
            dc = New DataColumn("Greek", System.Type.GetType("System.String"))
            dtResources.Columns.Add(dc)
            dc = New DataColumn("Italian", System.Type.GetType("System.String"))
            dtResources.Columns.Add(dc)
            dc = New DataColumn("Polish", System.Type.GetType("System.String"))
            dtResources.Columns.Add(dc)
            dc = New DataColumn("Russian", System.Type.GetType("System.String"))
            dtResources.Columns.Add(dc)
            dc = New DataColumn("Spanish", System.Type.GetType("System.String"))
            dtResources.Columns.Add(dc)
            dtResources.PrimaryKey = pKey
            createLangDataset.Tables.Add(dtResources)
        Catch ex As Exception
            cLog.msgBoxComm(ex, "")
        End Try
    End Function

#Region "Screens"
    ''' <summary>
    ''' The registered screen resources of a form; Nothing when the form has none.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal frm As Form) As clsFormRes
        Get
            If dicFrmRes IsNot Nothing Then
                For Each cFrmRes As clsFormRes In dicFrmRes.Values
                    If cFrmRes.getForm Is frm Then Return cFrmRes
                Next
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Registers an open screen under its resource name; a second screen of the same name replaces it.
    ''' </summary>
    Friend Sub addFrmRes(ByVal cFrmRes As clsFormRes, ByVal name As String)
        If dicFrmRes Is Nothing Then dicFrmRes = New Dictionary(Of String, clsFormRes)
        dicFrmRes(name) = cFrmRes
    End Sub

    Friend Sub delFrmRes(ByVal cFrmRes As clsFormRes)
        If dicFrmRes Is Nothing Then Exit Sub
        For Each itm As KeyValuePair(Of String, clsFormRes) In dicFrmRes.ToList
            If itm.Value Is cFrmRes Then dicFrmRes.Remove(itm.Key)
        Next
    End Sub

    ''' <summary>
    ''' The resource row (Text, Msg, KeyMsg, UserRights, UserFkt, Image ...) of a control of the screen
    ''' registered under frmResName; Nothing when the screen or the control is unknown.
    ''' </summary>
    Friend Function DataRowForm(ByVal frmResName As String, ByVal ctrlName As String) As DataRow
        DataRowForm = Nothing
        Try
            If dicFrmRes IsNot Nothing AndAlso dicFrmRes.ContainsKey(frmResName) Then
                DataRowForm = dicFrmRes(frmResName).DataRow(ctrlName)
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Loads the texts of every open screen again, e.g. after a language change; the progress bar
    ''' (if any) steps once a screen.
    ''' </summary>
    Public Sub refreshAllScreens(Optional ByRef progressBar As ProgressBar = Nothing)
        If dicFrmRes Is Nothing Then Exit Sub
        For Each cFrmRes As clsFormRes In dicFrmRes.Values.ToList
            Try
                cFrmRes.refresh()
                If progressBar IsNot Nothing Then showLoadingInfo(progressBar)
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' True while one of the resource edit forms is shown.
    ''' </summary>
    Public ReadOnly Property isEditMode As Boolean
        Get
            For Each f As Form In New Form() {fEditFrmRes, fEditGridRes, fEditGridDropDownRes, fEditMySettings}
                If f IsNot Nothing AndAlso Not f.IsDisposed AndAlso f.Visible Then Return True
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Closes the resource edit forms that are shown (their FormClosing saves and hides them).
    ''' </summary>
    Public Sub closeEditForms()
        For Each f As Form In New Form() {fEditFrmRes, fEditGridRes, fEditGridDropDownRes, fEditMySettings}
            Try
                If f IsNot Nothing AndAlso Not f.IsDisposed AndAlso f.Visible Then f.Close()
            Catch ex As Exception

            End Try
        Next
    End Sub
#End Region

#Region "User functions"
    ''' <summary>
    ''' All registered user functions (userFktData).
    ''' </summary>
    Public ReadOnly Property colFktList As Collection
        Get
            Return mColFktList
        End Get
    End Property

    ''' <summary>
    ''' Registers a user function for the function editor and the buttons; the first registration of
    ''' a function~subfunction pair stays. DefIcon is the default icon of its buttons.
    ''' </summary>
    Public Sub addUserFkt(ByVal fktName As String, ByVal subFktName As String, Optional ByVal stddImageId As projStyleIcons.StyleIcons.DefIconNames = 0)
        Try
            Dim key As String = fktName & "~" & subFktName
            If mColFktList.Contains(key) Then Exit Sub
            Dim uf As New userFktData
            uf.FuncName = fktName
            uf.SubFuncName = subFktName
            uf.FuncStr = fktName & " " & subFktName
            uf.Path = ""
            uf.Param = ""
            uf.DefIcon = stddImageId
            mColFktList.Add(uf, key)
        Catch ex As Exception
            cLog.msgBoxComm(ex, "addUserFkt " & fktName & "~" & subFktName)
        End Try
    End Sub

    ''' <summary>
    ''' The user function of a function text "function~subfunction[~path~parameter]". Not registered:
    ''' an empty entry (FuncStr Nothing) with the icon NULL.
    ''' </summary>
    Friend Function getUserFkt(ByVal fkt As String) As userFktData
        Try
            Dim parts() As String = fkt.Split("~"c)
            Dim key As String = parts(0) & "~" & If(parts.Length > 1, parts(1), "")
            If mColFktList.Contains(key) Then Return CType(mColFktList(key), userFktData)
        Catch ex As Exception

        End Try
        Dim none As New userFktData
        none.DefIcon = projStyleIcons.StyleIcons.DefIconNames.NULL
        Return none
    End Function

    ''' <summary>
    ''' A function button or function command: the screen it belongs to gets it first, then (if not
    ''' handled) the program through clsConnBuilder.evUserFkt; a command from code, of no screen, then
    ''' every screen.
    ''' </summary>
    Friend Sub fireFktButtonEvent(ByRef e As clsFormRes.evUserFktArgs)
        Try
            If e.cFormRes IsNot Nothing Then e.cFormRes.fireFktButtonEvent(e)
        Catch ex As Exception

        End Try
        Try
            If Not e.handled AndAlso cBuild IsNot Nothing Then cBuild.fireFktButtonEvent(e)
        Catch ex As Exception

        End Try
        Try
            ' A call from code (cBuild.handleFkt) names no screen: it goes to every screen, where the
            ' one that registered the function (addUserFkt) handles it.
            If e.cFormRes Is Nothing AndAlso Not e.handled AndAlso dicFrmRes IsNot Nothing Then
                For Each cFrmRes As clsFormRes In dicFrmRes.Values.ToList
                    cFrmRes.fireFktButtonEvent(e)
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' An error line goes to every open screen and to the program.
    ''' </summary>
    Friend Sub fireErrLineEvent(ByVal e As clsFormRes.evErrLineArgs)
        Try
            If dicFrmRes IsNot Nothing Then
                For Each cFrmRes As clsFormRes In dicFrmRes.Values.ToList
                    cFrmRes.fireErrLineEvent(e)
                Next
            End If
        Catch ex As Exception

        End Try
        Try
            If cBuild IsNot Nothing Then cBuild.fireErrLineEvent(e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A released key goes to the function buttons of every open screen (back to the plain layer).
    ''' </summary>
    Friend Sub fktKeyUp(ByVal e As KeyEventArgs)
        If dicFrmRes Is Nothing Then Exit Sub
        For Each cFrmRes As clsFormRes In dicFrmRes.Values.ToList
            Try
                cFrmRes.fktKeyUp(e)
            Catch ex As Exception

            End Try
        Next
    End Sub
#End Region

#Region "Database"
    Private Function execLangDB(ByVal sql As String) As Boolean
        execLangDB = False
        Try
            saveResourceDB(True)
            Using conn As New OleDb.OleDbConnection(getConnString(resPath & ConstDefLangDB))
                conn.Open()
                Using cmd As New OleDb.OleDbCommand(sql, conn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            execLangDB = True
        Catch ex As Exception
            cLog.msgBoxComm(ex, sql, True)
        End Try
        loadResourceDB()
    End Function

    ''' <summary>
    ''' Adds the column of a language to LanguageStrings.mdb (made when missing) and loads it.
    ''' </summary>
    Public Sub addLangColumn(ByVal lang As String)
        Try
            saveResourceDB(True)
            generateLanguageDatabase(resPath & ConstDefLangDB, lang)
        Catch ex As Exception
            cLog.msgBoxComm(ex, "addLangColumn " & lang, True)
        End Try
        loadResourceDB()
    End Sub

    ''' <summary>
    ''' Removes the column of a language with all its texts. German, the key columns and unknown
    ''' names are refused.
    ''' </summary>
    Public Sub deleteLangColumn(ByVal lang As String)
        If Not langImplemeted(lang) OrElse lang = "German" Then
            cLog.msgBoxComm("Language " & lang & " can't be deleted!", True)
            Exit Sub
        End If
        execLangDB("ALTER TABLE Resources DROP COLUMN [" & lang & "]")
    End Sub

    ''' <summary>
    ''' Deletes every text, then makes the table anew; the screens record their texts again as they
    ''' are shown.
    ''' </summary>
    Public Sub genNewResourceDB()
        Try
            saveResourceDB(True)
            Using conn As New OleDb.OleDbConnection(getConnString(resPath & ConstDefLangDB))
                conn.Open()
                Using cmd As New OleDb.OleDbCommand("DELETE FROM Resources", conn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            cLog.msgBoxComm(ex, "genNewResourceDB", True)
        End Try
        Try
            generateLanguageDatabase(resPath & ConstDefLangDB, "")
        Catch ex As Exception

        End Try
        loadResourceDB()
        refreshAllScreens()
    End Sub

    ''' <summary>
    ''' Deletes the texts not read for the given number of years (LastAccess older, or empty).
    ''' </summary>
    Public Sub deleteUnusedResources(ByVal years As Integer)
        Try
            saveResourceDB(True)
            Using conn As New OleDb.OleDbConnection(getConnString(resPath & ConstDefLangDB))
                conn.Open()
                Using cmd As New OleDb.OleDbCommand("DELETE FROM Resources WHERE LastAccess IS NULL OR LastAccess < ?", conn)
                    cmd.Parameters.AddWithValue("@LastAccess", Now.AddYears(-years))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            cLog.msgBoxComm(ex, "deleteUnusedResources", True)
        End Try
        loadResourceDB()
    End Sub
#End Region
End Class