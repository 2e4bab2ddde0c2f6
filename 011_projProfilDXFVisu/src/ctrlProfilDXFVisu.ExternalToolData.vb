' Builds temporary semicolon-separated tool and clamp configuration files under sDxfPath from
' external sources: Access .mdb tables read through OleDb, XML files, or copied .ini/.txt files.
' The clamp entries in dicSpezConfig can also be written back to a text file under the
' application's System folder. Each importer first deletes its old .tmp file and writes a
' four-line header whose lines start with an apostrophe. It then writes one row per record, with
' decimal commas turned into points. Exceptions are caught at each nesting level, so a failing
' database, table or file only drops its own rows. The getDisplayDataSettings overloads decide
' whether display settings are reread from control properties or from the project settings file,
' using lSettingsLastWrite to detect a changed file.
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports ProjNetMain


Partial Public Class ctrlProfilDXFVisu
    Inherits UserControl

#Region "Externe Tull/Spann-Daten speichern und laden"

    ''' <summary>
    ''' Saves dicSpezConfig as "key;value" lines after the header. When the dictionary is empty,
    ''' nothing is written and deleteOldCfgFile is called with the same folder and base name.
    ''' </summary>
    Private Sub writeSpzToolDataToCfgFileLokal()
        Try
            If dicSpezConfig.Count > 0 Then
                Dim fsWrite As StreamWriter = Nothing
                Dim cfgFile As String = ""
                Dim dataRow As String = ""
                Try
                    cfgFile = sApplPath & "\System\" & CFGFILE_SPEZIAL & ".txt"
                    ' The StreamWriter(path) constructor creates the file or overwrites an
                    ' existing one, so earlier entries are never kept.
                    fsWrite = New StreamWriter(cfgFile)
                    Try
                        dataRow = "' ------------------------------" & vbCrLf
                        dataRow += "' ClampToolNo;ClampDepth" & vbCrLf
                        dataRow += "' " & Now.ToString & vbCrLf
                        dataRow += "' ------------------------------"
                        ' The four header lines go out in a single WriteLine because they are
                        ' joined with vbCrLf. Each starts with an apostrophe and carries the
                        ' column names and the current timestamp.
                        fsWrite.WriteLine(dataRow)

                        For Each key As String In dicSpezConfig.Keys
                            dataRow = key & ";"
                            ' The value is formatted with the current culture, so a depth
                            ' formatted as 12,5 is stored as 12.5. Readers can then parse it
                            ' independently of locale.
                            dataRow += dicSpezConfig(key).ToString.ToString.Replace(",", ".")

                            fsWrite.WriteLine(dataRow)
                        Next

                    Catch
                    Finally
                        ' The writer is closed in Finally so the file handle is released even when
                        ' a row fails part way through the loop.
                        fsWrite.Close()
                    End Try
                Catch
                End Try
            Else
                deleteOldCfgFile(sApplPath, "\System\", CFGFILE_SPEZIAL, "*.txt")
            End If
        Catch
        End Try
    End Sub

#End Region


#Region "Externe Tull/Spann-Daten laden"

    ''' <summary>
    ''' Splits sModule at "#" into module names. Only when path is empty does it choose a folder and
    ''' turn each name into a real database file name. Both arguments are ByRef, so the caller sees
    ''' the chosen path and the resolved list. When a path is already configured, the split names
    ''' are returned unchanged and are used directly as file names.
    ''' </summary>
    Private Sub getDatabaseFilename(ByRef eCfgData As externalConfigData.extCfgData, ByRef nameArray As List(Of String))
        Try
            Dim selectedPath As IO.DirectoryInfo
            Dim FilesInMDB As IO.FileInfo()

            nameArray = New List(Of String)(eCfgData.sModule.Split("#"))

            If eCfgData.path.Length = 0 Then
                ' Maschdat\Anlage\ is preferred, and Maschdat\ is the fallback when that folder
                ' does not exist. The chosen folder is stored back into the configuration.
                eCfgData.path = sApplPath & "\Maschdat\Anlage\"
                selectedPath = New IO.DirectoryInfo(eCfgData.path)
                If Not selectedPath.Exists Then
                    eCfgData.path = sApplPath & "\Maschdat\"
                    selectedPath = New IO.DirectoryInfo(eCfgData.path)
                End If

                ' The loop runs backwards so that RemoveAt does not shift the indices of entries
                ' still to be visited.
                For i As Integer = nameArray.Count - 1 To 0 Step -1
                    ' The pattern "*name.mdb" matches any file ending in the module name. With
                    ' module "A" and a file "Line1A.mdb", the entry becomes "Line1A". A name with
                    ' no matching file is removed from the list.
                    FilesInMDB = selectedPath.GetFiles("*" & nameArray(i) & ".mdb")
                    If FilesInMDB.Count > 0 Then
                        ' Only the base name is kept, because callers append ".mdb" again when
                        ' building the connection string.
                        nameArray(i) = FilesInMDB.First.Name.Replace(FilesInMDB.First.Extension, "")
                    Else
                        nameArray.RemoveAt(i)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads tool number, angle and length from up to three configured columns (varTool 0..2). It
    ''' queries every table of every module database found by getDatabaseFilename and writes one
    ''' "no;angle;length" line per visible row to DxfToolCfg-&lt;project&gt;.tmp under WkzBearb.
    ''' </summary>
    Private Sub interpretDataFrom_ToolsDatabase()
        Dim cfgFilename As String = ""
        Dim dataRow As String = ""
        Dim sqlString As String

        Dim arrModule As List(Of String) = Nothing
        Dim i As Integer
        Dim j As Integer
        Dim arrTabellen As List(Of String)
        Dim dbConnection As New OleDbConnection
        Dim dbCommand As New OleDbCommand
        Dim dbResult As OleDbDataReader

        Dim fsWrite As StreamWriter = Nothing
        Try
            With extConfigData.toolCfg
                getDatabaseFilename(extConfigData.toolCfg, arrModule)

                cfgFilename = sDxfPath & "WkzBearb\" & "DxfToolCfg-" & sMachineProjectCode & ".tmp"
                ' The previous output is removed first. If no source can be opened, the new file
                ' then holds only the header.
                File.Delete(cfgFilename)
                Try
                    arrTabellen = New List(Of String)
                    fsWrite = New StreamWriter(cfgFilename)
                    sqlString = "SELECT "
                    If .varTool(0).Length > 0 Then
                        sqlString += .varTool(0) & ", "
                    End If
                    If .varTool(1).Length > 0 Then
                        sqlString += .varTool(1) & ", "
                    End If
                    If .varTool(2).Length > 0 Then
                        sqlString += .varTool(2) & " "
                    End If
                    ' Trims a dangling comma when the last column is not configured. With varTool
                    ' = {"A","B",""}, "SELECT A, B, " becomes "SELECT A, B ". The trailing space
                    ' is needed because "FROM" is appended without a leading blank.
                    If sqlString.EndsWith(", ") Then
                        sqlString = sqlString.Substring(0, sqlString.Length - 2) & " "
                    End If

                    dataRow = "' ------------------------------" & vbCrLf
                    dataRow += "' ToolNo;ToolAngle;ToolLenght" & vbCrLf
                    dataRow += "' " & Now.ToString & vbCrLf
                    dataRow += "' ------------------------------"
                    fsWrite.WriteLine(dataRow)

                    ' A first table entry of "*" means the tables are discovered from each
                    ' database's schema. Otherwise the configured table list is used for every
                    ' module.
                    If .sTables(0) <> "*" Then
                        arrTabellen = New List(Of String)(.sTables)
                    End If

                    For j = 0 To arrModule.Count - 1
                        ' The connection object is reused for each module. It is closed at the end
                        ' of each pass, because OleDb does not allow the ConnectionString to
                        ' change while a connection is open.
                        dbConnection.ConnectionString = getDBConnectString(.path & arrModule(j) & ".mdb")
                        Try

                            dbConnection.Open()
                            dbCommand.Connection = dbConnection

                            If .sTables(0) = "*" Then
                                ' The fourth restriction limits GetSchema to user tables,
                                ' excluding views and system tables.
                                Dim restrictions() As String = {Nothing, Nothing, Nothing, "TABLE"}
                                Dim schemaTable As DataTable = dbConnection.GetSchema("Tables", restrictions)
                                For Each schemaRow As DataRow In schemaTable.Rows
                                    ' A table is taken when its name contains "_Wkz" or
                                    ' "Bohrstation", or else "Schraubstation". For example,
                                    ' "X_Wkz" and "Bohrstation1" pass the first two tests and are
                                    ' added at the bottom. "Schraubstation2" is added inside the
                                    ' branch before Continue For. A name such as "Daten" is
                                    ' skipped.
                                    If Not schemaRow("TABLE_NAME").ToString.Contains("_Wkz") Then
                                        If Not schemaRow("TABLE_NAME").ToString.Contains("Bohrstation") Then
                                            If schemaRow("TABLE_NAME").ToString.Contains("Schraubstation") Then
                                                arrTabellen.Add(schemaRow("TABLE_NAME").ToString)
                                            End If
                                            Continue For
                                        End If
                                    End If
                                    arrTabellen.Add(schemaRow("TABLE_NAME").ToString)
                                Next
                            End If

                            For i = 0 To arrTabellen.Count - 1
                                Try
                                    ' Only rows whose Visible column is true are exported. A table
                                    ' lacking that column or a selected column fails here, and
                                    ' only that table is skipped.
                                    dbCommand.CommandText = sqlString & "FROM " & arrTabellen(i) & " WHERE Visible=True;"
                                    dbResult = dbCommand.ExecuteReader

                                    While dbResult.Read
                                        dataRow = ""
                                        ' An unconfigured column is written as a literal 0 so
                                        ' every line keeps exactly three fields.
                                        If .varTool(0).Length > 0 Then
                                            dataRow = dbResult.Item(.varTool(0)) & ";"
                                        Else
                                            dataRow = "0;"
                                        End If
                                        If .varTool(1).Length > 0 Then
                                            dataRow += dbResult.Item(.varTool(1)).ToString.Replace(",", ".") & ";"
                                        Else
                                            dataRow += "0;"
                                        End If
                                        If .varTool(2).Length > 0 Then
                                            dataRow += dbResult.Item(.varTool(2)).ToString.Replace(",", ".")
                                        Else
                                            dataRow += "0"
                                        End If
                                        fsWrite.WriteLine(dataRow)
                                    End While
                                    ' The reader must be closed before the next ExecuteReader on
                                    ' the same connection, since OleDb allows only one open reader
                                    ' per connection.
                                    dbResult.Close()
                                Catch ex As Exception
                                End Try
                            Next

                        Catch ex As Exception
                        End Try
                        dbConnection.Close()
                    Next
                Catch
                Finally
                    ' fsWrite stays Nothing when the StreamWriter constructor failed, so Close is
                    ' only called on a writer that exists.
                    If fsWrite IsNot Nothing Then
                        fsWrite.Close()
                    End If
                End Try
            End With
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Produces the same DxfToolCfg-&lt;project&gt;.tmp file from XML instead of a database. For
    ''' each module and table it loads &lt;path&gt;&lt;module&gt;\&lt;table&gt;.xml and turns every
    ''' element named sParamNode into one "no;angle;length" line. Values are taken from child
    ''' elements whose names match the configured varTool names.
    ''' </summary>
    Private Sub interpretDataFrom_ToolsXmlFile()
        Dim cfgFilename As String = ""
        Dim dataRow As String = ""
        Dim arrModule As String() = {""}
        Dim xDoc As New XmlDocument
        Dim xNodeList As XmlNodeList
        Dim varToolValue As String() = {"0", "0", "0"}
        Dim elementFound As Integer
        Dim anzParams As Integer
        Dim i As Integer
        Dim j As Integer
        Dim fsWrite As StreamWriter = Nothing
        Try
            ' With no resolver, XmlDocument does not fetch external DTDs or entities referenced by
            ' the loaded files.
            xDoc.XmlResolver = Nothing
            With extConfigData.toolCfg

                arrModule = .sModule.Split("#")

                If .path.Length = 0 Then
                    ' An empty path defaults to Machine\MData\ and is stored back into the shared
                    ' configuration.
                    .path = sApplPath & "\Machine\MData\"
                End If

                cfgFilename = sDxfPath & "WkzBearb\" & "DxfToolCfg-" & sMachineProjectCode & ".tmp"
                File.Delete(cfgFilename)

                Try
                    fsWrite = New StreamWriter(cfgFilename)
                    anzParams = 0
                    ' anzParams counts the configured names so the child scan can stop once all of
                    ' them have been found. The names are upper-cased in the shared configuration,
                    ' which allows a case-insensitive comparison against xChild.Name.ToUpper.
                    If .varTool(0).Length > 0 Then
                        .varTool(0) = .varTool(0).ToUpper
                        anzParams += 1
                    End If
                    If .varTool(1).Length > 0 Then
                        .varTool(1) = .varTool(1).ToUpper
                        anzParams += 1
                    End If
                    If .varTool(2).Length > 0 Then
                        .varTool(2) = .varTool(2).ToUpper
                        anzParams += 1
                    End If

                    dataRow = "' ------------------------------" & vbCrLf
                    dataRow += "' ToolNo;ToolAngle;ToolLenght" & vbCrLf
                    dataRow += "' " & Now.ToString & vbCrLf
                    dataRow += "' ------------------------------"
                    fsWrite.WriteLine(dataRow)

                    For j = 0 To arrModule.GetUpperBound(0)
                        Try
                            For i = 0 To .sTables.GetUpperBound(0)
                                Try
                                    ' A missing or malformed file throws here. The inner Catch
                                    ' then skips just that table and continues with the next one.
                                    xDoc.Load(.path & arrModule(j) & "\" & .sTables(i) & ".xml")

                                    'read the singular parameter extryxml-file
                                    xNodeList = xDoc.GetElementsByTagName(.sParamNode)
                                    If (xNodeList IsNot Nothing) Then
                                        For Each node As XmlNode In xNodeList
                                            ' The count restarts for every parameter node. With
                                            ' two names configured, the scan leaves the children
                                            ' after the second match.
                                            elementFound = 0
                                            For Each xChild As XmlNode In node.ChildNodes
                                                If xChild.Name.ToUpper = .varTool(0) Then
                                                    varToolValue(0) = xChild.InnerText
                                                    elementFound += 1
                                                ElseIf xChild.Name.ToUpper = .varTool(1) Then
                                                    varToolValue(1) = xChild.InnerText
                                                    elementFound += 1
                                                ElseIf xChild.Name.ToUpper = .varTool(2) Then
                                                    varToolValue(2) = xChild.InnerText
                                                    elementFound += 1
                                                End If
                                                If elementFound = anzParams Then
                                                    Exit For
                                                End If
                                            Next

                                            ' The output format is the same as in the database
                                            ' importer: an unconfigured field becomes 0, and
                                            ' commas in angle and length become points.
                                            If .varTool(0).Length > 0 Then
                                                dataRow = varToolValue(0) & ";"
                                            Else
                                                dataRow = "0;"
                                            End If
                                            If .varTool(1).Length > 0 Then
                                                dataRow += varToolValue(1).Replace(",", ".") & ";"
                                            Else
                                                dataRow += "0;"
                                            End If
                                            If .varTool(2).Length > 0 Then
                                                dataRow += varToolValue(2).Replace(",", ".")
                                            Else
                                                dataRow += "0"
                                            End If
                                            fsWrite.WriteLine(dataRow)
                                        Next
                                    End If
                                Catch
                                End Try
                            Next
                        Catch

                        End Try
                    Next
                Catch
                Finally
                    If fsWrite IsNot Nothing Then
                        fsWrite.Close()
                    End If
                End Try
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Produces &lt;cfgFilename&gt;-&lt;project&gt;.tmp in the sDxfPath subfolder cfgPath by
    ''' copying an .ini file. A project-specific file is preferred over a generic one. With
    ''' cfgFilename "DxfToolCfg" and project "P1", it tries DxfToolCfg-P1.ini and then
    ''' DxfToolCfg.ini. If neither exists, no .tmp file remains.
    ''' </summary>
    Private Sub interpretDataFrom_TxtIniFile(filePath As String, cfgPath As String, cfgFilename As String)
        Dim sourceFile As String = ""
        Dim destFile As String = ""
        Try
            If filePath.Length = 0 Then
                ' Without an explicit source folder, the .ini file is looked for in the same
                ' folder the .tmp file is written to.
                filePath = sDxfPath & cfgPath & "\"
            End If
            '***** WkzBearb, SpzBearb *****
            destFile = sDxfPath & cfgPath & "\" & cfgFilename & "-" & sMachineProjectCode & ".tmp"
            ' File.Copy without the overwrite flag throws if the destination exists, so the old
            ' .tmp file is deleted first.
            File.Delete(destFile)
            sourceFile = filePath & cfgFilename & "-" & sMachineProjectCode & ".ini"
            Try
                If File.Exists(sourceFile) Then
                    File.Copy(sourceFile, destFile)
                Else
                    sourceFile = filePath & cfgFilename & ".ini"
                    If File.Exists(sourceFile) Then
                        File.Copy(sourceFile, destFile)
                    End If
                End If
            Catch ex As Exception
            End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Exports clamp data to DxfSpzCfg-&lt;project&gt;.tmp under SpzBearb, using varTool(0) as tool
    ''' number and varTool(1) as clamp depth. Nothing is written unless both column names are
    ''' configured. varTool(2) holds an expression that derives the clamp number from the tool
    ''' number; it is not a selected column.
    ''' </summary>
    Private Sub interpretDataFrom_SpzToolsDatabase()
        Dim cfgFilename As String = ""
        Dim dataRow As String = ""
        Dim sqlString As String

        Dim spzCfgValid As Boolean
        Dim arrModule As List(Of String) = Nothing
        Dim i As Integer
        Dim j As Integer
        Dim arrTabellen As List(Of String)
        Dim dbConnection As New OleDbConnection
        Dim dbCommand As New OleDbCommand
        Dim dbResult As OleDbDataReader = Nothing

        Dim fsWrite As StreamWriter = Nothing
        Dim fContext As New F_IP.Context(Nothing)

        Dim dblValue1 As Double
        Dim fExpr As F_IP.Expression

        spzCfgValid = False
        Try
            With extConfigData.spezCfg
                If .varTool(0).Length > 0 AndAlso .varTool(1).Length > 0 Then
                    getDatabaseFilename(extConfigData.spezCfg, arrModule)
                    spzCfgValid = True
                End If

                If spzCfgValid Then
                    cfgFilename = sDxfPath & "SpzBearb\" & "DxfSpzCfg-" & sMachineProjectCode & ".tmp"
                    File.Delete(cfgFilename)
                    Try
                        arrTabellen = New List(Of String)
                        fsWrite = New StreamWriter(cfgFilename)
                        sqlString = "SELECT "
                        If .varTool(0).Length > 0 Then
                            sqlString += .varTool(0) & ", "
                        End If
                        If .varTool(1).Length > 0 Then
                            sqlString += .varTool(1) & " "
                        End If
                        If sqlString.EndsWith(", ") Then
                            sqlString = sqlString.Substring(0, sqlString.Length - 2)
                        End If

                        dataRow = "' ------------------------------" & vbCrLf
                        dataRow += "' ClampToolNo;ClampDepth" & vbCrLf
                        dataRow += "' " & Now.ToString & vbCrLf
                        dataRow += "' ------------------------------"
                        fsWrite.WriteLine(dataRow)

                        If .sTables(0) <> "*" Then
                            arrTabellen = New List(Of String)(.sTables)
                        End If

                        For j = 0 To arrModule.Count - 1
                            dbConnection.ConnectionString = getDBConnectString(.path & arrModule(j) & ".mdb")
                            Try
                                dbConnection.Open()
                                dbCommand.Connection = dbConnection

                                If .sTables(0) = "*" Then
                                    Dim restrictions() As String = {Nothing, Nothing, Nothing, "TABLE"}
                                    Dim schemaTable As DataTable = dbConnection.GetSchema("Tables", restrictions)
                                    For Each schemaRow As DataRow In schemaTable.Rows
                                        ' Table discovery here keeps only names containing "_Wkz"
                                        ' or "Bohrstation". Every other table in the database is
                                        ' ignored.
                                        If schemaRow("TABLE_NAME").ToString.Contains("_Wkz") OrElse schemaRow("TABLE_NAME").ToString.Contains("Bohrstation") Then
                                            arrTabellen.Add(schemaRow("TABLE_NAME").ToString)
                                        End If
                                    Next
                                End If

                                For i = 0 To arrTabellen.Count - 1
                                    Try
                                        dbCommand.CommandText = sqlString & "FROM " & arrTabellen(i) & " WHERE (Visible=True);"
                                        dbResult = dbCommand.ExecuteReader

                                        While dbResult.Read
                                            dataRow = ""
                                            If .varTool(0).Length > 0 Then
                                                dataRow = dbResult.Item(.varTool(0)) & ";"

                                                If .varTool(2).Length = 0 Then
                                                    ' Without a configured expression, the clamp number
                                                    ' defaults to WkzNr/10. The default is stored in the
                                                    ' shared configuration and so also applies to later
                                                    ' rows and calls.
                                                    .varTool(2) = "WkzNr/10"
                                                End If
                                                If .varTool(1).Length > 0 Then
                                                    ' A row with a null, empty or zero depth keeps the
                                                    ' raw tool number and gets depth "0". For example,
                                                    ' tool 120 with no depth gives "120;0". The depth
                                                    ' must convert with CDbl, or the rest of that table
                                                    ' is skipped.
                                                    If dbResult.Item(.varTool(1)) IsNot DBNull.Value AndAlso dbResult.Item(.varTool(1)).ToString.Length <> 0 AndAlso CDbl(dbResult.Item(.varTool(1))) <> 0 Then

                                                        ' For each row the context is reset and receives the
                                                        ' row's tool number as variable WkzNr before the
                                                        ' expression is built. The expression therefore
                                                        ' evaluates against the current row.
                                                        fContext.Reset()
                                                        fContext.InsertVar("WkzNr", dbResult.Item(.varTool(0)))

                                                        fExpr = New F_IP.Expression(.varTool(2), fContext)
                                                        ' If the expression has errors when it is built,
                                                        ' dataRow keeps the raw tool number. For tool 120
                                                        ' and depth 35 with the default expression, the line
                                                        ' is "12;35;". On a build error it is "120;35;".
                                                        If fExpr.Errors.Count = 0 Then
                                                            Try
                                                                dblValue1 = fExpr.Eval
                                                                dataRow = dblValue1.ToString & ";"
                                                                If fExpr.Errors.Count <> 0 Then
                                                                    ' If evaluation raises an exception or reports
                                                                    ' errors, the tool number divided by 10 is used
                                                                    ' instead, which gives the same result as the
                                                                    ' default expression.
                                                                    dataRow = dbResult.Item(.varTool(0)) / 10 & ";"
                                                                End If
                                                            Catch
                                                                dataRow = dbResult.Item(.varTool(0)) / 10 & ";"
                                                            End Try

                                                        End If

                                                        dataRow += dbResult.Item(.varTool(1)).ToString.Replace(",", ".") & ";"
                                                    Else
                                                        dataRow += "0"
                                                    End If

                                                    fsWrite.WriteLine(dataRow)
                                                End If
                                            End If
                                        End While
                                    Catch ex As Exception
                                    Finally
                                        ' The reader is closed in Finally, so a failing row does
                                        ' not leave it open for the next table's ExecuteReader on
                                        ' this connection.
                                        If dbResult IsNot Nothing Then
                                            dbResult.Close()
                                        End If
                                    End Try
                                Next

                            Catch ex As Exception
                            End Try
                            dbConnection.Close()
                        Next
                    Catch
                    Finally
                        If fsWrite IsNot Nothing Then
                            fsWrite.Close()
                        End If
                    End Try
                End If
            End With
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' XML counterpart of the clamp database export. It requires both column names and a non-empty
    ''' sModule, and writes "clampNo;depth;" per sParamNode element to
    ''' DxfSpzCfg-&lt;project&gt;.tmp. Unlike the database path, the tool number is written as read,
    ''' without an expression, and .path is used without a default.
    ''' </summary>
    Private Sub interpretDataFrom_SpzToolsXMLFile()
        Dim cfgFilename As String = ""
        Dim dataRow As String = ""
        Dim arrModule As String() = {""}
        Dim spzCfgValid As Boolean
        Dim xDoc As New XmlDocument
        Dim xNodeList As XmlNodeList
        Dim varToolValue As String() = {"0", "0"}
        Dim elementFound As Integer
        Dim anzParams As Integer
        Dim i As Integer
        Dim j As Integer
        Dim fsWrite As StreamWriter = Nothing
        Try
            xDoc.XmlResolver = Nothing
            With extConfigData.spezCfg

                spzCfgValid = False
                If .varTool(0).Length > 0 AndAlso .varTool(1).Length > 0 Then
                    If .sModule.Length > 0 Then
                        arrModule = .sModule.Split("#")
                        spzCfgValid = True
                    End If

                    If spzCfgValid Then
                        cfgFilename = sDxfPath & "SpzBearb\" & "DxfSpzCfg-" & sMachineProjectCode & ".tmp"
                        File.Delete(cfgFilename)

                        Try
                            fsWrite = New StreamWriter(cfgFilename)
                            anzParams = 0
                            If .varTool(0).Length > 0 Then
                                .varTool(0) = .varTool(0).ToUpper
                                anzParams += 1
                            End If
                            If .varTool(1).Length > 0 Then
                                .varTool(1) = .varTool(1).ToUpper
                                anzParams += 1
                            End If
                            ' Both values start at "0", so a node without a matching child writes
                            ' 0 for that field.
                            varToolValue = {"0", "0"}

                            dataRow = "' ------------------------------" & vbCrLf
                            dataRow += "' ClampToolNo;ClampDepth" & vbCrLf
                            dataRow += "' " & Now.ToString & vbCrLf
                            dataRow += "' ------------------------------"
                            fsWrite.WriteLine(dataRow)

                            For j = 0 To arrModule.GetUpperBound(0)
                                For i = 0 To .sTables.GetUpperBound(0)
                                Try
                                    ' Files are looked up as <path><module>\<table>.xml. A load
                                    ' failure skips only that table.
                                    xDoc.Load(.path & arrModule(j) & "\" & .sTables(i) & ".xml")

                                    'read the singular parameter extryxml-file
                                    xNodeList = xDoc.GetElementsByTagName(.sParamNode)
                                    If (xNodeList IsNot Nothing) Then
                                        For Each node As XmlNode In xNodeList
                                            elementFound = 0
                                            For Each xChild As XmlNode In node.ChildNodes
                                                If xChild.Name.ToUpper = .varTool(0) Then
                                                    varToolValue(0) = xChild.InnerText
                                                    elementFound += 1
                                                ElseIf xChild.Name.ToUpper = .varTool(1) Then
                                                    varToolValue(1) = xChild.InnerText
                                                    elementFound += 1
                                                End If

                                                ' With both names configured, anzParams is 2, and
                                                ' the child scan stops after the second matching
                                                ' element.
                                                If elementFound = anzParams Then
                                                    Exit For
                                                End If
                                            Next

                                            If .varTool(0).Length > 0 Then
                                                dataRow = varToolValue(0) & ";"
                                            Else
                                                dataRow = "0;"
                                            End If
                                            If .varTool(1).Length > 0 Then
                                                dataRow += varToolValue(1).Replace(",", ".") & ";"
                                            Else
                                                dataRow += "0;"
                                            End If
                                            fsWrite.WriteLine(dataRow)
                                        Next
                                    End If

                                Catch
                                End Try
                                Next
                            Next
                        Catch

                        Finally
                            If fsWrite IsNot Nothing Then
                                fsWrite.Close()
                            End If
                        End Try
                    End If
                End If
            End With
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Copies &lt;path&gt;DxfSpzCfg-&lt;project&gt;.txt to DxfSpzCfg-&lt;project&gt;.tmp under
    ''' SpzBearb. The path defaults to the System folder. Unlike interpretDataFrom_TxtIniFile there
    ''' is no generic fallback file, so a missing source leaves no .tmp file.
    ''' </summary>
    Private Sub interpretData_SpzToolsFromIniFile()
        Dim sourceFile As String = ""
        Dim destFile As String = ""
        Try
            With extConfigData.spezCfg
                Try
                    If .path.Length = 0 Then
                        .path = sApplPath & "\System\"
                    End If
                    '***** SpzBearb *****
                    destFile = sDxfPath & "SpzBearb\" & "DxfSpzCfg-" & sMachineProjectCode & ".tmp"
                    ' The old .tmp file is deleted first, both because File.Copy will not
                    ' overwrite it and so a missing source does not leave stale data.
                    File.Delete(destFile)
                    sourceFile = .path & "DxfSpzCfg-" & sMachineProjectCode & ".txt"
                    Try
                        If File.Exists(sourceFile) Then
                            File.Copy(sourceFile, destFile)
                        End If
                    Catch ex As Exception
                    End Try
                Catch
                End Try
            End With
        Catch
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Always calls a loader. With properties, the reload flag is False. With the settings file,
    ''' the flag is True only when the file's current last-write ticks differ from
    ''' lSettingsLastWrite.
    ''' </summary>
    Private Sub getDisplayDataSettings()
        Try
            If UseProperties Then
                getSettingsFromControlProperties(False)
            Else
                ' The settings file is checked on every call, and the comparison result is passed
                ' on as the loader's flag.
                getSettingsFromProjectSettingsFile((lSettingsLastWrite <> New IO.FileInfo(sApplPath & "\System\Profildaten~Allgemein.xse").LastWriteTime.Ticks))
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Forces a reload when ladeZwingend is set, when iConfigDataSelection is 0, or when the
    ''' settings file's last-write ticks differ from lSettingsLastWrite. In the file case the loader
    ''' is not called at all when none of these holds. With UseProperties, the flag is passed
    ''' through unchanged.
    ''' </summary>
    Private Sub getDisplayDataSettings(ladeZwingend As Boolean)
        Try
            If UseProperties Then
                getSettingsFromControlProperties(ladeZwingend)
            Else
                If Not ladeZwingend Then
                    If iConfigDataSelection = 0 Then
                        '*** never read (reading of file not suppressed) ***
                        ladeZwingend = True
                    End If
                    If Not ladeZwingend Then
                        If lSettingsLastWrite <> New IO.FileInfo(sApplPath & "\System\Profildaten~Allgemein.xse").LastWriteTime.Ticks Then
                            '*** File modified after last reading ***
                            ladeZwingend = True
                        End If
                    End If
                End If
                If ladeZwingend Then
                    getSettingsFromProjectSettingsFile(True)
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A checkedCfgCode of 0 forces a reload regardless of the optional flag. Unlike the overload
    ''' above, iConfigDataSelection is not consulted; only the settings file's last-write time can
    ''' force a reload.
    ''' </summary>
    Private Sub getDisplayDataSettings(checkedCfgCode As Integer, Optional ladeZwingend As Boolean = False)
        Try
            If checkedCfgCode = 0 Then
                ladeZwingend = True
            End If
            If UseProperties Then
                getSettingsFromControlProperties(ladeZwingend)
            Else
                If Not ladeZwingend Then
                    ' If the settings file's last-write ticks differ from lSettingsLastWrite, the
                    ' file is reloaded even when neither argument asked for it.
                    If lSettingsLastWrite <> New IO.FileInfo(sApplPath & "\System\Profildaten~Allgemein.xse").LastWriteTime.Ticks Then
                        '*** File modified after last reading ***
                        ladeZwingend = True
                    End If
                End If
                If ladeZwingend Then
                    getSettingsFromProjectSettingsFile(True)
                End If
            End If
        Catch
        End Try
    End Sub

End Class
