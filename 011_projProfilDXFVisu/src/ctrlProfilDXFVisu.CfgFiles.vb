' Loads the tool configuration used by the DXF view. A module definition file states, for each
' section (ordinary tools and special tools), whether tool data comes from a database, an XML file
' or an ini/text file, and the matching interpreter is then called. Afterwards the per-machine
' .tmp results in the shared DXF folder become .txt files, and the files of other machines go to
' the recycle bin, selected by a machine tag taken from the project code. The text files are then
' parsed into dicToolConfig (number to angle and length) and dicSpezConfig (number to one value),
' and the local cache is rewritten from the result. Nearly every error is caught and ignored, so
' missing or malformed files leave earlier or default data in place.
Imports System.IO
Imports System.IO.Ports
Imports System.Xml
Imports ProjNetMain
Imports projFIp

Partial Public Class ctrlProfilDXFVisu
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

    ''' <summary>
    ''' Turns the machine-specific temporary file cfgFilename-&lt;project code&gt;.tmp in sDxfPath
    ''' &amp; cfgPath into a .txt file of the same name, and sends the .txt files of other machines
    ''' in that folder to the recycle bin. When the .tmp file is missing, nothing is changed. Every
    ''' error is swallowed, so a failed rename leaves the .tmp in place and the caller sees no
    ''' difference.
    ''' </summary>
    Private Sub writeNewCfgFile(cfgPath As String, cfgFilename As String)
        Try
            Dim sMachineKennung As String
            Dim sNewFilePath As String = ""
            sNewFilePath = sDxfPath & cfgPath & "\" & cfgFilename & "-" & sMachineProjectCode & ".tmp"
            If System.IO.File.Exists(sNewFilePath) Then
                Try
                    ' The machine tag is the nine characters starting at the first "AT". For a
                    ' code such as "P12AT1234567Z", IndexOf gives 3 and the tag is "AT1234567".
                    ' With no "AT", IndexOf returns -1 and Substring throws; fewer than nine
                    ' characters after "AT" also throws. Either case leads to the fallback below.
                    sMachineKennung = sMachineProjectCode.Substring(sMachineProjectCode.IndexOf("AT"), 9)
                Catch ex As Exception
                    ' The fallback tag is the fixed marker when the code contains it, otherwise
                    ' the whole project code, so the keep/delete test below still has something to
                    ' match.
                    If sMachineProjectCode.Contains(PC_FIXFILEKENNUNG) Then
                        sMachineKennung = PC_FIXFILEKENNUNG
                    Else
                        sMachineKennung = sMachineProjectCode
                    End If
                End Try
                Try
                    Dim dirIn As DirectoryInfo = New DirectoryInfo(sDxfPath & cfgPath)
                    If Not dirIn.Exists Then
                        dirIn.Create()
                    End If

                    Dim Files As System.IO.FileInfo()
                    Dim FileFound As System.IO.FileInfo

                    ' Matching is a plain substring test on the file name. A file is kept when its
                    ' name contains the tag anywhere, which includes this machine's own .txt that
                    ' is replaced next. Errors in this cleanup are ignored so the rename below
                    ' still runs.
                    Files = dirIn.GetFiles(cfgFilename & "-*.txt")
                    For Each FileFound In Files
                        If Not FileFound.Name.Contains(sMachineKennung) Then
                            My.Computer.FileSystem.DeleteFile(FileFound.FullName,
                                                              Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                                                              Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                        End If
                    Next
                Catch ex As Exception
                End Try
                ' Rename fails when the target already exists, so the old .txt is removed first;
                ' File.Delete does not throw when the file is absent.
                System.IO.File.Delete(sNewFilePath.Replace(".tmp", ".txt"))
                Rename(sNewFilePath, sNewFilePath.Replace(".tmp", ".txt"))
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes the cfgFilename-*.txt files under rootPath &amp; cfgPath whose names do not contain
    ''' this machine's tag, using the same tag rule as writeNewCfgFile. Unlike that method it
    ''' neither creates the folder nor renames anything, and it does nothing when the folder is
    ''' missing.
    ''' </summary>
    Private Sub deleteOldCfgFile(rootPath As String, cfgPath As String, cfgFilename As String)

        Dim sMachineKennung As String

        Try
            sMachineKennung = sMachineProjectCode.Substring(sMachineProjectCode.IndexOf("AT"), 9)
        Catch ex As Exception
            If sMachineProjectCode.Contains(PC_FIXFILEKENNUNG) Then
                sMachineKennung = PC_FIXFILEKENNUNG
            Else
                sMachineKennung = sMachineProjectCode
            End If
        End Try

        Try
            Dim dirIn As DirectoryInfo = New DirectoryInfo(rootPath & cfgPath)
            If dirIn.Exists Then
                Dim Files As System.IO.FileInfo()
                Dim FileFound As System.IO.FileInfo

                Files = dirIn.GetFiles(cfgFilename & "-*.txt")
                For Each FileFound In Files
                    If Not FileFound.Name.Contains(sMachineKennung) Then
                        My.Computer.FileSystem.DeleteFile(dirIn.FullName & FileFound.Name,
                                                          Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                                                          Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This overload ignores the machine tag. delAll is appended to cfgFilename as the search
    ''' pattern and every match goes to the recycle bin; for example, delAll "*.*" removes all files
    ''' whose names start with cfgFilename.
    ''' </summary>
    Private Sub deleteOldCfgFile(rootPath As String, cfgPath As String, cfgFilename As String, delAll As String)

        Try
            Dim dirIn As DirectoryInfo = New DirectoryInfo(rootPath & cfgPath)
            If dirIn.Exists Then
                Dim Files As System.IO.FileInfo()
                Dim FileFound As System.IO.FileInfo
                Files = dirIn.GetFiles(cfgFilename & delAll)
                For Each FileFound In Files
                    My.Computer.FileSystem.DeleteFile(dirIn.FullName & FileFound.Name,
                                                      Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                                                      Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                Next
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' interpretiert und übernimmt alle Werkzeuge aus der Konfig-DB
    ''' </summary>
    ''' <remarks>09.04.2013</remarks>
    Private Sub getToolDataFromAllModules(Optional readSource As Boolean = False)
        ' Errors from either loader are swallowed here, so a failure leaves whatever settings and
        ' dictionaries were built up to that point.
        Try
            ' Selection 0 leaves all configuration untouched; selection 1 reads the module file
            ' first and the text files second. The order matters because the module pass writes
            ' the shared .txt files that getDataFromTextCfgFiles can fall back to.
            Select Case iConfigDataSelection
                Case 0
                    ' keine automatische Konfigurationsdatenaktualisierung 14.04.2013

                Case 1
                    ' Konfigurationsdaten in allen Modul-MDB-Dateien aktualisieren 11.04.2013
                    getDataFromModulCfgFile(readSource)
                    getDataFromTextCfgFiles(readSource)
                    ' bFirstStart is cleared only on the refresh path; with selection 0 it keeps
                    ' its value.
                    bFirstStart = False                     ' 21.05.2020

            End Select

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Suchen, lesen und interpretieren aller MDBs
    ''' </summary>
    ''' <remarks>10.04.2013</remarks>
    Private Sub getDataFromModulCfgFile(readSource As Boolean)

        Dim cfgPatheFile As String
        Dim iKapitel As Integer

        ' Without a local cached tool file, the sources must be read even when the caller did not
        ' ask for it. When readSource stays False this method does nothing, and the cache is used
        ' later instead.
        If Not readSource Then
            If Not System.IO.File.Exists(sApplPath & "\System\DxfToolCfg.txt") Then
                readSource = True
            End If
        End If

        If readSource Then

            Dim myReadLine As String = ""
            Dim sTmp As String
            Dim sIn As String = ""
            Dim sw As StreamReader = Nothing
            Dim sArr() As String

            ' An empty result means no module file was found. The DXF path is preferred and the
            ' System folder copy is the fallback; if neither exists, nothing is read and
            ' extConfigData keeps its previous content.
            cfgPatheFile = getPathMdlIniFile(sDxfPath, "DxfToolMdl.ini")

            If cfgPatheFile.Length = 0 Then
                cfgPatheFile = getPathMdlIniFile(sApplPath & "\System\", "DxfToolMdl.txt")
            End If


            If cfgPatheFile.Length > 0 Then
                ' A fresh externalConfigData is built on each read. The code below treats srcCode
                ' < 0 as "no SOURCE seen" and empty strings as unset, and fills in defaults
                ' accordingly.
                extConfigData = New externalConfigData()
                With extConfigData
                    ' Any exception while reading ends the loop. The Finally closes the reader,
                    ' and the defaults and dispatch below still run on what was collected so far.
                    Try
                        sw = New StreamReader(cfgPatheFile)

                        Do
                            sTmp = sw.ReadLine()
                            If sTmp IsNot Nothing Then
                                If sTmp.Length > 0 Then
                                    ' Empty lines and lines beginning with ";", "'" or "REM" are
                                    ' comments and are skipped.
                                    If Not sTmp.StartsWith(";") AndAlso Not sTmp.StartsWith("'") AndAlso Not sTmp.StartsWith("REM") Then
                                        ' Any line starting with "[" opens a section. One
                                        ' mentioning SPZTOOLS routes the following keys to spezCfg
                                        ' (chapter 2), and any other routes them to toolCfg
                                        ' (chapter 1). Keys before the first section use chapter
                                        ' 0, which is handled like chapter 1.
                                        If sTmp.ToUpper.StartsWith("[") Then
                                            If sTmp.ToUpper.Contains("SPZTOOLS") Then
                                                iKapitel = 2 ' SPZ-Werkzeuge (Berechnung)
                                            Else
                                                iKapitel = 1 ' Werkzeuge (zur Anzeige)
                                            End If
                                        ElseIf sTmp.ToUpper.StartsWith("SOURCE=") Then
                                            ' The value is matched case-insensitively by
                                            ' upper-casing the whole line: DATABASE sets source 1,
                                            ' XML-FILE sets 2 and INI-FILE sets 3. For example,
                                            ' "Source=xml-file" sets srcCode 2 in the current
                                            ' section; any other value leaves srcCode unchanged.
                                            sTmp = sTmp.ToUpper()
                                            If sTmp.Contains("DATABASE") Then
                                                Select Case iKapitel
                                                    Case 0, 1
                                                        .toolCfg.srcCode = 1
                                                    Case 2
                                                        .spezCfg.srcCode = 1
                                                End Select
                                            ElseIf sTmp.Contains("XML-FILE") Then
                                                Select Case iKapitel
                                                    Case 0, 1
                                                        .toolCfg.srcCode = 2
                                                    Case 2
                                                        .spezCfg.srcCode = 2
                                                End Select
                                            ElseIf sTmp.Contains("INI-FILE") Then
                                                Select Case iKapitel
                                                    Case 0, 1
                                                        .toolCfg.srcCode = 3
                                                    Case 2
                                                        .spezCfg.srcCode = 3
                                                End Select
                                            End If

                                        ElseIf sTmp.ToUpper.StartsWith("PATH=") Then
                                            ' Only the text between the first and second "=" is
                                            ' kept, so "Path=a=b" stores "a"; a line without "="
                                            ' is ignored.
                                            sArr = sTmp.Split(New Char() {"="c})
                                            If sArr.GetUpperBound(0) > 0 Then
                                                Select Case iKapitel
                                                    Case 0, 1
                                                        .toolCfg.path = sArr(1).Trim
                                                    Case 2
                                                        .spezCfg.path = sArr(1).Trim
                                                End Select
                                            End If

                                        ElseIf sTmp.ToUpper.StartsWith("XMLNODE=") Then
                                            sArr = sTmp.Split(New Char() {"="c})
                                            If sArr.GetUpperBound(0) > 0 Then
                                                Select Case iKapitel
                                                    Case 0, 1
                                                        .toolCfg.sParamNode = sArr(1).Trim
                                                    Case 2
                                                        .spezCfg.sParamNode = sArr(1).Trim
                                                End Select
                                            End If

                                        ElseIf sTmp.ToUpper.StartsWith("VAR") Then
                                            ' The part before "=" is upper-cased and searched for
                                            ' the variable kind. TOOLNO goes to varTool(0) of the
                                            ' current section, and TOOLANGLE and TOOLLENGTH are
                                            ' stored only for the tool section. CLAMPDEPTH and
                                            ' TOOLMASK always land in spezCfg, whatever section is
                                            ' active.
                                            sArr = sTmp.Split(New Char() {"="c})
                                            If sArr.GetUpperBound(0) > 0 Then
                                                sArr(0) = sArr(0).ToUpper
                                                If sArr(0).Contains("TOOLNO") Then
                                                    Select Case iKapitel
                                                        Case 0, 1
                                                            .toolCfg.varTool(0) = sArr(1).Trim
                                                        Case 2
                                                            .spezCfg.varTool(0) = sArr(1).Trim
                                                    End Select
                                                ElseIf sArr(0).Contains("TOOLANGLE") Then
                                                    Select Case iKapitel
                                                        Case 0, 1
                                                            .toolCfg.varTool(1) = sArr(1).Trim
                                                    End Select
                                                ElseIf sArr(0).Contains("TOOLLENGTH") Then
                                                    Select Case iKapitel
                                                        Case 0, 1
                                                            .toolCfg.varTool(2) = sArr(1).Trim
                                                    End Select
                                                ElseIf sArr(0).Contains("CLAMPDEPTH") Then
                                                    .spezCfg.varTool(1) = sArr(1).Trim
                                                ElseIf sArr(0).Contains("TOOLMASK") Then
                                                    .spezCfg.varTool(2) = sArr(1).Trim
                                                End If
                                            End If

                                        ElseIf sTmp.ToUpper.StartsWith("TOOLMASK") Then
                                            ' TOOLMASK lines are also accepted without the VAR
                                            ' prefix and set the special-tool mask in any section.
                                            ' sArr(1) is read without a bound check here, so a
                                            ' TOOLMASK line lacking "=" throws and ends reading
                                            ' through the outer Catch.
                                            sArr = sTmp.Split(New Char() {"="c})
                                            .spezCfg.varTool(2) = sArr(1).Trim

                                        ElseIf sTmp.ToUpper.StartsWith("TABLES=") Then
                                            sArr = sTmp.Split(New Char() {"="c})
                                            Select Case iKapitel
                                                Case 0, 1
                                                    If sArr.GetUpperBound(0) > 0 Then
                                                        ' The table list is "#"-separated, so "Tables=T1#T2"
                                                        ' gives {"T1", "T2"}.
                                                        .toolCfg.sTables = sArr(1).Trim.Split(New Char() {"#"c})
                                                    End If
                                                Case 2
                                                    If sArr.GetUpperBound(0) > 0 Then
                                                        .spezCfg.sTables = sArr(1).Trim.Split(New Char() {"#"c})
                                                    End If
                                            End Select

                                        ElseIf sTmp.ToUpper.StartsWith("MODULE=") Then
                                            sArr = sTmp.Split(New Char() {"="c})
                                            Select Case iKapitel
                                                Case 0, 1
                                                    If sArr.GetUpperBound(0) > 0 Then
                                                        sArr(1) = sArr(1).Trim
                                                        ' Module names accumulate into a "#"-separated list,
                                                        ' and a new name is skipped when the list already
                                                        ' contains it as a substring. With "BAZ1#BAZ2"
                                                        ' present, both "BAZ2" and "BAZ" are skipped, while
                                                        ' "SBZ1" yields "BAZ1#BAZ2#SBZ1".
                                                        If .toolCfg.sModule Is Nothing OrElse .toolCfg.sModule.Length = 0 Then
                                                            .toolCfg.sModule = sArr(1)
                                                        Else
                                                            If Not .toolCfg.sModule.Contains(sArr(1)) Then
                                                                .toolCfg.sModule &= "#"c
                                                                .toolCfg.sModule &= sArr(1)
                                                            End If
                                                        End If
                                                    End If
                                                Case 2
                                                    If sArr.GetUpperBound(0) > 0 Then
                                                        sArr(1) = sArr(1).Trim
                                                        If .spezCfg.sModule Is Nothing OrElse .spezCfg.sModule.Length = 0 Then
                                                            ' Concatenating onto a Nothing string gives just the
                                                            ' appended text, so this also works for the first
                                                            ' entry.
                                                            .spezCfg.sModule &= sArr(1)
                                                        Else
                                                            If Not .spezCfg.sModule.Contains(sArr(1)) Then
                                                                .spezCfg.sModule &= "#"c
                                                                .spezCfg.sModule &= sArr(1)
                                                            End If
                                                        End If
                                                    End If
                                            End Select

                                        Else
                                            ' dieser Kommentar darf nur in der Datei und nicht direkt hinter der Anweisung stehen !!
                                            If Not sTmp.Contains("=") Then
                                                ' MODULE
                                                If .toolCfg.sModule.Length > 0 Then
                                                    ' A line with no "=" and no recognised prefix is
                                                    ' taken as a module name for the tool section,
                                                    ' whatever section is current.
                                                    .toolCfg.sModule &= "#"c
                                                End If
                                                .toolCfg.sModule &= sTmp.Trim
                                                ' If no SOURCE line has set the tool source yet,
                                                ' such bare module lines imply the database source
                                                ' (0), all tables ("*") for both sections and
                                                ' "OffsetSPZ" as the special-tool clamp variable.
                                                ' Once srcCode is 0, this block is not repeated.
                                                If .toolCfg.srcCode < 0 Then
                                                    .toolCfg.srcCode = 0
                                                    .toolCfg.sTables(0) = "*"
                                                    .spezCfg.sTables(0) = "*"
                                                    .spezCfg.varTool(1) = "OffsetSPZ"
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Loop Until sTmp Is Nothing
                    Catch ex As Exception

                    Finally
                        ' Closing here releases the file even when parsing failed part-way.
                        If sw IsNot Nothing Then sw.Close()
                    End Try

                    ' These are defaults for anything the file left unset: the module list, the
                    ' parameter node name, all tables ("*") and the tool variable names. The angle
                    ' and length names are defaulted only when both are empty, so setting just one
                    ' of them keeps the other empty.
                    If .toolCfg.sModule.Length = 0 Then
                        .toolCfg.sModule = "BAZ1#BAZ2#SBZ1#SBZ2"
                    End If

                    If .toolCfg.sParamNode.Length = 0 Then
                        .toolCfg.sParamNode = "stParamTools"
                    End If
                    If .toolCfg.sTables Is Nothing OrElse .toolCfg.sTables(0) Is Nothing Then
                        .toolCfg.sTables = {"*"}
                    End If
                    If .toolCfg.varTool(0).Length = 0 Then
                        .toolCfg.varTool(0) = "WkzNr"
                    End If
                    If .toolCfg.varTool(1).Length = 0 AndAlso .toolCfg.varTool(2).Length = 0 Then
                        .toolCfg.varTool(1) = "WkzWinkel"
                        .toolCfg.varTool(2) = "WkzLaenge"
                    End If

                    ' The special-tool section counts as in use when it has a clamp variable or
                    ' its own positive SOURCE. Only then does it inherit each still-unset field
                    ' (modules, node, tables, number variable, source) from the tool section.
                    ' Otherwise spezCfg keeps its own values, and a negative srcCode matches no
                    ' case in the special dispatch below.
                    If .spezCfg.varTool(1).Length > 0 OrElse .spezCfg.srcCode > 0 Then
                        If .spezCfg.sModule.Length = 0 Then
                            .spezCfg.sModule = .toolCfg.sModule
                        End If
                        If .spezCfg.sParamNode.Length = 0 Then
                            .spezCfg.sParamNode = .toolCfg.sParamNode
                        End If
                        If .spezCfg.sTables Is Nothing OrElse .spezCfg.sTables(0) Is Nothing Then
                            .spezCfg.sTables = .toolCfg.sTables
                        End If
                        If .spezCfg.varTool(0).Length = 0 Then
                            .spezCfg.varTool(0) = .toolCfg.varTool(0)
                        End If
                        If .spezCfg.srcCode < 0 Then
                            .spezCfg.srcCode = .toolCfg.srcCode
                        End If
                    End If


                    ' Source 0 (implied by bare module lines) and source 1 both read the tool
                    ' database; 2 reads XML, and 3 reads an ini/text file from the configured
                    ' path. A negative srcCode, which occurs when the file had neither a SOURCE
                    ' line nor bare module lines, matches no case, so no tool data is interpreted.
                    Select Case .toolCfg.srcCode
                        Case 0, 1
                            interpretDataFrom_ToolsDatabase()
                        Case 2
                            interpretDataFrom_ToolsXmlFile()
                        Case 3
                            'Tool-Daten aus Ini/Txt-Datei einlesen interpretieren                         22.03.2014
                            interpretDataFrom_TxtIniFile(.toolCfg.path, CFG_TOOLPATH, CFGFILE_TOOLS)
                    End Select
                    Select Case .spezCfg.srcCode
                        Case 0, 1
                            interpretDataFrom_SpzToolsDatabase()
                        Case 2
                            interpretDataFrom_SpzToolsXMLFile()
                        Case 3
                            'Spz-Tool-Daten aus Ini/Txt-Datei einlesen interpretieren                     24.02.2017
                            interpretDataFrom_TxtIniFile(.spezCfg.path, CFG_SPZTOOLPATH, CFGFILE_SPEZIAL)
                    End Select
                End With

                Try

                    ' After interpretation, the per-machine .tmp files become .txt files. The
                    ' special-tool file is kept only when both its tool-number and clamp-depth
                    ' variables are set; otherwise every special-tool file in the shared folder is
                    ' removed, so getDataFromTextCfgFiles cannot pick up stale data there.
                    writeNewCfgFile(CFG_TOOLPATH, CFGFILE_TOOLS)

                    ' 14.08.2018
                    If extConfigData.spezCfg.varTool(0).Length > 0 AndAlso extConfigData.spezCfg.varTool(1).Length > 0 Then
                        writeNewCfgFile(CFG_SPZTOOLPATH, CFGFILE_SPEZIAL)
                    Else
                        deleteOldCfgFile(sDxfPath, CFG_SPZTOOLPATH, CFGFILE_SPEZIAL, "*.*")
                    End If

                Catch ex As Exception

                End Try

            End If
        End If

    End Sub

    ''' <summary>
    ''' Suchen, lesen und interpretieren aller *.txt
    ''' </summary>
    ''' <remarks>23.02.2017</remarks>
    Private Sub getDataFromTextCfgFiles(readSource As Boolean, Optional getFileSign As String = "-*")

        ' Each dictionary is filled by the first tier that succeeds: first the local cache file in
        ' the System folder (skipped when readSource is True), then files matching CFGFILE &
        ' getFileSign & ".txt" in the System folder, then the same pattern in the shared DXF
        ' folder. Tiers two and three rewrite the local cache from the result; with the default
        ' "-*", the pattern is "<name>-*.txt".
        Dim dirIn As DirectoryInfo
        Dim Files As System.IO.FileInfo()
        Dim FileFound As System.IO.FileInfo
        Dim bSuccess As Boolean = False

        Try

            ' The cache is used only when the caller does not force a re-read.
            If Not readSource AndAlso System.IO.File.Exists(sApplPath & "\System\DxfToolCfg.txt") Then
                dicToolConfig = New Dictionary(Of Long, toolConfigData)
                getToolDataFromCfgFile(sApplPath & "\System\DxfToolCfg.txt")
                bSuccess = True
            End If

            If Not bSuccess Then
                Try
                    dirIn = New DirectoryInfo(sApplPath & "\System\")
                    Try
                        Files = dirIn.GetFiles(CFGFILE_TOOLS & getFileSign & ".txt")
                        ' A new dictionary is created only when files were found. With none, the
                        ' existing entries are cleared and this tier counts as failed, so the
                        ' shared folder is tried next.
                        If Files.Count > 0 Then
                            dicToolConfig = New Dictionary(Of Long, toolConfigData)
                            bSuccess = True
                        Else
                            dicToolConfig.Clear()
                        End If
                        ' All matching files are read into the same dictionary; a tool number
                        ' already added from an earlier file or line is kept and the later one is
                        ' ignored.
                        For Each FileFound In Files
                            getToolDataFromCfgFile(FileFound.FullName)
                        Next
                    Catch ex As Exception
                        dicToolConfig.Clear()
                    End Try

                    If bSuccess Then
                        writeToolDataToCfgFileLokal()
                    End If

                Catch ex As Exception
                End Try
            End If
            If Not bSuccess Then
                Try
                    ' The shared folder is the last tier. When it exists, the cache is rewritten
                    ' even if no files were found, which for an empty dictionary deletes the local
                    ' tool files instead.
                    dirIn = New DirectoryInfo(sDxfPath & CFG_TOOLPATH)
                    If dirIn.Exists Then
                        Try
                            Files = dirIn.GetFiles(CFGFILE_TOOLS & getFileSign & ".txt")
                            If Files.Count > 0 Then
                                dicToolConfig = New Dictionary(Of Long, toolConfigData)
                            Else
                                dicToolConfig.Clear()
                            End If
                            For Each FileFound In Files
                                getToolDataFromCfgFile(FileFound.FullName)
                            Next
                        Catch ex As Exception
                            dicToolConfig.Clear()
                        End Try
                        writeToolDataToCfgFileLokal()
                    End If
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
        End Try

        Try
            bSuccess = False
            ' The special-tool values follow the same three tiers, with DxfSpzCfg.txt as the cache
            ' and dicSpezConfig as the target.
            If Not readSource AndAlso System.IO.File.Exists(sApplPath & "\System\DxfSpzCfg.txt") Then
                dicSpezConfig = New Dictionary(Of Long, Double)
                getSpzToolDataFromCfgFile(sApplPath & "\System\DxfSpzCfg.txt")
                bSuccess = True
            End If

            If Not bSuccess Then
                Try
                    dirIn = New DirectoryInfo(sApplPath & "\System\")
                    Try
                        Files = dirIn.GetFiles(CFGFILE_SPEZIAL & getFileSign & ".txt")
                        If Files.Count > 0 Then
                            dicSpezConfig = New Dictionary(Of Long, Double)
                            bSuccess = True
                        Else
                            dicSpezConfig.Clear()
                        End If
                        For Each FileFound In Files
                            getSpzToolDataFromCfgFile(FileFound.FullName)
                        Next
                    Catch ex As Exception
                        dicSpezConfig.Clear()
                    End Try

                    If bSuccess Then
                        writeSpzToolDataToCfgFileLokal()
                    End If

                Catch ex As Exception
                End Try
            End If
            If Not bSuccess Then
                Try
                    dirIn = New DirectoryInfo(sDxfPath & CFG_SPZTOOLPATH)
                    If dirIn.Exists Then
                        Try
                            Files = dirIn.GetFiles(CFGFILE_SPEZIAL & getFileSign & ".txt")
                            ' When the shared folder has no file with the current naming, a file
                            ' with the older name DxfSpzCfg.ini is read instead.
                            If Files.Count = 0 Then
                                ' Kompatibilität für Dateien alten Namens
                                Files = dirIn.GetFiles("DxfSpzCfg.ini")
                            End If
                            If Files.Count > 0 Then
                                dicSpezConfig = New Dictionary(Of Long, Double)
                            Else
                                dicSpezConfig.Clear()
                            End If
                            For Each FileFound In Files
                                getSpzToolDataFromCfgFile(FileFound.FullName)
                            Next
                        Catch ex As Exception
                            dicSpezConfig.Clear()
                        End Try
                        writeSpzToolDataToCfgFileLokal()
                    End If
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Reads lines of the form "number;angle;length" into dicToolConfig, splitting on "," instead
    ''' when a line has no ";". "12;45,5;100" gives angle 45.5 and length 100 because decimal commas
    ''' become points before Val, while "12,45,100" splits into angle 45 and length 100. Lines
    ''' starting with "REM", "'" or ";" are skipped, including the header written by
    ''' writeToolDataToCfgFileLokal.
    ''' </summary>
    Private Sub getToolDataFromCfgFile(cfgPathFile As String)
        Try

            Dim sw As StreamReader = Nothing
            Dim sTmp As String
            Dim sArr() As String
            Dim tc As toolConfigData
            'lokal
            sw = New StreamReader(cfgPathFile)

            Do
                sTmp = sw.ReadLine()
                If sTmp IsNot Nothing Then
                    If Not sTmp.StartsWith("REM") AndAlso Not sTmp.StartsWith("'") AndAlso Not sTmp.StartsWith(";") Then
                        sArr = sTmp.Split(New Char() {";"c})
                        If sArr.GetUpperBound(0) = 0 Then
                            sArr = sTmp.Split(New Char() {","c})
                        End If
                        If sArr.GetUpperBound(0) > 0 Then
                            sArr(0) = sArr(0).Trim
                            sArr(1) = sArr(1).Trim
                            sArr(1) = sArr(1).ToUpper
                            Try
                                ' Val parses the leading numeric part and gives 0 for text that
                                ' does not start with a number, so "45.5MM" becomes 45.5 and "X"
                                ' becomes 0.
                                tc.Angle = Val(sArr(1).Replace(",", "."))
                            Catch ex As Exception
                                tc.Angle = 0
                            End Try

                            ' The length field is optional. Two-field lines get a length of 0.
                            If sArr.GetUpperBound(0) > 1 Then
                                sArr(2) = sArr(2).Trim.ToUpper
                                Try
                                    tc.Length = Val(sArr(2).Replace(",", "."))
                                Catch ex As Exception
                                    tc.Length = 0
                                End Try
                            Else
                                tc.Length = 0
                            End If

                            Try
                                ' The key is the trimmed first field, and a key starting with "'"
                                ' is skipped. An empty key throws on the character index. Adding
                                ' converts the text to the dictionary's Long key, so a non-numeric
                                ' key or a number already present throws. In each case only that
                                ' line is dropped.
                                If sArr(0)(0) <> "'" Then
                                    dicToolConfig.Add(sArr(0), tc)
                                End If
                            Catch ex As Exception
                                ' das Werkzeug ist in der Konfig-DB bereits vorhanden
                            End Try
                        End If
                    End If
                End If
            Loop Until sTmp Is Nothing
            sw.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rewrites the local cache DxfToolCfg.txt from dicToolConfig. When the dictionary is empty, it
    ''' instead sends the local tool configuration files in the System folder to the recycle bin.
    ''' </summary>
    Private Sub writeToolDataToCfgFileLokal()
        Dim sw As System.IO.StreamWriter
        Dim myWriteLine As String
        Dim sTmp As String

        Try
            If dicToolConfig.Count > 0 Then
                sw = Nothing
                sTmp = sApplPath & "\System\DxfToolCfg.txt"
                Try
                    sw = New System.IO.StreamWriter(sTmp)
                    Try
                        ' Header schreiben
                        myWriteLine = "' ------------------------------" & vbNewLine
                        myWriteLine &= "' ToolNo;ToolAngle;ToolLenght" & vbNewLine
                        myWriteLine &= "' " & Now.ToString & vbNewLine
                        myWriteLine &= "' ------------------------------"

                        sw.WriteLine(myWriteLine)

                        ' Werkzeugdaten schreiben
                        For Each tk As String In dicToolConfig.Keys
                            myWriteLine = tk & ";"
                            ' Decimal commas are turned into points so Val reads the number back
                            ' regardless of the current culture; an angle of 45.5 printed as
                            ' "45,5" under a German culture is stored as "45.5".
                            myWriteLine &= dicToolConfig(tk).Angle.ToString.Replace(",", ".") & ";"
                            myWriteLine &= dicToolConfig(tk).Length.ToString.Replace(",", ".")

                            sw.WriteLine(myWriteLine)
                        Next

                    Catch ex As Exception

                    Finally
                        ' Finally closes the writer even when writing an entry fails, which can
                        ' leave a partial file.
                        sw.Close()
                    End Try
                Catch ex As Exception

                End Try

            Else
                ' alle Konfigdateien lokal löschen
                deleteOldCfgFile(sApplPath, "\System\", CFGFILE_TOOLS, "*.txt")

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads lines of the form "number;value" (comma-separated when no ";" is present) into
    ''' dicSpezConfig, using only the second field, so "7;12,5" stores 12.5 under key 7. Unlike the
    ''' tool reader, ";" does not mark a comment here; such a line splits into an empty key and is
    ''' dropped at the key check.
    ''' </summary>
    Private Sub getSpzToolDataFromCfgFile(cfgPathFile As String)
        Try
            Dim sw As StreamReader = Nothing
            Dim sTmp As String

            'lokal
            sw = New StreamReader(cfgPathFile)
            Dim sArr() As String
            Do
                sTmp = sw.ReadLine()
                If sTmp IsNot Nothing Then
                    If Not sTmp.StartsWith("REM") AndAlso Not sTmp.StartsWith("'") Then
                        sArr = sTmp.Split(New Char() {";"c})
                        If sArr.GetUpperBound(0) = 0 Then
                            sArr = sTmp.Split(New Char() {","c})
                        End If
                        If sArr.GetUpperBound(0) > 0 Then
                            sArr(0) = sArr(0).Trim
                            sArr(1) = sArr(1).Trim
                            sArr(1) = sArr(1).ToUpper
                            Dim dvalue As Double
                            Try
                                ' As in the tool reader, a decimal comma is turned into a point
                                ' first, and text that does not start with a number gives 0.
                                dvalue = Val(sArr(1).Replace(",", "."))
                            Catch ex As Exception
                                dvalue = 0
                            End Try

                            Try
                                ' A key starting with "'" is skipped. An empty, non-numeric or
                                ' duplicate key throws on the character access or on Add, and only
                                ' that line is dropped.
                                If sArr(0)(0) <> "'" Then
                                    dicSpezConfig.Add(sArr(0), dvalue)
                                End If
                            Catch ex As Exception
                                ' die Spz.-Tool-Daten sind in der Konfig-DB bereits vorhanden
                            End Try
                        End If
                    End If
                End If
            Loop Until sTmp Is Nothing
            sw.Close()

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
