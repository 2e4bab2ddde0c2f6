''' <summary>
''' Builds and seeds the reason and message tables of an encrypted Access database under the
''' application's system folder, and resolves database connection strings through a COM component.
''' generateBDATexte opens the file or creates it, then works through UserReasons, MsgId and
''' ResourceTexte in that fixed order. For each table it creates the table and any missing column,
''' then adds default rows only when the table has no rows at all. Every DAO lookup runs under On
''' Error Resume Next, so a missing object leaves its variable Nothing and steers the code into the
''' create branch. getDBConnString returns its input unchanged whenever the COM call fails.
''' </summary>
Module modQuery


    ''' <summary>
    ''' Creates BDA-UserTexte.mdb and its three tables if they are missing, and fills each table
    ''' with defaults only when it is empty. Returns -1 if the database can be neither opened nor
    ''' created, otherwise 0.
    ''' </summary>
    Friend Function generateBDATexte() As Integer

        ' Every failing statement below is skipped instead of raised, and the method uses this as
        ' its existence test: looking up a missing database, table, field or index throws and
        ' leaves the target variable as it was.
        On Error Resume Next

        Dim dbe As DAO.DBEngine

        Dim db As DAO.Database
        Dim tdf As DAO.TableDef
        Dim rst As DAO.Recordset
        Dim fld As DAO.Field
        Dim idx As DAO.Index

        Dim tablename As String
        Dim path As String = appPath & "\system\" & "BDA-UserTexte.mdb"

        dbe = New DAO.DBEngine

        ' Reset to Nothing first so that a failed OpenDatabase leaves db empty and the create
        ' branch runs instead of reusing an older value.
        db = Nothing
        db = dbe.OpenDatabase(path)
        If db Is Nothing Then
            ' The new file is created encrypted, closed and opened again, so from here on db
            ' refers to it through the same OpenDatabase path as an existing file would.
            db = dbe.CreateDatabase(path, DAO.LanguageConstants.dbLangGeneral, DAO.DatabaseTypeEnum.dbEncrypt)
            db.Close()
            db = dbe.OpenDatabase(path)
        End If
        ' Still Nothing only when both opening and creating failed; Err is cleared so the caller
        ' sees just the -1.
        If db Is Nothing Then
            Err.Clear()
            Return -1
        End If

        ' Open the table.
        tablename = "UserReasons"
        tdf = Nothing
        ' Indexing TableDefs by a missing name throws; under Resume Next tdf stays Nothing and a
        ' new TableDef is made that is not yet part of the database.
        tdf = db.TableDefs(tablename)
        If tdf Is Nothing Then
            tdf = db.CreateTableDef(tablename)
        End If

        ' Add a field to the table.
        fld = Nothing
        ' A new TableDef has no fields, so every field lookup fails and each column is created;
        ' for an existing table only the columns it lacks are added.
        fld = tdf.Fields("ID")
        If fld Is Nothing Then
            fld = tdf.CreateField("ID", DAO.DataTypeEnum.dbLong)
            fld.DefaultValue = 0
            fld.AllowZeroLength = True
            fld.Required = False
            tdf.Fields.Append(fld)
            ' Appending the TableDef right after its first field is what stores a new table in the
            ' database; when the table is already in the collection, as after the later fields,
            ' the Append raises an error that Resume Next passes over.
            db.TableDefs.Append(tdf)
        End If
        ' Errors never stop the flow here, so clearing Err only keeps an earlier failure from
        ' being carried along in it.
        Err.Clear()

        ' Add a field to the table.
        fld = Nothing
        fld = tdf.Fields("MsgText")
        If fld Is Nothing Then
            fld = tdf.CreateField("MsgText", DAO.DataTypeEnum.dbText)
            fld.DefaultValue = ""
            fld.AllowZeroLength = True
            fld.Required = False
            tdf.Fields.Append(fld)
            db.TableDefs.Append(tdf)
        End If

        ' Add a field to the table.
        fld = Nothing
        fld = tdf.Fields("MsgId")
        If fld Is Nothing Then
            fld = tdf.CreateField("MsgId", DAO.DataTypeEnum.dbInteger)
            ' New rows get MsgId 10 unless a value is given, the same code as the first row seeded
            ' below.
            fld.DefaultValue = 10
            fld.AllowZeroLength = True
            fld.Required = False
            tdf.Fields.Append(fld)
            db.TableDefs.Append(tdf)
        End If

        idx = Nothing
        ' The primary key is built only if the table has no index named ID; the index's
        ' CreateField merely names the column it covers, and the unique primary index rejects a
        ' second row with the same ID.
        idx = tdf.Indexes("ID")
        If idx Is Nothing Then
            idx = tdf.CreateIndex("ID")
            fld = idx.CreateField("ID")
            fld.Required = False
            'set flags
            idx.Clustered = False
            idx.Unique = True 'Primary Key!
            idx.Primary = True
            'add Index to table
            idx.Fields.Append(fld)
            tdf.Indexes.Append(idx)
        End If

        rst = Nothing
        ' Opened from a query so the recordset supports FindFirst and NoMatch; a failed open
        ' leaves rst Nothing and the whole seeding block is skipped.
        rst = db.OpenRecordset("Select * from UserReasons")

        'check if an empty tbl
        If Not rst Is Nothing Then

            ' Seeding is all or nothing per table: RecordCount is above zero as soon as the table
            ' holds any row, so a table that already has data, even just part of the defaults, is
            ' left as it is.
            If rst.RecordCount > 0 Then
                GoTo errExit
            End If

            ' On an empty recordset MoveFirst throws and is skipped; FindFirst then reports
            ' NoMatch and the row is added.
            rst.MoveFirst()
            rst.FindFirst("MsgId=10")

            If (rst.NoMatch) Then
                ' The eight rows pair ID 1 to 8 with MsgId 10 to 17, for example ID 5 with MsgId
                ' 14; the same numbers 10 to 17 are seeded as MsgId rows of the next table.
                rst.AddNew()
                rst.Fields("ID").Value = 1
                rst.Fields("MsgText").Value = "Pause"
                rst.Fields("MsgId").Value = 10
                rst.Update(1)
            Else
                GoTo errExit
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=11")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 2
                rst.Fields("MsgText").Value = "Wartungsarbeiten"
                rst.Fields("MsgId").Value = 11
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=12")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 3
                rst.Fields("MsgText").Value = "Materialmangel: Rohmaterial fehlt"
                rst.Fields("MsgId").Value = 12
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=13")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 4
                rst.Fields("MsgText").Value = "Auftragsmangel: Keine Aufträge vorhanden"
                rst.Fields("MsgId").Value = 13
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=14")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 5
                rst.Fields("MsgText").Value = "Störung elektrisch"
                rst.Fields("MsgId").Value = 14
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=15")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 6
                rst.Fields("MsgText").Value = "Störung mechanisch"
                rst.Fields("MsgId").Value = 15
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=16")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 7
                rst.Fields("MsgText").Value = "Störung fehlerhafte Daten"
                rst.Fields("MsgId").Value = 16
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=17")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 8
                rst.Fields("MsgText").Value = "Störung Steuerungsablauf"
                rst.Fields("MsgId").Value = 17
                rst.Update(1)
            End If

        End If


