' Keeps an in-memory table that links each database table file to the PLC variables named in its
' table description, and writes those links back out. addConnTable must run first, because it
' creates the data set that every other method reads. addConnRow then parses each description into
' PLCVar XML and, for error-region tables, registers the variables with cAdsError. saveConnData
' writes each row's XML back into its database table description, saves the whole table to
' System\PLCConn.xml and hands it to writeMaschdat. The lookup methods and getPLCVars find rows by
' Path and Table, by index or by region.
Option Strict Off
Option Explicit On
Imports System.Xml
Imports System.Data


Friend Class clsConnData
    ''' <summary>
    ''' Created anew by addConnTable and Nothing until then, so a method that reads it before that
    ''' throws and ends in its own Catch.
    ''' </summary>
    Private connDataSet As System.Data.DataSet

    ''' <summary>
    ''' Builder passed to the constructor; within this class it is only released again in close.
    ''' </summary>
    Private clsB As clsConnBuilder
    Sub New(ByVal cBuild As clsConnBuilder)
        clsB = cBuild
    End Sub

    ''' <summary>
    ''' Releases the builder and removes all rows from the data set; the ConnTable and its columns
    ''' remain.
    ''' </summary>
    Friend Sub close()
        Try
            clsB = Nothing
        Catch ex As Exception

        End Try
        ' A separate Try, so a failing Clear, for example when addConnTable never ran, does not
        ' undo or skip releasing the builder.
        Try
            connDataSet.Clear()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Replaces any earlier data set with a fresh one holding an empty ConnTable, so rows added
    ''' before a second call are lost. Always returns 0; failures are only logged.
    ''' </summary>
    Friend Function addConnTable() As Integer
        Dim result As Integer = 0

        Dim dTable As System.Data.DataTable
        Dim colName As DataColumn
        ' Two slots, Path then Table, form a composite key, and Rows.Find in getPLCVars and
        ' getConnDataRow must supply its values in that order.
        Dim PrimKey(1) As DataColumn
        Try

            connDataSet = New System.Data.DataSet()
            dTable = New DataTable("ConnTable")
            colName = New DataColumn("Region")
            dTable.Columns.Add(colName)

            colName = New DataColumn("Path")
            PrimKey(0) = colName
            dTable.Columns.Add(colName)

            colName = New DataColumn("File")
            dTable.Columns.Add(colName)

            colName = New DataColumn("Table")
            PrimKey(1) = colName
            dTable.Columns.Add(colName)

            colName = New DataColumn("PLCVar")
            dTable.Columns.Add(colName)
            colName = New DataColumn("PLCXML")
            dTable.Columns.Add(colName)

            colName = New DataColumn("PrimaryKey")
            dTable.Columns.Add(colName)

            colName = New DataColumn("TableDescription")
            dTable.Columns.Add(colName)

            colName = New DataColumn("ShowError")
            dTable.Columns.Add(colName)

            colName = New DataColumn("WriteWithMaschdat")
            dTable.Columns.Add(colName)

            ' Object column that holds the XmlDocument passed to addConnRow; all other columns are
            ' plain string columns.
            colName = New DataColumn("XMLDocument", GetType(System.Object))
            dTable.Columns.Add(colName)

            ' With this key, adding a second row with the same Path and Table throws, which
            ' addConnRow catches and logs.
            dTable.PrimaryKey = PrimKey

            connDataSet.Tables.Add(dTable)
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Adds one row for a database table and parses its description into PLC variable XML; always
    ''' returns 0. tbRows, minVal, maxVal and addMsgTask are used only when registering error-region
    ''' variables with cAdsError.
    ''' </summary>
    Friend Function addConnRow(ByVal Region As clsConnBuilder.enumRegion, ByVal file As String, ByVal table As String, ByVal TableDescrition As String, ByVal PrimKey() As DataColumn, _
    ByVal tbRows As DataRowCollection, ByVal minVal As Integer, ByVal maxVal As Integer, Optional ByVal addMsgTask As Boolean = False, Optional ByVal XMLDoc As Xml.XmlDocument = Nothing, Optional ByVal writeWithMaschdat As Short = 0) As Integer
        Dim result As Integer = 0

        Dim cRow As DataRow
        Dim st As String
        Dim sPath As String
        Dim sLine As String
        Dim errMsg As String = ""

        Dim PLCVar As String
        Dim astSepPos As Integer
        Dim closeSepPos As Integer
        Dim descr As String
        Dim sPLCVar() As String
        Dim sPLCTableDescr() As String
        Dim hasMinMaxVar As Boolean
        Dim db As String
        Dim typeVar As String
        Dim Name As String

        Try
            cRow = connDataSet.Tables("ConnTable").NewRow
            ' The enum value is stored first and replaced by a folder name for the five known
            ' regions; saveConnData rebuilds the file path from that name.
            cRow("Region") = Region
            cRow("Path") = file
            cRow("Table") = table
            cRow("XMLDocument") = XMLDoc
            cRow("WriteWithMaschdat") = writeWithMaschdat
            ' Strips the application path case-insensitively and then the region folder, so
            ' appPath\Maschdat\a.mdb leaves File as a.mdb while Path keeps the full name.
            sPath = Replace(file, appPath, "", 1, -1, vbTextCompare)
            Select Case Region
                Case clsConnBuilder.enumRegion.Maschdat
                    sPath = sPath.Replace("\Maschdat\", "")
                    cRow("Region") = "Maschdat"
                Case clsConnBuilder.enumRegion.Maschkonst
                    sPath = sPath.Replace("\Maschkonst\", "")
                    cRow("Region") = "Maschkonst"
                Case clsConnBuilder.enumRegion.SPSFehler
                    sPath = sPath.Replace("\SPS-Fehler\", "")
                    cRow("Region") = "SPS-Fehler"
                Case clsConnBuilder.enumRegion.SPSHand
                    sPath = sPath.Replace("\SPS-Hand\", "")
                    cRow("Region") = "SPS-Hand"
                Case clsConnBuilder.enumRegion.SPSTexte
                    sPath = sPath.Replace("\SPS-Texte\", "")
                    cRow("Region") = "SPS-Texte"

            End Select
            cRow("File") = sPath

            sPath = TableDescrition
            astSepPos = sPath.IndexOf("<")
            closeSepPos = sPath.LastIndexOf(">")
            descr = ""
            ' Default PLCVar: a ConnData wrapper around one PLCVar element with empty Name and
            ' Field, kept when no variable is found.
            cRow("PLCVar") = "<ConnData>" & vbNewLine & "<PLCVar Name=""" & """ Field=""" & """/>" & vbNewLine & "</ConnData>"
            ' Embedded form: text before the first < and after the last > is joined as the plain
            ' description, and the span between is stored only if it starts with <ConnData>;
            ' otherwise PLCVar keeps the default and TableDescription stays unset.
            If (astSepPos > 0 Or sPath.StartsWith("<")) And closeSepPos > 0 Then
                If astSepPos > 0 Then
                    descr = sPath.Substring(0, astSepPos)
                End If
                If closeSepPos + 1 < sPath.Length Then
                    descr &= sPath.Substring(closeSepPos + 1, sPath.Length - closeSepPos - 1)
                End If
                sPath = sPath.Substring(astSepPos, closeSepPos - astSepPos + 1)
                If sPath.StartsWith("<ConnData>") Then
                    cRow("PLCVar") = sPath
                    cRow("TableDescription") = descr
                End If
            Else
                ' Plain form: every line is scanned for a variable address and its type.
                Dim Count As Integer
                st = "<ConnData>" & vbNewLine
                ' Splitting on CR and LF separately leaves empty entries between them; those yield
                ' no token with a dot and add nothing.
                sPLCTableDescr = sPath.Split(New [Char]() {Chr(13), Chr(10)})
                If sPLCTableDescr.Count < 1 Then
                    GoTo NoPLCVars
                End If

                For Each sLine In sPLCTableDescr
                    sPath = sLine.Trim
                    sPath = sLine.PadLeft(sLine.Length)
                    ' Tokens are split at space, comma, semicolon or #; the first token containing
                    ' a dot is the variable and the next non-empty token is its type.
                    sPLCVar = sLine.Split(New [Char]() {" "c, ","c, ";"c, "#"c})
                    If sPLCVar.Count < 1 Then
                        GoTo NextPLCVar
                    End If

                    Count = 0
                    db = ""
                    typeVar = ""
                    Name = ""

                    For Each sPath In sPLCVar
                        ' The type check runs before the address check, so the token that just set
                        ' Count to 1 is not also taken as the type; after the type Count is 2 and
                        ' later tokens are ignored. Example: DB10.DBX0.0 BOOL gives Name
                        ' DB10.DBX0.0 and Field BOOL.
                        If Count = 1 And sPath <> "" Then
                            typeVar = sPath
                            Count += 1
                        End If
                        If Count = 0 Then
                            If sPath.IndexOf(".") > 0 Or sPath.StartsWith(".") Then
                                db = sPath
                                ' Set once any line yields a variable; it decides whether the
                                ' built list or the default element is stored.
                                hasMinMaxVar = True
                                Count += 1
                            End If
                        End If
                    Next
                    If db <> "" Then
                        st &= "<PLCVar Name=""" & db & """ Field=""" & typeVar & """/>" & vbNewLine
                    End If
NextPLCVar:
                Next sLine
NoPLCVars:
                If hasMinMaxVar Then
                    st &= "</ConnData>"
                    cRow("PLCVar") = st
                Else
                    cRow("PLCVar") = "<ConnData>" & vbNewLine & "<PLCVar Name=""" & """ Field=""" & """/>" & vbNewLine & "</ConnData>"
                End If
                cRow("TableDescription") = ""
            End If

            ' PrimaryKey holds text, not a key: the column name when exactly one key column is
            ' given, otherwise a fixed message.
            If PrimKey Is Nothing Then
                cRow("PrimaryKey") = "No Primary Key needed!"
            Else
                If PrimKey.Count > 0 Then
                    If PrimKey.Count > 1 Then
                        cRow("PrimaryKey") = "Error: More than one Primary Key defined!"
                    Else
                        cRow("PrimaryKey") = PrimKey(0).ColumnName
                    End If
                Else
                    cRow("PrimaryKey") = "Error: No Primary Key defined!"
                End If
            End If
            ' PLCXML keeps the wrapped XML with line breaks, while PLCVar drops the wrapper and
            ' breaks, leaving one or more PLCVar elements side by side, which saveConnData rewraps
            ' and getPLCVars parses.
            cRow("PLCXML") = cRow("PLCVar")
            PLCVar = cRow("PLCVar").ToString
            PLCVar = PLCVar.Replace("<ConnData>", "")
            PLCVar = PLCVar.Replace(vbNewLine, "")
            PLCVar = PLCVar.Replace("</ConnData>", "")
            cRow("PLCVar") = PLCVar


            ' Added before the error registration, so a duplicate Path and Table throws here and
            ' the registration below is skipped.
            connDataSet.Tables("ConnTable").Rows.Add(cRow)

            'Add the PLC error message!
            If Region = clsConnBuilder.enumRegion.SPSFehler Then
                ' The default empty element is still non-empty text, so this passes; getPlcVarName
                ' then decides whether a variable name exists.
                If PLCVar <> "" Then
                    PLCVar = modConnBuilder.getPlcVarName(PLCVar, errMsg)
                    If PLCVar <> "" Then
                        If Not (PrimKey Is Nothing) AndAlso PrimKey.Count > 0 Then
                            ' Registered under the key file#table, with the row collection and the
                            ' minVal and maxVal bounds, as a bool array.
                            cAdsError.addErrConnect(PLCVar, errMsg, file & "#" & table, tbRows, file & "#" & table, minVal, maxVal, clsConnBuilder.enumRegion.SPSFehler.ToString, clsAdsConnData.enumAdsConvertType.BoolArray)
                        Else
                            cLog.msgBoxComm("PrimaryKey not set !" & vbNewLine & "Table: " & table & vbNewLine & " File:" & file)
                        End If
                    Else
                        ' When no variable name is found, the ~MSG~ table is linked to
                        ' .collect_msg_current_array as a UInt32 array, but only if the caller
                        ' passed addMsgTask.
                        If addMsgTask And table = "~MSG~" Then
                            cAdsError.addErrConnect(".collect_msg_current_array", "", file & "#~MSG~", tbRows, file & "#~MSG~", minVal, maxVal, clsConnBuilder.enumRegion.SPSFehler.ToString, clsAdsConnData.enumAdsConvertType.Uint32Array)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Writes every row back to its database, then the whole table to System\PLCConn.xml, then to
    ''' writeMaschdat and connectPLCError; returns 1 if any row or the XML write failed, else 0.
    ''' </summary>
    Friend Overridable Function saveConnData(Optional ByVal pb As ProgressBar = Nothing) As Long
        Dim result As Long = 0

        Dim cRow As DataRow
        Dim fileDB As String
        Dim tabDB As String
        Dim varDB As String
        Dim retVal As Long
        Dim sReg As String

        Try


            If Not (pb Is Nothing) Then
                pb.Visible = True
            End If

            ' Each row has its own Try, so an exception on one row is logged and the remaining
            ' rows are still written.
            For Each cRow In connDataSet.Tables("ConnTable").Rows
                Try


                sReg = cRow.Item("Region").ToString

                ' The bar counts rows and wraps back to 1 at its maximum instead of exceeding it.
                If Not (pb Is Nothing) Then
                    If pb.Value < pb.Maximum Then
                        pb.Value = pb.Value + 1
                    Else
                        pb.Value = 1
                    End If
                End If

                If sReg <> "" Then
                    ' Rebuilds the full file path from the region folder name and the stripped
                    ' File value set by addConnRow.
                    fileDB = appPath & "\" & sReg & "\" & cRow("File").ToString
                    varDB = cRow("PLCVar").ToString
                    tabDB = cRow("Table").ToString

                    If System.IO.File.Exists(fileDB) Then
                        ' Rows whose file is missing or whose Table is empty are skipped silently;
                        ' PLCVar is rewrapped in ConnData before being stored as the table
                        ' description.
                        If tabDB <> "" And varDB <> "" Then
                            varDB = "<ConnData>" & varDB & "</ConnData>"
                            retVal = modMDB.insTableBeschreibung(fileDB, tabDB, varDB)
                            If retVal > 0 Then
                                cLog.msgBoxComm("Tabledescription not set !" & fileDB & "#" & tabDB)
                            End If
                        End If
                    End If

                End If

                Catch ex As Exception
                    cLog.msgBoxComm(ex, True)
                    result = 1
                End Try
            Next
        Catch ex As Exception

        End Try

        Try
            'write the xmlVersion of the Table
            connDataSet.WriteXml(appPath & "\" & "System\PLCConn.xml")


        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
            result = 1
        End Try
        ' Failures in writeMaschdat and connectPLCError are swallowed and do not change the
        ' result.
        Try
            modConnBuilder.cWriteMaschdat.writeMaschdat(connDataSet.Tables("ConnTable"))
        Catch ex As Exception

        End Try

        Try
            modConnBuilder.connectPLCError()
        Catch ex As Exception

        End Try


        If Not (pb Is Nothing) Then
            pb.Visible = False
        End If

        Return result
    End Function
    ''' <summary>
    ''' Same write for a single row by index, but a failure on that row is neither logged nor
    ''' reflected in the result; the whole table is still saved to XML and only this row goes to
    ''' writeMaschdat.
    ''' </summary>
    Friend Overridable Function saveConnData(ByVal row As Integer) As Long
        Dim result As Long = 0

        Dim cRow As DataRow = Nothing
        Dim fileDB As String
        Dim tabDB As String
        Dim varDB As String
        Dim retVal As Long
        Dim sReg As String

        Try
            cRow = connDataSet.Tables("ConnTable").Rows(row)

            If Not (cRow Is Nothing) Then
                sReg = cRow.Item("Region").ToString

                If sReg <> "" Then
                    fileDB = appPath & "\" & sReg & "\" & cRow("File").ToString
                    varDB = cRow("PLCVar").ToString
                    tabDB = cRow("Table").ToString

                    If System.IO.File.Exists(fileDB) Then
                        If tabDB <> "" And varDB <> "" Then
                            varDB = "<ConnData>" & varDB & "</ConnData>"
                            retVal = modMDB.insTableBeschreibung(fileDB, tabDB, varDB)
                            If retVal > 0 Then
                                cLog.msgBoxComm("Tabledescription not set !" & fileDB & "#" & tabDB, EventLogEntryType.Error, True, True)
                            End If
                        End If
                    End If

                End If

            End If

        Catch ex As Exception

        End Try

        Try
            'write the xmlVersion of the Table
            connDataSet.WriteXml(appPath & "\" & "System\PLCConn.xml")
            ' An invalid index throws here as well, after the XML is already written; that is
            ' logged and sets the result to 1.
            cRow = connDataSet.Tables("ConnTable").Rows(row)

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
            result = 1
        End Try
        Try
            modConnBuilder.cWriteMaschdat.writeMaschdat(cRow)
        Catch ex As Exception

        End Try
        Return result
    End Function


    ''' <summary>
    ''' Exposes the ConnTable itself; the setter discards the value.
    ''' </summary>
    Friend Property dataSet() As System.Data.DataTable
        Get
            dataSet = connDataSet.Tables("ConnTable")
        End Get
        Set(ByVal Value As System.Data.DataTable)
        End Set
    End Property

    ''' <summary>
    ''' Fills the PLC fields of cConn from the row matching its FileName and DBtable. Returns 0 on
    ''' success and 1 when there is no row, no PLCVar element or any error; the four fields are
    ''' cleared first, so they stay empty on failure.
    ''' </summary>
    Friend Function getPLCVars(ByRef cConn As clsConn) As Long
        Dim cRow As DataRow
        Dim PLCVar As String
        Dim Values() As String
        Dim findVals(1) As String

        getPLCVars = 1
        Try
            cConn.plcVar = ""
            cConn.plcStatus = ""
            cConn.plcLineNr = ""
            cConn.plcTabAnwahl = ""
            findVals(0) = cConn.FileName
            findVals(1) = cConn.DBtable
            ' FileName must match the full Path value, not the stripped File column.
            cRow = connDataSet.Tables("ConnTable").Rows.Find(findVals)
            If cRow Is Nothing Then Exit Function

            PLCVar = cRow("PLCVar").ToString
            If PLCVar <> "" Then
                Dim cDoc As New XmlDocument
                ' PLCVar has no wrapper, so a single element loads as the document root; text with
                ' several PLCVar elements has several roots, fails to load and returns 1.
                cDoc.LoadXml(PLCVar)

                Dim cNode As XmlNode = cDoc.SelectSingleNode("PLCVar")
                If cNode Is Nothing Then Exit Function

                PLCVar = cNode.Attributes("Name").Value
                ' Name holds up to four ~-separated parts for plcVar, plcStatus, plcTabAnwahl and
                ' plcLineNr, and plcStatus falls back to plcVar. Example: A~~T gives plcVar A,
                ' plcStatus A, plcTabAnwahl T and an empty plcLineNr.
                Values = PLCVar.Split(New [Char]() {"~"c})
                PLCVar = Values(0)
                cConn.plcVar = PLCVar
                PLCVar = ""
                If Values.GetUpperBound(0) > 0 Then PLCVar = Values(1)
                If PLCVar = "" Then PLCVar = cConn.plcVar
                cConn.plcStatus = PLCVar
                PLCVar = ""
                If Values.GetUpperBound(0) > 1 Then PLCVar = Values(2)
                cConn.plcTabAnwahl = PLCVar
                PLCVar = ""
                If Values.GetUpperBound(0) > 2 Then PLCVar = Values(3)
                cConn.plcLineNr = PLCVar

                PLCVar = ""
                ' Only the part of Field before the first ~ is kept.
                PLCVar = cNode.Attributes("Field").Value
                Values = PLCVar.Split(New [Char]() {"~"c})
                PLCVar = Values(0)
                cConn.plcField = PLCVar


                getPLCVars = 0
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing for an index outside the table.
    ''' </summary>
    Friend Overridable Function getConnDataRow(ByVal row As Integer) As DataRow
        Dim cRow As DataRow
        getConnDataRow = Nothing
        Try
            cRow = connDataSet.Tables("ConnTable").Rows(row)
            If Not (cRow Is Nothing) Then
                getConnDataRow = cRow
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' For views other than MDB the table part of the key is blanked, so only a row with an empty
    ''' Table can match.
    ''' </summary>
    Overridable Function getConnDataRow(ByVal cConn As clsConn) As DataRow
        Dim cRow As DataRow
        Dim findVals(1) As String

        getConnDataRow = Nothing
        Try
            findVals(0) = cConn.FileName
            findVals(1) = cConn.DBtable
            If cConn.viewType <> clsConn.enumViewType.MDB Then 'An exception beside the PLCVars: they have in DBtable name: xDB4003.DBX0.1
                findVals(1) = ""
            End If
            cRow = connDataSet.Tables("ConnTable").Rows.Find(findVals)
            If cRow Is Nothing Then Exit Function
            getConnDataRow = cRow

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Maps the region to the folder name stored by addConnRow, using the enum name for any other
    ''' value. The loop does not stop at a match, so the last matching row is returned, or Nothing
    ''' if none.
    ''' </summary>
    Public Overridable Function getConnDataRow(ByVal region As clsConnBuilder.enumRegion) As DataRow

        Dim sRow As String = ""
        Dim cRow As DataRow = Nothing

        getConnDataRow = Nothing
        Try
            sRow = region.ToString()
            Select Case region
                Case clsConnBuilder.enumRegion.Maschdat
                    sRow = "Maschdat"
                Case clsConnBuilder.enumRegion.Maschkonst
                    sRow = "Maschkonst"
                Case clsConnBuilder.enumRegion.SPSFehler
                    sRow = "SPS-Fehler"
                Case clsConnBuilder.enumRegion.SPSHand
                    sRow = "SPS-Hand"
                Case clsConnBuilder.enumRegion.SPSTexte
                    sRow = "SPS-Texte"
            End Select

            For Each cRow In connDataSet.Tables("ConnTable").Rows
                Try
                    If cRow("Region").ToString = sRow Then
                        getConnDataRow = cRow
                    End If
                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception
        End Try
    End Function

End Class
