''' <summary>
''' Resource Klasse für Mehrsprachigkeit im Programm<br></br>
'''  <revisionHistory>
''' <revision date="06.07.07">Created</revision>
'''  </revisionHistory>
''' </summary>
Friend Class clsResource

    Public Class clsResourceKeys
        <AttributeUsage(AttributeTargets.Assembly, Inherited:=False)>
        <Runtime.InteropServices.ComVisible(True)>
        Public NotInheritable Class AssemblyProductAttribute
            Inherits Attribute

        End Class
        Private mKey As String
        Private mKeyU As String
        Private mType As enumKeyTypen
        ''' <summary>
        ''' <b>applText</b> 
        ''' "~appl.txt"
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared ReadOnly applText As New clsResourceKeys("~appl.txt", enumKeyTypen.PrefixResValue)
        ''' <summary>
        ''' The product name and a "~" are appended: for a product named Prog, "~appl.txt" becomes
        ''' "~appl.txt.Prog~". If the product name cannot be read, the key is used unchanged.
        ''' </summary>
        Friend Sub New(ByVal key As String, ByVal typ As enumKeyTypen)
            Try
                Static sapn As String = Application.ProductName
                mKey = key & "." & sapn & "~"
                mKeyU = mKey.ToUpper
                mType = typ
            Catch ex As Exception
                mKey = key
                mKeyU = mKey.ToUpper
                mType = typ
            End Try
        End Sub
        ''' <summary>
        ''' Definition status for Resoucekey
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Public Enum enumKeyTypen
            ''' <summary>
            ''' Prefix ressourcekey + Ressource value
            ''' </summary>
            PrefixResValue
            ''' <summary>
            ''' Prefix ressourcekey + Ressourcename + "~" + Ressource value
            ''' </summary>
            PrefixResNameResValue
        End Enum
        Public ReadOnly Property Key() As String
            Get
                Return mKey
            End Get
        End Property
        Public ReadOnly Property Type() As enumKeyTypen
            Get
                Return mType
            End Get
        End Property
        Public ReadOnly Property UpperKey() As String
            Get
                Return mKeyU
            End Get
        End Property
        Public Overloads Function ToString() As String
            Return mKey
        End Function
        Public Overloads Function ToString(ByVal resValue As String) As String
            ' A PrefixResValue key ignores any name: applText.ToString("", "Start") gives
            ' "~appl.txt.Prog~Start" for a product named Prog.
            If mType = enumKeyTypen.PrefixResValue Then Return mKey & resValue
            Try
                msgboxComm("Error while building ResourceKey: Resourcename missing! Value:" & resValue, True)
            Catch ex As Exception

            End Try
            ' After the message a usable key is still returned, with the name left empty.
            Return mKey & "~" & resValue
        End Function
        Public Overloads Function ToString(ByVal resName As String, ByVal resValue As String) As String

            If mType = enumKeyTypen.PrefixResValue Then Return mKey & resValue
            If resName = "" Then
                Try
                    msgboxComm("Error while building ResourceKey: Resourcename missing! Value:" & resValue, True)
                Catch ex As Exception

                End Try
            End If
            Return mKey & resName & "~" & resValue

        End Function
    End Class

#Region "Variables"
#Region "Global"
    ''' <summary>
    ''' Both values are used as column names of the Resources table.
    ''' </summary>
    Friend aktLanguageStr As String = "German" ' Gerätesprache
    Friend prefLanguageStr As String = "German"   ' bevorzugte Sprache erst Deutsch melden sonst wenn mögliche Englisch
    Friend resDataSet As DataSet
    Friend colLangStr As New Collection
    Friend connRes As OleDb.OleDbConnection
    Friend adapRes As OleDb.OleDbDataAdapter
    Friend colUserFktName As Collection
    Friend lastActiveForm As Form
    Friend prevActiveForm As Form
    Friend delWindowsId As String = ""
    Friend hideSplitter As Boolean = False 'Gesamten Splitter verstecken
    ''' <summary>
    ''' These paths are appended to appPath directly, so appPath must not end with a backslash.
    ''' </summary>
    Friend Const ConstDefLangDB As String = "\System\LanguageStrings.mdb"
    Friend Const ConstDefLangLDB As String = "\System\LanguageStrings.ldb"
    Friend Const ConstDefLangDBN As String = "\System\LanguageStrings"
#End Region
#Region "Private"
    Private Const preRes As String = ""
    Private resErr As Boolean
    Private saveRes As Boolean
    ''' <summary>
    ''' Two-level cache: the outer key is the first 9 characters of the upper-case resource key, the
    ''' inner key the whole upper-case key. The rows are the DataRow objects of resDataSet, so
    ''' changes made through the cache are what Save writes.
    ''' </summary>
    Private dicRes As Dictionary(Of String, Dictionary(Of String, DataRow))
    Private appPath As String = ""
    Private Shared appKey As String