' Not an error handler: this label, like errExit1 and errExit2, only marks where the next table's
' setup begins, so skipping a table's seeding jumps straight on to the next table.
errExit:

        ' Table "MsgId"
        ' Add Table
        tablename = "MsgId"
        tdf = Nothing

        tdf = db.TableDefs(tablename)
        If tdf Is Nothing Then
            tdf = db.CreateTableDef(tablename)
        End If

        ' Add a field to the table.
        Err.Clear()

        fld = Nothing
        fld = tdf.Fields("MsgId")
        If fld Is Nothing Then
            ' Here MsgId is declared as Long, while UserReasons declares its MsgId as Integer;
            ' this table gets no index.
            fld = tdf.CreateField("MsgId", DAO.DataTypeEnum.dbLong)
            fld.DefaultValue = 0
            fld.AllowZeroLength = True
            fld.Required = False
            tdf.Fields.Append(fld)
            db.TableDefs.Append(tdf)
        End If

        ' Add a field to the table.
        Err.Clear()

        fld = Nothing
        fld = tdf.Fields("Text")
        If fld Is Nothing Then
            fld = tdf.CreateField("Text", DAO.DataTypeEnum.dbText)
            fld.DefaultValue = ""
            fld.AllowZeroLength = True
            fld.Required = False
            tdf.Fields.Append(fld)
            db.TableDefs.Append(tdf)
        End If

        rst = Nothing
        ' The same RecordCount test as for UserReasons follows, so any existing row leaves this
        ' table unseeded too.
        rst = db.OpenRecordset("Select * from MsgId")

        'check if an empty tbl
        If Not rst Is Nothing Then

            If rst.RecordCount > 0 Then
                GoTo errExit1
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=1")
            If (rst.NoMatch) Then
                ' Thirteen codes are seeded, 1 to 5 and 10 to 17, leaving 6 to 9 without a row.
                rst.AddNew()
                rst.Fields("MsgId").Value = 1
                rst.Fields("Text").Value = "Stop"
                rst.Update(1)
            End If


            rst.MoveFirst()
            rst.FindFirst("MsgId=2")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("MsgId").Value = 2
                rst.Fields("Text").Value = "Start"
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=3")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("MsgId").Value = 3
                rst.Fields("Text").Value = "ChangeProd"
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=4")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("MsgId").Value = 4
                rst.Fields("Text").Value = "AutomFault"
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=5")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("MsgId").Value = 5
                rst.Fields("Text").Value = "StopFault"
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=10")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("MsgId").Value = 10
                rst.Fields("Text").Value = "Pause"
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=11")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("MsgId").Value = 11
                rst.Fields("Text").Value = "Wartung"
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=12")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("MsgId").Value = 12
                rst.Fields("Text").Value = "Materialmangel"
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=13")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("MsgId").Value = 13
                rst.Fields("Text").Value = "Auftragmangel"
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=14")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("MsgId").Value = 14
                rst.Fields("Text").Value = "Elektro"
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=15")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("MsgId").Value = 15
                rst.Fields("Text").Value = "Mechanisch"
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=16")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("MsgId").Value = 16
                rst.Fields("Text").Value = "AV-Daten"
                rst.Update(1)
            End If

            rst.MoveFirst()
            rst.FindFirst("MsgId=17")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("MsgId").Value = 17
                rst.Fields("Text").Value = "Steuerung"
                rst.Update(1)
            End If

        End If

