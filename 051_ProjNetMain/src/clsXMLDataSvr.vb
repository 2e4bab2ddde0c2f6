' Wraps a late-bound COM XML data server that moves PLC symbol values between ADS symbols and XML
' text or files, and installs and registers that server's executable when needed. The constructor
' runs the one-time install step regTcXmlDataSvr, guarded by the flag regTcServer. It then creates
' the COM object through loadXMLObject and, once that exists, has projSettings write its values to
' the PLC. The four Write methods check the held object, put GVLName in front of TwinCAT 3 symbol
' names that start with a dot, call the server, and on failure turn the error number into text
' through getAdsErrorText. stopSystem stops the runtime through a second COM object and is called
' ahead of each copy and each register sequence. Option Strict Off is what allows members such as
' IgnoreOrder and WriteXmlToSymbol to be called on a plain Object.
Option Strict Off
Option Explicit On
Imports ADSLib

Friend Class clsXMLDataSvr

    ''' <summary>
    ''' Late-bound server instance from loadXMLObject. It is Nothing when the server could not be
    ''' created or office is set, and the Write methods then fail at once with 1 or empty text.
    ''' </summary>
    Private tc As Object 'TwinCAT.Ads.EventHandle
    ''' <summary>
    ''' Disposes the server object through a late-bound call and drops the reference, swallowing any
    ''' error. A second call finds tc Nothing and skips the dispose.
    ''' </summary>
    Public Sub close()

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
    Public Property IgnoreOrder() As Boolean
        Get
            Return m_IgnoreOrder
        End Get
        Set(ByVal Value As Boolean)
            m_IgnoreOrder = Value
        End Set
    End Property
    Public Sub New()
        Try
            ' regTcServer is declared outside this class, so only the first instance in a run
            ' attempts install and registration. It is set True even when registration achieved
            ' nothing, because regTcXmlDataSvr swallows all of its errors and returns normally.
            If Not regTcServer Then
                regTcXmlDataSvr()
                regTcServer = True
            End If
        Catch ex As Exception

        End Try
        Try
            ' loadXMLObject catches creation errors itself and returns Nothing, so tc can be
            ' Nothing here without this Catch running.
            tc = loadXMLObject()
        Catch ex As Exception
            tc = Nothing
            cLog.msgBoxComm(ex, "Error create TcXMLDataSvr:", True)
        End Try
        Try
            ' Settings are pushed to the PLC only when the server object exists; errors from that
            ' write are swallowed.
            If tc IsNot Nothing Then
                If projSettings IsNot Nothing Then
                    projSettings.writeToPlc()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the new server object, or Nothing when office is set or TwinCATVersion is 0. A
    ''' version of 0 also sets office, so every later call returns at once. cLog.firstChangeLogOnOff
    ''' is switched off for the creation and back on afterwards, on success and failure alike, since
    ''' the Catch swallows the error.
    ''' </summary>
    Private Function loadXMLObject(Optional ByVal showErr As Boolean = False) As Object
        Dim tc As Object = Nothing
        Dim tcId As System.Guid = Nothing
        If office Then Return tc

        If TwinCATVersion = 0 Then
            office = True
            Return tc
        End If
        cLog.firstChangeLogOnOff = False
        Try
            If TwinCATVersion = 2 Then
                tcId = New System.Guid("5854028A-3EA7-416B-A6DE-73415F774CFB") 'TwinCAT2
            End If
            If TwinCATVersion = 3 Then
                tcId = New System.Guid("D5B23EF9-D745-440e-BC83-B3A97BFC0A08") 'TwinCAT3
            End If
            ' Created by its ProgId (registered for the version's CLSID), as COM by CLSID is not to be had here.
            tc = CreateObject("TcXmlDataSrv.TcXmlDataSrv")
            ' IgnoreOrder is set on the server right after creation; each Write method sets it
            ' again before its call.
            tc.IgnoreOrder = True
        Catch ex As Exception
            ' The message box needs showErr, matching configured and detected TwinCAT versions,
            ' and isXMLDataSvrVersion above zero. The log entry below needs only the matching
            ' versions, so with a version mismatch the failure goes unreported.
            If showErr Then
                If isTwinCATVersion > 0 Then
                    If TwinCATVersion = isTwinCATVersion Then
                        If isXMLDataSvrVersion > 0 Then
                           MsgBox("Error load XMLDataSvr by GUID: " & ex.ToString, MsgBoxStyle.SystemModal)
                        End If
                    End If
                End If
            End If
            Try
                If TwinCATVersion = isTwinCATVersion Then
                    cLog.msgBoxComm("Error load XMLDataSvr by GUID TwinCAT " & TwinCATVersion, False, True)
                End If
            Catch ex3 As Exception

            End Try
        End Try
        cLog.firstChangeLogOnOff = True
        Return tc
    End Function

    ''' <summary>
    ''' Places the XML server executable and registers it for the TwinCAT version detected on this
    ''' machine. It does nothing unless the detected version is nonzero and equals TwinCATVersion
    ''' and a bundled copy exists in appPath\dll. It then finds the installed copy, copies in the
    ''' bundled one when none is installed or the bundled one is newer, and runs the executable's
    ''' register switches. It ends by probing with a throwaway object. Every step swallows its own
    ''' errors.
    ''' </summary>
    Friend Sub regTcXmlDataSvr()
        ' msg is passed ByRef to stopSystem, which clears it. So only the first stop in a run
        ' shows its notice and waits four seconds; later stops are silent and immediate.
        Dim msg As Boolean = True
        Dim isXMLDataSvrinstalled As Boolean = False
        Dim isXMLDataSvrinstalled3421 As Boolean = False
        Dim isActualVersion As Boolean = False
        Dim installFileName As String = ""
        Dim testFileName As String = ""
        Dim cmdLine As String = ""
        ' actualvers and refreshVers stay 0 unless getSystemType sets them; actualvers 0 ends the
        ' method before anything is touched.
        Dim actualvers As Short = 0
        Dim refreshVers As Short = 0

        If office Then Return
        If TwinCATVersion = 0 Then Return

        Try
            getSystemType(actualvers, refreshVers, False)
        Catch ex As Exception

        End Try
        Try
            If actualvers = 0 Then Return
        Catch ex As Exception

        End Try
        Try
            If TwinCATVersion <> actualvers Then Return
        Catch ex As Exception

        End Try
        Try

            If actualvers = 2 Or actualvers = 3 Then
                ' installFileName starts as the executable under systemPath for both versions, and
                ' isXMLDataSvrinstalled records whether that copy exists.
                installFileName = systemPath
                installFileName += "\TcXmlDatasrv.exe"
                If IO.File.Exists(installFileName) Then
                    isXMLDataSvrinstalled = True
                End If
            End If

            If actualvers = 3 Then
                ' For TwinCAT 3 the TF6421 folder wins. If the executable exists there,
                ' installFileName keeps that path; otherwise it falls back to systemPath. Example:
                ' no TF6421 copy but a systemPath copy gives isXMLDataSvrinstalled True,
                ' isXMLDataSvrinstalled3421 False, and installFileName under systemPath.
                installFileName = "C:\TwinCAT\Functions\TF6421-XML-Server\Win32" 'TF6421 XML Server
                installFileName += "\TcXmlDatasrv.exe"
                If IO.File.Exists(installFileName) Then
                    isXMLDataSvrinstalled3421 = True
                Else
                    installFileName = systemPath
                    installFileName += "\TcXmlDatasrv.exe"
                End If
            End If
            If actualvers = 2 Then
                ' testFileName is the bundled copy in appPath\dll: TcXmlDatasrv.exe for version 2
                ' and TcXmlDatasrv-v3.exe for version 3. Without it isActualVersion stays False
                ' and the method returns before copying or registering.
                testFileName = appPath
                testFileName += "\dll\TcXmlDatasrv.exe"
                If System.IO.File.Exists(testFileName) Then
                    isActualVersion = True
                End If
            End If
            If actualvers = 3 Then
                testFileName = appPath
                testFileName += "\dll\TcXmlDatasrv-v3.exe"
                If System.IO.File.Exists(testFileName) Then
                    isActualVersion = True
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' Copies in both locations count as a conflict; the user is told and nothing is copied
            ' or registered.
            If isXMLDataSvrinstalled3421 And isXMLDataSvrinstalled Then
                msgboxEx("Error: XMLDataSvr existiert mehrfach! XMLDataSvr wird nicht installiert!")
                Return
            End If
        Catch ex As Exception

        End Try
        Try
            If Not isActualVersion Then
                Return
            End If
        Catch ex As Exception

        End Try
        Try
            ' Only when neither location has the executable is the bundled copy placed at
            ' installFileName, which then always points under systemPath. The runtime is stopped
            ' first so the file is not in use.
            If Not isXMLDataSvrinstalled3421 And Not isXMLDataSvrinstalled Then
                Try
                    stopSystem(msg)
                    IO.File.Copy(testFileName, installFileName, True)
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

        ' The flags are cleared and both locations scanned again, rebuilding installFileName by
        ' the same rules, so the checks below see the state after the copy.
        isXMLDataSvrinstalled3421 = False
        isXMLDataSvrinstalled = False

        Try
            If actualvers = 2 Or actualvers = 3 Then
                installFileName = systemPath
                installFileName += "\TcXmlDatasrv.exe"
                If IO.File.Exists(installFileName) Then
                    isXMLDataSvrinstalled = True
                End If
            End If

            If actualvers = 3 Then
                installFileName = "C:\TwinCAT\Functions\TF6421-XML-Server\Win32" 'TF6421 XML Server
                installFileName += "\TcXmlDatasrv.exe"
                If IO.File.Exists(installFileName) Then
                    isXMLDataSvrinstalled3421 = True
                Else
                    installFileName = systemPath
                    installFileName += "\TcXmlDatasrv.exe"
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            If isXMLDataSvrinstalled3421 And isXMLDataSvrinstalled Then
                msgboxEx("Error: XMLDataSvr existiert mehrfach! XMLDataSvr wird nicht installiert!")
                Return
            End If
            ' Neither location having the executable at this point means the copy failed, and the
            ' method ends without registering.
            If Not isXMLDataSvrinstalled3421 And Not isXMLDataSvrinstalled Then
                msgboxEx("Error: XMLDataSvr kommte nicht  kopiert werden!")
                Return
            End If
        Catch ex As Exception

        End Try
        Try

            ' A nonzero refreshVers selects the refresh path. When it differs from actualvers, the
            ' server is stopped, unregistered with three switches, overwritten by the bundled copy
            ' and registered with /RegTcServer2. Each Shell call waits for the process to exit
            ' with no timeout (-1), so the steps run strictly in order.
            If Not refreshVers = 0 Then
                If Not actualvers = refreshVers Then
                    'old Version
                    Try
                        stopSystem(msg)
                    Catch ex As Exception

                    End Try

                    Try
                        cmdLine = """" & installFileName & """ /UnregServer"
                        Shell(cmdLine, AppWinStyle.NormalFocus, True, -1)

                    Catch ex As Exception

                    End Try
                    Try
                        cmdLine = """" & installFileName & """ /UnregTcServer "
                        Shell(cmdLine, AppWinStyle.NormalFocus, True, -1)

                    Catch ex As Exception

                    End Try
                    Try
                        cmdLine = """" & installFileName & """ /UnregTcServer2 "
                        Shell(cmdLine, AppWinStyle.NormalFocus, True, -1)

                    Catch ex As Exception

                    End Try

                    Try
                        stopSystem(msg)
                        IO.File.Copy(testFileName, installFileName, True)
                    Catch ex As Exception

                    End Try
                    Try
                        cmdLine = """" & installFileName & """ /RegTcServer2 "
                        Shell(cmdLine, AppWinStyle.NormalFocus, True, -1)
                    Catch ex As Exception

                    End Try
                End If
                ' With matching versions the same sequence runs only when the bundled file is
                ' newer. DateDiff with "d" counts calendar-day boundaries. An installed file
                ' written at 23:50 and a bundled one written at 00:10 the next day give 1 and
                ' trigger the update. Two files written hours apart on the same day give 0 and
                ' nothing happens.
                If refreshVers = actualvers Then
                    Dim atestFileToCopy As Date = IO.File.GetLastWriteTime(testFileName)
                    Dim atestFileinstalled As Date = IO.File.GetLastWriteTime(installFileName)
                    If DateDiff("d", atestFileinstalled, atestFileToCopy) > 0 Then
                        Try
                            stopSystem(msg)
                        Catch ex As Exception

                        End Try

                        Try
                            cmdLine = """" & installFileName & """ /UnregServer "
                            Shell(cmdLine, AppWinStyle.NormalFocus, True, -1)
                        Catch ex As Exception

                        End Try
                        Try
                            cmdLine = """" & installFileName & """ /UnregTcServer "
                            Shell(cmdLine, AppWinStyle.NormalFocus, True, -1)
                        Catch ex As Exception

                        End Try
                        Try
                            cmdLine = """" & installFileName & """ /UnregTcServer2 "
                            Shell(cmdLine, AppWinStyle.NormalFocus, True, -1)
                        Catch ex As Exception

                        End Try

                        Try
                            stopSystem(msg)
                            IO.File.Copy(testFileName, installFileName, True)


                        Catch ex As Exception

                        End Try

                        Try
                            cmdLine = """" & installFileName & """ /RegTcServer2 "
                            Shell(cmdLine, AppWinStyle.NormalFocus, True, -1)
                        Catch ex As Exception

                        End Try

                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' With refreshVers 0 the bundled copy replaces the installed one under the same day
            ' rule. /RegTcServer2 is then run whether or not anything was copied.
            If refreshVers = 0 Then
                If isXMLDataSvrinstalled3421 Or isXMLDataSvrinstalled Then
                    Dim isrctlibFileToCopy As Date = IO.File.GetLastWriteTime(testFileName)
                    Dim isrctlibInstal As Date = IO.File.GetLastWriteTime(installFileName)
                    If DateDiff("d", isrctlibInstal, isrctlibFileToCopy) > 0 Then
                        Try
                            stopSystem(msg)
                            IO.File.Copy(testFileName, installFileName, True)
                        Catch ex As Exception

                        End Try

                    End If
                End If

                Try
                    stopSystem(msg)
                    cmdLine = """" & installFileName & """ /RegTcServer2 "
                    Shell(cmdLine, AppWinStyle.NormalFocus, True, -1)
                Catch ex As Exception

                End Try


            End If
        Catch ex As Exception

        End Try
        Try
            ' tcTestSvr only checks that the registered server can be instantiated; it is set to
            ' Nothing at the end of the method.
            tcTestSvr = Nothing
            tcTestSvr = loadXMLObject()
        Catch ex As Exception
            tcTestSvr = Nothing
        End Try

        Try
            ' If the probe fails the user is told the component is inactive. When msgboxEx returns
            ' Ok and isXMLDataSvrVersion is above zero, one silent stop, another /RegTcServer2 and
            ' a second probe follow. msg is False by then, so that probe shows no message box
            ' either.
            If tcTestSvr Is Nothing Then
                Dim msgr As MsgBoxResult = msgboxEx("XMLDataSvr Component inactive ! ")
                Try
                    If msgr = MsgBoxResult.Ok Then
                        If isXMLDataSvrVersion > 0 Then
                            Try
                                msg = False
                                stopSystem(msg)
                                cmdLine = """" & installFileName & """ /RegTcServer2 "
                                Shell(cmdLine, AppWinStyle.NormalFocus, True, -1)
                            Catch ex As Exception

                            End Try
                            Try
                                tcTestSvr = Nothing
                                tcTestSvr = loadXMLObject(msg)
                            Catch ex As Exception
                                tcTestSvr = Nothing
                            End Try
                        End If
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
    ''' Builds a message prefix from the current Err.Number, which the Write methods call from
    ''' inside their Catch blocks. The number is rendered as hex, and a leading 9811 causes every
    ''' 9811 in the text to be removed. For example, 98110710 becomes 0710 and gives the
    ''' symbol-not-found text. Codes without a case give a generic AdsError line. Each result ends
    ''' in a line break so the caller's text starts on a new line.
    ''' </summary>
    Private Function getAdsErrorText() As String
        Dim txt As String = ""
        Try
            Dim exstr As String = Hex(Err.Number)
            If exstr = "" Then Exit Try
            If exstr.StartsWith("9811") Then
                exstr = exstr.Replace("9811", "")
            End If
            Select Case exstr
                Case "0710"
                    txt = "XMLDataSvr Error Symbol not Found! (Hex:" & exstr & ")" & vbNewLine
                Case "0705"
                    txt = "XMLDataSvr Error Parameter size not correct! (Hex:" & exstr & ")" & vbNewLine
                Case "0724"
                    txt = "Missing license" & vbNewLine & "Activate license for TwinCAT 3 function! (Hex:" & exstr & ")" & vbNewLine
                Case "8000"
                    txt = "XMLDataSvr Error Interner Fehler! (Hex:" & exstr & ")" & vbNewLine
                Case "8001"
                    txt = "XMLDataSvr Error Handle not found! (Hex:" & exstr & ")" & vbNewLine
                Case "8002"
                    txt = "XMLDataSvr Error parsing Xml-File! (Hex:" & exstr & ")" & vbNewLine
                Case "8003"
                    txt = "XMLDataSvr Error wrong Datatype! (Hex:" & exstr & ")" & vbNewLine
                Case "8004"
                    txt = "XMLDataSvr Error Not enough memory! (Hex:" & exstr & ")" & vbNewLine
                Case "8005"
                    txt = "XMLDataSvr Error adding XML Path! (Hex:" & exstr & ")" & vbNewLine
                Case Else
                    If Not exstr = "" Then
                        txt = "AdsError (Hex:" & exstr & ")" & vbNewLine
                    Else
                        txt = ""
                    End If
            End Select
        Catch ex As Exception

        End Try
        Return txt
    End Function
    ''' <summary>
    ''' Writes XML text into a PLC symbol and returns 0 on success or 1 on any failure, including a
    ''' missing server. For TwinCAT 3 with a GVLName set to MyGVL, the name .nCount becomes
    ''' MyGVL.nCount and each literal Global.&gt; in the XML becomes MyGVL&gt;.
    ''' </summary>
    Public Function WriteXmlToSymbol(ByRef adsNetId As String, ByRef adsPort As Integer, ByVal sSymName As String, ByVal sXml As String, ByVal sXPath As String, Optional showError As Boolean = True) As Long
        'WriteXmlToSymbol(in string adsNetId, in int adsPort, in string sSymName, in string sXml, in string sXPath)
        WriteXmlToSymbol = 1
        Try
            If tc Is Nothing Then
                cLog.msgBoxComm("Error TcXMLDataSvr = nothing!")
                Exit Function
            End If
        Catch ex As Exception
            tc = Nothing
            cLog.msgBoxComm(ex, "Error create TcXMLDataSvr:", True)
            Exit Function
        End Try

        Try
            ' The server's IgnoreOrder is set True before each call.
            tc.IgnoreOrder = True
            If TwinCATVersion = 3 And GVLName <> "" Then
                If sSymName.StartsWith(".") Then
                    sSymName = GVLName & sSymName
                End If
                sXml = sXml.Replace("Global.>", GVLName & ">")
            End If
            tc.WriteXmlToSymbol(adsNetId, adsPort, sSymName, sXml, sXPath)

            ' 0 is set only after the server call returned without throwing; the initial 1 covers
            ' every early exit.
            WriteXmlToSymbol = 0
        Catch ex As Exception
            Try
                ' showError False suppresses only the message; the result is still 1 and the XML
                ' is still saved below.
                If showError Then
                    Dim at As String = getAdsErrorText()
                    cLog.msgBoxComm(ex, at & "Error Write WriteXmlToSymbol: " & sSymName & "  XPath:" & sXPath & vbNewLine & Left(sXml, 150) & vbNewLine & "...", True)
                End If
                WriteXmlToSymbol = 1
            Catch ex2 As Exception
                WriteXmlToSymbol = 1
            End Try
            Try
                ' The rejected XML is kept under appPath\xml, named from XPath and symbol with
                ' slashes and backslashes turned into # and dots into _. For example, XPath /Cfg
                ' and symbol MAIN.st give #Cfg-MAIN_st.xml.err. An earlier file of that name is
                ' replaced. If the folder is missing or unwritable, the error is swallowed and
                ' nothing is saved.
                Dim af As String = sXPath & "-" & sSymName
                af = af.Replace("\", "#")
                af = af.Replace("/", "#")
                af = af.Replace(".", "_")
                af = appPath & "\xml\" & af & ".xml.err"
                IO.File.Delete(af)
                IO.File.WriteAllText(af, sXml)
            Catch ex3 As Exception

            End Try
        End Try
    End Function


    ''' <summary>
    ''' Has the server read a PLC symbol and write it as XML into fileName at sXPath, with
    ''' bAddMissing passed through. Returns 0 on success and 1 otherwise, and always reports
    ''' failures. Here the dot prefix for TwinCAT 3 does not test GVLName, and an empty GVLName
    ''' leaves the name unchanged.
    ''' </summary>
    Public Function WriteSymbolToXmlFile(ByVal adsNetId As String, ByVal adsPort As Integer, ByVal sSymName As String, ByVal fileName As String, ByVal sXPath As String, ByVal bAddMissing As Boolean) As Long
        'WriteSymbolToXmlFile(in string adsNetId, in int adsPort, in string sSymName, in string fileName, in string sXPath, in bool bAddMissing)
        WriteSymbolToXmlFile = 1
        Try
            If tc Is Nothing Then
                cLog.msgBoxComm("Error TcXMLDataSvr = nothing!")
                Exit Function
            End If
        Catch ex As Exception
            tc = Nothing
            cLog.msgBoxComm(ex, "Error create TcXMLDataSvr:", True)
            Exit Function
        End Try

        Try
            tc.IgnoreOrder = True
            If TwinCATVersion = 3 Then
                If sSymName.StartsWith(".") Then
                    sSymName = GVLName & sSymName
                End If
            End If
            tc.WriteSymbolToXmlFile(adsNetId, adsPort, sSymName, fileName, sXPath, bAddMissing)
            WriteSymbolToXmlFile = 0
        Catch ex As Exception
            Try
                Dim at As String = getAdsErrorText()
                cLog.msgBoxComm(ex, at & "Error Write WriteSymbolToXmlFile: " & sSymName & "  XPath:" & sXPath & "  File:" & fileName, True)
                WriteSymbolToXmlFile = 1
            Catch ex2 As Exception
                WriteSymbolToXmlFile = 1
            End Try
        End Try
    End Function


    ''' <summary>
    ''' Returns the symbol's value as XML text from the server. Empty text stands for a missing
    ''' server as well as a failed call. noErrMsg True silences only the failure message, not the
    ''' missing-server one.
    ''' </summary>
    Public Function WriteSymbolToXml(ByVal adsNetId As String, ByVal adsPort As Integer, ByVal sSymName As String, ByVal sXPath As String, Optional noErrMsg As Boolean = False) As String
        'WriteSymbolToXml(in string adsNetId, in int adsPort, in string sSymName, in string sXPath) as sting
        WriteSymbolToXml = ""
        Try
            If tc Is Nothing Then
                cLog.msgBoxComm("Error TcXMLDataSvr = nothing!")
                Exit Function
            End If
        Catch ex As Exception
            tc = Nothing
            cLog.msgBoxComm(ex, "Error create TcXMLDataSvr:", True)
            Exit Function
        End Try

        Try
            tc.IgnoreOrder = True
            If TwinCATVersion = 3 Then
                If sSymName.StartsWith(".") Then
                    sSymName = GVLName & sSymName
                End If
            End If
            WriteSymbolToXml = tc.WriteSymbolToXml(adsNetId, adsPort, sSymName, sXPath)
        Catch ex As Exception
            Try
                If Not noErrMsg Then
                    Dim at As String = getAdsErrorText()
                    cLog.msgBoxComm(ex, at & "Error Write WriteSymbolToXml: " & sSymName & "  XPath:" & sXPath, True)
                End If
                WriteSymbolToXml = ""
            Catch ex2 As Exception
                WriteSymbolToXml = ""
            End Try
        End Try
    End Function
    ''' <summary>
    ''' Takes the same path as WriteXmlToSymbol, but the XML is read from sXmlFile first. A read
    ''' error lands in the same Catch and is reported with the file name. Failures are always shown,
    ''' and no .err copy is written.
    ''' </summary>
    Public Function WriteXmlFileToSymbol(ByVal adsNetId As String, ByVal adsPort As Integer, ByVal sSymName As String, ByVal sXmlFile As String, ByVal sXPath As String) As Long
        'WriteXmlFileToSymbol(in string adsNetId, in int adsPort, in string sSymName, in string sXmlFile, in string sXPath)
        WriteXmlFileToSymbol = 1
        Try
            If tc Is Nothing Then
                cLog.msgBoxComm("Error TcXMLDataSvr = nothing!")
                Exit Function
            End If
        Catch ex As Exception
            tc = Nothing
            cLog.msgBoxComm(ex, "Error create TcXMLDataSvr:", True)
            Exit Function
        End Try
        Try
            Dim xmlstr As String = ""
            ' ReadAllText detects the encoding from a byte order mark and otherwise reads UTF-8,
            ' so the server receives decoded text, not bytes.
            xmlstr = IO.File.ReadAllText(sXmlFile)
            tc.IgnoreOrder = True
            If TwinCATVersion = 3 And GVLName <> "" Then
                If sSymName.StartsWith(".") Then
                    sSymName = GVLName & sSymName
                End If
                xmlstr = xmlstr.Replace("Global.>", GVLName & ">")
            End If
            tc.WriteXmlToSymbol(adsNetId, adsPort, sSymName, xmlstr, sXPath)

            WriteXmlFileToSymbol = 0
        Catch ex As Exception
            Try
                Dim at As String = getAdsErrorText()
                cLog.msgBoxComm(ex, at & "Error Write WriteXmlFileToSymbol: " & sSymName & "  XPath:" & sXPath & "  File:" & sXmlFile, True)
                WriteXmlFileToSymbol = 1
            Catch ex2 As Exception
                WriteXmlFileToSymbol = 1
            End Try
        End Try

    End Function
    ''' <summary>
    ''' Reports whether the current Windows user holds the built-in Administrators role, and any
    ''' failure reads as False. Under UAC a non-elevated administrator token is filtered and also
    ''' reads as False. stopSystem uses it only to choose which notice to show.
    ''' </summary>
    Friend Function isAdmin() As Boolean
        Dim ret As Boolean = False
        Try
            Dim identity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
            Dim principal As System.Security.Principal.WindowsPrincipal = New System.Security.Principal.WindowsPrincipal(identity)
            ' Bestimmen ob der aktuelle Anwender Administrator ist
            Dim userIsAdmin As Boolean = principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
            ret = userIsAdmin
        Catch ex As Exception

        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Stops the TwinCAT system through a COM object created by CLSID, so the executable can be
    ''' replaced or registered. When msg is True it first shows a notice worded by isAdmin and
    ''' afterwards waits four seconds. Past the version check it always sets the caller's msg to
    ''' False.
    ''' </summary>
    Private Sub stopSystem(ByRef msg As Boolean)
        Dim tcId As System.Guid = Nothing
        If TwinCATVersion = 0 Then Exit Sub
        Try
            tcId = New System.Guid("4460C5E0-394F-11d4-99D8-00E01890498A") 'TwinCATLibrary
            If Not tcId.ToString = "" Then
                Dim tp As System.Type = System.Type.GetTypeFromCLSID(tcId)
                Dim tr As Object = System.Activator.CreateInstance(tp)
                Try
                    If msg Then
                        If isAdmin() Then
                            msgboxEx("To register TcXMLDataSvr the System will be stopped!")
                        Else
                            msgboxEx("TcXMLDataSvr is not correct installed!" & vbNewLine & "Please restart the Application as Administrator to finish the Installation!")
                        End If
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' A failing StopSystem is swallowed; the caller goes on to copy or register
                    ' regardless.
                    tr.StopSystem()
                Catch ex As Exception

                End Try

                Try
                    If msg Then
                        Threading.Thread.Sleep(4000)
                    End If
                Catch ex As Exception

                End Try
                Try
                    tr = Nothing
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            Try
                ' If creating the COM object fails, an error box appears only when a C:\Twincat
                ' folder exists, so machines without it stay quiet.
                If IO.Directory.Exists("C:\Twincat") Then
                    msgboxEx("Error stop System: " & ex.ToString)
                End If
            Catch ex2 As Exception

            End Try
        End Try
        msg = False
    End Sub


End Class
