' Scans a .tpy file for one property kind at a time and writes the matches as an XML "dataentry"
' file into a destination folder, keeping values that are already there. showFormTpyScan reads the
' choices from a dialog and calls scanTpy once for each selected kind. scanTpy calls backup to
' copy the current destination file into a timestamped folder, runs the clsTpy parser and writes
' the new scan. It then lets mergeTpyFiles and the recursive compareNode copy the old values in
' before it replaces the destination. The private path fields are filled by backup and read by
' scanTpy and the merge, so backup must run first in each scan.
Imports System.IO
Imports System.Xml

Public Class clsTpyParser
    ''' <summary>
    ''' When True, scanTpy turns on the parser's debug flag and writes its sBD text to a
    ''' "&lt;name&gt;-&lt;PROP&gt;.dbg" file beside the .tpy; showFormTpyScan overwrites it from the
    ''' dialog's debug checkbox.
    ''' </summary>
    Public debugMode As Boolean = False
    Public fireMsgBox As Boolean = False
    ''' <summary>
    ''' When True, a scan that finds neither functions nor globals reports this through msgBoxComm;
    ''' otherwise it stays silent, and the destination file is still removed.
    ''' </summary>
    Public flagNoFindMsg As Boolean = False
    ''' <summary>
    ''' Reset at the start of every scanTpy call and set only by an MSG scan whose parser ends with
    ''' flagWriteMsgId True, so it describes the most recent scan only.
    ''' </summary>
    Public msgtypeUINTFound As Boolean = False
    Public Event msgBoxEvent(ByVal msg As String)
    ''' <summary>
    ''' Root under which backup builds XML\TPY-Propertys; backup sets it to the application's
    ''' startup folder while it is still empty.
    ''' </summary>
    Public backupRootPath As String = ""
    Public flagArrayMsg As Boolean = False
    ''' <summary>
    ''' When False, scanTpy deletes and recreates the whole XML\TPY-Propertys folder after each
    ''' scan, which removes the timestamped folder that scan just used together with all older ones.
    ''' </summary>
    Public flagTpyBackup As Boolean = True
    Public flagCorrectCodepageError As Boolean = True
    Public Event projectChanged(ByVal newProject As String)
    ''' <summary>
    ''' Only the value 3 changes behaviour: an MSG import then hands the parser's msgCommand to
    ''' Process.Start instead of running it through Shell.
    ''' </summary>
    Public TwinCATVersion As Integer = 2

    ''' <summary>
    ''' Shared state between backup, scanTpy and mergeTpyFiles: backup sets destFileName,
    ''' backupFileName, scanFileName and backupPath for the current findProp and destPath, and
    ''' testPro is stored by scanTpy for autoClose.
    ''' </summary>
    Private destFileName, destPath, backupFileName, backupPath, scanFileName, findProp, tpyFileName, testPro As String

    ''' <summary>
    ''' Raises msgBoxEvent and swallows any exception thrown by a handler, so a failing listener
    ''' cannot interrupt the scan that reported the message.
    ''' </summary>
    Friend Sub fireMsgBoxFunc(ByVal Msg As String)
        Try
            RaiseEvent msgBoxEvent(Msg)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns 1 when the dialog is cancelled or an exception escapes, 0 when every selected scan
    ''' succeeds, otherwise the first nonzero scanTpy result. Scans run in the fixed order MDATA,
    ''' CDATA, MAN, LOC, WATCH, MSG, each into its own subfolder of appPath, and the first failure
    ''' skips all later kinds.
    ''' </summary>
    Public Function showFormTpyScan(ByVal tpyFile As String, ByVal appPath As String) As Long
        ' Preset to 1 so that a cancelled dialog, which leaves through Exit Function, reports
        ' failure.
        showFormTpyScan = 1
        Dim retVal As Integer = 0
        Dim f As New frmParser
        Try
            f.tpyFile = tpyFile
            f.ShowDialog()
            If f.cancel = True Then
                Exit Function
            Else
                ' The dialog may return a different file than it was given; from here on the file
                ' chosen there is the one scanned and reported through projectChanged.
                tpyFile = f.tpyFile
                Try
                    debugMode = f.chkDebug.Checked
                Catch ex As Exception

                End Try
                Try
                    ' projectChanged is raised only after the dialog closed without cancel and
                    ' only when the dialog itself flags a change.
                    If f.projectChanged = True Then RaiseEvent projectChanged(tpyFile)
                Catch ex As Exception

                End Try

                ' Cleared before the scans so that it stays 0 only if no selected kind fails.
                showFormTpyScan = 0
                If f.chkMdata.Checked = True Then
                    ' With appPath "C:\App" this scan writes C:\App\Maschdat\MDATA.xml, because
                    ' backup names the destination file after the upper-cased property.
                    retVal = scanTpy(tpyFile, "MDATA", appPath & "\Maschdat")
                    If retVal <> 0 Then
                        showFormTpyScan = retVal
                        ' The failure path jumps past the normal cleanup to closeForm, which
                        ' closes the same two forms in the opposite order.
                        GoTo closeForm
                    End If
                End If

                If f.chkCdata.Checked = True Then
                    retVal = scanTpy(tpyFile, "CDATA", appPath & "\Maschkonst")
                    If retVal <> 0 Then
                        showFormTpyScan = retVal
                        GoTo closeForm
                    End If
                End If

                If f.chkMan.Checked = True Then
                    retVal = scanTpy(tpyFile, "MAN", appPath & "\SPS-Hand")
                    If retVal <> 0 Then
                        showFormTpyScan = retVal
                        GoTo closeForm
                    End If
                End If

                If f.chkLoc.Checked = True Then
                    retVal = scanTpy(tpyFile, "LOC", appPath & "\SPS-Texte")
                    If retVal <> 0 Then
                        showFormTpyScan = retVal
                        GoTo closeForm
                    End If
                End If

                If f.chkWatch.Checked = True Then
                    retVal = scanTpy(tpyFile, "WATCH", appPath & "\Watch")
                    If retVal <> 0 Then
                        showFormTpyScan = retVal
                        GoTo closeForm
                    End If
                End If

                If f.chkMsg.Checked = True Then
                    retVal = scanTpy(tpyFile, "MSG", appPath & "\SPS-Fehler")
                    If retVal <> 0 Then
                        showFormTpyScan = retVal
                        GoTo closeForm
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception raised during the scans is reported and returns 1, and the normal
            ' cleanup below still runs.
            showFormTpyScan = 1
            msgBoxComm("Error Scan Tpy (1) !" & vbCrLf & ex.ToString)
        End Try
        ' Normal exit: the status form is closed before the dialog, and both closes ignore errors
        ' because either form may already be gone.
        Try
            closeStatusForm()

        Catch ex As Exception

        End Try
        Try
            f.Close()
            f = Nothing
        Catch ex As Exception

        End Try
        Exit Function
