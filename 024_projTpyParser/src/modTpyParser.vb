''' <summary>
''' Holds the parser's shared state and helpers: fixed texts for generating a message-collecting PLC
''' program, the current parser and file, the stop flag and the status window. Status text goes
''' through showStatus, which opens the status form on the first call of a run and afterwards
''' forwards only one message in every 1001. The form's Stop button and closing set stopParsing,
''' which the next first-call showStatus clears.
''' </summary>
Module modTpyParser
    ''' <summary>
    ''' A complete import document whose COLLECT_MSG program body is only ';'. The global list sizes
    ''' collect_msg_current_array as 0..99, matching collect_msg_max_msg of 100.
    ''' </summary>
    Friend Const tpyMsgTaskTextEmpty As String = "<PlcGivenDataInfo><ProjectInfo><Path /><IsLibrary>0</IsLibrary><Title /><Author>TwinCAT TPE Import</Author><Version>1.0</Version><Description>Automatically created by TwinCAT TPE Import</Description></ProjectInfo><DataTypes /><TaskInfos><Task><Name>collect_msg_task</Name><CycleTime>100</CycleTime><Priority>3</Priority><Calls><ProgramCall>COLLECT_MSG</ProgramCall></Calls></Task></TaskInfos><PouInfos><Pou><Name ReplaceExisting=""1"" ReadOnly=""0"">COLLECT_MSG</Name><Interface><![CDATA[PROGRAM COLLECT_MSG" & vbCrLf & "VAR" & vbCrLf & "   msgCounter : UDINT;" & vbCrLf & "END_VAR]]></Interface><Implementation><ST>;</ST></Implementation></Pou></PouInfos><Symbols /><WorksheetInfos><GlobalWorksheet><Name ReplaceExisting=""1"" ReadOnly=""0"" Folder="""">Global_Variables_COLLECT_MSG</Name><Interface><![CDATA[VAR_GLOBAL" & vbCrLf & "   collect_msg_current_array : ARRAY[0..99] OF UDINT;" & vbCrLf & "   collect_msg_max_msg : UDINT := 100;" & vbCrLf & "   collect_msg_cur_index : UDINT;" & vbCrLf & "   collect_msg_current_prior : DWORD;" & vbCrLf & "END_VAR]]></Interface></GlobalWorksheet></WorksheetInfos></PlcGivenDataInfo>"
    ''' <summary>
    ''' Joining tpyMsgTaskPefix, tpyMsgTaskStart, the generated statements and tpyMsgTaskSuffix in
    ''' that order gives the same document with a real body.
    ''' </summary>
    Friend Const tpyMsgTaskPefix As String = "<PlcGivenDataInfo><ProjectInfo><Path /><IsLibrary>0</IsLibrary><Title /><Author>TwinCAT TPE Import</Author><Version>1.0</Version><Description>Automatically created by TwinCAT TPE Import</Description></ProjectInfo><DataTypes /><TaskInfos><Task><Name>collect_msg_task</Name><CycleTime>100</CycleTime><Priority>3</Priority><Calls><ProgramCall>COLLECT_MSG</ProgramCall></Calls></Task></TaskInfos><PouInfos><Pou><Name ReplaceExisting=""1"" ReadOnly=""0"">COLLECT_MSG</Name><Interface><![CDATA[PROGRAM COLLECT_MSG" & vbCrLf & "VAR" & vbCrLf & "   msgCounter : UDINT;" & vbCrLf & "END_VAR]]></Interface><Implementation><ST>"
    ''' <summary>
    ''' Clears all collect_msg_max_msg array entries and resets index and priority. The CDATA
    ''' section opened here is not closed by tpyMsgTaskSuffix, so the inserted statements must end
    ''' with ]]&gt; for well-formed XML.
    ''' </summary>
    Friend Const tpyMsgTaskStart As String = "<![CDATA[collect_msg_cur_index := 0;" & vbCrLf & "" & vbCrLf & "collect_msg_current_prior := 0;" & vbCrLf & "" & vbCrLf & "FOR collect_msg_cur_index := 0 TO collect_msg_max_msg - 1 BY 1 DO" & vbCrLf & "   collect_msg_current_array[collect_msg_cur_index] := 0;" & vbCrLf & "END_FOR;" & vbCrLf & "" & vbCrLf & "collect_msg_cur_index := 0;" & vbCrLf & "" & vbCrLf & ""
    Friend Const tpyMsgTaskSuffix As String = "</ST></Implementation></Pou></PouInfos><Symbols /><WorksheetInfos><GlobalWorksheet><Name ReplaceExisting=""1"" ReadOnly=""0"" Folder="""">Global_Variables_COLLECT_MSG</Name><Interface><![CDATA[VAR_GLOBAL" & vbCrLf & "   collect_msg_current_array : ARRAY[0..99] OF UDINT;" & vbCrLf & "   collect_msg_max_msg : UDINT := 100;" & vbCrLf & "   collect_msg_cur_index : UDINT;" & vbCrLf & "   collect_msg_current_prior : DWORD;" & vbCrLf & "END_VAR]]></Interface></GlobalWorksheet></WorksheetInfos></PlcGivenDataInfo>"

    ''' <summary>
    ''' Plain-text counterpart of the XML texts: the prefix declares and initialises COLLECT_MSG,
    ''' and the suffix ends it and declares the same global list.
    ''' </summary>
    Friend Const impMsgTaskPrefix As String = "(* @NESTEDCOMMENTS := 'Yes' *)" & vbCrLf & "(* @PATH := '' *)" & vbCrLf & "(* @OBJECTFLAGS := '0, 8' *)" & vbCrLf & "(* @SYMFILEFLAGS := '2048' *)" & vbCrLf & "PROGRAM COLLECT_MSG" & vbCrLf & "VAR" & vbCrLf & "   msgCounter : UDINT;" & vbCrLf & "END_VAR" & vbCrLf & "(* @END_DECLARATION := '0' *)" & vbCrLf & "collect_msg_cur_index := 0;" & vbCrLf & "collect_msg_current_prior := 0;" & vbCrLf & "FOR collect_msg_cur_index := 0 TO collect_msg_max_msg - 1 BY 1 DO" & vbCrLf & "   collect_msg_current_array[collect_msg_cur_index] := 0;" & vbCrLf & "END_FOR;" & vbCrLf & "collect_msg_cur_index := 0;" & vbCrLf & vbCrLf
    Friend Const impMsgTaskSuffix As String = vbCrLf & "END_PROGRAM" & vbCrLf & "(* @NESTEDCOMMENTS := 'Yes' *)" & vbCrLf & "(* @GLOBAL_VARIABLE_LIST := 'Global_Variables_COLLECT_MSG' *)" & vbCrLf & "(* @PATH := '' *)" & vbCrLf & "(* @OBJECTFLAGS := '0, 8' *)" & vbCrLf & "(* @SYMFILEFLAGS := '2048' *)" & vbCrLf & "VAR_GLOBAL" & vbCrLf & "   collect_msg_current_array : ARRAY[0..99] OF UDINT;" & vbCrLf & "   collect_msg_max_msg : UDINT := 100;" & vbCrLf & "   collect_msg_cur_index : UDINT;" & vbCrLf & "   collect_msg_current_prior : DWORD;" & vbCrLf & "END_VAR" & vbCrLf & "(* @OBJECT_END := 'Global_Variables_COLLECT_MSG' *)" & vbCrLf & "(* @CONNECTIONS := Global_Variables_COLLECT_MSG" & vbCrLf & "FILENAME : ''" & vbCrLf & "FILETIME : 0" & vbCrLf & "EXPORT : 0" & vbCrLf & "NUMOFCONNECTIONS : 0" & vbCrLf & "*)"

    ''' <summary>
    ''' Command-file text and command line whose #...# markers are placeholders for file paths,
    ''' replaced before use.
    ''' </summary>
    Friend Const impMsgTaskCmd As String = "replace yesall " & vbCrLf & "project import ""#IMPORTFILE#""" & vbCrLf & "file save"
    Friend Const impMsgTaskBat As String = "C:\TwinCAT\Plc\TCatPlcCtrl.exe ""#PLCFILE#""  /cmd ""#IMPORTCMDFILE#"""


    Friend cTypParser As clsTpyParser
    Friend tpyFile As String
    ''' <summary>
    ''' Set by the status form's Stop button and when that form closes; only a first-call showStatus
    ''' resets it to False.
    ''' </summary>
    Friend stopParsing As Boolean
    Friend fStatus As frmStatus = Nothing
    Friend hideStatus As Boolean = False
    Friend flagScanAll As Boolean = False
    Friend flagImport As Boolean = True

    ''' <summary>
    ''' Without a parser object, or when its fireMsgBox is False, the message goes to a system-modal
    ''' message box; otherwise fireMsgBoxFunc receives it. Failures while reporting are ignored.
    ''' </summary>
    Friend Sub msgBoxComm(ByVal msg As String)
        Try
            If cTypParser Is Nothing Then
                MsgBox(msg, MsgBoxStyle.SystemModal)
            Else
                If cTypParser.fireMsgBox Then
                    cTypParser.fireMsgBoxFunc(msg)
                Else
                    MsgBox(msg, MsgBoxStyle.SystemModal)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub showStatus(ByVal msg As String, Optional ByVal first As Boolean = False)
        Static x As Int32 = 0
        If hideStatus Then
            Exit Sub
        End If

        Try
            ' A first call opens the form once, puts the file name in its caption, clears
            ' stopParsing and repaints at once.
            If first Then
                x = 1
                If fStatus Is Nothing Then
                    fStatus = New frmStatus
                    fStatus.Show()
                    fStatus.TopLevel = True
                End If

                fStatus.Text = "Scan :" & tpyFile
                stopParsing = False
                fStatus.showStatus(msg)
                fStatus.Refresh()
                fStatus.Update()
                Exit Sub
            End If

        Catch ex As Exception

        End Try


        Try

            ' After a first call x is 1, the next 1000 calls only raise it to 1001, and the 1001st
            ' call is shown and resets x to 1. Without an earlier first call fStatus is Nothing
            ' and the error is swallowed.
            If x > 1000 Then
                x = 1
                fStatus.showStatus(msg)
            Else
                x += 1
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Accepts letters, digits and underscores with no leading digit. Each failure reason is
    ''' appended to str, so 'a-b.c' gains one note for '-' and one for '.'. An empty string returns
    ''' False unchanged.
    ''' </summary>
    Friend Function isCorrectAtt(ByRef str As String) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim strChar() As Char = str.ToCharArray
            If strChar.Length > 0 Then
                If Char.IsNumber(strChar(0)) Then    '104 Variable must not start with a number
                    str = str & " (starts with number)"
                    bRet = False
                Else
                    bRet = True
                    For Each c As Char In strChar
                        If Char.IsLetter(c) Then

                        Else
                            If c = "_" Then

                            Else
                                If Char.IsNumber(c) Then

                                Else
                                    str = str & " (contains invalid '" & c & "')"
                                    bRet = False
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
        End Try

        Return bRet
    End Function
End Module
