' Rebuilds and checks backup configuration files for the active project, whose root path is held
' in tslActProjName. writeBatchPBackupFiles rewrites each PBACKUP configuration file in the batch
' folder line by line. It fills in destination, source, zip name, log and pre-command settings
' from the form's text boxes. writeBatchBATFile builds a batch file from the Base-Backup.TXT
' template. Both writers stream into a temporary file and then swap it in place of the target.
' checkBatchData, checkBatchPBackupFile and loadBatchData look up the selected batch by its type
' code and then validate it or show it in lvBackupInfo.
Option Explicit On

Imports ProjNetMain
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports System.IO
Imports System.Text

Partial Class frmBackupCfg
    Inherits System.Windows.Forms.Form

#Region "Declarations"
#Region "Variables"
#End Region

#Region "Constants"
    ''' <summary>
    ''' Folder name looked for inside PreCommand paths to choose where BackupEventLog.exe is placed
    ''' under the project root.
    ''' </summary>
    Private Const BACKUPCFG_FOLDER As String = "Backup"
    ''' <summary>
    ''' Type codes are compared with the upper-cased batch type column and passed to
    ''' getBackupProgExeID to find the matching program row.
    ''' </summary>
    Private Const BACKUPTYP_PERSBACKUP As String = "PBACKUP"
    Private Const BACKUPTYP_BAT As String = "BATBACKUP"
    Private Const BACKUPTYP_BACKUPEVL As String = "BACKUPEVL"
#End Region

#Region "Controls"
#End Region
#End Region

#Region "Forms controls and events"
#Region "Context menu events"
#End Region