#End Region
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Maps the current culture to the column used for lookups and a fallback column. A culture not
    ''' listed, such as German (Austria), falls back to English with German behind it.
    ''' </summary>
    Public Sub New(ByVal applicationPath As String)
        Try
            Select Case System.Globalization.CultureInfo.CurrentCulture.LCID
                Case &H409 'English (United States)
                    aktLanguageStr = "English"
                    prefLanguageStr = "German"
                Case &H809 'English (United Kingdom)
                    aktLanguageStr = "English"
                    prefLanguageStr = "German"
                Case &H407 'German
                    aktLanguageStr = "German"
                    prefLanguageStr = "German"
                Case &H40C 'French
                    aktLanguageStr = "French"
                    prefLanguageStr = "English"
                Case &H408 'Greek
                    aktLanguageStr = "Greek"
                    prefLanguageStr = "English"
                Case &H410 'Italian
                    aktLanguageStr = "Italian"
                    prefLanguageStr = "English"
                Case &H415 'Polish
                    aktLanguageStr = "Polish"
                    prefLanguageStr = "English"
                Case &H419 'Russian
                    aktLanguageStr = "Russian"
                    prefLanguageStr = "English"
                Case &HC0A 'Spanish(International Sort)
                    aktLanguageStr = "Spanish"
                    prefLanguageStr = "English"
                    'Rest on English
                Case Else
                    aktLanguageStr = "English"
                    prefLanguageStr = "German"
            End Select
        Catch ex As Exception

        End Try
        Try
            clearDicRes()
            dicRes = New Dictionary(Of String, Dictionary(Of String, DataRow))
            ' An empty applicationPath means the executable's folder.
            If applicationPath = "" Then
                If appPath = "" Then appPath = Application.StartupPath
            Else
                If appPath = "" Then appPath = applicationPath Else appPath = applicationPath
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
    ''' Writes only when something set saveRes; a failure is shown, not thrown.
    ''' </summary>
    Friend Sub Save()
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
    Private Function saveResourceDB(Optional ByVal testflagSave As Boolean = False) As Long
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
                msgboxComm(exb, "!*** Error update LanguageResources!")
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
                msgboxComm("Delete Line:" & idfields, True)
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
                    msgboxComm(eb, "Error update LanguageResources (1)!")
                Catch ex As Exception

                End Try
            End Try
        End Try
    End Function
    ''' <summary>
    ''' Normalises the key in place through ByRef. A key longer than 250 characters is cut to 249,
    ''' and "~" is appended if missing, so a 260-character key becomes 250 characters. The cache is
    ''' bucketed by the first 9 characters of the upper-case key, and every key built from applText
    ''' starts with "~APPL.TXT", so all of those keys share one bucket. A key shorter than 9
    ''' characters after normalising makes Substring throw, and the function then returns Nothing.
    ''' </summary>
    Private Function getResDic(ByRef orgKey As String, ByRef Key As String) As Dictionary(Of String, DataRow)
        Try
            If orgKey.Length > 250 Then orgKey = orgKey.Substring(0, 249)
            If orgKey.EndsWith("~") = False Then orgKey &= "~"
            Key = orgKey.ToUpper
            Dim subKey As String = Key.Substring(0, 9)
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
            DBFilePath = appPath & ConstDefLangDB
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
            Dim appl As String = clsResourceKeys.applText.Key
            ' Only rows whose ResourceKey begins with this application's key prefix are loaded.
            ' The parameter is positional, and % is the wildcard for Jet through OLE DB.
            adapRes = New OleDb.OleDbDataAdapter("Select * from Resources Where ResourceKey Like ?", connRes)
            adapRes.SelectCommand.Parameters.AddWithValue("@ResourceKey", appl & "%")
            Try
                ' FillSchema before Fill takes the primary key from the table, which Rows.Find in
                ' addResourceVal and the generated update and delete commands depend on.
                adapRes.FillSchema(resDataSet, SchemaType.Source, "Resources")
            Catch exa As Exception
                Call msgboxComm(exa, "")
            End Try
            Try
                adapRes.Fill(resDataSet, "Resources")
            Catch exa As Exception
                Call msgboxComm(exa, "")
            End Try
            Try
                ' The command builder derives the insert, update and delete statements from the
                ' select; commands already set are kept.
                Dim cmdBuilder As New OleDb.OleDbCommandBuilder(adapRes)
                If adapRes.UpdateCommand Is Nothing Then adapRes.UpdateCommand = cmdBuilder.GetUpdateCommand
                If adapRes.InsertCommand Is Nothing Then adapRes.InsertCommand = cmdBuilder.GetInsertCommand
                If adapRes.DeleteCommand Is Nothing Then adapRes.DeleteCommand = cmdBuilder.GetDeleteCommand
            Catch exa As Exception
                Call msgboxComm(exa, "")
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
                    msgboxComm("Column ResourceKey could Not be created !", True)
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
                                msgboxComm("Double Resource Key: " & keyStr & "  Resource:" & sresKey & "   LastAccess:" & sKey & vbNewLine & row.ToString, True)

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
            Call msgboxComm(ex, "")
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
                    Call msgboxComm(ex, "")
                End Try

            End If
        Catch ex As Exception
            Call msgboxComm(ex, "GetLanguageResStr: ")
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
                            msgboxComm("SetLanguageStr LanguageName not found: " & languageName & "  Key:" & key, True)
                        Catch exc As Exception

                        End Try
                    End Try
                End If
            Else
                msgboxComm("SetLanguageStr Key not found: " & setLanguageResStr & "  Key:" & key, True)
            End If
        Catch ex As Exception
            Call msgboxComm(ex, "SetLanguageResStr: ")
        End Try
        Exit Function
    End Function
    ''' <summary>
    ''' Liefert den Text in der aktuellen Sprache.
    ''' </summary>
    ''' <param name="orgVal">Ist ein String im Programmtext der mit mehrsprachigen Sätzen ersetzt werden soll.</param>
    ''' <returns>Tragen Sie dann entsprechende Sätze für die Sprache in die Resourcedatenbank ein.</returns>
    Public Overridable Function resStr(ByVal orgVal As String) As String
        Dim k As String = orgVal
        Try
            k = resStr(orgVal, clsResourceKeys.applText)
        Catch ex As Exception

        End Try
        Return k
    End Function

    Public Overridable Function resStr(ByVal orgVal As String, ByVal typ As clsResourceKeys) As String
        Dim k As String = orgVal
        Try
            k = resStr(orgVal, typ.ToString("", orgVal))
        Catch ex As Exception

        End Try
        Return k
    End Function
    Public Overridable Function resStr(ByVal orgVal As String, ByVal typ As clsResourceKeys, ByVal setGermanToOrgVal As Boolean) As String
        Dim k As String = orgVal
        Try
            k = resStr(orgVal, typ.ToString("", orgVal), setGermanToOrgVal)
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
                    Call msgboxComm(ex, "")
                End Try

            End If
        Catch ex As Exception
            Call msgboxComm(ex, "Get ResStr: ")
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
                    Call msgboxComm(ex, "")
                End Try

            End If
        Catch ex As Exception
            Call msgboxComm(ex, "Get ResStr: ")
        End Try
        Exit Function
    End Function
    ''' <summary>
    ''' A key type that needs a resource name is reported, then both keys are built without one.
    ''' </summary>
    Public Overridable Function resStr(ByVal oldVal As String, ByVal newVal As String, ByVal typ As clsResourceKeys) As String
        resStr = newVal
        Try
            If typ.Type Then
                Try
                    msgboxComm("Error while building ResourceKey: Resourcename missing! Value:" & oldVal, True)
                Catch ex As Exception

                End Try
            End If
            resStr = resStr(oldVal, typ.ToString("", oldVal), newVal, typ.ToString("", newVal))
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
                    Call msgboxComm(ex, "")
                End Try

            End If
        Catch ex As Exception
            Call msgboxComm(ex, "Get ResStr: ")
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
                    msgboxComm("Rowsset not found " & key, True)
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
            msgboxComm(ex, "addResourceVal: " & val.ToString & " Key: " & key)
        End Try
    End Function
    ''' <summary>
    ''' Adds the LastAccess column to an older database through its own connection. A restart is
    ''' needed because the loaded adapter and its generated commands were built without that column.
    ''' If the column already exists the ALTER fails and the error is shown.
    ''' </summary>
    Public Sub addLastAccess()
        Try

            Dim connLang As New OleDb.OleDbConnection(getConnString(appPath & ConstDefLangDB))
            connLang.Open()
            Dim cmdRes As OleDb.OleDbCommand
            Dim sqlAlc As String
            sqlAlc = "ALTER TABLE Resources ADD LastAccess date"
            cmdRes = New OleDb.OleDbCommand(sqlAlc, connLang)
            cmdRes.ExecuteNonQuery()
            connLang.Close()
            msgboxComm("Please restart Application !", True)
        Catch ex As Exception
            msgboxComm(ex, "")
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' getLangID matches column names against these names without their "LG_" prefix.
    ''' </summary>
    Public Enum enumLanguageID
        LG_NONE = -1%
        LG_Neutral = 0
        LG_ChineseSimple = 3
        LG_Chinese = 4
        LG_Czech = 5
        LG_Danish = 6
        LG_German = 7
        LG_Greek = 8
        LG_English = 9
        LG_Spanish = 10
        LG_Finnish = 11
        LG_French = 12
        LG_Hungarian = 14
        LG_Icelandic = 15
        LG_Italian = 16
        LG_Japanese = 17
        LG_Korean = 18
        LG_Dutch = 19
        LG_Norwegian = 20
        LG_Polish = 21
        LG_Portuguese = 22
        LG_Russian = 25
        LG_Serbo_Croatian = 26
        LG_Slovak = 27
        LG_Swedish = 29
        LG_Turkish = 31
        LG_Romanian = 32
        LG_Slovenian = 33
        LG_Albanian = 34
        LG_Estonian = 35
        LG_Lithuanian = 36
        LG_Latvian = 37
        LG_Bulgarian = 38
        LG_Ukrainian = 39
        LG_Arabic = 40
        LG_Brasilian = 41
        LG_Hebrew = 48
        LG_Thai = 49
        LG_Special = 255
    End Enum
    ''' <summary>
    ''' Values are single bits and can be combined, e.g. Service Or MachineStaff is 10.
    ''' </summary>
    <Flags>
    Public Enum enumUserRights
        noRights = 0
        Supervisor = 1
        Service = 2
        ChiefStaff = 4
        MachineStaff = 8
    End Enum
    Public Enum enumLogEntry
        None = 0
        UserLog = 1
        SystemLog = 2
        ApplicationLog = 3
        ADSLog = 4
        NCLog = 5
        PLCLog = 6
        ResourceLog = 7
        ExternLog = 8
    End Enum