errExit1:

        ' Table "ResourceTexte"
        ' Add Table
        tablename = "ResourceTexte"
        tdf = Nothing

        tdf = db.TableDefs(tablename)
        If tdf Is Nothing Then
            ' This table also gets no index, so ID is neither unique nor a primary key here.
            tdf = db.CreateTableDef(tablename)
        End If

        ' Add a field to the table.
        fld = Nothing
        fld = tdf.Fields("ID")
        If fld Is Nothing Then
            fld = tdf.CreateField("ID", DAO.DataTypeEnum.dbLong)
            fld.DefaultValue = 0
            fld.AllowZeroLength = True
            fld.Required = False
            tdf.Fields.Append(fld)
            db.TableDefs.Append(tdf)
        End If

        ' Add a field to the table.
        Err.Clear()

        fld = Nothing
        fld = tdf.Fields("MsgText")
        If fld Is Nothing Then
            fld = tdf.CreateField("MsgText", DAO.DataTypeEnum.dbText)
            fld.DefaultValue = ""
            fld.AllowZeroLength = True
            fld.Required = False
            tdf.Fields.Append(fld)
            db.TableDefs.Append(tdf)
        End If

        rst = Nothing
        ' A failed open, for example when the table could not be created, leaves rst Nothing and
        ' goes on to close the database.
        rst = db.OpenRecordset("Select * from ResourceTexte")

        'check if an empty tbl
        If Not rst Is Nothing Then

            If rst.RecordCount > 0 Then
                GoTo errExit2
            End If

            rst.MoveFirst()
            ' FindFirst always searches from the first record whatever the current position, so
            ' the later searches work without a MoveFirst before them.
            rst.FindFirst("ID=1")
            If (rst.NoMatch) Then
                rst.AddNew()
                ' Eleven rows are seeded: IDs 1 to 5 and 10 to 15.
                rst.Fields("ID").Value = 1
                rst.Fields("MsgText").Value = "Stopped Production"
                rst.Update(1)
            End If
            rst.FindFirst("ID=2")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 2
                rst.Fields("MsgText").Value = "Started Production"
                rst.Update(1)
            End If
            rst.FindFirst("ID=3")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 3
                rst.Fields("MsgText").Value = "Changed Production"
                rst.Update(1)
            End If
            rst.FindFirst("ID=4")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 4
                rst.Fields("MsgText").Value = "Stagnant Production"
                rst.Update(1)
            End If
            rst.FindFirst("ID=5")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 5
                rst.Fields("MsgText").Value = "Pause"
                rst.Update(1)
            End If
            rst.FindFirst("ID=10")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 10
                rst.Fields("MsgText").Value = "Materialmangel am PVC-Belademagazin"
                rst.Update(1)
            End If
            rst.FindFirst("ID=11")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 11
                rst.Fields("MsgText").Value = "Materialmangel am Stahl-Belademagazin"
                rst.Update(1)
            End If
            rst.FindFirst("ID=12")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 12
                rst.Fields("MsgText").Value = "Fehlermeldung nicht quittiert"
                rst.Update(1)
            End If
            rst.FindFirst("ID=13")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 13
                rst.Fields("MsgText").Value = "Handstahleinschub nicht quittiert"
                rst.Update(1)
            End If
            rst.FindFirst("ID=14")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 14
                rst.Fields("MsgText").Value = "Etikettendrucker  nicht quittiert"
                rst.Update(1)
            End If
            rst.FindFirst("ID=15")
            If (rst.NoMatch) Then
                rst.AddNew()
                rst.Fields("ID").Value = 15
                rst.Fields("MsgText").Value = "Austransport / Sortierer nicht frei"
                rst.Update(1)
            End If

        End If

errExit2:

        ' Close runs on every path once the database is open. Earlier errors were skipped, so reaching this line does not
        ' mean the tables were built.
        db.Close()

        ' Leaving through Exit Function without assigning a result returns the Integer default 0,
        ' so the caller gets -1 only from the open/create check at the top.
        Err.Clear()
        Exit Function

    End Function

    'this function gets the connectionstring with the current actual user from the class
    Friend Function getDBConnString(ByVal connect As String) As String
        ' Starts as the input so that any failure below returns the connection string unchanged.
        Dim ret As String = connect
        Try
            ' The COM object is created late-bound from its ProgID on every call, so a missing
            ' registration or method only shows up as an exception inside this Try.
            Dim getConnection As Object = CreateObject("projGetConnectionString.clsGetConnectionString")
            ret = getConnection.getDBConnString(connect)

        Catch ex As Exception

            Try
                ' The error report is itself guarded; if showing it fails, that error is dropped
                ' and the unchanged input is still returned.
                app.msgBoxComm(ex, "Error build connectionstring:")
            Catch ex1 As Exception

            End Try

        End Try

        Return ret
    End Function

End Module
