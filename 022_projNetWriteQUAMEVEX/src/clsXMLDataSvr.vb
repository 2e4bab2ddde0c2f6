' Wraps a late-bound COM XML data server, held in tc, that moves XML between strings or files and
' PLC symbols addressed by net ID and port. The constructor first runs the registration in
' regTcXmlDataSvr, guarded by the shared regTcServer flag. That registration compares the
' installed server executable with a bundled copy under appPath, copies and registers it when
' needed, and then checks that a test instance can be created. The constructor next creates the
' working instance through loadXMLObject, with the class chosen by the global TwinCATVersion. Each
' public Write method refuses to run while tc is Nothing, adapts symbol names for TwinCATVersion
' 3, reports failures through getAdsErrorText and msgboxComm, and returns 0 or a string on success
' and 1 or an empty string on failure. close releases the instance.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Security.Principal

Friend Class clsXMLDataSvr

    ''' <summary>
    ''' Declared As Object so that, with Option Strict Off, every member call on it is late-bound.
    ''' It stays Nothing when creation failed or when loadXMLObject returned Nothing, and every
    ''' Write method checks for that first.
    ''' </summary>
    Private tc As Object


    ''' <summary>
    ''' Disposes the server if there is one and then drops the reference, swallowing errors from
    ''' both steps. A second call finds tc Nothing and skips the dispose.
    ''' </summary>
    Public Sub close()

        Try
            If (Not (tc) Is Nothing) Then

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

    ''' <summary>
    ''' Only stores the value in m_IgnoreOrder. The Write methods set IgnoreOrder = True on tc
    ''' directly and never read this property.
    ''' </summary>
    Public Property IgnoreOrder() As Boolean
        Get
            Return m_IgnoreOrder
        End Get
        Set(value As Boolean)
            m_IgnoreOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Registration must come before loadXMLObject so the COM class is registered before it is
    ''' instantiated. regTcServer is set only when regTcXmlDataSvr returns without throwing, so
    ''' after an exception a later construction tries again.
    ''' </summary>
    Sub New()

        Try
            If Not regTcServer Then
                Call regTcXmlDataSvr()
                regTcServer = True
            End If

        Catch ex As Exception

        End Try


        Try

            'Erzeugen einer Instanz des Dataservers
            tc = loadXMLObject()

        Catch ex As Exception
            ' With tc left Nothing, later Write calls report the missing server and return their
            ' failure value instead of throwing.
            tc = Nothing
            msgboxComm(ex, "Error create TcXMLDataSvr:")

        End Try

    End Sub


    ''' <summary>
    ''' Creates the server from a COM class ID via Type.GetTypeFromCLSID and
    ''' Activator.CreateInstance. It returns Nothing at once when office is set. When TwinCATVersion
    ''' is 0 it sets office to True and returns Nothing, so later calls here and in regTcXmlDataSvr
    ''' exit early.
    ''' </summary>
    Private Function loadXMLObject() As Object

        Dim tc
        tc = Nothing

        ' For a TwinCATVersion other than 0, 2 or 3, tcsEx stays the empty Guid when the lookup is
        ' made.
        Dim tcsEx As New Guid


        If office Then Return Nothing

        If TwinCATVersion = 0 Then
            office = True
            Return Nothing
        End If

        Try
            If TwinCATVersion = 2 Then tcsEx = New Guid("5854028A-3EA7-416B-A6DE-73415F774CFB") 'TC2 XML

            If TwinCATVersion = 3 Then tcsEx = New Guid("D5B23EF9-D745-440e-BC83-B3A97BFC0A08")

            Dim objectEx = System.Type.GetTypeFromCLSID(tcsEx)
            tc = System.Activator.CreateInstance(objectEx)

            ' Set immediately after creation, and set again by each Write method before it calls
            ' the server.
            tc.IgnoreOrder = True

        Catch ex As Exception
            ' The error is shown and tc keeps the value it had when the exception occurred, which
            ' the caller receives.
            MsgBox("Error load XMLDataSvr by GUID: " & ex.ToString, MsgBoxStyle.SystemModal)

        End Try

        Return tc


    End Function

    '####################################################################################################################################
    ' registriert XmlDataSvr
    '####################################################################################################################################
    Friend Sub regTcXmlDataSvr()

        ' Passed ByRef to stopSystem, which clears it. So only the first stop in one registration
        ' run shows a message box and waits; every later stop in the same run is silent.
        Dim sysStop As Boolean
        sysStop = True

        Dim exeExist2 As Boolean = False
        Dim exeExist3 As Boolean = False
        Dim dllExist As Boolean

        Dim exeName3 As String = ""
        Dim dllName As String = ""

        Dim CmdParameter As String = ""

        Dim ver1 As Int16
        Dim ver2 As Int16

        ' use Office Version (no XMLDataSvr needed)
        If office = True Then Exit Sub

        ' no Twincat System Installed
        If TwinCATVersion = 0 Then Exit Sub


        'welche versionen sind unter win running Plattform
        Try
            ' getSystemType fills ver1 and ver2 by reference. If it throws, both stay 0 and the
            ' next check exits. ver1 must equal TwinCATVersion. ver2 later selects re-registration
            ' (nonzero and different from ver1), a date-based update (equal to ver1) or plain
            ' registration (zero).
            getSystemType(ver1, ver2)
        Catch ex As Exception

        End Try


        ' keine running Version erkannt
        Try
            If ver1 = 0 Then Exit Sub

        Catch ex As Exception

        End Try


        Try

            ' running Version und Stub Version nicht gleich dann Fehlerausgang!
            If TwinCATVersion <> ver1 Then Exit Sub


        Catch ex As Exception

        End Try


        ' First probe. exeExist2 marks the executable under systemPath and exeExist3 the one in
        ' the fixed install folder. For version 3, exeName3 ends at the fixed folder when that
        ' file exists and otherwise falls back to the systemPath location, which becomes the copy
        ' target.
        Try

            ' TC2 / TC3
            If ver1 = 2 Or ver1 = 3 Then

                'TC2 Path
                exeName3 = systemPath
                exeName3 += "\TcXmlDatasrv.exe"
                If File.Exists(exeName3) Then exeExist2 = True

            End If

            If ver1 = 3 Then

                'TC3 Path 32bit von Setup
                exeName3 = "C:" + "\TwinCAT\Functions\TF6421-XML-Server\Win32"
                exeName3 += "\TcXmlDatasrv.exe"
                If File.Exists(exeName3) Then
                    exeExist3 = True
                Else
                    exeName3 = systemPath
                    exeName3 += "\TcXmlDatasrv.exe"
                End If

            End If

            ' dllName is the bundled copy under appPath\dll, with a different file name for
            ' version 3. Without it nothing can be installed or updated, and the method exits at
            ' the dllExist check.
            If ver1 = 2 Then

                'TC2 DLL Path
                dllName = appPath
                dllName += "\dll\TcXmlDatasrv.exe"
                If File.Exists(dllName) Then dllExist = True

            End If

            If ver1 = 3 Then

                'TC3 DLL Path
                dllName = appPath
                dllName += "\dll\TcXmlDatasrv-v3.exe"
                If File.Exists(dllName) Then dllExist = True

            End If

        Catch ex As Exception

        End Try

        Try
            ' Finding both installed copies is treated as ambiguous, so registration is abandoned
            ' after telling the user.
            If exeExist3 = True And exeExist2 = True Then
                MsgBox("Error: XMLDataSvr existiert mehrfach! XMLDataSvr wird nicht installiert!", MsgBoxStyle.SystemModal)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try


            If dllExist = False Then
                ' No Directory to copy
                Exit Sub
            End If

        Catch ex As Exception

        End Try

        ' wenn Laufzeitversion = Stub version
        Try
            ' Only when neither executable exists is the bundled file copied onto exeName3, with
            ' overwrite allowed, after the system is stopped. For example, version 3 with no file
            ' in the fixed folder copies into systemPath.
            If (exeExist3 = True Or exeExist2 = True) Then
                ' mach nichts

            Else
                'copy
                Try
                    ' stop TwinCAT System
                    Call stopSystem(sysStop)

                    ' Copy the Files
                    System.IO.File.Copy(dllName, exeName3, True)
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try

        ' The flags are reset and the probe is repeated, so the checks that follow see the state
        ' after any copy.
        exeExist3 = False
        exeExist2 = False

        ' TC2 / TC3
        ' Neuer Installer
        Try
            If ver1 = 2 Or ver1 = 3 Then

                'TC2 Path
                exeName3 = systemPath
                exeName3 += "\TcXmlDatasrv.exe"
                If File.Exists(exeName3) Then exeExist2 = True

            End If

            If ver1 = 3 Then

                'TC3 Path 32bit von Setup
                exeName3 = "C:" + "\TwinCAT\Functions\TF6421-XML-Server\Win32"
                exeName3 += "\TcXmlDatasrv.exe"
                If File.Exists(exeName3) Then
                    exeExist3 = True
                Else
                    exeName3 = systemPath
                    exeName3 += "\TcXmlDatasrv.exe"
                End If

            End If

        Catch ex As Exception

        End Try

        Try
            If exeExist3 = True And exeExist2 = True Then
                MsgBox("Error: XMLDataSvr existiert mehrfach! XMLDataSvr wird nicht installiert!", MsgBoxStyle.SystemModal)
                Exit Sub
            End If
            ' If the copy produced no file, the method stops here with a message and does no
            ' registration.
            If exeExist3 = False And exeExist2 = False Then
                MsgBox("Error: XMLDataSvr kommte nicht  kopiert werden!", MsgBoxStyle.SystemModal)
                Exit Sub
            End If
        Catch ex As Exception

        End Try


        Try

            ' When ver2 is nonzero and differs from ver1, the system is stopped and the executable
            ' runs with both unregister switches. The bundled file is then copied over it and
            ' registered with the switch matching ver1.
            If ver2 <> 0 Then
                If ver1 <> ver2 Then
                    'copy
                    Try
                        ' stop TwinCAT System
                        Call stopSystem(sysStop)
                    Catch ex As Exception

                    End Try
                    ' Unregister TC2 XmlDataSvr
                    Try
                        CmdParameter = exeName3 + " /UnRegServer"
                        ' Waiting for exit makes each unregister or register step finish before
                        ' the next one starts.
                        Shell(CmdParameter, AppWinStyle.NormalFocus, True)
                    Catch ex As Exception

                    End Try
                    ' Unregister TC3 XmlDataSvr
                    Try
                        CmdParameter = exeName3 + " /unregtcserver2 "
                        Shell(CmdParameter, AppWinStyle.NormalFocus, True)
                    Catch ex As Exception

                    End Try


                    Try
                        ' stop TwinCAT System
                        Call stopSystem(sysStop)

                        ' Register TC2
                        If ver1 = 2 Then CmdParameter = exeName3 + " /RegServer"

                        ' Register TC3
                        If ver1 = 3 Then CmdParameter = exeName3 + " /regtcserver2 "

                        System.IO.File.Copy(dllName, exeName3, True)

                        Shell(CmdParameter, AppWinStyle.NormalFocus, True)

                    Catch ex As Exception

                    End Try


                End If

                'check for update
                If ver2 = ver1 Then
                    '
                    Dim lastWrite As System.DateTime
                    ' Update check. DateDiff with "d" counts day boundaries from the installed
                    ' file's write time to the bundled file's. An installed file dated the 3rd and
                    ' a bundled one dated the 5th give 2, which triggers a copy and
                    ' re-registration. A bundled file from the same day or older gives 0 or less
                    ' and is left alone.
                    lastWrite = System.IO.File.GetLastWriteTime(dllName)
                    Dim lastWrite2 As System.DateTime
                    lastWrite2 = System.IO.File.GetLastWriteTime(exeName3)

                    Dim days As Long
                    days = DateDiff("d", lastWrite2, lastWrite)

                    If days > 0 Then
                        'Update
                        Try
                            ' stop TwinCAT System
                            Call stopSystem(sysStop)

                            ' Register TC2
                            If ver1 = 2 Then CmdParameter = exeName3 + " /RegServer"

                            ' Register TC3
                            If ver1 = 3 Then CmdParameter = exeName3 + " /regtcserver2 "

                            System.IO.File.Copy(dllName, exeName3, True)

                            Shell(CmdParameter, AppWinStyle.NormalFocus, True)

                        Catch ex As Exception

                        End Try

                    End If
                End If
            End If

        Catch ex As Exception

        End Try


        Try
            ' When ver2 is 0, a newer bundled file replaces the installed one by the same day
            ' comparison, but registration below runs whether or not a copy happened.
            If ver2 = 0 Then

                'check for update
                If exeExist3 = True Or exeExist2 = True Then
                    '
                    Dim lastWrite As System.DateTime
                    lastWrite = System.IO.File.GetLastWriteTime(dllName)
                    Dim lastWrite2 As System.DateTime
                    lastWrite2 = System.IO.File.GetLastWriteTime(exeName3)

                    Dim days As Long
                    days = DateDiff("d", lastWrite2, lastWrite)

                    If days > 0 Then
                        'register new file
                        Try
                            ' stop TwinCAT System
                            Call stopSystem(sysStop)

                            System.IO.File.Copy(dllName, exeName3, True)

                        Catch ex As Exception

                        End Try
                    End If
                End If

                ' Here the system is stopped and the register command is run unconditionally, so
                ' the executable at exeName3 is registered on every pass through this branch.
                Try
                    ' stop TwinCAT System
                    Call stopSystem(sysStop)

                    ' Register TC2
                    If ver1 = 2 Then CmdParameter = exeName3 + " /RegServer"

                    ' Register TC3
                    If ver1 = 3 Then CmdParameter = exeName3 + " /regtcserver2 "


                    Shell(CmdParameter, AppWinStyle.NormalFocus, True)

                Catch ex As Exception

                End Try

            End If

        Catch ex As Exception

        End Try


        Try
            ' Testinstanz erzeugen
            tcTestSvr = Nothing
            ' A test instance is created and released only to confirm that the registered class
            ' can be instantiated; failure is reported as a missing component.
            tcTestSvr = loadXMLObject()

        Catch ex As Exception

            tcTestSvr = Nothing
        End Try

        Try
            'test TcXmlDataSvr
            If tcTestSvr Is Nothing Then MsgBox("XMLDataSvr Component missing ! ", MsgBoxStyle.SystemModal)

        Catch

        End Try

        Try
            tcTestSvr = Nothing

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds a message from the VB Err object, which the calling Catch block has set, so it must
    ''' be called inside that Catch. The number is turned into hex, "9811" is removed, and the rest
    ''' is matched. For example, Err.Number &amp;H98110710 gives "98110710", stripped to "0710",
    ''' which selects the symbol-not-found text. Values not listed get a generic line that includes
    ''' the hex.
    ''' </summary>
    Private Function getAdsErrorText() As String

        Dim errstr As String = ""
        Dim hexstr As String

        Try
            hexstr = Hex(Err.Number).ToString

            ' no AdsError
            If hexstr = "" Then Return ""

            If hexstr.StartsWith("9811") Then hexstr = hexstr.Replace("9811", "")

            Select Case hexstr

                ' XmlDataSvr errors
                Case "0710"
                    errstr = "XMLDataSvr Error Symbol not Found! (Hex:" & hexstr & ")" & vbCrLf
                Case "0705"
                    errstr = "XMLDataSvr Error Parameter size not correct! (Hex:" & hexstr & ")" & vbCrLf
                Case "0724"
                    errstr = "Missing license" & vbCrLf & "Activate license for TwinCAT 3 function! (Hex:" & hexstr & ")" & vbCrLf
                Case "8000"
                    errstr = "XMLDataSvr Error Interner Fehler! (Hex:" & hexstr & ")" & vbCrLf
                Case "8001"
                    errstr = "XMLDataSvr Error Handle not found! (Hex:" & hexstr & ")" & vbCrLf
                Case "8002"
                    errstr = "XMLDataSvr Error parsing Xml-File! (Hex:" & hexstr & ")" & vbCrLf
                Case "8003"
                    errstr = "XMLDataSvr Error wrong Datatype! (Hex:" & hexstr & ")" & vbCrLf
                Case "8004"
                    errstr = "XMLDataSvr Error Not enough memory! (Hex:" & hexstr & ")" & vbCrLf
                Case "8005"
                    errstr = "XMLDataSvr Error adding XML Path! (Hex:" & hexstr & ")" & vbCrLf

                Case Else
                    If hexstr <> "" Then

                        errstr = "AdsError (Hex:" & hexstr & ")" & vbCrLf
                    Else
                        errstr = ""
                    End If

            End Select

        Catch ex As Exception


        End Try

        Return errstr


    End Function


    ''' <summary>
    ''' Returns 0 once the server call completes and 1 on any failure, including a missing server.
    ''' </summary>
    Public Function WriteXmlToSymbol(ByRef adsNetId As String, ByRef adsPort As Integer, _
                                      ByVal sSymName As String, ByVal sXml As String, _
                                      ByVal sXPath As String, Optional showError As Boolean = True) As Long

        Dim hr As Long = 1


        ' XMLDataSvr vorhanden?
        Try
            ' A missing server returns 1 before the error-file step, so no file is written in that
            ' case.
            If tc Is Nothing Then
                Call msgboxComm("Error TcXMLDataSvr = nothing!", True)
                Return hr
            End If

        Catch ex As Exception
            tc = Nothing
            Call msgboxComm(ex, "Error create TcXMLDataSvr:")
            Return hr

        End Try

        Try
            ' For TwinCATVersion 3, a symbol starting with a dot gets GVLName in front: ".nSpeed"
            ' with GVLName "GVL" becomes "GVL.nSpeed". Each "Global.>" in the XML becomes GVLName
            ' followed by ">".
            tc.IgnoreOrder = True

            ' Schreiben eines Xml-Blocks auf ein Symbol in TwinCAT

            If TwinCATVersion = 3 Then

                ' replace in Xml-Data Global Symbols
                If sSymName.StartsWith(".") Then sSymName = GVLName + sSymName

                ' replace "Global." with valid GVL Name
                sXml = sXml.Replace("Global.>", GVLName + ">")

            End If


            tc.WriteXmlToSymbol(adsNetId, adsPort, sSymName, sXml, sXPath)

            hr = 0


        Catch ex As Exception
            Try
                If showError Then
                    Dim errStr As String

                    ' Called inside the Catch so Err still holds the number from the failed server
                    ' call.
                    errStr = getAdsErrorText()

                    ' Only the first 150 characters of the XML are shown; Math.Min keeps Substring
                    ' in range for shorter strings.
                    msgboxComm(ex, errStr & _
                          "Error Write WriteXmlToSymbol: " & sSymName & _
                          "  XPath:" & sXPath & vbCrLf & _
                          sXml.Substring(0, Math.Min(150, sXml.Length)) & vbCrLf & "...")

                End If
                hr = 1


            Catch ex2 As Exception
                hr = 1
            End Try

            ' The rejected XML is saved even when showError is False. The name joins XPath and
            ' symbol with a dash and turns slashes into # and dots into _. For example, XPath
            ' "cfg/axis" and symbol "GVL.a" give appPath\xml\cfg#axis-GVL_a.xml.err, and an
            ' existing file of that name is replaced.
            Try
                ' Write the Xml Content into a errorFile in xml-Directory

                Dim errFile As String
                errFile = sXPath & "-" & sSymName

                errFile = errFile.Replace("\", "#")
                errFile = errFile.Replace("/", "#")
                errFile = errFile.Replace(".", "_")

                errFile = appPath & "\xml\" & errFile & ".xml.err"

                System.IO.File.Delete(errFile)
                System.IO.File.WriteAllText(errFile, sXml)

            Catch ex3 As Exception

            End Try


        End Try

        Return hr


    End Function
    ''' <summary>
    ''' Reads a symbol into an XML file through the server. Only the symbol name is adapted for
    ''' TwinCATVersion 3, and bAddMissing is passed through unchanged. Failures are always shown and
    ''' return 1.
    ''' </summary>
    Public Function WriteSymbolToXmlFile(adsNetId As String, adsPort As Integer, _
                                            sSymName As String, fileName As String, _
                                            sXPath As String, bAddMissing As Boolean) As Long

        Dim hr As Long = 1


        ' XMLDataSvr vorhanden?
        Try
            If tc Is Nothing Then
                Call msgboxComm("Error TcXMLDataSvr = nothing!", True)
                Return hr
            End If

        Catch ex As Exception
            tc = Nothing
            Call msgboxComm(ex, "Error create TcXMLDataSvr:")
            Return hr

        End Try

        Try
            tc.IgnoreOrder = True

            If TwinCATVersion = 3 Then
                ' replace in Xml-Data Global Symbols
                If sSymName.StartsWith(".") Then sSymName = GVLName + sSymName

            End If


            tc.WriteSymbolToXmlFile(adsNetId, adsPort, sSymName, fileName, sXPath, bAddMissing)

            hr = 0

        Catch ex As Exception
            Try

                Dim errStr As String

                errStr = getAdsErrorText()

                msgboxComm(ex, errStr & _
                          "Error Write WriteSymbolToXmlFile: " & sSymName & _
                          "  XPath:" & sXPath & _
                          "  File:" & fileName)

                hr = 1
            Catch ex2 As Exception
                hr = 1
            End Try

        End Try

        Return hr

    End Function

    ''' <summary>
    ''' Returns the server's XML text, or an empty string when the server is missing or the call
    ''' fails. noErrMsg set to True suppresses the message box only in the failure case.
    ''' </summary>
    Public Function WriteSymbolToXml(adsNetId As String, adsPort As Integer, _
                                        sSymName As String, sXPath As String, _
                                        Optional noErrMsg As Boolean = False) As String

        Dim retWert As String = ""


        ' XMLDataSvr vorhanden?
        Try
            If tc Is Nothing Then
                Call msgboxComm("Error TcXMLDataSvr = nothing!", True)
                Return retWert
            End If

        Catch ex As Exception
            tc = Nothing
            Call msgboxComm(ex, "Error create TcXMLDataSvr:")
            Return retWert

        End Try

        Try
            tc.IgnoreOrder = True


            If TwinCATVersion = 3 Then
                ' replace in Xml-Data Global Symbols
                If sSymName.StartsWith(".") Then sSymName = GVLName + sSymName

            End If


            retWert = tc.WriteSymbolToXml(adsNetId, adsPort, sSymName, sXPath)

        Catch ex As Exception


            Try
                If noErrMsg = False Then
                    Dim errStr As String

                    errStr = getAdsErrorText()

                    msgboxComm(ex, errStr & _
                          "Error Write WriteSymbolToXml: " & sSymName & _
                          "  XPath:" & sXPath)

                End If
                retWert = ""
            Catch ex2 As Exception
                retWert = ""
            End Try

        End Try

        Return retWert

    End Function
    ''' <summary>
    ''' Follows the same steps as WriteXmlToSymbol, but reads the XML from sXmlFile first. A read
    ''' failure lands in the same Catch and returns 1, and no error file is written.
    ''' </summary>
    Public Function WriteXmlFileToSymbol(adsNetId As String, adsPort As Integer, _
                                            sSymName As String, sXmlFile As String, _
                                            sXPath As String) As Long

        Dim hr As Long = 1


        ' XMLDataSvr vorhanden?
        Try
            If tc Is Nothing Then
                Call msgboxComm("Error TcXMLDataSvr = nothing!", True)
                Return hr
            End If

        Catch ex As Exception
            tc = Nothing
            Call msgboxComm(ex, "Error create TcXMLDataSvr:")
            Return hr

        End Try

        Try

            Dim sXml As String = ""

            sXml = File.ReadAllText(sXmlFile)

            tc.IgnoreOrder = True

            ' Schreiben eines Xml-Blocks auf ein Symbol in TwinCAT

            If TwinCATVersion = 3 Then

                ' replace in Xml-Data Global Symbols
                If sSymName.StartsWith(".") Then sSymName = GVLName + sSymName

                ' replace "Global." with valid GVL Name
                sXml = sXml.Replace("Global.>", GVLName + ">")

            End If


            tc.WriteXmlToSymbol(adsNetId, adsPort, sSymName, sXml, sXPath)

            hr = 0

        Catch ex As Exception
            Try
                Dim errStr As String

                errStr = getAdsErrorText()

                msgboxComm(ex, errStr & _
                       "Error Write WriteXmlFileToSymbol: " & sSymName & _
                       "  XPath:" & sXPath & _
                       "  File:" & sXmlFile)

                hr = 1
            Catch ex2 As Exception
                hr = 1
            End Try

        End Try

        Return hr


    End Function


    ''' <summary>
    ''' Returns False when the identity lookup throws, because the result is preset before the Try.
    ''' </summary>
    Friend Function isAdmin() As Boolean

        isAdmin = False

        Try
            Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent()
            Dim principal As New WindowsPrincipal(identity)
            Dim hasAdminRights As Boolean = principal.IsInRole(WindowsBuiltInRole.Administrator)

            Return hasAdminRights

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Creates a second COM object from a fixed class ID and calls its StopSystem. When msg is
    ''' True, it first shows a warning whose text depends on isAdmin and waits four seconds after
    ''' the stop.
    ''' </summary>
    Private Sub stopSystem(ByRef msg As Boolean)

        Dim tcsEx As New Guid

        ' no TwinCAT System
        If TwinCATVersion = 0 Then Exit Sub


        Try

            tcsEx = New Guid("4460C5E0-394F-11d4-99D8-00E01890498A")


            If (tcsEx.ToString <> "") Then

                Dim objectEx = System.Type.GetTypeFromCLSID(tcsEx)
                Dim msSys = System.Activator.CreateInstance(objectEx)

                Try
                    If msg Then
                        If isAdmin() Then
                            MsgBox("To register TcXMLDataSvr the System will be stopped!", MsgBoxStyle.SystemModal)
                        Else
                            MsgBox("TcXMLDataSvr is not correct installed!" & vbCrLf & _
                                   "Please restart the Application as Administrator to finish the Installation!", MsgBoxStyle.SystemModal)
                        End If
                    End If
                Catch ex As Exception

                End Try


                Try
                    'Shutdown
                    msSys.StopSystem()

                Catch ex As Exception

                End Try

                Try
                    ' The pause is applied only together with the message, that is, on the first
                    ' stop of a registration run.
                    If msg Then System.Threading.Thread.Sleep(4000)

                Catch ex As Exception

                End Try

                Try
                    msSys = Nothing
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception

            Try
                ' Creation errors are reported only when that folder exists; otherwise they are
                ' silent.
                If Directory.Exists("C:\Twincat") Then
                    MsgBox("Error stop System: " & ex.ToString, MsgBoxStyle.SystemModal)
                End If
            Catch

            End Try

        End Try

        ' Cleared even when the object could not be created, because this assignment lies outside
        ' the Try. The caller's variable is therefore False afterwards in every case except the
        ' early TwinCATVersion 0 exit.
        msg = False


    End Sub

End Class