closeForm:
        Try
            f.Close()
            f = Nothing
        Catch ex As Exception

        End Try
        Try
            closeStatusForm()
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Runs one full scan for prop and returns 0 on success, 1 on a missing .tpy, a failed backup
    ''' or any reported error, or the parser's nonzero loadTpy result. The order must stay: backup
    ''' fixes the paths, the parser output goes to scanFileName, the merge fills in old values, and
    ''' only then is the destination replaced.
    ''' </summary>
    Public Function scanTpy(ByVal tpyFile As String, ByVal prop As String, ByVal destinationPath As String, Optional ByVal showStatus As Boolean = False) As Long
        Dim retval As Integer = 0
        scanTpy = 1
        msgtypeUINTFound = False
        destPath = destinationPath
        ' Upper-casing makes the later tests against "MSG" and the generated file names
        ' independent of the caller's spelling, so "msg" produces MSG.xml.
        findProp = prop.ToUpper()
        Try
            ' The module-level cTypParser is pointed at this instance before the scan; the MSG
            ' branch later reads TwinCATVersion through it.
            cTypParser = Me
        Catch ex As Exception

        End Try
        Try
            ' Only the folder and base name of tpyFile are kept and the extension is forced to
            ' .tpy, so passing C:\Prj\Plant.tpe scans C:\Prj\Plant.tpy.
            tpyFileName = System.IO.Path.GetFileNameWithoutExtension(tpyFile)
            tpyFileName &= ".tpy"
            tpyFileName = System.IO.Path.GetDirectoryName(tpyFile) & "\" & tpyFileName
            If Not File.Exists(tpyFileName) Then
                msgBoxComm("TpyFile:" & tpyFileName & " not found!")
                Exit Function
            End If
        Catch ex As Exception

        End Try
        Try
            ' backup has to succeed before the parser runs, because it sets destFileName,
            ' backupFileName and scanFileName, which everything below depends on.
            retval = backup()
            If retval <> 0 Then Exit Function
        Catch ex As Exception
            msgBoxComm("Error TPY Backup" & vbCrLf & ex.ToString)
            Exit Function
        End Try
        Try
            ' The parser receives the search property and flags before loadTpy; flagWriteMsgId is
            ' cleared here so that afterwards only loadTpy can have set it.
            Dim xml As New projTpyParser.clsTpy
            xml.findProp = findProp
            xml.flagDebug = debugMode
            xml.flagArrayMsg = flagArrayMsg
            xml.flagWriteMsgId = False
            xml.flagCorrectCodepageError = flagCorrectCodepageError
            retval = xml.loadTpy(tpyFileName)
            Try
                ' The debug dump is written whatever loadTpy returned and replaces any earlier
                ' one; for Plant.tpy and MDATA it is Plant-MDATA.dbg next to the .tpy.
                If debugMode = True Then
                    Dim dbgFile As String = Path.GetDirectoryName(tpyFileName)
                    dbgFile &= "\" & System.IO.Path.GetFileNameWithoutExtension(tpyFile) & "-" & findProp & ".dbg"
                    If File.Exists(dbgFile) Then File.Delete(dbgFile)
                    File.WriteAllText(dbgFile, xml.sBD.ToString)
                End If
            Catch ex As Exception

            End Try
            If retval = 0 Then
                ' When globals were found, the function entries from sB are appended after them
                ' inside one dataentry root; with functions only, sB alone is wrapped. One root
                ' element is needed because mergeTpyFiles looks for dataentry at document level.
                If xml.findFunc = True Or xml.findGlobal = True Then
                    If xml.findGlobal = True Then
                        xml.sBG.Insert(0, "<dataentry>" & vbCrLf)
                        If xml.findFunc = True Then
                            xml.sBG.AppendLine(xml.sB.ToString)
                        End If
                        xml.sBG.AppendLine("</dataentry>")
                        ' AppendAllText creates scanFileName inside the timestamped folder that
                        ' backup prepared for this scan.
                        File.AppendAllText(scanFileName, xml.sBG.ToString)
                    Else
                        xml.sB.Insert(0, "<dataentry>" & vbCrLf)
                        xml.sB.AppendLine("</dataentry>")
                        File.AppendAllText(scanFileName, xml.sB.ToString)
                    End If
                Else
                    If flagNoFindMsg = True Then
                        msgBoxComm("No " & findProp & " Propertys found !")
                    End If
                End If

                Try
                    ' Only an MSG scan continues to the task import. With flagImport set and a
                    ' nonempty msgCommand, version 3 passes the command to Process.Start; other
                    ' versions delete the old .tpe, close an open project of the same base name
                    ' with a .pro extension, and then run the command with Shell.
                    If findProp = "MSG" Then
                        Try
                            If xml.flagWriteMsgId = True Then
                                msgtypeUINTFound = True
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            closeStatusForm()
                        Catch ex As Exception

                        End Try
                        If flagImport = True Then
                            If xml.msgCommand <> "" Then
                                If cTypParser.TwinCATVersion = 3 Then
                                    System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(xml.msgCommand, "open"))
                                Else
                                    Dim tpeFile As String = Path.GetDirectoryName(tpyFileName)
                                    tpeFile &= "\" & System.IO.Path.GetFileNameWithoutExtension(tpyFile) & ".tpe"
                                    If File.Exists(tpeFile) Then File.Delete(tpeFile)
                                    If testTwinCatOpen(System.IO.Path.GetFileNameWithoutExtension(tpeFile) & ".pro") = True Then
                                        ' testPro is stored before the window is closed so that
                                        ' autoClose, handed to the box below, can keep checking
                                        ' whether this project is still open.
                                        testPro = System.IO.Path.GetFileNameWithoutExtension(tpeFile) & ".pro"
                                        closeTwinCatWindow(System.IO.Path.GetFileNameWithoutExtension(tpeFile) & ".pro")
                                        Dim tfrm As New frmMsgBox("Save and close your PLC Projekt!" & vbCrLf & "Click OK, when done!" & vbCrLf & "Afterwards the PLC will be started automaticly to import the MSG-Task!", AddressOf autoClose)
                                    End If
                                    ' Only the existence of this fixed program path is checked;
                                    ' the command actually run by Shell is msgCommand.
                                    If File.Exists("C:\TwinCAT\Plc\TCatPlcCtrl.exe") Then
                                        Shell(xml.msgCommand, AppWinStyle.NormalFocus)
                                    Else
                                        msgBoxComm("Please reinstall TWinCat! " & vbCrLf & "File:C:\TwinCAT\Plc\TCatPlcCtrl.exe not found!")
                                    End If
                                End If
                            End If
                        Else
                            ' Without flagImport, a .tpe beside the .tpy is expected after the
                            ' scan: the user is told to log off and on, and the file is then
                            ' deleted, while its absence is reported as an error.
                            Dim tpeFile As String = Path.GetDirectoryName(tpyFileName)
                            tpeFile &= "\" & System.IO.Path.GetFileNameWithoutExtension(tpyFile) & ".tpe"
                            If File.Exists(tpeFile) Then
                                Dim tfrm As New frmMsgBox("Logoff and Logon your Projekt to import the MSG-Task!" & vbCrLf & "Click OK, when done!" & vbCrLf & "Otherwise your data will be lost!", Nothing)
                                File.Delete(tpeFile)
                            Else
                                msgBoxComm("Error Generate MSG-Task! " & vbCrLf & "File:" & tpeFile & " not found!")
                            End If
                        End If
                    End If
                Catch ex As Exception
                    msgBoxComm("Error Scan TPY (2) ! " & vbCrLf & scanFileName & vbCrLf & ex.ToString)
                    ' An error in the MSG handling marks the scan as failed but still lets the
                    ' merge and copy below run.
                    retval = 1
                End Try

                Try
                    If Directory.Exists(destPath) = False Then Directory.CreateDirectory(destPath)
                    ' If neither functions nor globals were found, the destination file is
                    ' deleted, so a kind that no longer appears leaves no old file behind.
                    ' Otherwise the new scan is merged with the backup copy and copied over the
                    ' destination only when the merge returns 0, so a failed merge keeps the old
                    ' destination.
                    If xml.findFunc = True Or xml.findGlobal = True Then
                        If mergeTpyFiles(scanFileName, backupFileName) = 0 Then
                            If File.Exists(destFileName) Then
                                File.Delete(destFileName)
                            End If
                            ' The target is deleted first because File.Copy without the overwrite
                            ' argument throws when the target already exists.
                            File.Copy(scanFileName, destFileName)
                        End If
                    Else
                        If File.Exists(destFileName) Then
                            File.Delete(destFileName)
                        End If
                    End If
                Catch ex As Exception
                    msgBoxComm("Error TPY Merging !" & vbCrLf & ex.ToString)
                    retval = 1
                End Try
            End If
            xml.Close()
            xml = Nothing
        Catch ex As Exception
            msgBoxComm("Error Scan TPY (3) ! " & vbCrLf & scanFileName & vbCrLf & ex.ToString)
            retval = 1
        End Try
        Try
            ' This cleanup runs even after a failed scan, and the folder is recreated only if it
            ' existed.
            If flagTpyBackup = False Then
                If Directory.Exists(backupRootPath & "\XML\TPY-Propertys") = True Then
                    Directory.Delete(backupRootPath & "\XML\TPY-Propertys", True)
                    Directory.CreateDirectory(backupRootPath & "\XML\TPY-Propertys")
                End If
            End If
        Catch ex As Exception

        End Try
        ' Caught errors set retval to 1, so this is loadTpy's result unless a later step failed.
        scanTpy = retval
    End Function

    ''' <summary>
    ''' Writes a .tpe with the .tpy's base name that defines a task collect_msg_task calling a
    ''' program COLLECT_MSG whose body is only ";", plus a global worksheet of collect_msg
    ''' variables, both marked ReplaceExisting, then creates the confirmation box and deletes the
    ''' file. No return type is declared, so it returns Object, and the value is 0 in every path;
    ''' failures only appear through msgBoxComm.
    ''' </summary>
    Public Function deleteMsgTask(ByVal tpyFile As String)
        Dim tpeFile As String = ""
        deleteMsgTask = 0
        Try
            tpeFile = System.IO.Path.GetFileNameWithoutExtension(tpyFile)
            tpeFile &= ".tpe"
            tpeFile = System.IO.Path.GetDirectoryName(tpyFile) & "\" & tpeFile
        Catch ex As Exception

        End Try
        Try
            ' Any earlier .tpe is removed first so that the file holds only this replacement task.
            If File.Exists(tpeFile) Then File.Delete(tpeFile)
            File.WriteAllText(tpeFile, "<PlcGivenDataInfo><ProjectInfo><Path /><IsLibrary>0</IsLibrary><Title /><Author>TwinCAT TPE Import</Author><Version>1.0</Version><Description>Automatically created by TwinCAT TPE Import</Description></ProjectInfo><DataTypes />" & _
                                    "<TaskInfos><Task><Name>collect_msg_task</Name><CycleTime>100</CycleTime><Priority>3</Priority><Calls><ProgramCall>COLLECT_MSG</ProgramCall></Calls></Task>" & _
                                    "</TaskInfos><PouInfos><Pou><Name ReplaceExisting=""1"" ReadOnly=""0"">COLLECT_MSG</Name><Interface><![CDATA[PROGRAM COLLECT_MSG" & vbCrLf & "VAR" & vbCrLf & _
                                    "   msgCounter : UDINT;" & vbCrLf & "END_VAR]]></Interface><Implementation><ST>;</ST></Implementation></Pou></PouInfos><Symbols /><WorksheetInfos>" & _
                                    "<GlobalWorksheet><Name ReplaceExisting=""1"" ReadOnly=""0"" Folder="""">Global_Variables_COLLECT_MSG</Name><Interface><![CDATA[VAR_GLOBAL" & vbCrLf & "   " & _
                                     "collect_msg_current_array : ARRAY[0..99] OF UDINT;" & vbCrLf & "   collect_msg_max_msg : UDINT := 100;" & vbCrLf & "   collect_msg_cur_index : UDINT;" & vbCrLf & _
                                     "   collect_msg_current_prior : DWORD;" & vbCrLf & "END_VAR]]></Interface></GlobalWorksheet></WorksheetInfos></PlcGivenDataInfo>")
            Dim tfrm As New frmMsgBox("Logoff and Logon your Projekt to get effect!" & vbCrLf & "Click OK, when done!", Nothing)
            ' The file is deleted right after the box is created, so the .tpe exists only for that
            ' span.
            If File.Exists(tpeFile) Then File.Delete(tpeFile)
        Catch ex As Exception
            msgBoxComm("Error deleteMsgTask" & vbCrLf & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 only after every step succeeded, and each failure is reported and leaves 1. For
    ''' findProp MDATA and destPath D, it sets destFileName to D\MDATA.xml, scanFileName to
    ''' &lt;root&gt;\XML\TPY-Propertys\&lt;stamp&gt;\MDATA.xml and backupFileName to Bak\MDATA.xml
    ''' in that same folder.
    ''' </summary>
    Friend Function backup() As Integer
        backup = 1
        Dim isoStr As String
        Dim bakPath As String = ""
        ' Cleared first so that backupPath stays empty unless the timestamped folder was really
        ' created.
        backupPath = ""
        Try
            If Directory.Exists(destPath) = False Then
                Directory.CreateDirectory(destPath)
            End If
            destFileName = destPath & "\" & findProp & ".xml"
        Catch ex As Exception
            msgBoxComm(ex.ToString)
            Exit Function
        End Try
        Try
            If backupRootPath = "" Then
                ' An empty root falls back to the application's startup folder, and the value is
                ' kept in the field for later calls.
                backupRootPath = Application.StartupPath
            End If
        Catch ex As Exception
            msgBoxComm("Error Create Backup!" & vbCrLf & ex.ToString)
            Exit Function
        End Try
        Try
            Try
                If Directory.Exists(backupRootPath) = False Then
                    Directory.CreateDirectory(backupRootPath)
                End If
                If Directory.Exists(backupRootPath & "\XML") = False Then
                    Directory.CreateDirectory(backupRootPath & "\XML")
                End If
                If Directory.Exists(backupRootPath & "\XML\TPY-Propertys") = False Then
                    Directory.CreateDirectory(backupRootPath & "\XML\TPY-Propertys")
                End If
            Catch ex As Exception
                msgBoxComm("Error Create Backup!" & vbCrLf & ex.ToString)
                Exit Function
            End Try
            Try
                ' The folder name comes from the yyyyMMdd-HHmmss stamp, so scans started within
                ' the same second share one folder; their file names differ by property.
                isoStr = Format(Now, "yyyyMMdd-HHmmss")
                bakPath = backupRootPath & "\XML\TPY-Propertys\" & isoStr
                Directory.CreateDirectory(bakPath)
                backupPath = bakPath
                Directory.CreateDirectory(bakPath & "\Bak")
                backupFileName = bakPath & "\Bak\" & findProp & ".xml"
                scanFileName = bakPath & "\" & findProp & ".xml"
            Catch ex As Exception
                msgBoxComm("Error Create Dir!" & vbCrLf & "Path:" & bakPath & vbCrLf & ex.ToString)
                Exit Function
            End Try
            Try
                ' With no earlier destination nothing is copied, and mergeTpyFiles then returns 0
                ' unchanged because the backup file does not exist.
                If File.Exists(destFileName) Then
                    File.Copy(destFileName, backupFileName)
                End If
            Catch ex As Exception
                msgBoxComm("Error Create Backup!" & vbCrLf & ex.ToString)
                Exit Function
            End Try
        Catch ex As Exception
            msgBoxComm("Error Create Backup!" & vbCrLf & ex.ToString)
            Exit Function
        End Try
        backup = 0
    End Function

    ''' <summary>
    ''' Copies values from compFile into sourceFile and saves sourceFile. It returns 0 when compFile
    ''' does not exist or cannot be loaded, so the new scan is used unchanged. A sourceFile that
    ''' cannot be loaded returns 1, and the caller keeps its file.
    ''' </summary>
    Public Function mergeTpyFiles(ByVal sourceFile As String, ByVal compFile As String) As Long
        ' In scanTpy, sourceFile is the new scan and compFile is the backup of the previous
        ' destination, so previous values win over freshly scanned ones wherever both exist.
        mergeTpyFiles = 0
        '<dataentry>
        '  <function_object>
        '    <name>Packungszähler</name>
        '    <type>DINT</type>
        '    <size>4</size>
        '    <value>0</value>
        Try
            Dim sXmlDoc As System.Xml.XmlDocument
            Dim cXmlDoc As System.Xml.XmlDocument
            If File.Exists(compFile) = False Then
                Exit Function
            End If
            sXmlDoc = New System.Xml.XmlDocument
            cXmlDoc = New System.Xml.XmlDocument
            Try
                sXmlDoc.Load(sourceFile)
            Catch ex As Exception
                msgBoxComm("Error Load Merge File :" & sourceFile & vbCrLf & ex.ToString)
                mergeTpyFiles = 1
                Exit Function
            End Try
            Try
                cXmlDoc.Load(compFile)
            Catch ex As Exception
                msgBoxComm("Error Load Merge File :" & compFile & vbCrLf & ex.ToString)
                Exit Function
            End Try
            Try
                Dim sNode As System.Xml.XmlNode
                Dim cNode As System.Xml.XmlNode

                ' Both documents must have dataentry as their root element; SelectSingleNode with
                ' a bare name is evaluated from the document node.
                sNode = sXmlDoc.SelectSingleNode("dataentry")
                cNode = cXmlDoc.SelectSingleNode("dataentry")
                If sNode Is Nothing Then
                    mergeTpyFiles = 1
                    msgBoxComm("Error Merging Files (dataentry missing!):" & vbCrLf & sourceFile & vbCrLf & compFile)
                    Exit Function
                End If
                If cNode Is Nothing Then
                    mergeTpyFiles = 1
                    msgBoxComm("Error Merging Files (dataentry missing!):" & vbCrLf & sourceFile & vbCrLf & compFile)
                    Exit Function
                End If
                ' The merged document is saved over sourceFile only when compareNode reports no
                ' failure; otherwise sourceFile stays as scanned, and the 1 tells scanTpy not to
                ' copy it.
                If compareNode(sNode, cNode) = 0 Then
                    sXmlDoc.Save(sourceFile)
                Else
                    mergeTpyFiles = 1
                End If
            Catch ex As Exception
                mergeTpyFiles = 1
                msgBoxComm("Error Merging Files (1):" & vbCrLf & sourceFile & vbCrLf & compFile & vbCrLf & ex.ToString)
                Exit Function
            End Try
        Catch ex As Exception
            mergeTpyFiles = 1
            msgBoxComm("Error Merging Files (2):" & vbCrLf & sourceFile & vbCrLf & compFile & vbCrLf & ex.ToString)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Walks the children of sNode (the new document) and, for each element, finds its counterpart
    ''' under cNode (the old document) by element name, or by name and index attribute, taking the
    ''' first match. A nonempty old leaf value that differs replaces the new one, and nested
    ''' elements recurse. Child results are combined with Or, so a 1 from any nested call reaches
    ''' the caller.
    ''' </summary>
    Friend Function compareNode(ByRef sNode As System.Xml.XmlNode, ByRef cNode As System.Xml.XmlNode) As Long
        compareNode = 0
        Try
            Dim chNode, nNode, idxNode As System.Xml.XmlNode
            Dim chNodes As System.Xml.XmlNodeList
            Dim i As Integer
            Dim sVal As String
            If sNode.HasChildNodes = True Then
                chNodes = sNode.ChildNodes
                ' The count is taken once; the loop only changes values inside the children, so
                ' the child list of sNode keeps its length.
                For i = 0 To chNodes.Count - 1
                    chNode = sNode.ChildNodes(i)
                    Try
                        If chNode.NodeType = System.Xml.XmlNodeType.Element Then
                            idxNode = chNode.SelectSingleNode("@index")
                            If idxNode IsNot Nothing Then
                                ' With an index attribute the lookup becomes for example
                                ' item[@index='3'], so array elements pair by index rather than by
                                ' position; Chr(39) supplies the single quotes.
                                nNode = cNode.SelectSingleNode(chNode.Name & "[@index=" & Chr(39) & idxNode.Value & Chr(39) & "]")
                            Else
                                nNode = cNode.SelectSingleNode(chNode.Name)
                            End If
                        Else
                            ' Non-element children such as whitespace or comments get no
                            ' counterpart and are left unchanged.
                            nNode = Nothing
                        End If
                    Catch ex As Exception
                        nNode = Nothing
                    End Try
                    ' A child with a single text or CDATA child is a leaf: for <value>0</value> in
                    ' the new file and <value>5</value> in the old one, sVal is "5" and replaces
                    ' "0". An empty old element has no child and never overwrites.
                    If chNode.ChildNodes.Count = 1 Then
                        Select Case chNode.ChildNodes(0).NodeType
                            Case XmlNodeType.CDATA
                                If nNode IsNot Nothing Then
                                    If nNode.HasChildNodes = True Then
                                        Try
                                            sVal = nNode.ChildNodes(0).Value
                                        Catch ex As Exception
                                            sVal = ""
                                        End Try
                                        Try
                                            If sVal <> "" Then
                                                If chNode.ChildNodes(0).Value <> sVal Then
                                                    Try
                                                        chNode.ChildNodes(0).Value = sVal
                                                    Catch ex As Exception
                                                        msgBoxComm("Error Merging Nodes SetVal!" & chNode.Name & vbCrLf & ex.ToString)
                                                    End Try
                                                End If
                                            End If
                                        Catch ex As Exception
                                            msgBoxComm("Error Merging Nodes SetVal!" & chNode.Name & vbCrLf & ex.ToString)
                                        End Try
                                    End If
                                End If
                            Case XmlNodeType.Text
                                If nNode IsNot Nothing Then
                                    If nNode.HasChildNodes = True Then
                                        Try
                                            sVal = nNode.ChildNodes(0).Value
                                        Catch ex As Exception
                                            sVal = ""
                                        End Try
                                        Try
                                            If sVal <> "" Then
                                                If chNode.ChildNodes(0).Value <> sVal Then
                                                    Try
                                                        chNode.ChildNodes(0).Value = sVal
                                                    Catch ex As Exception
                                                        msgBoxComm("Error Merging Nodes SetVal!" & chNode.Name & vbCrLf & ex.ToString)
                                                    End Try
                                                End If
                                            End If
                                        Catch ex As Exception
                                            msgBoxComm("Error Merging Nodes SetVal!" & chNode.Name & vbCrLf & ex.ToString)
                                        End Try
                                    End If
                                End If
                            ' The only child is itself an element or another node type, so the
                            ' pair is merged one level deeper.
                            Case Else
                                If nNode IsNot Nothing Then
                                    Try
                                        compareNode = compareNode Or compareNode(chNode, nNode)
                                    Catch ex As Exception
                                        msgBoxComm("Error Merging Nodes Compare!" & chNode.Name & vbCrLf & ex.ToString)
                                    End Try
                                End If
                        End Select
                    ElseIf chNode.ChildNodes.Count = 0 Then
                        ' An empty node: text nodes are skipped, while an empty element such as
                        ' <value/> takes the old element's first child value through InnerText, or
                        ' else the old node's own Value when that is nonempty.
                        If chNode.NodeType = XmlNodeType.Text Then
                        Else
                            If nNode IsNot Nothing Then
                                If nNode.HasChildNodes = True Then
                                    Try
                                        sVal = nNode.ChildNodes(0).Value
                                    Catch ex As Exception
                                        sVal = ""
                                    End Try
                                    If sVal <> "" Then
                                        Try
                                            If chNode.HasChildNodes Then
                                                If chNode.ChildNodes(0).Value <> sVal Then
                                                    Try
                                                        chNode.ChildNodes(0).Value = sVal
                                                    Catch ex As Exception
                                                        msgBoxComm("Error Merging Nodes SetVal!" & chNode.Name & vbCrLf & ex.ToString)
                                                    End Try
                                                End If
                                            Else
                                                If chNode.InnerText.Trim <> sVal Then
                                                    Try
                                                        chNode.InnerText = sVal
                                                    Catch ex As Exception
                                                        msgBoxComm("Error Merging Nodes SetVal!" & chNode.Name & vbCrLf & ex.ToString)
                                                    End Try
                                                End If
                                            End If
                                        Catch ex As Exception
                                            msgBoxComm("Error Merging Nodes SetVal!" & chNode.Name & vbCrLf & ex.ToString)
                                        End Try
                                    End If
                                Else
                                    Try
                                        sVal = nNode.Value
                                    Catch ex As Exception
                                        sVal = ""
                                    End Try
                                    If sVal <> "" Then
                                        Try
                                            If chNode.Value <> sVal Then
                                                Try
                                                    chNode.Value = sVal
                                                Catch ex As Exception
                                                    msgBoxComm("Error Merging Nodes SetVal!" & chNode.Name & vbCrLf & ex.ToString)
                                                End Try
                                            End If
                                        Catch ex As Exception
                                            msgBoxComm("Error Merging Nodes SetVal!" & chNode.Name & vbCrLf & ex.ToString)
                                        End Try
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Two or more children means a structured element, which is merged
                        ' recursively against its counterpart; with no counterpart the new content
                        ' stays as scanned.
                        If nNode IsNot Nothing Then
                            Try
                                compareNode = compareNode Or compareNode(chNode, nNode)
                            Catch ex As Exception
                                msgBoxComm("Error Merging Nodes Compare!" & chNode.Name & vbCrLf & ex.ToString)
                            End Try
                        End If
                    End If
                Next
            Else
                ' Reached only when compareNode is called on a node without children; a text node
                ' is left as is, and other nodes take the old node's trimmed InnerXml when it is
                ' nonempty and differs.
                If sNode.NodeType = XmlNodeType.Text Then
                Else
                    Try
                        sVal = cNode.InnerXml.Trim
                    Catch ex As Exception
                        sVal = ""
                    End Try
                    Try
                        If sVal <> "" Then
                            If sNode.InnerXml.Trim <> sVal Then
                                Try
                                    sNode.InnerXml = sVal
                                Catch ex As Exception
                                    msgBoxComm("Error Merging Nodes SetVal!" & sNode.Name & vbCrLf & ex.ToString)
                                End Try

                            End If
                        End If
                    Catch ex As Exception
                        msgBoxComm("Error Merging Nodes SetVal!" & sNode.Name & vbCrLf & ex.ToString)
                    End Try
                End If
            End If
        Catch ex As Exception
            ' An unexpected error marks this level as failed, which makes mergeTpyFiles keep the
            ' unmerged scan.
            msgBoxComm("Error Merging Nodes !" & sNode.Name & vbCrLf & ex.ToString)
            compareNode = 1
        End Try
    End Function

    ''' <summary>
    ''' Closes the shared status form if one exists and then clears the reference, so repeated calls
    ''' from the several exit paths do nothing more; errors are ignored.
    ''' </summary>
    Friend Sub closeStatusForm()
        Try
            If fStatus IsNot Nothing Then
                fStatus.Close()
            End If
            fStatus = Nothing
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Callback for the confirmation box during an MSG import: returns True once testTwinCatOpen no
    ''' longer reports the project stored in testPro as open, and False while it is open or when the
    ''' check throws.
    ''' </summary>
    Private Function autoClose() As Boolean
        Dim retVal As Boolean = False
        Try
            If testTwinCatOpen(testPro) = True Then
                retVal = False
            Else
                retVal = True
            End If
        Catch ex As Exception

        End Try
        Return retVal
    End Function
End Class
