' Works on .mdb files through DAO: it sets a table's Description property, renames a table, adds a
' primary-key index on an ID or Ident field, and creates or extends the Resources table of a
' language database. It also builds an empty DataSet shape and rewrites the WHERE clause of an SQL
' statement. Each DAO routine creates its own DBEngine, opens the database and closes it at the
' end, so no connection is shared between calls. The On Error Resume Next routines test Err.Number
' after risky steps, while createDataset and createPrimaryKey use Try/Catch; failures are reported
' through cLog.msgBoxComm.
Imports DAO

Module modMDB

    '****************************************************************************************************************
    '*
    '* Procedure: insTableBeschreibung
    '*
    '* History:    16.08.2012
    '*
    '****************************************************************************************************************
    Friend Function insTableBeschreibung(ByVal file As String, ByVal table As String, ByVal beschr As String) As Long
        ' Under Resume Next a failing statement is skipped and only sets Err, which is tested at
        ' chosen points. The function returns 1 for failure and 0 for success.
        On Error Resume Next
        '------------------------------------------------------------------------------------------
        'Local Var
        '------------------------------------------------------------------------------------------
        Dim retC As Long
        Dim db As DAO.Database
        Dim tbl As DAO.TableDef

        Dim s As String
        Dim prop As DAO.Property

        '------------------------------------------------------------------------------------------
        'Instance
        '------------------------------------------------------------------------------------------
        retC = 1

        Dim wks As New DBEngine
        If wks Is Nothing Then Return retC


        '------------------------------------------------------------------------------------------
        'Clear Err
        '------------------------------------------------------------------------------------------
        Err.Clear()

        'Check DB
        If IO.Path.GetExtension(file).ToUpper <> ".MDB" Then
            ' A file without the .mdb extension, in any letter case, is left untouched and
            ' reported as success with 0.
            retC = 0
            Return retC
        End If

        'open Database
        db = wks.OpenDatabase(file)

        'If Error Exit
        If Err.Number <> 0 Then
            cLog.msgBoxComm("Insert Tabledescription !  " & Err.Description)
            Return retC
        End If

        'Search Tabledefinition
        tbl = db.TableDefs(table)

        'Set Properties
        tbl.Properties.Item("Description").Value = beschr

        ' When setting the existing Description fails with error 3270, the property is created as
        ' a Variant holding beschr and appended. Other errors fall through to the read-back check
        ' below.
        If Err.Number = 3270 Then
            'Create Property
            prop = tbl.CreateProperty("Description", VariantType.Variant, beschr)

            'Append Property
            tbl.Properties.Append(prop)

        End If

        'Read
        s = tbl.Properties.Item("Description").Value.ToString
        ' Success is decided by reading the property back: 0 only when it now equals beschr;
        ' otherwise retC keeps 1.
        If s = beschr Then retC = 0

        'Close
        db.Close()

        'ClearErr
        Err.Clear()


        Return retC
    End Function

    '****************************************************************************************************************
    '*
    '* Procedure: setTablename
    '*
    '* History:    16.08.2012
    '*
    '****************************************************************************************************************
    Friend Function setTablename(ByVal file As String, ByVal tab As String, ByVal newTab As String) As Long
        ' Only a refused rename returns 1. A failed open or table lookup is shown through cLog,
        ' and the function exits with retC still 0.
        On Error Resume Next
        '------------------------------------------------------------------------------------------
        'Local Var
        '------------------------------------------------------------------------------------------
        Dim retC As Long
        Dim db As DAO.Database
        Dim tbl As DAO.TableDef

        Dim wks As New DBEngine

        '------------------------------------------------------------------------------------------
        'Instance
        '------------------------------------------------------------------------------------------
        retC = 0

        If wks Is Nothing Then Exit Function

        '------------------------------------------------------------------------------------------
        'Clear Err
        '------------------------------------------------------------------------------------------
        Err.Clear()


        'open Database
        db = wks.OpenDatabase(file)

        'If Error Exit
        If Err.Number <> 0 Then
            cLog.msgBoxComm("Error SetTableName !  " & Err.Description)
            Exit Function
        End If

        'Search Tabledefinition
        tbl = db.TableDefs(tab)

        If Err.Number <> 0 Then
            cLog.msgBoxComm("Error SetTableName open Table:" & tab & vbCrLf & Err.Description)
            ' The database is already open at this point, so it is closed before the early exit.
            db.Close()
            Exit Function
        End If

        ' With Resume Next a refused rename, such as a name already in use, is only seen in
        ' Err.Number.
        tbl.Name = newTab

        If Err.Number <> 0 Then
            cLog.msgBoxComm("Error SetTableName rename Table:" & tab & vbCrLf & Err.Description)
            retC = 1
        End If

        'Close
        db.Close()

        'ClearErr
        Err.Clear()

        Return retC
    End Function

    ''' <summary>
    ''' Builds an empty DataSet holding one DataTable named table, with ID as its first column
    ''' followed by the names in col, in order. The columns get no type, so they default to String.
    ''' For example, table "T", ID "Nr" and col {"A","B"} give T with columns Nr, A, B. A duplicate
    ''' column name throws; the error is shown, and the DataSet is returned without the table
    ''' because Tables.Add runs last.
    ''' </summary>
    Friend Function createDataset(ByVal table As String, ByVal ID As String, ByVal col() As String) As DataSet
        Dim dSet As New DataSet
        Dim dTab As DataTable
        Dim dCol As DataColumn

        Try
            'datatable
            dTab = New DataTable(table)

            dCol = New DataColumn(ID)      'ID-Column
            dTab.Columns.Add(dCol)      'Add

            'datacolumns
            For Each s As String In col
                dCol = New DataColumn(s)
                dTab.Columns.Add(dCol)
            Next s

            dSet.Tables.Add(dTab)

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
        Return dSet
    End Function

    ''' <summary>
    ''' Adds a unique primary index named PrimaryKey to table, keyed on its ID field or, when there
    ''' is none, on Ident. The index field is declared as required text of up to 255 characters. If
    ''' neither field exists, the database is closed and nothing is changed.
    ''' </summary>
    Friend Function createPrimaryKey(ByVal file As String, ByVal table As String) As Long
        Dim retC As Long = 1
        Dim db As Database = Nothing

        Try
            'Dao
            Dim wks As New DBEngine
            db = wks.OpenDatabase(file)
            Dim tbl As TableDef = db.TableDefs(table)

            If tbl IsNot Nothing Then
                'ID is Default
                Dim fld As Field = Nothing
                ' Indexing a DAO Fields collection with an unknown name throws, so each lookup is
                ' wrapped and a miss leaves fld as Nothing.
                Try
                    fld = tbl.Fields("ID")
                Catch ex As Exception

                End Try

                If fld Is Nothing Then
                    Try
                        fld = tbl.Fields("Ident")
                    Catch ex As Exception

                    End Try

                End If


                'Nothing Exit
                If fld Is Nothing Then
                    db.Close()
                    wks = Nothing
                    Return retC
                End If

                Dim idx As Index = tbl.CreateIndex("PrimaryKey")
                ' fld is reused here: the table field only supplies the name for the index field
                ' created on this line.
                fld = idx.CreateField(fld.Name, DataTypeEnum.dbText, 255)
                fld.AllowZeroLength = False
                fld.Required = True

                idx.Unique = True
                idx.Primary = True
                ' Append on idx.Fields is invoked through CallByName, so it is resolved late-bound
                ' at run time.
                CallByName(idx.Fields, "Append", CallType.Method, fld)
                tbl.Indexes.Append(idx)

                db.Close()
                wks = Nothing
                Err.Clear()
            End If

        Catch ex As Exception
            ' On any failure, such as a missing table, the error is shown with file and table, and
            ' the database is closed if it was opened; an error from that Close is ignored.
            cLog.msgBoxComm(ex, "MDB: " & file & "  Table:" & table, True)
            If db IsNot Nothing Then
                Try
                    db.Close()
                Catch
                End Try
            End If
            Err.Clear()
        End Try

        Return retC
    End Function

    ''' <summary>
    ''' Generate languagedatabase LanguageStrings.mdb
    ''' </summary>
    ''' <remarks></remarks>
    Friend Function generateLanguageDatabase(ByVal dbLangName As String, ByVal lang As String, Optional ByVal test As Boolean = False) As Integer
        ' Creates the encrypted language database when the file is missing. It then makes sure the
        ' Resources table has ID, ResourceKey, LastAccess, Area, German and English, plus a memo
        ' column named lang when lang is non-empty, and a PrimaryKey index on ResourceKey.
        ' Existing fields are kept, so repeated calls only add what is absent. Resume Next is what
        ' makes the lookups work: a failed TableDefs, Fields or Indexes lookup just leaves the
        ' variable Nothing.
        On Error Resume Next

        Dim db As Database
        Dim tbl As TableDef
        Dim fld As Field
        Dim idx As Index
        Dim newTab As Boolean = False

        Dim sTab As String = "Resources"

        '------------------------------------------------------------
        'Create DB
        '------------------------------------------------------------

        Dim wks As New DBEngine

        'If file exists
        If IO.File.Exists(dbLangName) Then
            'DBLangName
            db = wks.OpenDatabase(dbLangName)

        Else
            'create database Langdatabase dbLangName
            db = wks.CreateDatabase(dbLangName, ";LANGID=0x0409;CP=1252;COUNTRY=0", DatabaseTypeEnum.dbEncrypt)
            ' The new database is closed and opened again; from here on, the routine works the
            ' same way as for an existing file.
            db.Close()
            db = wks.OpenDatabase(dbLangName)
        End If


        'table Resources
        tbl = db.TableDefs(sTab)

        ' A new TableDef stays detached until all its fields and the index are defined; newTab
        ' makes sure it is appended only at the end.
        If tbl Is Nothing Then
            tbl = db.CreateTableDef(sTab)
            newTab = True
        End If

        'Field:ID
        fld = Nothing
        ' fld is cleared before each lookup because a failed lookup leaves the variable unchanged.
        ' Without the reset, the field from the previous step would be taken for this one and the
        ' new field would never be created.
        fld = tbl.Fields("ID")

        If fld Is Nothing Then
            fld = tbl.CreateField("ID", DataTypeEnum.dbLong)
            fld.Required = True
            fld.Attributes = FieldAttributeEnum.dbAutoIncrField
            tbl.Fields.Append(fld)
        Else
            ' An existing ID field without auto-increment triggers a modal message asking the user
            ' to delete the file.
            If (fld.Attributes And FieldAttributeEnum.dbAutoIncrField) <> FieldAttributeEnum.dbAutoIncrField Then
                MsgBox("LanguageStrings.mdb Table:Resource Field:ID has not Attribut dbAutoIncrField" & vbCrLf & _
                       "Solution: Please Delete LanguageStrings.mdb!", MsgBoxStyle.SystemModal)

                fld.Attributes = FieldAttributeEnum.dbAutoIncrField
            End If
        End If

        'Field:ResourceKey
        fld = Nothing
        fld = tbl.Fields("ResourceKey")

        If fld Is Nothing Then
            fld = tbl.CreateField("ResourceKey", DataTypeEnum.dbText, 255)
            fld.AllowZeroLength = False
            fld.Required = True
            tbl.Fields.Append(fld)
        End If

        '------------------------------------------------------------
        'Primary Key
        idx = Nothing
        ' The index is created only when none named PrimaryKey exists; an existing index is not
        ' checked for which field it uses.
        idx = tbl.Indexes("PrimaryKey")

        If idx Is Nothing Then
            idx = tbl.CreateIndex("PrimaryKey")
            fld = idx.CreateField("ResourceKey", DataTypeEnum.dbText, 255)
            fld.AllowZeroLength = False
            fld.Required = True
            idx.Unique = True
            idx.Primary = True
            CallByName(idx.Fields, "Append", CallType.Method, fld)
            tbl.Indexes.Append(idx)
        End If


        'Field:LastAccess
        fld = Nothing
        fld = tbl.Fields("LastAccess")

        If fld Is Nothing Then
            fld = tbl.CreateField("LastAccess", DataTypeEnum.dbDate)
            fld.AllowZeroLength = True      'Empty ok
            fld.Required = False
            tbl.Fields.Append(fld)
        End If

        'Field:Area
        fld = Nothing
        fld = tbl.Fields("Area")

        If fld Is Nothing Then
            fld = tbl.CreateField("Area", DataTypeEnum.dbText, 50)
            fld.AllowZeroLength = True      'Empty ok
            fld.Required = False
            tbl.Fields.Append(fld)
        End If

        'Field:German
        fld = Nothing
        fld = tbl.Fields("German")

        If fld Is Nothing Then
            fld = tbl.CreateField("German", DataTypeEnum.dbMemo)
            fld.AllowZeroLength = True      'Empty ok
            fld.Required = False
            tbl.Fields.Append(fld)
        End If


        'Field:English
        fld = Nothing
        fld = tbl.Fields("English")

        If fld Is Nothing Then
            fld = tbl.CreateField("English", DataTypeEnum.dbMemo)
            fld.AllowZeroLength = True      'Empty ok
            fld.Required = False
            tbl.Fields.Append(fld)
        End If


        ' lang names an extra language column: for example, lang "French" adds a memo field
        ' French, and an empty lang adds nothing.
        If Len(lang) > 0 Then
            'Field:Language
            fld = Nothing
            fld = tbl.Fields(lang)

            If fld Is Nothing Then
                fld = tbl.CreateField(lang, DataTypeEnum.dbMemo)
                fld.AllowZeroLength = True      'Empty ok
                fld.Required = False
                tbl.Fields.Append(fld)
            End If
        End If

        'Append Tabel
        If newTab = True Then
            db.TableDefs.Append(tbl)
        End If

        db.Close()
        wks = Nothing

        Err.Clear()
    End Function


    '------------------------------------------------------------------------------------
    '
    '   Get SQL
    '------------------------------------------------------------------------------------
    Public Function getSql(ByRef query As String, ByRef where As String) As String

        ' Rebuilds query with the given where in place of any WHERE it already has, keeps a GROUP
        ' BY or ORDER BY tail, and ends the statement with a semicolon. Example: query "SELECT a
        ' FROM t WHERE x=1 ORDER BY a;" and where "y=2" give "SELECT a FROM t  Where y=2 ORDER BY
        ' a;", so the old condition x=1 is dropped. An empty query is returned as is.
        On Error Resume Next


        'Sql without Where
        Dim sRet As String = query

        Dim sSql As String = query
        Dim sWhere As String
        Dim sWhat As String = ""
        Dim sGroup As String = ""

        If InStr(where, ";") > 0 Then
            ' where is passed ByRef, so the caller's own variable also loses its semicolons and
            ' gains the Where prefix.
            where = Replace(where, ";", "")
        End If

        ' A where text that contains "where" anywhere, in any letter case, is treated as already
        ' prefixed and used unchanged.
        If Len(where) > 0 AndAlso Not where.ToLower.Contains("where") Then
            where = "Where " & where
        End If

        ' The spaces around the clause keep it apart from the query text; an empty where leaves
        ' just two spaces.
        sWhere = " " & where & " "

        If Len(sSql) > 0 Then
            If InStr(sSql, ";") > 0 Then
                ' Everything from the first semicolon onward is cut off the query.
                sSql = Left$(sSql, InStr(sSql, ";") - 1)
            End If

            ' Positions are found in an uppercase copy and then applied to sSql, which has the
            ' same length.
            Dim sMove As String = UCase(sSql)
            Dim i As Short

            'Where suchen
            i = InStr(sMove, "WHERE")
            ' When a WHERE exists, everything after it except a GROUP (or else ORDER) tail is
            ' dropped. Clearing sMove stops the later searches.
            If i > 0 Then
                'There is an Begin sWHERE Found
                sMove = Right$(sSql, Len(sSql) - i - 5)
                sSql = Left$(sSql, i - 1)

                'GROUP BY
                i = InStr(1, sMove, "GROUP", CompareMethod.Text)
                ' GROUP is preferred; ORDER is searched for only when no GROUP follows the WHERE.
                ' Either way, the tail from that word to the end is kept in sGroup.
                If i = 0 Then i = InStr(1, sMove, "ORDER", CompareMethod.Text)
                If i > 0 Then
                    'There is an Begin sGroup Found
                    sGroup = Right$(sMove, Len(sMove) - i + 1)
                    sMove = Left$(sMove, i - 1)
                End If

                'remove Where
                sMove = ""

            End If
            'Group
            i = InStr(sMove, "GROUP")
            ' Without a WHERE, the GROUP or ORDER tail is split off sSql directly. A tail that
            ' starts at GROUP also carries any ORDER BY after it, and clearing sMove makes the
            ' ORDER search find nothing.
            If i > 0 Then
                'There is an Begin sGroup Found
                sGroup = Right$(sSql, Len(sSql) - i + 1)
                sSql = Left$(sSql, i - 1)

                'remove Where
                sMove = ""

            End If

            'ORDER BY
            i = InStr(sMove, "ORDER")
            If i > 0 Then
                'There is an Begin sOrder Found
                sGroup = Right$(sSql, Len(sSql) - i + 1)
                sSql = Left$(sSql, i - 1)
            End If

            sSql = sSql
            sGroup = sGroup

            sSql = sSql & sWhere & sGroup & ";"

            'SSql-String
            sRet = sSql
        End If

        'Return
        Return sRet
    End Function


End Module
