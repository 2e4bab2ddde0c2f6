' Wraps a late-bound COM XML data server object so the application can move data between PLC
' symbols and XML text or files over ADS. It also installs and registers that server's executable
' when needed. The constructor first runs the registration routine, guarded by the regTcServer
' flag. It then creates the COM object from a CLSID chosen by TwinCATVersion and keeps it in tc.
' Each public write method checks tc, adjusts symbol names for version 3, forwards the call to the
' COM object, and turns exceptions into a message plus a failure result. close disposes the
' object, after which every write method reports failure.
Imports System.Reflection
Imports System.IO

Class clsXMLDataSvr
    ''' <summary>
    ''' Late-bound server instance created by loadXMLObject. It is Nothing when creation failed,
    ''' when office is set, or after close, and every write method checks it before use.
    ''' </summary>
    Private tc As Object
    Public Sub close()
        ' Dispose and clearing sit in separate Try blocks so tc is cleared even when dispose
        ' throws; a second call finds Nothing and skips dispose.
        Try
            If tc IsNot Nothing Then
                tc.dispose()
            End If
        Catch ex As Exception

        End Try
        Try
            tc = Nothing
        Catch ex As Exception

        End Try

    End Sub
    Private m_IgnoreOrder As Boolean
    Public Property IgnoreOrder As Boolean
        Get
            Return m_IgnoreOrder
        End Get
        Set(value As Boolean)
            m_IgnoreOrder = value
        End Set
    End Property
    Public Sub New()
        Try
            ' Registration runs only while regTcServer is False. The flag is set as soon as
            ' regTcXmlDataSvr returns, including after its early exits, so later instances go
            ' straight to creating the object.
            If regTcServer = False Then
                'call once as Administrator
                regTcXmlDataSvr()
                regTcServer = True
            End If
        Catch ex As Exception

        End Try
        Try
            ' loadXMLObject catches its own creation errors and returns Nothing, so a failed
            ' creation is only noticed later, when a write method finds tc Nothing.
            tc = loadXMLObject()
        Catch ex As Exception
            tc = Nothing
            msgboxComm(ex, "Error create TcXMLDataSvr:", True)
        End Try
    End Sub

    Private Function loadXMLObject(Optional ByVal showErr As Boolean = False) As Object
        Dim txmlobj As Object = Nothing
        Dim myGuid As New Guid
        ' office short-circuits to Nothing. TwinCATVersion 0 also sets office, so later loads and
        ' regTcXmlDataSvr return at once.
        If office = True Then Return txmlobj
        If TwinCATVersion = 0 Then
            office = True
            Return txmlobj
        End If
        Try
            ' Versions 2 and 3 each select their own CLSID; the COM type is resolved from it and
            ' instantiated late-bound.
            If TwinCATVersion = 2 Then
                myGuid = New Guid("5854028A-3EA7-416B-A6DE-73415F774CFB")
            End If
            If TwinCATVersion = 3 Then
                myGuid = New Guid("D5B23EF9-D745-440e-BC83-B3A97BFC0A08")
            End If
            Dim MyComp As Type
            MyComp = Type.GetTypeFromCLSID(myGuid)
            txmlobj = Activator.CreateInstance(MyComp)
            ' This sets IgnoreOrder on the COM object itself, not on this class's property.
            txmlobj.IgnoreOrder = True
        Catch ex As Exception
            ' Failures stay silent unless showErr is True, isTwinCATVersion is positive and equal
            ' to TwinCATVersion, and isXMLDataSvrVersion is positive. The returned object stays
            ' Nothing either way.
            If showErr Then
                If isTwinCATVersion > 0 Then
                    If TwinCATVersion = isTwinCATVersion Then
                        If isXMLDataSvrVersion > 0 Then
                            MsgBox("Error load XMLDataSvr by GUID: " & ex.ToString, MsgBoxStyle.SystemModal)
                        End If
                    End If
                End If
            End If
        End Try
        Return txmlobj
    End Function

    ''' <summary>
    ''' Brings the installed server executable up to date with the copy bundled under appPath\dll,
    ''' registers it, then test-creates the object. It exits early when office is set,
    ''' TwinCATVersion is 0, getSystemType reports version 0, or the reported version differs from
    ''' TwinCATVersion. stopMsg is passed ByRef to stopSystem, which clears it, so only the first
    ''' stop in a run shows the notice and waits.
    ''' </summary>
    Friend Sub regTcXmlDataSvr()
        Dim stopMsg As Boolean = True
        Dim isErr As Boolean = False
        Dim xmlDataSvrNew As Boolean = False
        Dim xmlDataSvrOld As Boolean = False
        Dim SysDir As String = ""
        Dim sysCmd As String = ""
        Dim oldFile As String = ""
        ' ISystemVersion and Build are filled by getSystemType; if it throws, both stay 0 and the
        ' next check ends the routine.
        Dim ISystemVersion As Short = 0
        Dim Build As Short = 0
        If office = True Then Exit Sub
        If TwinCATVersion = 0 Then Exit Sub
        Try
            getSystemType(ISystemVersion, Build)
        Catch ex As Exception

        End Try
        Try
            If ISystemVersion = 0 Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            If TwinCATVersion <> ISystemVersion Then Exit Sub
        Catch ex As Exception

        End Try
        '-------------------------------
        'register TwinCATXMLDataSvr
        '-------------------------------
        Try
            ' xmlDataSvrNew means the executable exists under systemPath. For version 3,
            ' xmlDataSvrOld means it exists in the fixed function directory, which then becomes
            ' SysDir; otherwise SysDir points back at systemPath.
            If ISystemVersion = 2 Or ISystemVersion = 3 Then
                SysDir = systemPath
                SysDir = SysDir & "\TcXmlDatasrv.exe"
                If System.IO.File.Exists(SysDir) = True Then
                    xmlDataSvrNew = True
                End If
            End If
            If ISystemVersion = 3 Then
                SysDir = "C:\TwinCAT\Functions\TF6421-XML-Server\Win32"
                SysDir = SysDir & "\TcXmlDatasrv.exe"
                If System.IO.File.Exists(SysDir) = True Then
                    xmlDataSvrOld = True
                Else
                    SysDir = systemPath
                    SysDir = SysDir & "\TcXmlDatasrv.exe"
                End If
            End If
            ' isErr is True when the bundled copy for this version exists (the version 3 file has
            ' a -v3 suffix). oldFile is the copy source for every later step.
            If ISystemVersion = 2 Then
                oldFile = appPath
                oldFile = oldFile & "\dll\TcXmlDatasrv.exe"
                If System.IO.File.Exists(oldFile) Then
                    isErr = True
                End If
            End If
            If ISystemVersion = 3 Then
                oldFile = appPath
                oldFile = oldFile & "\dll\TcXmlDatasrv-v3.exe"
                If System.IO.File.Exists(oldFile) Then
                    isErr = True
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' Finding the executable in both places aborts without changing anything.
            If (xmlDataSvrOld And xmlDataSvrNew) Then
                MsgBox("Error: XMLDataSvr existiert mehrfach! XMLDataSvr wird nicht installiert!", MsgBoxStyle.SystemModal)
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            ' Without a bundled copy there is nothing to install, so the routine ends here even
            ' when no server is installed.
            If isErr = False Then Exit Sub
        Catch ex As Exception

        End Try
        Try
            ' Only when neither location holds the executable is the bundled copy written to
            ' SysDir, which at this point is the systemPath location.
            If xmlDataSvrOld = False And xmlDataSvrNew = False Then
                Try
                    'stop System to unload XMLDataSvr
                    stopSystem(stopMsg)
                    System.IO.File.Copy(oldFile, SysDir, True)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try

        ' The flags are cleared and detection is rerun so the checks below see the state after the
        ' copy. Finding neither location now means the copy failed.
        xmlDataSvrOld = False
        xmlDataSvrNew = False
        '-------------------------------
        'newly register TwinCATXMLDataSvr
        '-------------------------------
        Try
            If ISystemVersion = 2 Or ISystemVersion = 3 Then
                SysDir = systemPath
                SysDir = SysDir & "\TcXmlDatasrv.exe"
                If System.IO.File.Exists(SysDir) = True Then
                    xmlDataSvrNew = True
                End If
            End If
            If ISystemVersion = 3 Then
                SysDir = "C:\TwinCAT\Functions\TF6421-XML-Server\Win32"
                SysDir = SysDir & "\TcXmlDatasrv.exe"
                If System.IO.File.Exists(SysDir) = True Then
                    xmlDataSvrOld = True
                Else
                    SysDir = systemPath
                    SysDir = SysDir & "\TcXmlDatasrv.exe"
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            If (xmlDataSvrOld And xmlDataSvrNew) Then
                MsgBox("Error: XMLDataSvr existiert mehrfach! XMLDataSvr wird nicht installiert!", MsgBoxStyle.SystemModal)
                Exit Sub
            End If
            If (xmlDataSvrOld = False And xmlDataSvrNew = False) Then
                MsgBox("Error: XMLDataSvr kommte nicht  kopiert werden!", MsgBoxStyle.SystemModal)
                Exit Sub
            End If

        Catch ex As Exception

        End Try
        Try
            'not found or there inactive try to unload -> copy new XMLDataSvr -> RegTcServer
            If Build <> 0 Then
                If ISystemVersion <> Build Then
                    Try
                        'stop System to unload XMLDataSvr
                        stopSystem(stopMsg)
                    Catch ex As Exception
                    End Try

                    Try
                        sysCmd = SysDir & " /UnRegServer"
                        ' Shell waits for each command to finish (Wait = True) before the next
                        ' step starts.
                        Shell(sysCmd, AppWinStyle.NormalFocus, True)
                    Catch ex As Exception
                    End Try
                    Try
                        sysCmd = SysDir & " /unregtcserver2 "
                        Shell(sysCmd, AppWinStyle.NormalFocus, True)
                    Catch ex As Exception
                    End Try
                    Try
                        'stop System to unload XMLDataSvr
                        stopSystem(stopMsg)
                        sysCmd = SysDir & " /regtcserver2 "
                        System.IO.File.Copy(oldFile, SysDir, True)
                        Shell(sysCmd, AppWinStyle.NormalFocus, True)
                    Catch ex As Exception
                    End Try
                End If
                If ISystemVersion = Build Then
                    Dim oldDate As Date = System.IO.File.GetLastWriteTime(oldFile)
                    Dim newDate As Date = System.IO.File.GetLastWriteTime(SysDir)
                    ' DateDiff counts day boundaries from the installed file's last write time to
                    ' the bundled file's. It is positive only when the bundled file is dated at
                    ' least one calendar day later. For example, installed on the 3rd and bundled
                    ' on the 5th gives 2 and triggers the copy; files written on the same day give
                    ' 0.
                    Dim test As Long = DateDiff("d", newDate, oldDate)
                    If test > 0 Then
                        Try
                            'stop System to unload XMLDataSvr
                            stopSystem(stopMsg)
                            sysCmd = SysDir & " /regtcserver2 "
                            System.IO.File.Copy(oldFile, SysDir, True)
                            Shell(sysCmd, AppWinStyle.NormalFocus, True)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            'not found newly regtcserver2
            If Build = 0 Then
                If xmlDataSvrOld Or xmlDataSvrNew Then
                    Dim oldDate As Date = System.IO.File.GetLastWriteTime(oldFile)
                    Dim newDate As Date = System.IO.File.GetLastWriteTime(SysDir)
                    Dim test As Long = DateDiff("d", newDate, oldDate)
                    If test > 0 Then
                        Try
                            'stop System to unload XMLDataSvr
                            stopSystem(stopMsg)
                            System.IO.File.Copy(oldFile, SysDir, True)
                        Catch ex As Exception
                        End Try
                    End If
                End If
                Try
                    'stop System to unload XMLDataSvr
                    stopSystem(stopMsg)
                    'newly register
                    sysCmd = SysDir & " /regtcserver2 "
                    Shell(sysCmd, AppWinStyle.NormalFocus, True)

                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try
        'test
        Try
            ' tcTestSvr is a throwaway instance that only proves the registered server can be
            ' created; it is released at the end.
            tcTestSvr = Nothing
            tcTestSvr = loadXMLObject()
        Catch ex As Exception
            tcTestSvr = Nothing
        End Try
        Try
            If tcTestSvr Is Nothing Then
                ' On Ok, the server is stopped and /RegTcServer2 runs once more. stopMsg is False,
                ' so the stop shows no notice or wait, and passing it to loadXMLObject keeps a
                ' failed retry silent.
                Dim rmsg As MsgBoxResult = MsgBox("XMLDataSvr Component inactive ! ", MsgBoxStyle.SystemModal Or MsgBoxStyle.OkCancel)
                Try
                    If rmsg = MsgBoxResult.Ok Then
                        'try to register again
                        Try
                            stopMsg = False
                            'stop System to unload XMLDataSvr
                            stopSystem(stopMsg)

                            sysCmd = SysDir & " /RegTcServer2 "
                            Shell(sysCmd, AppWinStyle.NormalFocus, True)
                        Catch ex As Exception
                        End Try
                        Try
                            tcTestSvr = Nothing
                            tcTestSvr = loadXMLObject(stopMsg)
                        Catch ex As Exception
                            tcTestSvr = Nothing
                        End Try
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

        Try
            tcTestSvr = Nothing
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds a message prefix from the legacy Err object, which VB fills while a Catch block runs,
    ''' so it is only called from Catch blocks. The number is formatted as hex and the text 9811 is
    ''' removed. For example, Err.Number &amp;H98110710 becomes "0710" and maps to the
    ''' symbol-not-found text.
    ''' </summary>
    Private Function getAdsErrorText() As String
        getAdsErrorText = ""
        Try
            Dim id As String
            id = Hex(Err.Number).ToString
            If id = "" Then Exit Function
            If id.StartsWith("9811") Then
                id = id.Replace("9811", "")
            End If
            Select Case id
                Case "0710"
                    getAdsErrorText = "XMLDataSvr Error Symbol not Found! (Hex:" & id & ")" & vbNewLine
                Case "0705"
                    getAdsErrorText = "XMLDataSvr Error Parameter size not correct! (Hex:" & id & ")" & vbNewLine
                Case "0724"
                    getAdsErrorText = "Missing license" & vbNewLine & "Activate license for TwinCAT 3 function! (Hex:" & id & ")" & vbNewLine
                Case "8000"
                    getAdsErrorText = "XMLDataSvr Error Interner Fehler! (Hex:" & id & ")" & vbNewLine
                Case "8001"
                    getAdsErrorText = "XMLDataSvr Error Handle not found! (Hex:" & id & ")" & vbNewLine
                Case "8002"
                    getAdsErrorText = "XMLDataSvr Error parsing Xml-File! (Hex:" & id & ")" & vbNewLine
                Case "8003"
                    getAdsErrorText = "XMLDataSvr Error wrong Datatype! (Hex:" & id & ")" & vbNewLine
                Case "8004"
                    getAdsErrorText = "XMLDataSvr Error Not enough memory! (Hex:" & id & ")" & vbNewLine
                Case "8005"
                    getAdsErrorText = "XMLDataSvr Error adding XML Path! (Hex:" & id & ")" & vbNewLine
                ' Any other code, including "0" when Err holds no error, yields a generic AdsError
                ' line with the hex value.
                Case Else
                    If id <> "" Then
                        getAdsErrorText = "AdsError (Hex:" & id & ")" & vbNewLine
                    Else
                        getAdsErrorText = ""
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns 0 on success and 1 on any failure. For version 3 with a non-empty GVLName, a symbol
    ''' starting with "." gets GVLName prefixed, and each "Global.&gt;" in the XML becomes GVLName
    ''' followed by "&gt;". On failure, showError controls the message (which shows the first 150
    ''' XML characters), but the XML is always dumped to an .err file.
    ''' </summary>
    Public Function WriteXmlToSymbol(ByRef adsNetId As String, ByRef adsPort As Integer, ByVal sSymName As String, ByVal sXml As String, ByVal sXPath As String, Optional ByVal showError As Boolean = True) As Long
        Dim nErrId As Long = 1
        Try
            ' All four write methods start with this guard: with tc Nothing they show a message
            ' and return their failure value without calling the server.
            If tc Is Nothing Then
                msgboxComm("Error TcXMLDataSvr = nothing!", True)
                Return nErrId
            End If
        Catch ex As Exception
            tc = Nothing
            msgboxComm(ex, "Error create TcXMLDataSvr:", True)
            Return nErrId
        End Try

        Try
            tc.IgnoreOrder = True
            If TwinCATVersion = 3 And GVLName <> "" Then
                If sSymName.StartsWith(".") Then sSymName = GVLName & sSymName
                sXml = sXml.Replace("Global.>", GVLName & ">")
            End If
            tc.WriteXmlToSymbol(adsNetId, adsPort, sSymName, sXml, sXPath)
            nErrId = 0
        Catch ex As Exception
            Try
                If showError = True Then
                    Dim errText As String = getAdsErrorText()
                    msgboxComm(ex, errText & "Error Write WriteXmlToSymbol: " & sSymName & "  XPath:" & sXPath & vbNewLine & Left(sXml, 150) & vbNewLine & "...", True)
                End If
                nErrId = 1
            Catch ex1 As Exception
                nErrId = 1
            End Try
            Try
                ' The dump file name joins XPath and the possibly prefixed symbol name, turning \
                ' and / into # and . into _. For example, XPath "Cfg/Data" and symbol "GVL.stData"
                ' give appPath\xml\Cfg#Data-GVL_stData.xml.err. An earlier dump with that name is
                ' replaced, and errors while writing it are ignored.
                Dim sName As String = sXPath & "-" & sSymName
                sName = sName.Replace("\", "#")
                sName = sName.Replace("/", "#")
                sName = sName.Replace(".", "_")
                sName = appPath & "\xml\" & sName & ".xml.err"
                File.Delete(sName)
                File.WriteAllText(sName, sXml)
            Catch ex1 As Exception
            End Try
        End Try
        Return nErrId
    End Function
    ''' <summary>
    ''' Asks the server to write a symbol's value into fileName at sXPath, passing bAddMissing
    ''' straight through; returns 0 or 1. Here the version 3 prefix is applied to any name starting
    ''' with "." without checking GVLName, and errors are always shown.
    ''' </summary>
    Public Function WriteSymbolToXmlFile(ByVal adsNetId As String, ByVal adsPort As Integer, ByVal sSymName As String, ByVal fileName As String, ByVal sXPath As String, ByVal bAddMissing As Boolean) As Long
        Dim nErrId As Long = 1
        Try
            If tc Is Nothing Then
                msgboxComm("Error TcXMLDataSvr = nothing!", True)
                Return nErrId
            End If
        Catch ex As Exception
            tc = Nothing
            msgboxComm(ex, "Error create TcXMLDataSvr:", True)
            Return nErrId
        End Try

        Try
            tc.IgnoreOrder = True
            If TwinCATVersion = 3 Then
                If sSymName.StartsWith(".") Then sSymName = GVLName & sSymName
            End If
            tc.WriteSymbolToXmlFile(adsNetId, adsPort, sSymName, fileName, sXPath, bAddMissing)
            nErrId = 0
        Catch ex As Exception
            Try
                Dim errText As String = getAdsErrorText()
                msgboxComm(ex, errText & "Error Write WriteSymbolToXmlFile: " & sSymName & "  XPath:" & sXPath & "  File:" & fileName, True)
                nErrId = 1
            Catch ex1 As Exception
                nErrId = 1
            End Try
        End Try
        Return nErrId
    End Function
    ''' <summary>
    ''' Returns the symbol's value as XML text from the server, or an empty string when tc is
    ''' Nothing or the call fails. noErrMsg suppresses only the failure message, not the tc-Nothing
    ''' one.
    ''' </summary>
    Public Function WriteSymbolToXml(ByVal adsNetId As String, ByVal adsPort As Integer, ByVal sSymName As String, ByVal sXPath As String, Optional noErrMsg As Boolean = False) As String
        WriteSymbolToXml = ""
        Try
            If tc Is Nothing Then
                msgboxComm("Error TcXMLDataSvr = nothing!", True)
                Exit Function
            End If
        Catch ex As Exception
            tc = Nothing
            msgboxComm(ex, "Error create TcXMLDataSvr:", True)
            Exit Function
        End Try

        Try
            tc.IgnoreOrder = True
            If TwinCATVersion = 3 Then
                If sSymName.StartsWith(".") Then sSymName = GVLName & sSymName
            End If
            WriteSymbolToXml = tc.WriteSymbolToXml(adsNetId, adsPort, sSymName, sXPath)
        Catch ex As Exception
            Try
                If noErrMsg = False Then
                    Dim errText As String = getAdsErrorText()
                    msgboxComm(ex, errText & "Error Write WriteSymbolToXml: " & sSymName & "  XPath:" & sXPath, True)
                End If
                WriteSymbolToXml = ""
            Catch ex1 As Exception
                WriteSymbolToXml = ""
            End Try
        End Try

    End Function
    '-----------------------------------------
    'read data from file; write to symbol 
    'sXPath not complete e.g. "Peer3.Settings/So..." only the last Node path or empty when symbol is attribute
    Public Function WriteXmlFileToSymbol(ByVal adsNetId As String, ByVal adsPort As Integer, ByVal sSymName As String, ByVal sXmlFile As String, ByVal sXPath As String) As Long
        ' Applies the same name and XML rewriting and server call as WriteXmlToSymbol, but reads
        ' the XML whole from sXmlFile. A read failure lands in the same Catch, errors are always
        ' shown, and no .err dump is written.
        Dim nErrId As Long = 1
        Try
            If tc Is Nothing Then
                msgboxComm("Error TcXMLDataSvr = nothing!", True)
                Return nErrId
            End If
        Catch ex As Exception
            tc = Nothing
            msgboxComm(ex, "Error create TcXMLDataSvr:", True)
            Return nErrId
        End Try

        Try
            Dim sxml As String = ""
            sxml = File.ReadAllText(sXmlFile)
            tc.IgnoreOrder = True
            If TwinCATVersion = 3 And GVLName <> "" Then
                If sSymName.StartsWith(".") Then sSymName = GVLName & sSymName
                sxml = sxml.Replace("Global.>", GVLName & ">")
            End If
            tc.WriteXmlToSymbol(adsNetId, adsPort, sSymName, sxml, sXPath)
            nErrId = 0
        Catch ex As Exception
            Try
                Dim errText As String = getAdsErrorText()
                msgboxComm(ex, errText & "Error Write WriteXmlFileToSymbol: " & sSymName & "  XPath:" & sXPath & "  File:" & sXmlFile, True)
                nErrId = 1
            Catch ex1 As Exception
                nErrId = 1
            End Try
        End Try
        Return nErrId

    End Function
    ''' <summary>
    ''' Reports whether the current Windows identity is in the built-in Administrators role; any
    ''' exception gives False. stopSystem uses it only to choose which notice to show.
    ''' </summary>
    Friend Function isAdmin() As Boolean
        isAdmin = False
        Try
            Dim id As System.Security.Principal.WindowsIdentity
            id = System.Security.Principal.WindowsIdentity.GetCurrent()
            Dim p As New System.Security.Principal.WindowsPrincipal(id)
            Dim ret As Boolean
            ret = p.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
            isAdmin = ret
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Creates a COM object from a fixed CLSID and calls its StopSystem. When msg is True, it first
    ''' shows a notice worded by isAdmin and sleeps 4000 ms afterwards. msg is set False at the end,
    ''' except on the TwinCATVersion 0 exit, which clears the caller's ByRef flag so later calls
    ''' stay quiet.
    ''' </summary>
    Private Sub stopSystem(ByRef msg As Boolean)
        Dim myGuid As New Guid
        If TwinCATVersion = 0 Then Exit Sub
        Try
            myGuid = New Guid("4460C5E0-394F-11d4-99D8-00E01890498A")
            If myGuid.ToString <> "" Then
                Dim MyComp As Type
                MyComp = Type.GetTypeFromCLSID(myGuid)
                Dim acSystem As Object = Activator.CreateInstance(MyComp)
                Try
                    If msg = True Then
                        If isAdmin() Then
                            MsgBox("To register TcXMLDataSvr the System will be stopped!", MsgBoxStyle.SystemModal)
                        Else
                            MsgBox("TcXMLDataSvr is not correct installed!" & vbNewLine & "Please restart the Application as Administrator to finish the Installation!", MsgBoxStyle.SystemModal)
                        End If
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Errors from StopSystem are ignored, so the copy or registration that follows
                    ' runs even if the stop failed.
                    acSystem.StopSystem()
                Catch ex As Exception
                End Try
                Try
                    If msg = True Then Threading.Thread.Sleep(4000)
                Catch ex As Exception
                End Try
                Try
                    acSystem = Nothing
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            Try
                ' A creation failure is reported only when the fixed install directory exists, so
                ' machines without it stay quiet.
                If IO.Directory.Exists("C:\Twincat") Then MsgBox("Error stop System: " & ex.ToString, MsgBoxStyle.SystemModal)
            Catch ex1 As Exception
            End Try
        End Try
        msg = False
    End Sub

End Class
