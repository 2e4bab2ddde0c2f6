' Connects a project-file parser (clsTpyParser) to the application and merges the XML data it
' produces into the application's region folders. ScanTpyByForm and scanTpyProperty follow the
' same path: create a fresh parser in the shared WithEvents field, copy the module's flags onto
' it, scan, release it, rescan all regions through cBuild, then raise "TpyScanDone" with the
' configured project path. While a parser is held, its events show messages and write a changed
' project path back to projSettings. mergeAllTpyData sends each generated XML file through
' mergeTpyFiles and compareNode, which carry values over from an earlier copy before the file
' replaces the region file. GenerateXMLFileFromSymbol writes a single symbol to an XML file
' through cAds.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml
Imports projTpyParser
Imports System.Linq

Module modTpyImport

    Friend fPropertyDialog As ProjNetMain.frmPropertyDialog
    Friend flagRestartProg As Boolean
    ''' <summary>
    ''' Because the field is declared WithEvents, the two handlers at the end of the module run only
    ''' while it holds an instance. Each scan routine assigns a new parser here and sets the field
    ''' back to Nothing when it finishes.
    ''' </summary>
    Private WithEvents parser As clsTpyParser

    ''' <summary>
    ''' XML text for a PLC project. It holds a task with CycleTime 100 and priority 3 that calls
    ''' program COLLECT_MSG, that program's interface with a msgCounter, and a global worksheet. In
    ''' the worksheet, an ARRAY[0..99] has 100 entries, which matches collect_msg_max_msg := 100.
    ''' ReplaceExisting="1" is set on both the POU and the worksheet names, and vbCrLf puts the line
    ''' breaks inside the CDATA blocks.
    ''' </summary>
    Friend tpyMsgTaskText As String = "<PlcGivenDataInfo><ProjectInfo><Path /><IsLibrary>0</IsLibrary>" & _
        "<Title /><Author>TwinCAT TPE Import</Author><Version>1.0</Version><Description>Automatically created by TwinCAT TPE Import" & _
        "</Description></ProjectInfo><DataTypes /><TaskInfos><Task><Name>collect_msg_task</Name><CycleTime>100</CycleTime><Priority>" & _
        "3</Priority><Calls><ProgramCall>COLLECT_MSG</ProgramCall></Calls></Task></TaskInfos><PouInfos><Pou><Name ReplaceExisting=" & _
        """1"" ReadOnly=""0"">COLLECT_MSG</Name><Interface><![CDATA[PROGRAM COLLECT_MSG" & vbCrLf & "VAR" & vbCrLf & "   msgCounter : UDINT;" & vbCrLf & "END_VAR]]></Interface><Implementation><ST" & _
        ">;</ST></Implementation></Pou></PouInfos><Symbols /><WorksheetInfos><GlobalWorksheet><Name ReplaceExisting=" & _
        """1"" ReadOnly=""0"" Folder="""">Global_Variables_COLLECT_MSG</Name><Interface><![CDATA[VAR_GLOBAL" & vbCrLf & "collect_msg_current_array : ARRAY[0..99] OF UDINT;" & vbCrLf & "collect_msg_max_msg : UDINT := 100;" & vbCrLf & "collect_msg_cur_index : UDINT;" & vbCrLf & "END_VAR]]></Interface></GlobalWorksheet></Worksheet" & _
        "Infos></PlcGivenDataInfo>"
    ''' <summary>
    ''' Asks for a symbol path and a target file, then passes both to cAds.writeSymbolToFile, which
    ''' reports failure with a nonzero return. The region value is used only to build the dialog's
    ''' start folder (appPath\&lt;region name&gt;). An empty answer, which includes cancelling the
    ''' InputBox, ends the method and no dialog opens.
    ''' </summary>
    Friend Sub GenerateXMLFileFromSymbol(ByVal region As clsConnBuilder.enumRegion)

        Dim aDateiname As String
        Dim vSymbolName As String
        Dim fdOpen As OpenFileDialog
        fdOpen = New OpenFileDialog

        Try
            vSymbolName = InputBox("Symbol Name?:" & vbCrLf & "Globale Variablen z.B. "".Daten.Struct""" & vbCrLf & "Locale Variable z.B. ""Main.Daten.Struct""")
            If vSymbolName <> "" Then
                Dim antwort As DialogResult, tFile As String
                tFile = ""
                ' The file does not have to exist, so a new file name can be typed in and created.
                fdOpen.CheckFileExists = False
                fdOpen.CheckPathExists = True
                fdOpen.Filter = "xml files (*.xml)|*.xml"
                fdOpen.DefaultExt = "xml"
                fdOpen.Multiselect = False
                fdOpen.ValidateNames = True

                fdOpen.InitialDirectory = appPath & "\" & region.ToString
                antwort = fdOpen.ShowDialog
                If antwort = DialogResult.OK Then

                    aDateiname = fdOpen.FileName
                    ' A name with no drive colon is taken as relative to appPath, and a missing
                    ' leading backslash is added first. For example, "data\a.xml" becomes appPath
                    ' & "\data\a.xml".
                    If InStr(aDateiname, ":") = 0 Then
                        If aDateiname.First <> "\" Then aDateiname = "\" & aDateiname
                        aDateiname = appPath & aDateiname
                    End If
                    ' This check is needed even though the dialog has a filter, because any name
                    ' can be typed in. The comparison ignores case, so "A.XML" passes.
                    If Not aDateiname.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
                        cLog.msgBoxComm("Only XML Extensions allowed...!")
                        Exit Sub
                    End If

                    If cAds.writeSymbolToFile(vSymbolName, aDateiname, "") <> 0 Then
                        cLog.msgBoxComm("Error write Symbol " & vSymbolName & " to File: " & aDateiname)
                    End If

                End If
            End If
        Catch ex As Exception
            ' Exceptions from the dialog or from the write are shown to the user and not rethrown.
            cLog.msgBoxComm(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the parser's interactive scan form. Only members with bit 0 of cUser.currentMember set
    ''' may use it: a value of 6 is refused and 7 is allowed. If the rights check itself throws, the
    ''' exception is swallowed and the scan still runs.
    ''' </summary>
    Friend Sub ScanTpyByForm()
        Dim hr As Long
        Try
            ' is Administrator
            If (cUser.currentMember And 1L) = 0 Then
                res.resName = "System"
                ' Not allowed
                cLog.msgBoxComm(res.resStr("Funktion is locked (No Rights) !"))
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            Try
                ' If the parser cannot be created, the method exits before any rescan or event.
                parser = New clsTpyParser
            Catch ex As Exception
                cLog.msgBoxComm(ex, "Parser Error!", True)
                Exit Sub
            End Try

            Try
                ' This has its own Try, so a failure to set the version does not stop the scan.
                parser.TwinCATVersion = TwinCATVersion
            Catch ex As Exception
            End Try
            Try
                parser.fireMsgBox = True
                parser.flagTpyBackup = flagTpyBackup
                parser.backupRootPath = appPath

                ' The numeric flag becomes a Boolean: 0 gives False, and any other value gives
                ' True.
                If flagCorrectCodePageError = 0 Then
                    parser.flagCorrectCodepageError = False
                Else
                    parser.flagCorrectCodepageError = True
                End If
                ' The path is read fresh before the scan. The form may switch projects, and the
                ' projectChanged handler then stores the new path in projSettings.
                plcTpyFile = projSettings("PLC-TpyFile")
                hr = parser.showFormTpyScan(plcTpyFile, appPath)
                ' A nonzero result ends the method without a region rescan and without the
                ' TpyScanDone event.
                If hr <> 0 Then
                    parser = Nothing
                    Exit Sub
                End If
            Catch ex As Exception
                ' After an exception, unlike after a nonzero result, the code still continues to
                ' the release, the rescan and the event below.
                cLog.msgBoxComm(ex, "Error Scan TpyFile ! " & vbCrLf & plcTpyFile, True)
            End Try
            Try
                ' Clearing the WithEvents field also disconnects the handlers below from this
                ' parser.
                parser = Nothing
            Catch ex As Exception
            End Try

            Try
                cBuild.rescanAllRegion()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        Try
            ' The path is read again because the projectChanged handler may have replaced it
            ' during the scan, so the event carries the current project path.
            plcTpyFile = projSettings("PLC-TpyFile")
            cBuild.fireUserTextEvent("TpyScanDone", plcTpyFile)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Scans one property into destPath with no form and no rights check. The passed appPath
    ''' shadows the module-level value and becomes the parser's backup root. RefreshData only
    ''' controls the region rescan; TpyScanDone still fires on success.
    ''' </summary>
    Friend Sub scanTpyProperty(ByVal prop As String, ByVal destPath As String, ByVal tpyFile As String, ByVal appPath As String, Optional ByVal RefreshData As Boolean = True)

        Dim fdOpen As OpenFileDialog = New OpenFileDialog
        Dim fdFolderOD As FolderBrowserDialog = New FolderBrowserDialog
        Dim pubFile As String
        Dim pubOverwrite As Boolean = False
        Dim pubPou As String = ""
        Dim hr As Long = 0

        ' The tpyFile argument is overwritten here, so the configured project file is always the
        ' one scanned.
        tpyFile = projSettings("PLC-TpyFile")
        plcTpyFile = projSettings("PLC-TpyFile")
        Try
            parser = New clsTpyParser
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Parser Error!", True)
            GoTo cleanUp
        End Try

        Try
            parser.TwinCATVersion = TwinCATVersion
        Catch ex As Exception
        End Try
        Try
            parser.fireMsgBox = True
            parser.backupRootPath = appPath
            parser.flagTpyBackup = flagTpyBackup
            If flagCorrectCodePageError = 0 Then
                parser.flagCorrectCodepageError = False
            Else
                parser.flagCorrectCodepageError = True
            End If
            hr = parser.scanTpy(tpyFile, prop, destPath, False)
            Try
                ' Global.xml in destPath is deleted after every scan, before hr is checked. If the
                ' delete fails, the error is ignored.
                pubFile = destPath & "\Global.xml"
                If File.Exists(pubFile) Then
                    File.Delete(pubFile)
                End If
            Catch ex As Exception
            End Try
            ' A nonzero result or an exception jumps to cleanUp, which skips the rescan and the
            ' TpyScanDone event.
            If hr <> 0 Then
                GoTo cleanUp
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error Scan TpyFile ! " & vbCrLf & "BasePath:" & destPath, True)
            GoTo cleanUp
        End Try

        Try
            parser = Nothing
        Catch ex As Exception
        End Try

        Try
            If RefreshData Then
                cBuild.rescanAllRegion()
            End If
        Catch ex As Exception
        End Try

        Try
            cBuild.fireUserTextEvent("TpyScanDone", plcTpyFile)
        Catch ex As Exception
        End Try

' Every path ends here, so the parser field is cleared however the method leaves. On the success
' path it is already Nothing.
cleanUp:
        Try
            parser = Nothing
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Copies every file that matches the pattern, in all subfolders, and keeps each file's
    ''' relative folder. For example, with sourcePath "C:\a", the file "C:\a\x\y.xml" gives
    ''' "x\y.xml"; folder x is created under the destination and the file is copied over any
    ''' existing one. An error on one file is reported and the loop moves on to the next.
    ''' </summary>
    Sub copyAllFiles(ByVal sourcePath As String, ByVal destinationPath As String, _
                          Optional ByVal extension As String = "*.xml")

        Try
            Dim fileName As String, filePath As String, fileDir As String
            Dim filesInDir As String() = System.IO.Directory.GetFiles(sourcePath, extension, _
                                         SearchOption.AllDirectories)
            For Each fileName In filesInDir
                filePath = System.IO.Path.GetFileName(fileName)
                fileDir = fileName
                ' The prefix match ignores case (CompareMethod.Text). It expects sourcePath
                ' without a trailing backslash, because a backslash is added to it before
                ' matching.
                fileDir = Replace(fileDir, sourcePath & "\", "", , , CompareMethod.Text)
                filePath = System.IO.Path.GetDirectoryName(fileDir)
                Try
                    If Not Directory.Exists(destinationPath) Then
                        Directory.CreateDirectory(destinationPath)
                    End If
                    If filePath <> "" Then
                        filePath = destinationPath & "\" & filePath
                        If Not Directory.Exists(filePath) Then
                            Directory.CreateDirectory(filePath)
                        End If
                    End If
                    IO.File.Copy(fileName, destinationPath & "\" & fileDir, True)
                Catch ex As Exception
                    cBuild.msgBoxComm(ex)
                End Try

            Next
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sends each XML file under tpyTmpDir to a region folder under appPath, chosen by the file's
    ''' first relative folder name. Before copying, values from the same relative file under
    ''' compPath are merged in. Files with no known prefix are ignored. Returns 1 if any file
    ''' failed, but keeps going with the remaining files.
    ''' </summary>
    Public Function mergeAllTpyData(ByVal tpyTmpDir As String, ByVal compPath As String) As Long
        Dim hr As Long = 0
        Dim fileName As String, lfileName As String, tFilePath As String, scanDir As String, lRegionFile As Boolean

        Try
            Dim filesInDir As String() = System.IO.Directory.GetFiles(tpyTmpDir, "*.xml", SearchOption.AllDirectories)
            For Each fileName In filesInDir
                lfileName = fileName
                lfileName = Replace(lfileName, tpyTmpDir & "\", "", , , CompareMethod.Text)
                scanDir = System.IO.Path.GetDirectoryName(lfileName)
                tFilePath = fileName
                lRegionFile = False
                ' Test if LibraryFile or Main Data 
                If lfileName.StartsWith("mdata", True, System.Globalization.CultureInfo.CurrentCulture) Then
                    tFilePath = lfileName.Substring(6)
                    lfileName = appPath & "\Maschdat\" & tFilePath
                    scanDir = System.IO.Path.GetDirectoryName(lfileName)
                    lRegionFile = True
                End If
                If lfileName.StartsWith("cdata", True, System.Globalization.CultureInfo.CurrentCulture) Then
                    tFilePath = lfileName.Substring(6)
                    lfileName = appPath & "\Maschkonst\" & tFilePath
                    scanDir = System.IO.Path.GetDirectoryName(lfileName)
                    lRegionFile = True
                End If
                If lfileName.StartsWith("man", True, System.Globalization.CultureInfo.CurrentCulture) Then
                    tFilePath = lfileName.Substring(4)
                    lfileName = appPath & "\SPS-Hand\" & tFilePath
                    scanDir = System.IO.Path.GetDirectoryName(lfileName)
                    lRegionFile = True
                End If
                If lfileName.StartsWith("msg", True, System.Globalization.CultureInfo.CurrentCulture) Then
                    tFilePath = lfileName.Substring(4)
                    lfileName = appPath & "\SPS-Fehler\" & tFilePath
                    scanDir = System.IO.Path.GetDirectoryName(lfileName)
                    lRegionFile = True
                End If
                If lfileName.StartsWith("loc", True, System.Globalization.CultureInfo.CurrentCulture) Then
                    tFilePath = lfileName.Substring(4)
                    lfileName = appPath & "\SPS-Texte\" & tFilePath
                    scanDir = System.IO.Path.GetDirectoryName(lfileName)
                    lRegionFile = True
                End If
                If lfileName.StartsWith("watch", True, System.Globalization.CultureInfo.CurrentCulture) Then
                    tFilePath = lfileName.Substring(6)
                    lfileName = appPath & "\Watch\" & tFilePath
                    scanDir = System.IO.Path.GetDirectoryName(lfileName)
                    lRegionFile = True
                End If
                If lRegionFile Then
                    Try
                        ' The compare file is compPath plus the part after the prefix, with no
                        ' region folder in it. mergeTpyFiles returns 0 when that file is missing,
                        ' so new files are copied unchanged.
                        If mergeTpyFiles(fileName, compPath & "\" & tFilePath) = 0 Then
                            If Not Directory.Exists(scanDir) Then
                                Directory.CreateDirectory(scanDir)
                            End If
                            IO.File.Copy(fileName, lfileName, True)
                        Else
                            hr = 1
                        End If

                    Catch ex As Exception
                        hr = 1
                        cBuild.msgBoxComm(ex)
                    End Try
                End If

            Next
        Catch ex As Exception
            hr = 1
            cLog.msgBoxComm(ex, True)
        End Try
        Return hr

    End Function
    ''' <summary>
    ''' Returns 0 and changes nothing when compFile is missing. It also returns 0 if compFile fails
    ''' to load, so the source is still copied unmerged. A source that fails to load returns 1.
    ''' </summary>
    Public Function mergeTpyFiles(ByVal sourceFile As String, ByVal compFile As String) As Long
        Dim hr As Long = 0

        Try

            If Not File.Exists(compFile) Then
                Exit Function
            End If

            Dim sdoc As XmlDocument = New XmlDocument()
            Dim cdoc As XmlDocument = New XmlDocument()
            Dim sNode As XmlNode
            Dim cNode As XmlNode

            ' With the resolver set to Nothing, Load resolves no external DTDs or entities.
            sdoc.XmlResolver = Nothing
            cdoc.XmlResolver = Nothing

            Try
                sdoc.Load(sourceFile)
            Catch ex As Exception
                cLog.msgBoxComm(ex, "Error Load Merge File :" & sourceFile, True)
                Return 1
            End Try
            Try
                cdoc.Load(compFile)
            Catch ex As Exception
                cLog.msgBoxComm(ex, "Error Load Merge File :" & compFile, True)
                Exit Function
            End Try

            ' The walk starts at the root element of each document, so any XML declaration
            ' before it is skipped.
            sNode = sdoc.DocumentElement
            cNode = cdoc.DocumentElement

            ' The merged source is saved in place only if the whole tree reports no error.
            ' Otherwise the file is left as it was and 1 is returned.
            If compareNode(sNode, cNode) = 0 Then
                sdoc.Save(sourceFile)
            Else
                hr = 1
            End If

        Catch ex As Exception
            hr = 1
            cLog.msgBoxComm(ex, "Error Merging Files :" & vbCrLf & sourceFile & vbCrLf & compFile, True)
        End Try
        Return hr
    End Function
    ''' <summary>
    ''' Walks the children of sNode and overwrites their values with those of matching nodes under
    ''' cNode; only the source tree is changed. Nodes found only in the source keep their values,
    ''' and nodes found only in cNode are not added. Child results are ORed together, so one failure
    ''' anywhere makes the result 1.
    ''' </summary>
    Friend Function compareNode(ByRef sNode As XmlNode, ByRef cNode As XmlNode) As Long
        Dim hr As Long = 0
        Dim childNode As XmlNode, sChildNode As XmlNode, attribNode As XmlNode
        Dim childNodes As XmlNodeList, i As Integer, sAttributeValue As String
        Dim Value As String
        Try
            'Select childnodes from source Node
            If sNode.HasChildNodes Then
                childNodes = sNode.ChildNodes
                For i = 0 To childNodes.Count - 1

                    'Get childNode from sourceNodeset
                    childNode = sNode.ChildNodes.Item(i)
                    ' Test if Element
                    If childNode.NodeType = XmlNodeType.Element Then
                        attribNode = childNode.SelectSingleNode("@index")
                        ' Test if Element is Index based 
                        If Not attribNode Is Nothing Then
                            ' Select SourceChild based on Index
                            sAttributeValue = attribNode.Value
                            ' An element with an index attribute matches the child of the same
                            ' name and index, so <Item index="3"> finds Item[@index='3']. Other
                            ' elements match the first child with the same name, and non-elements
                            ' match nothing.
                            sChildNode = cNode.SelectSingleNode(childNode.Name & "[@index='" & sAttributeValue & "']")
                        Else
                            ' Select SourceChild based on nodeName
                            sChildNode = cNode.SelectSingleNode(childNode.Name)
                        End If
                    Else
                        sChildNode = Nothing
                    End If
                    'Test Children of Source
                    If childNode.ChildNodes.Count = 1 Then
                        ' A single text or CDATA child takes the compared node's first child value
                        ' when that value is not empty. For example, source <Speed>0</Speed>
                        ' against <Speed>150</Speed> becomes 150. An empty compared value keeps
                        ' the source default. A single element child is compared recursively.
                        Select Case childNode.ChildNodes.Item(0).NodeType
                            Case XmlNodeType.CDATA
                                If Not sChildNode Is Nothing Then
                                    Value = sChildNode.ChildNodes.Item(0).Value
                                    If Value <> "" Then
                                        If childNode.ChildNodes.Item(0).Value <> Value Then
                                            childNode.ChildNodes.Item(0).Value = Value
                                        End If
                                    End If
                                End If
                            Case Xml.XmlNodeType.Text
                                If Not sChildNode Is Nothing Then
                                    Value = sChildNode.ChildNodes.Item(0).Value
                                    If Value <> "" Then
                                        If childNode.ChildNodes.Item(0).Value <> Value Then
                                            childNode.ChildNodes.Item(0).Value = Value
                                        End If
                                    End If
                                End If
                            Case Else
                                If Not sChildNode Is Nothing Then
                                    hr = hr Or compareNode(childNode, sChildNode)
                                End If
                        End Select
                    ElseIf childNode.ChildNodes.Count = 0 Then
                        If childNode.NodeType = Xml.XmlNodeType.Text Then
                        Else
                            If Not sChildNode Is Nothing Then
                                If sChildNode.HasChildNodes Then
                                    Value = sChildNode.ChildNodes.Item(0).Value
                                    If Value <> "" Then
                                        If childNode.HasChildNodes Then
                                            If childNode.ChildNodes.Item(0).Value <> Value Then
                                                childNode.ChildNodes.Item(0).Value = Value
                                            End If
                                        Else
                                            ' The new node is empty, so the existing text is
                                            ' written as InnerText, as plain text, not as
                                            ' markup.
                                            If childNode.InnerText.Trim <> Value Then
                                                childNode.InnerText = Value
                                            End If
                                        End If
                                    End If
                                Else
                                    ' The matched node has no children. For an element, Value is
                                    ' Nothing, which VB treats as equal to "", so the source is
                                    ' not changed.
                                    Value = sChildNode.Value
                                    If Value <> "" Then
                                        If childNode.Value <> Value Then
                                            childNode.Value = Value
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Else
                        ' Nodes with several children are compared recursively against their
                        ' match.
                        If Not sChildNode Is Nothing Then
                            hr = hr Or compareNode(childNode, sChildNode)
                        End If
                    End If
                Next

            Else
                ' Recursion only happens for nodes that have children, so this branch is reached
                ' only by a top-level call with an empty root. That root then takes the compared
                ' root's inner markup.
                If sNode.NodeType = Xml.XmlNodeType.Text Then
                Else
                    Value = cNode.InnerXml.Trim

                    If Value <> "" Then
                        If sNode.InnerXml.Trim <> Value Then
                            sNode.InnerXml = Value
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' An error stops the walk at this node and returns 1. Any changes already made stay in
            ' memory, but mergeTpyFiles then does not save them.
            cBuild.msgBoxComm(ex, "Error Merging Nodes !" & sNode.Name)
            hr = 1
        End Try
        Return hr
    End Function
    ''' <summary>
    ''' Shows the parser's messages through cBuild. Errors are swallowed so the parser's own call is
    ''' not interrupted.
    ''' </summary>
    Private Sub parser_MsgBoxEx(ByVal msg As String) Handles parser.msgBoxEvent
        Try
            cBuild.msgBoxComm(msg)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves the new project path to disk at once, so the reads after a scan pick it up.
    ''' </summary>
    Private Sub parser_projectChanged(ByVal newProject As String) Handles parser.projectChanged
        Try
            projSettings("PLC-TpyFile") = newProject
            projSettings.saveToDisk()
        Catch ex As Exception
        End Try
    End Sub

End Module