#Region "Internal form functions"


    ''' <summary>
    ''' Returns True after all files are processed, and also when no PBACKUP program is registered.
    ''' Returns False when the project root or all three target paths are empty, or when an
    ''' exception ends the run.
    ''' </summary>
    Private Function writeBatchPBackupFiles() As Boolean
        writeBatchPBackupFiles = False
        Try
            ' The project root is a precondition, because every file path below is built from it.
            If tslActProjName.Text.Length > 0 Then

                ' At least one of local, network or special path must be set, or no Destination
                ' could be filled in.
                If (txtLocalPath.Text.Length > 0 Or txtNetPath.Text.Length > 0 Or txtSpecPath.Text.Length > 0) Then
                    Dim Path As String
                    Dim bDirectoryInfo As DirectoryInfo
                    Dim sFileName As FileInfo

                    Dim batchFiles As FileInfo()
                    Dim lReader As StreamReader
                    Dim lWriter As StreamWriter
                    Dim sLineBuffer As String
                    Dim sLineData() As String
                    Dim bCorrectPB As Boolean
                    Dim bCorrectPB_Spc As Boolean
                    Dim sLogFileID As Integer
                    Dim aktZipName As String
                    Dim dirPath As String
                    Dim zipDefault As String
                    Dim pbackupID As Integer
                    Dim vInfo As FileVersionInfo
                    Dim vInfo_check As Boolean
                    Dim sLineNr As Integer

                    ' A negative ID means no PBACKUP program is registered; this counts as nothing
                    ' to do and returns True without touching any file.
                    pbackupID = getBackupProgExeID(BACKUPTYP_PERSBACKUP)
                    If pbackupID < 0 Then
                        writeBatchPBackupFiles = True
                        Exit Function
                    End If
                    ' vInfo_check guards every later use of FileVersion and ProductMajorPart.
                    ' Without version info, Version lines stay unchanged, ZipDefault lines are
                    ' kept and ZipName lines are not doubled.
                    vInfo = getBackupProgrammInfos(getBackupProgData(pbackupID, Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH))) ' "PB_MAIL.zip_exe"
                    vInfo_check = (vInfo IsNot Nothing AndAlso vInfo.ProductVersion IsNot Nothing)

                    'Find the $SVR batch files
                    Path = Me.tslActProjName.Text + "\" + Me.txtBatchPath.Text
                    ' GetFiles throws if the batch folder does not exist, and the outer handler
                    ' then reports the error and returns False.
                    bDirectoryInfo = New DirectoryInfo(Path)
                    ' The file extension comes from the CFGEXT column of the PBACKUP program row,
                    ' so only that program's configuration files are rewritten.
                    batchFiles = bDirectoryInfo.GetFiles("*." + getBackupProgData(pbackupID, Local_Text(LOCAL_TEXTID.COLBAK_CFGEXT))) 'PB_MAIL.batchname)
                    ' The progress bar is sized to the number of files, and each processed file
                    ' advances it one step.
                    Call showProgressBar(True, True, batchFiles.Count, 1, False)
                    'Work through the files in directory and change
                    For Each sFileName In batchFiles
                        Try
                        ' Every file is rewritten into the same $svr.tmp (Unicode, overwritten),
                        ' so it must be closed and renamed before the next file starts.
                        lReader = New StreamReader(Path + "\" + sFileName.Name)
                        lWriter = New StreamWriter(Path + "\$svr.tmp", False, Encoding.Unicode)
                        ' The file name marker picks the target. Example: "Daily_ToNet" with an
                        ' empty network path gives bCorrectPB = False, so its Destination falls
                        ' back to the local path.
                        bCorrectPB = ((Me.txtNetPath.Text.Length > 0) And sFileName.Name.Contains("_ToNet"))
                        bCorrectPB_Spc = ((Me.txtSpecPath.Text.Length > 0) And sFileName.Name.Contains("_ToSpc"))

                        ' This per-file state carries values from earlier lines to later ones:
                        ' DestMode to Source/Filter/LogFile, ZipName to Source, ZipDefault to
                        ' ZipName, and section headers to Source.
                        sLineNr = 0
                        sLogFileID = 0
                        zipDefault = ""
                        dirPath = ""
                        aktZipName = ""
                        ' Files are skipped when neither their marker target nor the local path is
                        ' set. A skipped file keeps its content and does not advance the progress
                        ' bar.
                        If (((bCorrectPB = False) And (txtLocalPath.Text.Length > 0)) Or (bCorrectPB) Or (bCorrectPB_Spc)) Then
                            sLineBuffer = lReader.ReadLine()
                            Do While sLineBuffer IsNot Nothing
                                'Split memory one line in line[0]=ID & line[1]=First Value
                                sLineData = sLineBuffer.Split(New Char() {"="c})
                                If sLineData.Count >= 1 Then
                                    ' Keys are matched exactly and case-sensitively; lines with
                                    ' any other key are copied through unchanged.
                                    Select Case sLineData(0)
                                        Case "Version"
                                            If (vInfo_check) Then
                                                ' The Version line is set to the file version of the
                                                ' installed backup program.
                                                sLineBuffer = sLineData(0) + "=" + vInfo.FileVersion
                                            End If
                                        Case "Destination"
                                            ' Destination priority is network, then special, then
                                            ' local path.
                                            If bCorrectPB Then
                                                sLineBuffer = sLineData(0) + "=" + Me.txtNetPath.Text
                                            ElseIf bCorrectPB_Spc Then
                                                sLineBuffer = sLineData(0) + "=" + Me.txtSpecPath.Text
                                            Else
                                                sLineBuffer = sLineData(0) + "=" + Me.txtLocalPath.Text
                                            End If
                                        Case "Directory"
                                            sLineBuffer = sLineData(0) + "=" + Me.txtLocalPath.Text
                                        ' BackupMode is forced to 1 whatever the file held.
                                        Case "BackupMode"
                                            sLineBuffer = "BackupMode=1"
                                        Case "ZipName"
                                            ' An empty ZipName takes the last ZipDefault value
                                            ' read earlier in the same file; this works only if
                                            ' ZipDefault comes first, since zipDefault is reset
                                            ' per file.
                                            If (sLineData(1).Length = 0) Then sLineData(1) = zipDefault
                                            ' A leading "-" marks a name without its own prefix.
                                            ' AT is tested before SE anywhere in the value. A
                                            ' project number already starting with AT or SE is
                                            ' used as is; otherwise the prefix is added. An empty
                                            ' number falls back to getProjectName. Example:
                                            ' "-AT111#Full" with number 95462 gives
                                            ' "ZipName=AT95462#Full".
                                            If sLineData(1).StartsWith("-") Then
                                                If sLineData(1).Contains("AT") Then
                                                    If Len(txtProjNumber.Text) > 0 Then
                                                        If txtProjNumber.Text.StartsWith("AT", StringComparison.Ordinal) OrElse txtProjNumber.Text.StartsWith("SE", StringComparison.Ordinal) Then
                                                            ' The text after the first "#" is kept. Without "#",
                                                            ' IndexOf gives -1, so Substring(0) appends the
                                                            ' whole old value.
                                                            sLineBuffer = sLineData(0) + "=" + txtProjNumber.Text + "#" + sLineData(1).Substring(sLineData(1).IndexOf("#") + 1)
                                                        Else
                                                            sLineBuffer = sLineData(0) + "=AT" + txtProjNumber.Text + "#" + sLineData(1).Substring(sLineData(1).IndexOf("#") + 1)
                                                        End If
                                                    Else
                                                        sLineBuffer = sLineData(0) + "=AT" + getProjectName(cBase.appPath) + "#" + sLineData(1).Substring(sLineData(1).IndexOf("#") + 1)
                                                    End If
                                                ElseIf sLineData(1).Contains("SE") Then
                                                    If Len(txtProjNumber.Text) > 0 Then
                                                        If txtProjNumber.Text.StartsWith("AT", StringComparison.Ordinal) OrElse txtProjNumber.Text.StartsWith("SE", StringComparison.Ordinal) Then
                                                            sLineBuffer = sLineData(0) + "=" + txtProjNumber.Text + "#" + sLineData(1).Substring(sLineData(1).IndexOf("#") + 1)
                                                        Else
                                                            sLineBuffer = sLineData(0) + "=SE" + txtProjNumber.Text + "#" + sLineData(1).Substring(sLineData(1).IndexOf("#") + 1)
                                                        End If
                                                    Else
                                                        sLineBuffer = sLineData(0) + "=SE" + getProjectName(cBase.appPath) + "#" + sLineData(1).Substring(sLineData(1).IndexOf("#") + 1)
                                                    End If
                                                End If

                                                ' For major version 5 and up, the line becomes two
                                                ' lines: "ZipDefault=AT95462#Full" and
                                                ' "ZipName=-AT95462#Full", with the leading "-"
                                                ' restored only on ZipName.
                                                If (vInfo_check AndAlso vInfo.ProductMajorPart >= 5) Then

                                                    sLineBuffer = sLineBuffer.Replace("ZipName=", "ZipDefault=") _
                                                                               & ControlChars.NewLine _
                                                                               & sLineBuffer.Replace("ZipName=", "ZipName=-")

                                                End If

                                            Else
                                                ' The text before the first "-" is kept as prefix
                                                ' and remembered in aktZipName for the first Source
                                                ' line. Example: "Daily-SE1#x" with number "SE95462"
                                                ' gives "ZipName=Daily-SE95462#x" and aktZipName
                                                ' "Daily". If the value has neither AT nor SE,
                                                ' aktZipName is still set but the line stays
                                                ' unchanged.
                                                If sLineData(1).Contains("-") Then
                                                    aktZipName = sLineData(1).Substring(0, sLineData(1).IndexOf("-"))
                                                    If sLineData(1).Contains("AT") Then
                                                        If Len(txtProjNumber.Text) > 0 Then
                                                            If txtProjNumber.Text.StartsWith("AT", StringComparison.Ordinal) OrElse txtProjNumber.Text.StartsWith("SE", StringComparison.Ordinal) Then
                                                                sLineBuffer = sLineData(0) + "=" + aktZipName + "-" + txtProjNumber.Text + "#" + sLineData(1).Substring(sLineData(1).IndexOf("#") + 1)
                                                            Else
                                                                sLineBuffer = sLineData(0) + "=" + aktZipName + "-AT" + txtProjNumber.Text + "#" + sLineData(1).Substring(sLineData(1).IndexOf("#") + 1)
                                                            End If
                                                        Else
                                                            sLineBuffer = sLineData(0) + "=" + aktZipName + "-AT" + getProjectName(cBase.appPath) + "#" + sLineData(1).Substring(sLineData(1).IndexOf("#") + 1)
                                                        End If
                                                    ElseIf sLineData(1).Contains("SE") Then
                                                        If Len(txtProjNumber.Text) > 0 Then
                                                            If txtProjNumber.Text.StartsWith("AT", StringComparison.Ordinal) OrElse txtProjNumber.Text.StartsWith("SE", StringComparison.Ordinal) Then
                                                                sLineBuffer = sLineData(0) + "=" + aktZipName + "-" + txtProjNumber.Text + "#" + sLineData(1).Substring(sLineData(1).IndexOf("#") + 1)
                                                            Else
                                                                sLineBuffer = sLineData(0) + "=" + aktZipName + "-SE" + txtProjNumber.Text + "#" + sLineData(1).Substring(sLineData(1).IndexOf("#") + 1)
                                                            End If
                                                        Else
                                                            sLineBuffer = sLineData(0) + "=" + aktZipName + "-SE" + getProjectName(cBase.appPath) + "#" + sLineData(1).Substring(sLineData(1).IndexOf("#") + 1)
                                                        End If

                                                    End If
                                                End If

                                                ' For major version 5 and up, a ZipDefault copy of
                                                ' the rewritten name is written before the unchanged
                                                ' ZipName line.
                                                If (vInfo_check AndAlso vInfo.ProductMajorPart >= 5) Then

                                                    sLineBuffer = sLineBuffer.Replace("ZipName=", "ZipDefault=") _
                                                                            & ControlChars.NewLine _
                                                                            & sLineBuffer

                                                End If

                                            End If
                                        Case "ZipDefault"
                                            ' The value is recorded even if this line is dropped
                                            ' below, so a later empty ZipName can still use it.
                                            zipDefault = sLineData(1)
                                            If (vInfo_check) Then
                                                Select Case vInfo.ProductMajorPart
                                                    ' Major versions 4 to 6 drop the original ZipDefault
                                                    ' line. For 5 and 6 the ZipName branch writes a new
                                                    ' one; for 4 none is written.
                                                    Case 4, 5, 6 : sLineBuffer = "" ' Discard duplicates
                                                End Select
                                            End If
                                        Case "DestMode"
                                            Try
                                                ' Non-numeric DestMode, or a DestMode line without
                                                ' "=", gives 5 through the Catch. Only the value 2
                                                ' changes how Source, Filter and LogFile are
                                                ' handled.
                                                sLogFileID = CInt(sLineData(1))
                                            Catch ex As Exception
                                                sLogFileID = 5
                                            End Try
                                        Case "Source"

                                            ' With DestMode 2, every Source line is dropped,
                                            ' because an empty buffer is never written; the Filter
                                            ' case can insert a new one.
                                            If (sLogFileID = 2) Then
                                                ' Source = D:\sw

                                                sLineBuffer = ""

                                            Else
                                                ' sLineNr is 2 only after a "[Dir000]" header. The
                                                ' first Source there becomes the project root.
                                                ' Example: "Source=D:\sw" with root "X:\P" and
                                                ' aktZipName "Daily" gives "Source=X:\P\Daily\" and
                                                ' remembers "D:\sw" in dirPath.
                                                If (sLineNr = 2) Then
                                                    ' Replace Source = D:\SW -> X:\AT95462\SW
                                                    dirPath = sLineData(1)
                                                    sLineBuffer = sLineData(0) + "=" + Me.tslActProjName.Text
                                                    If (Not aktZipName.Length = 0) Then
                                                        sLineBuffer = sLineBuffer + "\" + aktZipName + "\"
                                                    End If
                                                    ' Moving to 3 sends every later Source line to the
                                                    ' branch below; Sources seen while sLineNr is 0 or 1
                                                    ' stay unchanged.
                                                    sLineNr += 1
                                                ElseIf (sLineNr > 2) Then
                                                    ' Teste dirPath im Source-Pfad ändern
                                                    ' Replace: Source              = D:\sw -> X:\AT95462\SW
                                                    ' Replace: Source1,2,3...      = D:\sw\Eiff -> X:\AT95462\SW\Eiff

                                                    If ((dirPath.Length > 0) AndAlso
                                                        (sLineData(1).Contains(dirPath))) Then

                                                        sLineBuffer = sLineData(0) + "=" + sLineData(1).Replace(dirPath, Me.tslActProjName.Text)

                                                    End If

                                                End If


                                            End If

                                        Case "Filter"
                                            If (sLogFileID = 2) Then
                                                If (sLineData(1).ToLower.Contains("productionlog")) Then
                                                    ' With DestMode 2, a filter mentioning productionlog
                                                    ' (any case) gets a "Source=<root>\System" line
                                                    ' written just before it; both lines go out in one
                                                    ' WriteLine.
                                                    sLineBuffer = "Source=" + Me.tslActProjName.Text + "\System" + ControlChars.NewLine + sLineBuffer
                                                End If
                                            End If

                                        Case "PreCommand"
                                            ' Replace: PreCommand1,2,3... = C:\Shell\BackupEventLog.exe
                                            '          PreCommand1,2,3... = X:\AT95462\Shell\BackupEventLog.exe
                                            Dim PreCommand_Program As String = sLineData(1)
                                            ' Only PreCommands naming BackupEventLog.exe are
                                            ' changed. They are moved under the project root and
                                            ' wrapped in "#". BackupV5 is tested first because
                                            ' that path also contains "Backup". A path matching
                                            ' none of the three folders is dropped.
                                            If (PreCommand_Program.Length > 0) Then
                                                If (PreCommand_Program.Contains("BackupEventLog.exe")) Then
                                                    sLineBuffer = sLineData(0) + "=" + "#" + Me.tslActProjName.Text
                                                    If (PreCommand_Program.Contains("BackupV5")) Then
                                                        ' BackupV5\BackupEventLog.exe
                                                        sLineBuffer = sLineBuffer + "\BackupV5\BackupEventLog.exe#"

                                                    ElseIf (PreCommand_Program.Contains(BACKUPCFG_FOLDER)) Then
                                                        ' Backup\BackupEventLog.exe
                                                        sLineBuffer = sLineBuffer + "\Backup\BackupEventLog.exe#"

                                                    ElseIf (PreCommand_Program.Contains("Shell")) Then
                                                        ' Shell\BackupEventLog.exe
                                                        sLineBuffer = sLineBuffer + "\Shell\BackupEventLog.exe#"

                                                    Else
                                                        sLineBuffer = ""
                                                    End If

                                                End If
                                            End If

                                        Case "LogFile"
                                            If (sLogFileID = 2) Then
                                                ' LogFile becomes 0 for DestMode 2 and 13 otherwise,
                                                ' whatever the file held.
                                                sLineBuffer = sLineData(0) + "=0"
                                            Else
                                                sLineBuffer = sLineData(0) + "=13"
                                            End If

                                        Case "LogName"
                                            ' LogName is relative to the configuration file's
                                            ' folder, pointing back through "..\" into the batch
                                            ' folder.
                                            sLineBuffer = sLineData(0) + "=" + "..\" + Me.txtBatchPath.Text + "\PersBackup.Log"


                                        Case "[Dir000]"
                                            ' The section headers themselves are copied unchanged;
                                            ' they only set sLineNr so that Source lines are
                                            ' rewritten after "[Dir000]" and not after "[Global]".
                                            sLineNr = 2
                                        Case "[Global]"
                                            sLineNr = 1
                                    End Select
                                End If
                                ' Write out the line buffer (empty lines are dropped)
                                If sLineBuffer.Length > 0 Then
                                    ' Empty buffers are how the cases above delete a line, so
                                    ' blank lines from the original are also dropped.
                                    lWriter.WriteLine(sLineBuffer)
                                End If
                                sLineBuffer = lReader.ReadLine()
                            Loop

                            ' Both streams must be closed before the delete and rename, or the
                            ' files would still be held open.
                            lWriter.Close()
                            lReader.Close()

                            Try
                                ' Errors are ignored. If the delete fails, the rename also fails
                                ' because the target still exists, and the leftover $svr.tmp is
                                ' overwritten by the next file.
                                sFileName.Delete()
                                FileSystem.Rename(Path + "\$svr.tmp", Path + "\" + sFileName.Name)

                            Catch ex As Exception
                            End Try


                            ' Advances the progress bar one step per rewritten file.
                            Call showProgressBar(True, False, 100, 1, False)
                        End If
                        Finally
                            ' Runs for skipped files and on exceptions too; closing a stream that
                            ' is already closed has no effect.
                            If lWriter IsNot Nothing Then lWriter.Close()
                            If lReader IsNot Nothing Then lReader.Close()
                        End Try
                    Next
                    Call showProgressBar(False, False, 100, 1, False)

                    ' The count includes skipped files, since it is the number of files found, not
                    ' the number rewritten.
                    aktInfoText = batchFiles.Count.ToString

                    writeBatchPBackupFiles = True
                Else
                    ShowHintMsgBox(getResText(LOCAL_TEXTID.NO_BAKPATH, Nothing), Nothing, getResText(LOCAL_TEXTID.HEADERBATCHES_TEXT, Nothing), Me, "$1000$", 20)
                End If
            Else
                ShowHintMsgBox(getResText(LOCAL_TEXTID.NO_PPNAME, Nothing), Nothing, getResText(LOCAL_TEXTID.HEADERBATCHES_TEXT, Nothing), Me, "$1000$", 20)
            End If
        Catch exi As Exception
            ' An exception aborts the remaining files, is reported with the tag BCFG:7, and leaves
            ' the result False.
            cBase.msgBoxComm(exi, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <BCFG:7>")
        End Try
    End Function

    ''' <summary>
    ''' Starts as True, so the result stays True when nothing is written for a missing project,
    ''' empty paths or a missing program. Only an error while processing the template sets it to
    ''' False; the outer handler leaves it unchanged.
    ''' </summary>
    Private Function writeBatchBATFile() As Boolean
        writeBatchBATFile = True
        Try
            If tslActProjName.Text.Length > 0 Then
                Dim filePBackup As Integer
                Dim fileBackup As Integer
                Dim pathBackup As String
                Dim lReader As StreamReader = Nothing
                Dim lWriter As StreamWriter = Nothing

                ' The BAT row's CMDLINE column names another program type, whose ID provides the
                ' output path and the argument data for getArguments.
                filePBackup = getBackupProgExeID(BACKUPTYP_BAT)
                If (filePBackup < 0) Then Exit Function

                If (txtLocalPath.Text.Length > 0 Or txtNetPath.Text.Length > 0 Or txtSpecPath.Text.Length > 0) Then
                    fileBackup = getBackupProgExeID(getBackupProgData(filePBackup, Local_Text(LOCAL_TEXTID.COLBAK_CMDLINE)))
                    ' Only a positive ID continues; otherwise the function returns True without
                    ' writing a file.
                    If (fileBackup > 0) Then

                        pathBackup = tslActProjName.Text + "\" + txtBatchPath.Text
                        Dim batchPath As String = getBackupProgData(fileBackup, Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH))

                        ' Path resolution examples with root "X:\P" and batch folder "Batch":
                        ' empty gives "X:\P\Batch\Backup.bat"; "Run.bat" gives
                        ' "X:\P\Batch\Run.bat"; "Tools\Run.bat" gives "X:\P\Tools\Run.bat"; a
                        ' value with ":" is used as is.
                        If (batchPath.Length = 0) Then
                            ' Choose default value
                            batchPath = pathBackup & "\Backup.bat"
                        Else
                            If (batchPath.Contains(":") = False) Then
                                If (batchPath.Contains("\") = False) Then
                                    batchPath = pathBackup & "\" & batchPath
                                Else
                                    batchPath = tslActProjName.Text & "\" & batchPath
                                End If
                            End If
                        End If

                        Call showProgressBar(True, True, 100, 1, True)
                        Try
                            ' - Delete $backup.tmp
                            Try
                                ' Removes a leftover temp file from an earlier run; a missing file
                                ' is not an error.
                                Kill(pathBackup & "\$backup.tmp")
                            Catch ex As Exception
                            End Try

                            Dim sLineBufferTxtMasterString As String
                            ' A missing template throws here, is reported by the Catch below, and
                            ' returns False.
                            lReader = New StreamReader(pathBackup & "\Base-Backup.TXT")
                            ' ASCII encoding writes characters outside ASCII as "?".
                            lWriter = New StreamWriter(pathBackup & "\$backup.tmp", False, Encoding.ASCII)

                            ' Two Rem header lines with the project number and the current date;
                            ' WriteLine adds another line break, so a blank line follows them.
                            sLineBufferTxtMasterString = "Rem Project: " & Me.txtProjNumber.Text & vbCrLf _
                                & "Rem Date: " & Now() & vbCrLf

                            lWriter.WriteLine(sLineBufferTxtMasterString)

                            sLineBufferTxtMasterString = lReader.ReadLine()
                            Do While sLineBufferTxtMasterString IsNot Nothing
                                ' Each template line is expanded by getArguments for the resolved
                                ' program before it is written.
                                sLineBufferTxtMasterString = getArguments(sLineBufferTxtMasterString, fileBackup, False, True)
                                lWriter.WriteLine(sLineBufferTxtMasterString)
                                sLineBufferTxtMasterString = lReader.ReadLine
                                ' DoEvents keeps the form responsive, so its event handlers can
                                ' run while the file is still being written.
                                Application.DoEvents()
                            Loop


                        Catch ex As Exception
                            ShowHint(ex.Message, "writeBatchBATFile", "Message from internal function:", True)
                            writeBatchBATFile = False
                        Finally
                            If Not lReader Is Nothing Then lReader.Close()
                            ' A missing template fails before the writer opens and leaves the old
                            ' batch file in place. After a failure inside the loop, the old batch
                            ' file is kept as well.
                            If Not lWriter Is Nothing Then
                                lWriter.Close()
                                ' The swap happens only on success. Failures to delete or rename
                                ' are ignored, so a locked batch file stays and $backup.tmp is
                                ' left next to it.
                                If writeBatchBATFile Then
                                    Try
                                        Kill(batchPath)
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Rename(pathBackup & "\$backup.tmp", batchPath)
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                            ' The progress bar is hidden on every path, including failures.
                            Call showProgressBar(False, False, 100, 1, False)
                        End Try
                    End If

                Else

                    ShowHintMsgBox(getResText(LOCAL_TEXTID.NO_BAKPATH, Nothing), Nothing, getResText(LOCAL_TEXTID.HEADERBATCHES_TEXT, Nothing), Me, "$1000$", 20)
                End If
            Else
                ShowHintMsgBox(getResText(LOCAL_TEXTID.NO_PPNAME, Nothing), Nothing, getResText(LOCAL_TEXTID.HEADERBATCHES_TEXT, Nothing), Me, "$1000$", 20)
            End If
        Catch exi As Exception
            ' Reported with the tag BCFG:8.
            cBase.msgBoxComm(exi, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <BCFG:8>")
        End Try
    End Function

    ''' <summary>
    ''' Returns True for any matching batch that is not PBACKUP, and for a PBACKUP file that passes
    ''' checkBatchPBackupFile. Returns False for an empty name (with the identifier error text), for
    ''' no match, or on an exception, which is swallowed.
    ''' </summary>
    Private Function checkBatchData(ByVal batch As String, _
                                    ByVal path As String, _
                                    Optional ByVal chkPrgVersion As Boolean = False, _
                                    Optional ByRef addErrText As String = "", _
                                    Optional ByVal chkByIdent As Boolean = False) As Boolean
        checkBatchData = False
        Try
            Dim kList() As DataRow
            Dim id As Integer = 8

            ' chkByIdent switches the lookup to a different column of dtBackupBatchList.
            If (chkByIdent) Then id = 12

            If batch.Length > 0 Then
                ' Get selected Batch name  + Batch Type
                kList = dtBackupBatchList.Select(Local_Text(id) + "='" + batch.Replace("'", "''") + "'")
                If kList.Count > 0 Then
                    Select Case kList(0).Item(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)).ToString.ToUpper
                        Case BACKUPTYP_PERSBACKUP
                            ' The command column, passed through killArguments, gives the
                            ' configuration file name inside path.
                            checkBatchData = checkBatchPBackupFile(path, killArguments(kList(0).Item(Local_Text(LOCAL_TEXTID.COLBATCH_CMD)).ToString), chkPrgVersion, addErrText)
                        Case Else
                            ' All other Batches are no problems!
                            checkBatchData = True
                    End Select
                End If
            Else
                addErrText = getResText(LOCAL_TEXTID.HINT_IDENTERR, Nothing)
            End If
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Rebuilds lvBackupInfo for the current row of gridBackupBatches. A negative bookmark means no
    ''' real row is selected, and the info view is cleared. Errors are swallowed.
    ''' </summary>
    Private Sub loadBatchData(ByVal batchName As String, ByVal path As String)
        Try
            With gridBackupBatches
                If .RowBookmark(.Row) >= 0 Then
                    lvBackupInfo.BeginUpdate()
                    lvBackupInfo.Items.Clear()
                    ' The group header shows the description, followed by the identifier label and
                    ' value.
                    lvBackupInfo.Groups(0).Header = .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).CellText(.Row).ToString
                    'Dateiname anzeigen
                    lvBackupInfo.Groups(0).Header += " / " + getResText(LOCAL_TEXTID.COLBATCH_IDENT, Nothing) + ": " + .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT)).CellText(.Row).ToString

                    ' PBACKUP and BACKUPEVL rows load their files; every other type only shows the
                    ' grid's description, group, command and type texts.
                    Select Case .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)).CellText(.Row).ToString.ToUpper
                        Case BACKUPTYP_PERSBACKUP
                            loadBatchPBackupFile(path, killArguments(.Columns(Local_Text(LOCAL_TEXTID.COLBATCH_CMD)).CellText(.Row).ToString))

                        Case BACKUPTYP_BACKUPEVL
                            ' Show Infos (Descr, Note) here:
                            batchInfoShow(LOCAL_TEXTID.LBLINFO_DESCR, .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).CellText(.Row).ToString)
                            batchInfoShow(LOCAL_TEXTID.LBLINFO_NOTE, .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)).CellText(.Row).ToString)
                            ' BACKUPEVL do the complete directory, which have defined in backupCmd.txt
                            loadBatchBackupEventLogFile(path, killArguments(.Columns(Local_Text(LOCAL_TEXTID.COLBATCH_CMD)).CellText(.Row).ToString))

                        Case Else
                            batchInfoShow(LOCAL_TEXTID.LBLINFO_DESCR, .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).CellText(.Row).ToString) ' nur Infos anzeigen ...
                            batchInfoShow(LOCAL_TEXTID.LBLINFO_NOTE, .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)).CellText(.Row).ToString) ' nur Infos anzeigen ...
                            batchInfoShow(LOCAL_TEXTID.LBLINFO_ZIPNAME, .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_CMD)).CellText(.Row).ToString) ' nur Infos anzeigen ...
                            batchInfoShow(LOCAL_TEXTID.LBLINFO_TYPE, .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)).CellText(.Row).ToString) ' nur Infos anzeigen ...
                    End Select

                    lvBackupInfo.EndUpdate()

                    ' Width -1 sizes the first column to its longest item, and -2 lets the last
                    ' column fill the remaining width.
                    lvBackupInfo.Columns(0).Width = -1 ' Description
                    lvBackupInfo.Columns(lvBackupInfo.Columns.Count - 1).Width = -2 ' Info
                Else
                    batchInfoClear()
                End If

            End With
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Returns True once the file contains one of the recognized keys or section names. With
    ''' chkPrgVersion, it returns False if the Version value does not start with the installed
    ''' program's major file version, and appends the details to addErrText.
    ''' </summary>
    Private Function checkBatchPBackupFile(ByVal path As String, ByVal fileName As String, Optional ByVal chkPrgVersion As Boolean = False, Optional ByRef addErrText As String = "") As Boolean
        checkBatchPBackupFile = False
        Try
            Dim lReader As StreamReader = Nothing
            Dim sLineBuffer As String
            Dim sLineData() As String
            Dim prgVersion As String = ""
            Dim prgVersion_check As Boolean = False

            Try
                lReader = New StreamReader(path & "\" & fileName)
                sLineBuffer = lReader.ReadLine()
                ' Reading stops early once a recognized key and a Version line have both been
                ' found.
                Do While sLineBuffer IsNot Nothing AndAlso (Not checkBatchPBackupFile Or Not prgVersion_check)
                    'Split sLineBuffer into sLIneData() one line in line(0)=ID & line(1)=First Value
                    sLineData = sLineBuffer.Split(New Char() {"="c})
                    If sLineData.Count >= 1 Then
                        Select Case sLineData(0)
                            Case "Program", "Destination", "ZipName"
                                checkBatchPBackupFile = True

                            Case "Version"
                                ' A Version line without "=" throws here; the inner Catch ends the
                                ' scan and keeps the result found so far.
                                prgVersion = sLineData(1)
                                prgVersion_check = True

                            Case "[Cleanup]", "Directory"
                                checkBatchPBackupFile = True

                        End Select
                    End If
                    sLineBuffer = lReader.ReadLine()
                Loop

                ' Error Msg
                If Not checkBatchPBackupFile Then
                    ' A caller may pass Nothing for addErrText to get the result without any
                    ' message text.
                    If Not addErrText Is Nothing Then
                        addErrText = getResText(LOCAL_TEXTID.HINT_CMDERR, Nothing)
                    End If
                End If

                ' Other Error (Version)
                If (chkPrgVersion AndAlso prgVersion_check) Then
                    Dim vInfo As FileVersionInfo
                    Dim pbackupID As Integer

                    pbackupID = getBackupProgExeID(BACKUPTYP_PERSBACKUP)
                    ' Without a registered PBACKUP program, the version check is skipped and the
                    ' key result is returned.
                    If pbackupID < 0 Then Exit Function

                    vInfo = getBackupProgrammInfos(getBackupProgData(pbackupID, Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH))) ' "PB_MAIL.zip_exe"
                    If (vInfo IsNot Nothing) Then

                        ' Example: "Version=4.2.1" with an installed 5.0 program fails
                        ' StartsWith("5"). The program name, version, the expected major part and
                        ' the convert hint naming mnuWriteConfig are then appended.
                        If Not prgVersion.StartsWith(vInfo.FileMajorPart.ToString) Then
                            If Not addErrText Is Nothing Then
                                addErrText += "(" + vInfo.ProductName + ": " + vInfo.FileVersion + ")" & vbCrLf
                                addErrText += vbCrLf + getResText(LOCAL_TEXTID.HINT_VERSIONERR, Nothing).Replace("%s", vInfo.FileMajorPart.ToString)
                                addErrText += vbCrLf + getResText(LOCAL_TEXTID.HINT_CONVERT, Nothing).Replace("%s", mnuWriteConfig.Text)
                            End If
                            checkBatchPBackupFile = False
                        End If
                    End If
                End If

            Catch ex As Exception
                ' End of file ... done...
            Finally
                ' The reader is closed on every path, including a missing file, which leaves the
                ' result False.
                If Not lReader Is Nothing Then lReader.Close()
            End Try
        Catch ex As Exception
            ' Error read pb.Log - but Unknown error ...
        End Try
    End Function

#End Region

#Region "ContextMenu Backupconfiguration functions"


#End Region
#End Region
End Class