#Region "system support methods"
    ''' <summary>
    ''' Returns the first language whose enum name without "LG_" occurs in the upper-case text, e.g.
    ''' "English" gives LG_English. The German spelling "ENGLISCH" also maps to English; anything
    ''' else gives LG_Neutral.
    ''' </summary>
    Friend Function getLangID(ByVal lStr As String) As enumLanguageID
        Try
            getLangID = enumLanguageID.LG_Neutral
            lStr = lStr.ToUpper
            For Each nlstr As String In System.Enum.GetNames(GetType(enumLanguageID))
                If lStr.Contains(nlstr.ToUpper.Substring(3)) Then
                    Try
                        getLangID = CType(System.Enum.Parse(GetType(enumLanguageID), nlstr), enumLanguageID)
                        Return getLangID
                    Catch ex As Exception

                    End Try
                End If
            Next
            If lStr.Contains("ENGLISCH") Then
                Return enumLanguageID.LG_English
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' LG_Neutral and LG_German both give "German" and reset langId to LG_Neutral. Any other value
    ''' gives its enum name without "LG_", e.g. LG_French gives "French". On failure the result is
    ''' "German" and langId becomes LG_Neutral.
    ''' </summary>
    Friend Function getLangStr(ByRef langId As enumLanguageID, Optional ByVal msg As Boolean = False) As String
        Dim langIDVal As enumLanguageID
        Try
            langIDVal = langId
            If langIDVal = enumLanguageID.LG_Neutral Or langIDVal = enumLanguageID.LG_German Then
                getLangStr = enumLanguageID.LG_German.ToString.Substring(3)
                langId = enumLanguageID.LG_Neutral
                Exit Function
            Else
                langIDVal = CType(System.Enum.Parse(GetType(enumLanguageID), CStr(langIDVal)), enumLanguageID)
                getLangStr = langIDVal.ToString.Substring(3)
            End If
        Catch ex As Exception
            If msg Then msgboxComm(ex, "Aktual languageId:" & langId & " not implemeted !")
            langIDVal = enumLanguageID.LG_Neutral
            getLangStr = "German"
        End Try
        langId = langIDVal
    End Function
    ''' <summary>
    ''' Schema used when the database file is missing. ResourceKey is the primary key so Rows.Find
    ''' works, and the language columns match the names the constructor can set. ID and LastAccess
    ''' have no type given and so hold strings.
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
            msgboxComm(ex, "")
        End Try
    End Function
    ''' <summary>
    ''' The path is quoted so it may contain spaces. The Jet 4.0 provider is available only to
    ''' 32-bit processes.
    ''' </summary>
    Friend Function getConnString(ByVal path As String) As String
        getConnString = ""
        getConnString = "Data Source=" & Chr(34) & path & Chr(34) & ";Provider=" & Chr(34) & "Microsoft.Jet.OLEDB.4.0" & Chr(34)
    End Function
#End Region
End Class
