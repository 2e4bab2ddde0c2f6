' Exports loading information from an OLE DB production database to XML files for an external
' display, in one of several modes. The constructor resolves the target folder and file through
' setFileData and getTargetPath. It then calls a mode-specific set routine, which builds an empty
' DataSet schema and the barFields/addFields maps and records the active mode. WriteActualData
' later dispatches on that recorded mode, fills the DataSet from the grid and the database, and
' writes the XML. Because the DataSet, both field maps, queryName, barQuery and the XML names are
' shared state, a set routine must run before any write; with Option Compare Text, every string
' comparison in the class ignores case.
Option Compare Text
Imports C1.Win.C1TrueDBGrid
Imports System.Data
Imports System.Data.OleDb
Imports System.Xml
Public Class ClsLoadingInfo

#Region "Subtypes_Classvariables"

    ''' <summary>
    ''' Selects which set routine and which write routine run. The field displMode is only assigned
    ''' by the set routines, and SwitchOff (0) matches no branch in WriteActualData, so a write then
    ''' produces nothing.
    ''' </summary>
    Public Enum INFOModes
        SwitchOff = 0
        PVCLoading = 1
        STATELoading = 101
        BARFeedback = 201
        BARSimpleFeedback = 202
    End Enum
    ''' <summary>
    ''' INSTResults values end up in InstResult. MISSING_DBCFG (1) is left in place when the
    ''' connection string is empty, the schema query fails or it returns no fields. OK is only set
    ''' after the DataSet schema has been built.
    ''' </summary>
    Public Enum INSTResults
        INST_ERROR = 0
        MISSING_DBCFG = 1
        MODE_NOTIMPLEMENTED = 2
        OK = 1000
    End Enum

    ''' <summary>
    ''' Row indexes into Mode1_AdditionalDisplayColumns. They must follow that array's row order,
    ''' because writeDisplData_Mode_1 reads column 0 of the indexed row to match keys in addFields.
    ''' </summary>
    Public Enum MODE1_ADDITIONALCOLUMNIDS
        LineNr = 0
        StabNr = 1
        BarRunNr = 2
        BarCounter = 3
        PieceLength = 4
        PieceCounter = 5
        ATT_ACK = 6
        ATT_BGColor = 7
    End Enum


    ''' <summary>
    ''' Column positions in the state DataTable. They equal the row order of StateColumns, so INDEX
    ''' addresses the "Index" column and ATT_ACK addresses the "Acknowledged" column when
    ''' writeStateData sets them by ordinal.
    ''' </summary>
    Public Enum STATE_COLUMNIDS
        INDEX = 0
        ATT_ACK = 1
    End Enum


    ''' <summary>
    ''' Describes one output column. Type gives the DataColumn type and, in PVC mode, decides
    ''' whether a query placeholder is quoted. TrgFieldName is the column name written to the XML.
    ''' </summary>
    Public Structure stFieldData
        Dim Type As System.Type
        Dim TrgFieldName As String
    End Structure

    ''' <summary>
    ''' InstResult holds an INSTResults value after construction or GetDisplFields. TrgComPath is
    ''' the resolved, existing output folder, or an empty string if it could not be created.
    ''' </summary>
    Public ConStrToProgDB As String
    Public InstResult As Integer
    Public TrgComPath As String

    Dim appPath As String
    Dim trgFile As String
    Dim trgFilePath As String
    Dim displMode As Integer
    Dim queryName As String
    Dim xmlRootName As String
    Dim xmlRowName As String
    Dim maxRows As Integer
    Dim barQuery As String
    ''' <summary>
    ''' Maps a source column name to its field data. Values for barFields are copied from a database
    ''' reader. addFields holds columns that writeDisplData_Mode_1 computes or takes from the grid.
    ''' </summary>
    Dim barFields As Dictionary(Of String, stFieldData)
    Dim addFields As Dictionary(Of String, stFieldData)

    ''' <summary>
    ''' Created by the set routines with xmlRootName as its name and one table named xmlRowName. The
    ''' write routines clear and refill it, then serialize it to trgFilePath.
    ''' </summary>
    Dim dataSet As DataSet

    ''' <summary>
    ''' Separators for the schema string passed to setFileData; any of them splits the file name,
    ''' root name and row name.
    ''' </summary>
    Dim SPLIT_CHARS() As Char = {";", ",", "#"}

    Const DEFMODE1_PATH As String = "PVCLoading"
    Const DEFMODE1_FILENAME As String = "PVCLoading.XML"
    Const DEFMODE1_XMLROOTNAME As String = "PVC-Loading"
    Const DEFMODE1_XMLROWNAME As String = "Line"

    Const DEFMODE1_DBBASEQUERY As String = "SummenBeladungExtern"
    Const DEFMODE1_MAXROWS As Integer = 10

    ''' <summary>
    ''' Each row is {source key, XML column name, type code, origin}. In the type code, the last
    ''' letter picks Long, Double, String or Integer; a leading A maps the column to an XML
    ''' attribute and a leading H hides it. Origin "Q" puts the entry in barFields and "I" in
    ''' addFields. Every entry here is "I", so all of them are filled by writeDisplData_Mode_1
    ''' rather than read from the database.
    ''' </summary>
    Dim Mode1_AdditionalDisplayColumns = {{"LineNr", "LineNr", "L", "I"}, _
                                          {"StabNr", "StabNr", "L", "I"}, _
                                          {"BarRunNr", "BarRunNr", "L", "I"}, _
                                          {"BarCounter", "BarCounter", "L", "I"}, _
                                          {"PieceLengths", "PieceLengths", "D", "I"}, _
                                          {"PieceCounter", "PieceCounter", "L", "I"}, _
                                          {"Acknowledged", "Acknowledged", "AS", "I"}, _
                                          {"BGColor", "BGColor", "AL", "I"}}

    Const DEFSTATEDATA_PATH As String = "PVCLoading"
    Const DEFSTATADATA_FILENAME As String = "BAZLoadingState.XML"
    Const DEFSTATEDATA_XMLROOTNAME As String = "BAZ-LOADINGSTATE"
    Const DEFSTATEDATA_XMLROWNAME As String = "Line"
    Const DEFSTATEDATA_DBBASEQUERY As String = "BeladeProdMenge"

    ''' <summary>
    ''' Uses the same layout as Mode1_AdditionalDisplayColumns, but the "Q" rows rename database
    ''' columns for the XML, for example LosName becomes JobName and BarInput becomes
    ''' AcknowledgedTime. Index and Acknowledged are not added to any map; writeStateData sets them
    ''' by ordinal.
    ''' </summary>
    Dim StateColumns = {{"Index", "Index", "AL", "I"}, _
                        {"Acknowledged", "Acknowledged", "AS", "I"}, _
                        {"LosName", "JobName", "S", "Q"}, _
                        {"StabNr", "BarNo", "L", "Q"}, _
                        {"BarInput", "AcknowledgedTime", "S", "Q"}}

    Const DEFBARDATA_PATH As String = "PVCLoading\Feedback"
    ''' <summary>
    ''' Ends with a space because writeFeedbackBardata appends "WHERE ..." directly to queryName.
    ''' </summary>
    Const DEFBARDATA_DBBASEQUERY As String = "SELECT * FROM Teiledaten "
#End Region

    ''' <summary>
    ''' Initializes in a fixed order: file and folder data first, then the schema for the requested
    ''' mode. The parameter displMode shadows the field of the same name, so only the set routine
    ''' called here records the mode. Callers must check InstResult, because failures are not
    ''' thrown.
    ''' </summary>
    Public Sub New(ByVal applPath As String, _
                   ByVal conString As String, _
                   Optional ByVal trgPathname As String = "", _
                   Optional ByVal subPath As String = "", _
                   Optional ByVal trgFileschema As String = "", _
                   Optional ByVal displMode As Integer = INFOModes.PVCLoading, _
                   Optional ByVal queryNameDisplFields As String = "", _
                   Optional ByVal maxRowCount As Integer = DEFMODE1_MAXROWS)

        ' Stays INST_ERROR only if the dispatch below throws, since each set routine catches its
        ' own exceptions and returns a code.
        InstResult = INSTResults.INST_ERROR

        appPath = applPath.Trim
        ConStrToProgDB = conString.Trim
        ' Runs for every mode, before the schema is built. The XML root and row names it assigns
        ' become the defaults that the set routines only replace when empty.
        setFileData(displMode, trgPathname, subPath, trgFileschema)

        Try
            Select Case displMode
                Case INFOModes.PVCLoading
                    InstResult = setLoadingDisplFields_Mode_1(queryNameDisplFields, maxRowCount)

                Case INFOModes.STATELoading
                    InstResult = setLoadingStateFields(queryNameDisplFields)

                Case INFOModes.BARFeedback
                    InstResult = setFeedbackBardata(queryNameDisplFields)

                Case INFOModes.BARSimpleFeedback
                    ' The parameterless overload forces the default Teiledaten query and the
                    ' simple piece format, ignoring queryNameDisplFields.
                    InstResult = setFeedbackBardata()

                Case Else
                    InstResult = INSTResults.MODE_NOTIMPLEMENTED
            End Select

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the field setup without touching the file target, so the path and names from
    ''' construction remain. Only PVCLoading actually rebuilds; STATELoading and BARFeedback leave
    ''' the state unchanged. The Boolean is True whenever no exception escapes, so InstResult is the
    ''' real outcome.
    ''' </summary>
    Public Function GetDisplFields(ByVal displMode As Integer,
                                   ByVal queryNameDisplFields As String,
                                   Optional ByVal maxRowCount As Integer = DEFMODE1_MAXROWS) As Boolean

        Dim bRes As Boolean = False

        Try
            Select Case displMode
                Case INFOModes.PVCLoading
                    InstResult = setLoadingDisplFields_Mode_1(queryNameDisplFields, maxRowCount)

                Case INFOModes.STATELoading

                Case INFOModes.BARFeedback

                Case Else
                    InstResult = INSTResults.MODE_NOTIMPLEMENTED
            End Select
            bRes = True
        Catch ex As Exception

        End Try

        Return bRes

    End Function
    ''' <summary>
    ''' Dispatches on the mode recorded by the last set routine. quitFunc adds acknowledgement data
    ''' in the grid-based modes. addData is only used by the feedback modes, where it must hold
    ''' "LosName#StabNr". The result is False for any unmatched mode or swallowed exception.
    ''' </summary>
    Public Function WriteActualData(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid,
                                    Optional ByVal quitFunc As Boolean = False,
                                    Optional ByVal addData As Object = Nothing,
                                    Optional ByVal setExternalMsgBit As Boolean = False) As Boolean

        Dim bRes As Boolean = False

        Try
            Select Case displMode
                Case INFOModes.PVCLoading
                    bRes = writeDisplData_Mode_1(grid, quitFunc)

                Case INFOModes.STATELoading
                    bRes = writeStateData(grid, quitFunc)

                Case INFOModes.BARFeedback
                    bRes = writeFeedbackBardata(addData)

                Case INFOModes.BARSimpleFeedback
                    bRes = writeFeedbackBardata(addData, True)

            End Select

        Catch ex As Exception

        End Try

        Return bRes

    End Function
    ''' <summary>
    ''' Starts with mode defaults for folder, file and XML names. An optional schema string then
    ''' overrides them; for example, "Jobs;ROOT;Row" yields the file Jobs.XML, root ROOT and row
    ''' Row. Feedback modes set no default file name, so trgFilePath stays unset until
    ''' writeFeedbackBardata builds one per call.
    ''' </summary>
    Private Sub setFileData(ByVal displMode As Integer,
                            ByVal path As String,
                            ByVal subPath As String,
                            ByVal schemaStr As String)
        Try

            Select Case displMode
                Case INFOModes.STATELoading
                    TrgComPath = DEFSTATEDATA_PATH
                    trgFile = DEFSTATADATA_FILENAME
                    xmlRootName = DEFSTATEDATA_XMLROOTNAME
                    xmlRowName = DEFSTATEDATA_XMLROWNAME

                Case INFOModes.BARFeedback, INFOModes.BARSimpleFeedback
                    TrgComPath = DEFBARDATA_PATH

                Case Else
                    TrgComPath = DEFMODE1_PATH
                    trgFile = DEFMODE1_FILENAME
                    xmlRootName = DEFMODE1_XMLROOTNAME
                    xmlRowName = DEFMODE1_XMLROWNAME

            End Select

            If schemaStr.Trim.Length > 0 Then
                Dim schemaArr() As String = schemaStr.Split(SPLIT_CHARS)
                If schemaArr.Count > 0 Then
                    trgFile = schemaArr(0).Trim & ".XML"
                    If schemaArr.Count > 1 Then
                        xmlRootName = schemaArr(1).Trim
                        If schemaArr.Count > 2 Then
                            xmlRowName = schemaArr(2).Trim
                        End If
                    End If
                End If
            End If

            ' path replaces the default folder, and subPath is appended with no separator
            ' inserted. For example, path "Out" and subPath "\Sub" give "Out\Sub", which
            ' getTargetPath then resolves against the application folder.
            If path.Length > 0 Then
                TrgComPath = path
            End If
            If subPath.Length > 0 Then
                TrgComPath &= subPath
            End If
            TrgComPath = getTargetPath(appPath, TrgComPath)

            ' Without a file name, which is the feedback-mode case when no schema string is given,
            ' trgFilePath keeps its previous value.
            If Not trgFile Is Nothing Then
                If trgFile.Length > 0 Then
                    trgFilePath = TrgComPath & "\" & trgFile
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Treats an unrooted folder as relative to applPath and creates the folder when it does not
    ''' exist. If creating it fails, the result is an empty string.
    ''' </summary>
    Private Function getTargetPath(ByVal applPath As String,
                                   ByVal trgFolder As String) As String

        Dim sTargPath As String = ""

        Try
            Dim sResPath As String
            ' The inner catch covers IsPathRooted throwing on a path with invalid characters; the
            ' folder is then taken as relative to applPath.
            Try
                sResPath = trgFolder
                If Not System.IO.Path.IsPathRooted(sResPath) Then
                    sResPath = applPath & "\" & trgFolder
                End If
            Catch ex As Exception
                sResPath = applPath & "\" & trgFolder
            End Try
            sTargPath = sResPath
            If Not IO.Directory.Exists(sResPath) Then
                IO.Directory.CreateDirectory(sResPath)
            End If
        Catch ex As Exception
            sTargPath = ""
        End Try

        Return sTargPath
    End Function

    ''' <summary>
    ''' Builds the PVC loading schema. It reads only the column list of the configured query, never
    ''' its rows. The fixed display columns come first, then one element column per query field
    ''' except StabNr. Alongside, it builds barQuery, a StabDaten filter with one numbered
    ''' placeholder per included field, which writeDisplData_Mode_1 later fills from each grid row's
    ''' StabDaten record.
    ''' </summary>
    Private Function setLoadingDisplFields_Mode_1(ByVal qName As String, ByVal maxRowCount As Integer) As Integer

        Dim iRes As Integer = INSTResults.MISSING_DBCFG

        Try
            Dim dbCon As New OleDbConnection
            Dim dbCmd As New OleDbCommand
            Dim dbReader As OleDbDataReader = Nothing

            Dim i As Integer
            Dim j As Integer


            Dim dt As DataTable
            Dim newColumn As DataColumn

            Dim fldData As stFieldData
            Dim colIDs(7, 3) As String
            colIDs = Mode1_AdditionalDisplayColumns

            If ConStrToProgDB.Length > 0 Then

                barFields = New Dictionary(Of String, stFieldData)
                addFields = New Dictionary(Of String, stFieldData)

                If qName Is Nothing OrElse qName.Trim.Length = 0 Then
                    qName = DEFMODE1_DBBASEQUERY
                End If
                If xmlRootName Is Nothing OrElse xmlRootName.Length = 0 Then
                    xmlRootName = DEFMODE1_XMLROOTNAME
                End If
                If xmlRowName Is Nothing OrElse xmlRowName.Length = 0 Then
                    xmlRowName = DEFMODE1_XMLROWNAME
                End If
                ' Only zero is replaced by the default of 10. A negative count is kept, and
                ' writeDisplData_Mode_1 then writes an empty table.
                If maxRowCount = 0 Then
                    maxRowCount = DEFMODE1_MAXROWS
                End If

                queryName = qName
                ' Recorded before any database access, so WriteActualData dispatches to PVC mode
                ' even if the schema query below fails.
                displMode = INFOModes.PVCLoading

                maxRows = maxRowCount

                dbCon.ConnectionString = ConStrToProgDB
                dbCon.Open()

                dbCmd.Connection = dbCon
                ' queryName is concatenated into the SQL text, so it must be a table or query name
                ' that the provider accepts as is.
                dbCmd.CommandText = "SELECT * FROM " & queryName

                Try
                    dbReader = dbCmd.ExecuteReader()

                    dataSet = New DataSet(xmlRootName)
                    dt = New DataTable(xmlRowName)

                    ' A query with no columns leaves iRes at MISSING_DBCFG and does not add the
                    ' table to the DataSet.
                    If dbReader.FieldCount > 0 Then

                        ' Für jede vordefinierte Spalte ein XML-Field aufnehmen
                        For j = 0 To colIDs.GetUpperBound(0)

                            ' Each column starts as String, so a type code outside the listed ones
                            ' still produces a String column.
                            fldData.Type = GetType(String)
                            fldData.TrgFieldName = colIDs(j, 1)

                            Select Case colIDs(j, 2)
                                Case "L", "AL", "HL"
                                    fldData.Type = GetType(Long)
                                Case "D", "AD", "HD"
                                    fldData.Type = GetType(Double)
                                Case "S", "AS", "HS"
                                    fldData.Type = GetType(String)
                                Case "I", "AI", "HI"
                                    fldData.Type = GetType(Integer)
                            End Select
                            newColumn = New DataColumn(fldData.TrgFieldName, fldData.Type)
                            Select Case colIDs(j, 2)
                                Case "AL", "AI", "AD", "AS"
                                    newColumn.ColumnMapping = MappingType.Attribute
                                Case "HL", "HI", "HD", "HS"
                                    newColumn.ColumnMapping = MappingType.Hidden
                            End Select
                            dt.Columns.Add(newColumn)

                            Select Case colIDs(j, 3)
                                Case "Q"
                                    barFields.Add(colIDs(j, 0), fldData)
                                Case "I"
                                    addFields.Add(colIDs(j, 0), fldData)
                            End Select
                        Next

                        ' Each condition leads with "AND ", so writeDisplData_Mode_1 can drop any of them, the first too
                        barQuery = "SELECT * FROM StabDaten WHERE (1=1 "
                        ' i numbers only the included fields, so placeholders are consecutive even
                        ' when StabNr is skipped. For example, fields LosName (String), StabNr and
                        ' Laenge (Double) give "(1=1 AND LosName='#0#' AND Laenge=#1# ) ORDER BY
                        ' StabDaten.ID;".
                        i = 0
                        For j = 0 To dbReader.FieldCount - 1
                            ' Feld 'StabNr' nicht in Bar Query aufnehmen
                            If dbReader.GetName(j).ToLower() <> Mode1_AdditionalDisplayColumns(MODE1_ADDITIONALCOLUMNIDS.StabNr, 0).ToLower Then
                                barQuery &= "AND "
                                barQuery &= dbReader.GetName(j)
                                If dbReader.GetFieldType(j) Is GetType(String) Then
                                    barQuery &= "='#" & i & "#' "
                                Else
                                    barQuery &= "=#" & i & "# "
                                End If
                                ' Each included field is added to barFields in the same order its
                                ' placeholder is numbered. writeDisplData_Mode_1 counts through
                                ' barFields to find placeholder i, so the two sequences must stay
                                ' aligned.
                                fldData.Type = dbReader.GetFieldType(j)
                                fldData.TrgFieldName = dbReader.GetName(j)
                                barFields.Add(dbReader.GetName(j), fldData)

                                ' Query columns keep their database type and the default element
                                ' mapping, so they appear as child elements of each row.
                                newColumn = New DataColumn(dbReader.GetName(j), dbReader.GetFieldType(j))
                                dt.Columns.Add(newColumn)

                                i += 1
                            End If
                        Next

                        barQuery &= ") ORDER BY StabDaten.ID;"

                        dataSet.Tables.Add(dt)


                        iRes = INSTResults.OK

                    End If

                Catch ex As Exception

                Finally
                    If Not dbReader Is Nothing Then dbReader.Close()
                    If Not dbCon Is Nothing Then dbCon.Close
                End Try

            End If

        Catch ex As Exception
            MsgBox(ex.Message & " <L_Visu:10>")
        End Try

        Return iRes
    End Function

    ''' <summary>
    ''' Handles up to maxRows grid rows, from the top. For each row it reads the matching StabDaten
    ''' record by LosName and StabNr and copies its barFields values. It then runs barQuery with the
    ''' record's non-empty values to count the bars sharing those values and to find this bar's
    ''' position among them. It fills the additional columns, and at the end it overwrites the XML
    ''' file with the rebuilt table.
    ''' </summary>
    Private Function writeDisplData_Mode_1(ByVal gridLoading As C1.Win.C1TrueDBGrid.C1TrueDBGrid,
                                           ByVal quittedRows As Boolean) As Boolean

        Dim bRes As Boolean
        Dim dbCon As New OleDbConnection
        Dim dbCmd As New OleDbCommand
        Dim dbReader As OleDbDataReader = Nothing
        Dim stabQuery As String
        Dim j As Integer = 0
        Dim kvColumn As KeyValuePair(Of String, stFieldData)
        Dim subStr As String
        Dim newRow As DataRow
        Dim i As Integer
        Dim lCnt As Long
        Dim lRunNr As Long
        Dim bAcknowledge As Boolean = False

        bRes = False

        Try
            If ConStrToProgDB.Length > 0 AndAlso barFields.Count > 0 Then

                dbCon.ConnectionString = ConStrToProgDB
                dbCon.Open()

                dbCmd.Connection = dbCon
                stabQuery = "SELECT * FROM StabDaten WHERE (LosName=? And StabNr=?);"

                ' The table is cleared on every call, so the file only ever reflects the rows
                ' handled in this pass.
                dataSet.Tables(xmlRowName).Clear()
                While j < maxRows
                    ' Once the grid has fewer rows than maxRows, j jumps to maxRows to end the
                    ' loop. For example, 3 grid rows with maxRows 10 produce 3 XML rows.
                    If gridLoading.RowCount > j Then
                        dbCmd.CommandText = stabQuery
                        dbCmd.Parameters.Clear()
                        ' OLE DB binds "?" parameters by position, not by name, so LosName must be
                        ' added before StabNr to match the order in stabQuery.
                        dbCmd.Parameters.AddWithValue("@LosName", gridLoading.Columns("LosName").CellText(j))
                        dbCmd.Parameters.AddWithValue("@StabNr", gridLoading.Columns("StabNr").CellText(j))

                        Try
                            dbReader = dbCmd.ExecuteReader()
                            newRow = dataSet.Tables(xmlRowName).NewRow

                            i = 0
                            ' If no StabDaten record matches, reading a field below throws. The
                            ' outer catch then closes the reader, and this grid row is skipped
                            ' without an XML row while j still advances.
                            dbReader.Read()

                            For Each kvColumn In barFields
                                newRow(kvColumn.Value.TrgFieldName) = dbReader(kvColumn.Key)
                            Next


                            ' Each field either removes its whole condition or turns its
                            ' placeholder into "?". Parameters are added in the same loop order,
                            ' so they line up positionally with the remaining "?" marks.
                            dbCmd.CommandText = barQuery
                            dbCmd.Parameters.Clear()
                            i = 0
                            For Each kvColumn In barFields
                                subStr = "#" & i & "#"
                                ' Null or empty values drop the condition entirely rather than
                                ' matching empty. Continuing the example, LosName "A" with a null
                                ' Laenge leaves "(1=1 AND LosName=?  ) ORDER BY StabDaten.ID;"
                                ' with one parameter.
                                If IsDBNull(dbReader(kvColumn.Key)) OrElse
                                    dbReader(kvColumn.Key).ToString.Length = 0 Then
                                    If kvColumn.Value.Type Is GetType(String) Then
                                        subStr = "AND " & kvColumn.Key & "='" & subStr & "'"
                                        ' Also overwrites the copied empty value in the XML row:
                                        ' string columns get the literal "xml:space" and other
                                        ' columns get 0.
                                        newRow(kvColumn.Key) = "xml:space" ' nichts zurückgeliefert - string-Feld
                                    Else
                                        subStr = "AND " & kvColumn.Key & "=" & subStr
                                        newRow(kvColumn.Key) = 0
                                    End If
                                    Try
                                        dbCmd.CommandText = dbCmd.CommandText.Replace(subStr, "")
                                    Catch exc As Exception

                                    End Try
                                Else
                                    If kvColumn.Value.Type Is GetType(String) Then
                                        subStr = "'" & subStr & "'"
                                    End If
                                    Try
                                        dbCmd.CommandText = dbCmd.CommandText.Replace(subStr, "?")
                                        dbCmd.Parameters.AddWithValue("@" & kvColumn.Key, dbReader(kvColumn.Key))
                                    Catch exc As Exception
                                    End Try
                                End If
                                i += 1
                            Next

                            bAcknowledge = False
                            ' The acknowledgement comes from the StabDaten record's BarInput being
                            ' non-empty. If that column is missing, the row simply stays
                            ' unacknowledged.
                            If quittedRows Then
                                Try
                                    ' quittierte Zeile ?
                                    If dbReader("BarInput").ToString.Length > 0 Then
                                        bAcknowledge = True
                                    End If
                                Catch ex As Exception

                                End Try
                            End If

                            ' Closed before the next ExecuteReader, because the same connection
                            ' and command are reused for barQuery.
                            dbReader.Close()

                            Try
                                dbReader = dbCmd.ExecuteReader()
                                lCnt = 0
                                lRunNr = 0

                                ' lCnt ends as the number of StabDaten rows matching the filter.
                                ' lRunNr is the 1-based position of the first one whose StabNr
                                ' equals the grid's value. Because StabNr is not part of the
                                ' filter, rows with StabNr 3, 5, 5, 7 and grid StabNr 5 give
                                ' BarCounter 4 and BarRunNr 2.
                                While dbReader.Read()
                                    lCnt += 1
                                    ' Eine Barrunnr. je StabNr ermitteln
                                    If lRunNr = 0 AndAlso dbReader("StabNr") = gridLoading.Columns("StabNr").CellText(j) Then
                                        lRunNr = lCnt
                                    End If
                                End While
                                dbReader.Close()

                                For Each kvColumn In addFields

                                    Select Case kvColumn.Key

                                        Case Mode1_AdditionalDisplayColumns(MODE1_ADDITIONALCOLUMNIDS.LineNr, 0)
                                            ' LineNr is 1-based, following the grid row order.
                                            newRow(kvColumn.Key) = j + 1

                                        Case Mode1_AdditionalDisplayColumns(MODE1_ADDITIONALCOLUMNIDS.StabNr, 0)
                                            Try
                                                newRow(kvColumn.Key) = gridLoading.Columns("StabNr").CellText(j)
                                            Catch ex As Exception
                                            End Try

                                        Case Mode1_AdditionalDisplayColumns(MODE1_ADDITIONALCOLUMNIDS.BarRunNr, 0)
                                            newRow(kvColumn.Key) = lRunNr

                                        Case Mode1_AdditionalDisplayColumns(MODE1_ADDITIONALCOLUMNIDS.BarCounter, 0)
                                            newRow(kvColumn.Key) = lCnt

                                        Case Mode1_AdditionalDisplayColumns(MODE1_ADDITIONALCOLUMNIDS.PieceLength, 0)
                                            Try
                                                newRow(kvColumn.Key) = gridLoading.Columns("Teilelaenge").CellText(j)
                                            Catch ex As Exception

                                            End Try

                                        Case Mode1_AdditionalDisplayColumns(MODE1_ADDITIONALCOLUMNIDS.PieceCounter, 0)
                                            Try
                                                newRow(kvColumn.Key) = gridLoading.Columns("TeileZahl").CellText(j)
                                            Catch ex As Exception

                                            End Try

                                        Case Mode1_AdditionalDisplayColumns(MODE1_ADDITIONALCOLUMNIDS.ATT_ACK, 0)
                                            ' When not acknowledged, the attribute is left null.
                                            If bAcknowledge Then
                                                newRow(kvColumn.Key) = "1"
                                            End If

                                        Case Mode1_AdditionalDisplayColumns(MODE1_ADDITIONALCOLUMNIDS.ATT_BGColor, 0)


                                    End Select

                                Next

                                ' Added only when barQuery ran; if it throws, the inner catch
                                ' drops this grid row from the XML.
                                dataSet.Tables(xmlRowName).Rows.Add(newRow)

                            Catch ex As Exception

                            End Try


                        Catch exSub As Exception
                            If dbReader IsNot Nothing AndAlso Not dbReader.IsClosed Then dbReader.Close()
                        End Try

                        j += 1
                    Else
                        j = maxRows
                    End If
                End While

                ' Writes only data, without a schema, to trgFilePath, replacing any earlier file;
                ' the element names come from xmlRootName and xmlRowName.
                dataSet.WriteXml(trgFilePath)

                dbCon.Close()

                bRes = True

            End If

        Catch ex As Exception
            MsgBox(ex.Message & " <L_Visu:11>")
        End Try

        Return bRes

    End Function

    ''' <summary>
    ''' Builds the loading-state schema from StateColumns only. The configured query is opened only
    ''' to confirm it returns columns. Just the "Q" entries go into barFields, keyed by source
    ''' column name and carrying the renamed XML field.
    ''' </summary>
    Private Function setLoadingStateFields(ByVal qName As String) As Integer

        Dim iRes As Integer = INSTResults.MISSING_DBCFG

        Try
            Dim dbCon As New OleDbConnection
            Dim dbCmd As New OleDbCommand
            Dim dbReader As OleDbDataReader = Nothing

            Dim j As Integer

            Dim dt As DataTable
            Dim newColumn As DataColumn

            Dim fldData As stFieldData
            Dim colIDs(4, 3) As String
            colIDs = StateColumns

            If ConStrToProgDB.Length > 0 Then

                barFields = New Dictionary(Of String, stFieldData)
                addFields = New Dictionary(Of String, stFieldData)

                If qName Is Nothing OrElse qName.Trim.Length = 0 Then
                    qName = DEFSTATEDATA_DBBASEQUERY
                End If
                If xmlRootName Is Nothing OrElse xmlRootName.Length = 0 Then
                    xmlRootName = DEFSTATEDATA_XMLROOTNAME
                End If
                If xmlRowName Is Nothing OrElse xmlRowName.Length = 0 Then
                    xmlRowName = DEFSTATEDATA_XMLROWNAME
                End If

                queryName = qName
                ' Recorded before the database is opened, so later writes dispatch to
                ' writeStateData even when this routine does not reach OK.
                displMode = INFOModes.STATELoading

                dbCon.ConnectionString = ConStrToProgDB
                dbCon.Open()

                dbCmd.Connection = dbCon
                dbCmd.CommandText = "SELECT * FROM " & queryName

                Try
                    dataSet = New DataSet(xmlRootName)
                    dt = New DataTable(xmlRowName)

                    dbReader = dbCmd.ExecuteReader()

                    If dbReader.FieldCount > 0 Then

                        ' Für jede vordefinierte Spalte ein XML-Field aufnehmen
                        For j = 0 To colIDs.GetUpperBound(0)

                            fldData.Type = GetType(String)
                            fldData.TrgFieldName = colIDs(j, 1)

                            Select Case colIDs(j, 2)
                                Case "L", "AL", "HL"
                                    fldData.Type = GetType(Long)
                                Case "D", "AD", "HD"
                                    fldData.Type = GetType(Double)
                                Case "S", "AS", "HS"
                                    fldData.Type = GetType(String)
                                Case "I", "AI", "HI"
                                    fldData.Type = GetType(Integer)
                            End Select
                            newColumn = New DataColumn(fldData.TrgFieldName, fldData.Type)
                            Select Case colIDs(j, 2)
                                Case "AL", "AI", "AD", "AS"
                                    newColumn.ColumnMapping = MappingType.Attribute
                                Case "HL", "HI", "HD", "HS"
                                    newColumn.ColumnMapping = MappingType.Hidden
                            End Select
                            dt.Columns.Add(newColumn)

                            If colIDs(j, 3) = "Q" Then
                                barFields.Add(colIDs(j, 0), fldData)
                            End If
                        Next

                        dataSet.Tables.Add(dt)


                        iRes = INSTResults.OK

                    End If

                Catch ex As Exception

                Finally
                    If Not dbReader Is Nothing Then dbReader.Close()
                    If Not dbCon Is Nothing Then dbCon.Close
                End Try

            End If

        Catch ex As Exception
            MsgBox(ex.Message & " <L_Visu:20>")
        End Try

        Return iRes
    End Function

    ''' <summary>
    ''' Exports every row of the state query in database order, numbering Index from 1. The grid
    ''' only decides whether anything is written: with no grid rows, an empty table is still written
    ''' to the file. withBarInputQuit controls whether BarInput is exported and used as the
    ''' acknowledgement.
    ''' </summary>
    Private Function writeStateData(ByVal gridLoading As C1.Win.C1TrueDBGrid.C1TrueDBGrid,
                                    ByVal withBarInputQuit As Boolean) As Boolean

        Dim bRes As Boolean
        Dim dbCon As New OleDbConnection
        Dim dbCmd As New OleDbCommand
        Dim dbReader As OleDbDataReader = Nothing

        Dim j As Integer = 0
        Dim kvColumn As KeyValuePair(Of String, stFieldData)
        Dim newRow As DataRow
        Dim iRow As Integer

        bRes = False

        Try

            If ConStrToProgDB.Length > 0 AndAlso barFields.Count > 0 Then

                dbCon.ConnectionString = ConStrToProgDB
                dbCon.Open()

                dbCmd.Connection = dbCon

                dataSet.Tables(xmlRowName).Clear()
                If gridLoading.RowCount > 0 Then

                    Try
                        dbCmd.CommandText = "SELECT * FROM " & queryName
                        dbReader = dbCmd.ExecuteReader()
                        newRow = dataSet.Tables(xmlRowName).NewRow
                        iRow = 1

                        While dbReader.Read()
                            newRow = dataSet.Tables(xmlRowName).NewRow
                            ' Set by ordinal; this relies on Index being the first column of
                            ' StateColumns.
                            newRow(STATE_COLUMNIDS.INDEX) = iRow
                            For Each kvColumn In barFields
                                Try
                                    ' With acknowledgement on, a non-empty BarInput is copied to
                                    ' AcknowledgedTime and Acknowledged becomes 1, while an empty
                                    ' one leaves both null. With it off, BarInput is never
                                    ' exported.
                                    If withBarInputQuit Then
                                        Try
                                            If kvColumn.Key = "BarInput" Then
                                                If dbReader("BarInput").ToString.Length > 0 Then
                                                    newRow(kvColumn.Value.TrgFieldName) = dbReader(kvColumn.Key)
                                                    newRow(STATE_COLUMNIDS.ATT_ACK) = 1
                                                End If
                                            Else
                                                newRow(kvColumn.Value.TrgFieldName) = dbReader(kvColumn.Key)
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Else
                                        If kvColumn.Key <> "BarInput" Then
                                            newRow(kvColumn.Value.TrgFieldName) = dbReader(kvColumn.Key)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            Next
                            dataSet.Tables(xmlRowName).Rows.Add(newRow)
                            iRow += 1
                        End While

                        dbReader.Close()
                    Catch ex As Exception

                    End Try

                End If

                ' The file is rewritten even when the grid is empty or the query failed, leaving
                ' only the root element in that case.
                dataSet.WriteXml(trgFilePath)

                dbCon.Close()

                bRes = True

            End If

        Catch ex As Exception
            MsgBox(ex.Message & " <L_Visu:21>")
        End Try

        Return bRes

    End Function

    ''' <summary>
    ''' Stores the feedback query, defaulting to the whole Teiledaten table, and records the
    ''' BARFeedback mode. No database access happens here. The initial value 1 equals MISSING_DBCFG.
    ''' </summary>
    Private Function setFeedbackBardata(ByVal qName As String) As Integer

        Dim iRes As Integer = 1

        Try


            If qName Is Nothing OrElse qName.Trim.Length = 0 Then
                qName = DEFBARDATA_DBBASEQUERY
            End If

            queryName = qName
            displMode = INFOModes.BARFeedback

            iRes = INSTResults.OK


        Catch ex As Exception
            MsgBox(ex.Message & " <L_Visu:30>")
        End Try

        Return iRes
    End Function


    ''' <summary>
    ''' Like the other overload, but it always uses the default Teiledaten query and records
    ''' BARSimpleFeedback.
    ''' </summary>
    Private Function setFeedbackBardata() As Integer

        Dim iRes As Integer = 1

        Try
            queryName = DEFBARDATA_DBBASEQUERY
            displMode = INFOModes.BARSimpleFeedback

            iRes = INSTResults.OK
        Catch ex As Exception
            MsgBox(ex.Message & " <L_Visu:31>")
        End Try

        Return iRes

    End Function

    ''' <summary>
    ''' Writes one UTF-16 XML file per bar, named "LosName#StabNr.xml", in TrgComPath. It lists
    ''' every matching Teiledaten row as a piece element. feedbackFrom must contain at least the two
    ''' '#'-separated parts, and any further parts are ignored. In simple mode each piece gets a
    ''' Ready timestamp; otherwise it gets its Barcode when one is present.
    ''' </summary>
    Private Function writeFeedbackBardata(ByVal feedbackFrom As String,
                                          Optional bOnlySimple As Boolean = False) As Boolean

        Dim bRes As Boolean
        Dim dbCon As New OleDbConnection
        Dim dbCmd As New OleDbCommand
        Dim dbReader As OleDbDataReader = Nothing

        bRes = False

        If feedbackFrom Is Nothing OrElse feedbackFrom.Length = 0 Then Return bRes

        Try
            Dim fbStrArr() As String = feedbackFrom.Split("#")
            If fbStrArr.GetUpperBound(0) >= 1 Then

                Dim ustr As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()

                dbCon.ConnectionString = ConStrToProgDB
                dbCon.Open()

                dbCmd.Connection = dbCon

                ' queryName must end with a space, or be a full SELECT, for the appended WHERE
                ' clause to parse. The parameters bind in order: LosName first, then StabNr.
                dbCmd.CommandText = queryName & "WHERE LosName=? AND StabNr=?;"
                dbCmd.Parameters.AddWithValue("@LosName", fbStrArr(0))
                dbCmd.Parameters.AddWithValue("@StabNr", fbStrArr(1))

                dbReader = dbCmd.ExecuteReader()


                Dim fbFileName As String = fbStrArr(0) & "#" & fbStrArr(1) & ".xml"
                ' A LosName or StabNr containing a character that is not allowed in file names
                ' aborts with False before any file is written; the Finally block still closes the
                ' reader.
                If fbFileName.IndexOfAny(IO.Path.GetInvalidFileNameChars()) >= 0 Then Return bRes

                trgFile = fbFileName
                trgFilePath = TrgComPath & "\" & trgFile


                ' XmlTextWriter creates the file or replaces an existing one of the same name.
                Dim writer As XmlTextWriter = New XmlTextWriter(trgFilePath, ustr)
                With writer
                    .Formatting = Formatting.Indented
                    .Indentation = 4

                    Try

                        .WriteStartDocument()
                        .WriteStartElement("File")
                        .WriteAttributeString("Name", trgFile)

                        Try
                            ' With no matching pieces, only the File element is written, and the
                            ' call still returns True.
                            If dbReader.HasRows Then
                                dbReader.Read()
                                .WriteStartElement("Feedback")
                                .WriteAttributeString("Name", fbStrArr(0))

                                .WriteStartElement("BarData")
                                .WriteAttributeString("BarNo", fbStrArr(1))

                                ' Now.ToString uses the current culture's date format, so the
                                ' timestamp text depends on the machine's settings.
                                .WriteAttributeString("Ready", Now.ToString)
                                ' Do...Loop While is used because the first Read has already
                                ' happened above. Each pass writes the current piece before moving
                                ' to the next row.
                                Do
                                    .WriteStartElement("PieceDate")
                                    Try
                                        ' A missing TeileNr column aborts only this piece's
                                        ' attributes. The PieceDate element is still closed and
                                        ' the loop continues.
                                        .WriteAttributeString("PieceNo", CType(dbReader("TeileNr"), String))
                                        If bOnlySimple Then
                                            .WriteAttributeString("Ready", Now.ToString)
                                        Else
                                            Try
                                                ' optional Barcode
                                                If dbReader("Barcode").ToString.Length > 0 Then
                                                    .WriteAttributeString("Barcode", CType(dbReader("Barcode"), String))
                                                End If
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    .WriteEndElement()

                                Loop While dbReader.Read

                                ' These two closes end BarData and Feedback, and the close after
                                ' the If ends File. This keeps the document well formed whether or
                                ' not any rows were found.
                                .WriteEndElement()
                                .WriteEndElement()
                            End If
                            .WriteEndElement()
                        Catch ex As Exception

                        End Try

                        writer.Close()
                        bRes = True


                    Catch ex As Exception
                        MsgBox(ex.Message & " <L_Visu:31>")
                    End Try

                End With


            End If
        Catch ex As Exception

        Finally
            If Not dbReader Is Nothing Then dbReader.Close()
            If Not dbCon Is Nothing Then dbCon.Close
        End Try

        Return bRes

    End Function


End Class
