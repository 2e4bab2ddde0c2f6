' Shared helpers for an ADS client application: module-level settings, Windows event logging, UI
' colour helpers, and mapping of ADS symbol data types to .NET types. The module also installs and
' COM-registers the TcXmlDatasrv executable. regTcXmlDataSvr drives that install path. It calls
' getSystemType to read from the registry which TwinCAT generation and which XML server class are
' present, then copies and registers the bundled executable through Shell. It calls stopSystem
' before each copy or registration and finally probes the result with loadXMLObject.
' TwinCATVersion and office are shared gates: version 0 or office True makes the installer and the
' COM loader return early, and loadXMLObject itself sets office when the version is 0.
Imports TwinCAT.Ads
Imports System.Runtime.InteropServices
Module modADS
    Friend flagADSDebug As Integer = 0
    Friend Const collectMSGPlcVarName As String = ".collect_msg_current_array"
    ''' <summary>
    ''' Event log source used by logIt; it is created under the Application log the first time it is
    ''' found missing.
    ''' </summary>
    Friend eventSource As String = "WriteQUAMEVEX"
    Friend netId As String
    Friend runtime As Short
    ''' <summary>
    ''' Besides 0, the values 2 and 3 are used. They pick the COM class in loadXMLObject and must
    ''' equal the detected TwinCAT generation for regTcXmlDataSvr to do anything. 0 makes
    ''' regTcXmlDataSvr, stopSystem and loadXMLObject return at once.
    ''' </summary>
    Friend TwinCATVersion As Short = 2 ' 0 for office
    Friend settingADSAmsNetId As String '<- wird ausgelesen in aufrufender App
    Friend plcRuntime As Short
    ''' <summary>
    ''' Set True by loadXMLObject when TwinCATVersion is 0; once True, regTcXmlDataSvr and
    ''' loadXMLObject return immediately without touching COM.
    ''' </summary>
    Friend office As Boolean
    Friend adsInitErr As String
    Friend flagDebug As Boolean
    Friend rootForm As Form
    Friend GVLName As String = "GLV"
    Friend connectRefresh As Integer = 800
    Friend regTcServer As Boolean = False

    ''' <summary>
    ''' Writes one entry to the Windows event log under eventSource, creating the source first if
    ''' needed. Any failure, for example from lacking rights to create the source, is swallowed, so
    ''' a call never throws and may log nothing.
    ''' </summary>
    Friend Sub logIt(ByVal txt As String)
        Try
            If Not EventLog.SourceExists(eventSource) Then ' ##########  Windows EventLog
                EventLog.CreateEventSource(eventSource, "Application")
            End If
            EventLog.WriteEntry(eventSource, txt)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Picks black or white text for a given background by its perceived luminance, weighting green
    ''' most and blue least. Light backgrounds get black, dark ones get white. The input alpha is
    ''' ignored, and the result is always opaque.
    ''' </summary>
    Function ContrastForeColor(ByVal Col As Color) As Color
        Dim bwColor As Color
        Try
            Dim bwVal As Short = 0
            ' The value is one minus luminance, so it is small for light colours. Yellow
            ' (255,255,0) gives 1 - 225.93/255 ≈ 0.11 < 0.5, so black. Navy (0,0,128) gives 1 -
            ' 14.59/255 ≈ 0.94, so white.
            Dim brightness As Double = 1 - ((0.299 * Col.R + 0.587 * Col.G + 0.114 * Col.B) / 255)
            If brightness < 0.5 Then
                bwVal = 0
            Else
                bwVal = 255
            End If
            bwColor = Color.FromArgb(bwVal, bwVal, bwVal)
        Catch ex As Exception
        End Try
        ' If anything above threw, bwColor is still its default, Color.Empty.
        Return bwColor
    End Function
    ''' <summary>
    ''' Decodes a stored integer colour code into a Color, falling back to defColor for 0 and on any
    ''' exception.
    ''' </summary>
    Function getBackColor(ByVal iColor As Integer, ByVal defColor As Color) As Color
        getBackColor = defColor
        Try
            ' 0 means no colour set, so the function result keeps defColor.
            If (iColor = 0) Then

            ElseIf ((iColor >= 1) And (iColor <= 167)) Then
                Dim bcol As KnownColor = CType(0, KnownColor)
                ' Codes 1 to 167 are taken directly as KnownColor enum values, so the same number
                ' always names the same system or web colour.
                bcol = CType(iColor, KnownColor)
                getBackColor = Color.FromKnownColor(bcol)
            Else
                ' -1 is reserved for transparent; it is checked before FromWin32 so it is not read
                ' as a Win32 colour value.
                If iColor = -1 Then
                    getBackColor = Color.Transparent
                Else
                    ' Any other value is read as a Win32 COLORREF laid out as 0x00BBGGRR, so
                    ' &H0000FF gives red and &HFF0000 gives blue.
                    getBackColor = ColorTranslator.FromWin32(iColor)
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Adds the same amount to each channel and clamps at 255. For example, (200,100,30) with the
    ''' default 50 becomes (250,150,80), and (240,240,240) becomes white. Only the upper bound is
    ''' clamped.
    ''' </summary>
    Public Function GetLighterColor(ByVal basecolor As Color, Optional ByVal increase As Integer = 50) As Color
        Dim r As Integer = Math.Min(basecolor.R + increase, 255)
        Dim g As Integer = Math.Min(basecolor.G + increase, 255)
        Dim b As Integer = Math.Min(basecolor.B + increase, 255)

        ' The three-argument FromArgb produces an opaque colour, so any transparency in basecolor
        ' is dropped.
        Return Color.FromArgb(r, g, b)
    End Function
    ''' <summary>
    ''' Maps by the ADS data type id first, and BIGTYPE symbols by their exact, case-sensitive type
    ''' name. Returns Nothing for anything unmapped and on any exception, including a Nothing sym.
    ''' A signed 8-bit id maps to System.SByte, an unsigned one to System.Byte.
    ''' </summary>
    Friend Function getTypeFromADSType(ByVal sym As ITcAdsSymbol) As Type
        getTypeFromADSType = Nothing
        Try
            Select Case sym.Datatype
                Case AdsDatatypeId.ADST_INT16
                    getTypeFromADSType = Type.GetType("System.Int16")
                Case AdsDatatypeId.ADST_INT32
                    getTypeFromADSType = Type.GetType("System.Int32")
                Case AdsDatatypeId.ADST_STRING
                    getTypeFromADSType = Type.GetType("System.String")
                Case AdsDatatypeId.ADST_REAL32
                    getTypeFromADSType = Type.GetType("System.Single")
                Case AdsDatatypeId.ADST_REAL64
                    getTypeFromADSType = Type.GetType("System.Double")
                Case AdsDatatypeId.ADST_BIT
                    getTypeFromADSType = Type.GetType("System.Boolean")
                Case AdsDatatypeId.ADST_INT8
                    getTypeFromADSType = Type.GetType("System.SByte")
                Case AdsDatatypeId.ADST_UINT8
                    getTypeFromADSType = Type.GetType("System.Byte")
                Case AdsDatatypeId.ADST_UINT16
                    getTypeFromADSType = Type.GetType("System.UInt16")
                Case AdsDatatypeId.ADST_UINT32
                    getTypeFromADSType = Type.GetType("System.UInt32")
                Case Else
                    ' Only BIGTYPE symbols reach the name lookup; every other id not listed above
                    ' returns Nothing.
                    If sym.Datatype = AdsDatatypeId.ADST_BIGTYPE Then
                        Select Case sym.Type ' FIRST evaluates Sym.Type, SECOND test the cases '.Type = "TIME"
                            ' TIME values are handed out as a 32-bit unsigned number.
                            Case "TIME"
                                getTypeFromADSType = Type.GetType("System.UInt32")
                            Case "INT"
                                getTypeFromADSType = Type.GetType("System.Int16")
                            Case "DINT"
                                getTypeFromADSType = Type.GetType("System.Int32")
                            ' Int64 is reachable only through this name lookup, because the id
                            ' table above has no 64-bit entry.
                            Case "LINT"
                                getTypeFromADSType = Type.GetType("System.Int64")
                            Case "REAL"
                                getTypeFromADSType = Type.GetType("System.Single")
                            Case "LREAL"
                                getTypeFromADSType = Type.GetType("System.Double")
                            Case "BOOL"
                                getTypeFromADSType = Type.GetType("System.Boolean")
                            Case "SINT"
                                getTypeFromADSType = Type.GetType("System.SByte")
                            Case "BYTE"
                                getTypeFromADSType = Type.GetType("System.Byte")
                            Case "WORD"
                                getTypeFromADSType = Type.GetType("System.UInt16")
                            Case "DWORD"
                                getTypeFromADSType = Type.GetType("System.UInt32")
                            Case "UINT"
                                getTypeFromADSType = Type.GetType("System.UInt16")
                            Case "UDINT"
                                getTypeFromADSType = Type.GetType("System.UInt32")
                            Case Else
                                getTypeFromADSType = Nothing
                        End Select
                    Else
                        getTypeFromADSType = Nothing
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Like getTypeFromADSType, but also returns array types and reports through isArr whether one
    ''' was chosen. Array detection is by the text "ARRAY" in sym.Type, because the data type id of
    ''' an array symbol names its element type. On a Nothing sym or any exception, the result is
    ''' Nothing.
    ''' </summary>
    Friend Function getAnyTypeFromADSType(ByVal sym As ITcAdsSymbol, ByRef isArr As Boolean) As Type
        getAnyTypeFromADSType = Nothing
        ' isArr is reset first, so a caller's previous value never leaks through when no array is
        ' detected or an exception is caught.
        isArr = False
        Try
            Select Case sym.Datatype
                Case AdsDatatypeId.ADST_INT16
                    getAnyTypeFromADSType = Type.GetType("System.Int16")
                    ' For example, a symbol with id ADST_INT16 and type "ARRAY [0..9] OF INT"
                    ' returns System.Int16[] with isArr True, while plain "INT" returns
                    ' System.Int16 with isArr False.
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        getAnyTypeFromADSType = Type.GetType("System.Int16[]")
                        isArr = True
                    End If
                Case AdsDatatypeId.ADST_INT32
                    getAnyTypeFromADSType = Type.GetType("System.Int32")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        getAnyTypeFromADSType = Type.GetType("System.Int32[]")
                        isArr = True
                    End If
                Case AdsDatatypeId.ADST_STRING
                    isArr = True
                    getAnyTypeFromADSType = Type.GetType("System.String")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        getAnyTypeFromADSType = Type.GetType("System.String[]")
                        isArr = True
                    End If
                Case AdsDatatypeId.ADST_REAL32
                    getAnyTypeFromADSType = Type.GetType("System.Single")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        getAnyTypeFromADSType = Type.GetType("System.Single[]")
                        isArr = True
                    End If
                Case AdsDatatypeId.ADST_REAL64
                    getAnyTypeFromADSType = Type.GetType("System.Double")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        getAnyTypeFromADSType = Type.GetType("System.Double[]")
                        isArr = True
                    End If
                Case AdsDatatypeId.ADST_BIT
                    getAnyTypeFromADSType = Type.GetType("System.Boolean")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        getAnyTypeFromADSType = Type.GetType("System.Boolean[]")
                        isArr = True
                    End If
                Case AdsDatatypeId.ADST_INT8
                    getAnyTypeFromADSType = Type.GetType("System.SByte")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        getAnyTypeFromADSType = Type.GetType("System.SByte[]")
                        isArr = True
                    End If
                Case AdsDatatypeId.ADST_UINT8
                    getAnyTypeFromADSType = Type.GetType("System.Byte")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        getAnyTypeFromADSType = Type.GetType("System.Byte[]")
                        isArr = True
                    End If
                Case AdsDatatypeId.ADST_UINT16
                    getAnyTypeFromADSType = Type.GetType("System.UInt16")
                    If sym.Type.ToUpper.Contains("ARRAY") Then ' ToUpper <-- brauchen wir nicht !!!!! TwinCAT gibt eh immer OHNE Kleinbuchstaben zurück
                        getAnyTypeFromADSType = Type.GetType("System.UInt16[]")
                        isArr = True
                    End If
                Case AdsDatatypeId.ADST_UINT32
                    getAnyTypeFromADSType = Type.GetType("System.UInt32")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        getAnyTypeFromADSType = Type.GetType("System.UInt32[]")
                        isArr = True
                    End If
                Case Else
                    If sym.Datatype = AdsDatatypeId.ADST_BIGTYPE Then
                        ' Exact, case-sensitive whole-name match. Names that match none of these
                        ' cases fall to Case Else, where the substring search below may still
                        ' classify them.
                        Select Case sym.Type ' FIRST evaluates Sym.Type, SECOND test the cases '.Type = "TIME"
                            Case "TIME"
                                getAnyTypeFromADSType = Type.GetType("System.UInt32")
                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                    getAnyTypeFromADSType = Type.GetType("System.UInt32[]")
                                    isArr = True
                                End If
                            Case "INT"
                                getAnyTypeFromADSType = Type.GetType("System.Int16")
                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                    getAnyTypeFromADSType = Type.GetType("System.Int16[]")
                                    isArr = True
                                End If
                            Case "DINT"
                                getAnyTypeFromADSType = Type.GetType("System.Int32")
                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                    getAnyTypeFromADSType = Type.GetType("System.Int32[]")
                                    isArr = True
                                End If
                            Case "LINT"
                                getAnyTypeFromADSType = Type.GetType("System.Int64")
                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                    getAnyTypeFromADSType = Type.GetType("System.Int64[]")
                                    isArr = True
                                End If
                            Case "REAL"
                                getAnyTypeFromADSType = Type.GetType("System.Single")
                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                    getAnyTypeFromADSType = Type.GetType("System.Single[]")
                                    isArr = True
                                End If
                            Case "LREAL"
                                getAnyTypeFromADSType = Type.GetType("System.Double")
                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                    getAnyTypeFromADSType = Type.GetType("System.Double[]")
                                    isArr = True
                                End If
                            Case "BOOL"
                                getAnyTypeFromADSType = Type.GetType("System.Boolean")
                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                    getAnyTypeFromADSType = Type.GetType("System.Boolean[]")
                                    isArr = True
                                End If
                            Case "SINT"
                                getAnyTypeFromADSType = Type.GetType("System.SByte")
                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                    getAnyTypeFromADSType = Type.GetType("System.SByte[]")
                                    isArr = True
                                End If
                            Case "BYTE"
                                getAnyTypeFromADSType = Type.GetType("System.Byte")
                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                    getAnyTypeFromADSType = Type.GetType("System.Byte[]")
                                    isArr = True
                                End If
                            Case "WORD"
                                getAnyTypeFromADSType = Type.GetType("System.UInt16")
                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                    getAnyTypeFromADSType = Type.GetType("System.UInt16[]")
                                    isArr = True
                                End If
                            Case "DWORD"
                                getAnyTypeFromADSType = Type.GetType("System.UInt32")
                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                    getAnyTypeFromADSType = Type.GetType("System.UInt32[]")
                                    isArr = True
                                End If
                            Case "UINT"
                                getAnyTypeFromADSType = Type.GetType("System.UInt16")
                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                    getAnyTypeFromADSType = Type.GetType("System.UInt16[]")
                                    isArr = True
                                End If
                            Case "UDINT"
                                getAnyTypeFromADSType = Type.GetType("System.UInt32")
                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                    getAnyTypeFromADSType = Type.GetType("System.UInt32[]")
                                    isArr = True
                                End If
                            Case Else
                                getAnyTypeFromADSType = Nothing
                                ' Only when TwinCATVersion is 2 is the type name searched by
                                ' substring, so any other version returns Nothing for unmatched
                                ' BIGTYPE names.
                                If TwinCATVersion = 2 Then '' In TC2 haben wir anderst benannte Typen!!!
                                    If sym.Type.Contains("BOOL") Then
                                        getAnyTypeFromADSType = Type.GetType("System.Boolean")
                                        If sym.Type.ToUpper.Contains("ARRAY") Then
                                            getAnyTypeFromADSType = Type.GetType("System.Boolean[]")
                                            isArr = True
                                        End If
                                    Else
                                        ' The tokens overlap: "DINT", "UINT" and "SINT" all
                                        ' contain "INT", so each longer token must be excluded
                                        ' before a name is treated as a 16-bit INT. For example,
                                        ' "ARRAY [1..3] OF INT" gives System.Int16[].
                                        If sym.Type.Contains("INT") And Not sym.Type.Contains("DINT") And Not sym.Type.Contains("UINT") And Not sym.Type.Contains("SINT") Then
                                            getAnyTypeFromADSType = Type.GetType("System.Int16")
                                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                                getAnyTypeFromADSType = Type.GetType("System.Int16[]")
                                                isArr = True
                                            End If
                                        Else
                                            ' "UDINT" contains "DINT", so it is excluded here and
                                            ' handled as unsigned further down.
                                            If sym.Type.Contains("DINT") And Not sym.Type.Contains("UDINT") Then
                                                getAnyTypeFromADSType = Type.GetType("System.Int32")
                                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                                    getAnyTypeFromADSType = Type.GetType("System.Int32[]")
                                                    isArr = True
                                                End If
                                            Else
                                                ' A name reaches this check only without DINT, so it
                                                ' matches UINT, or WORD when that WORD is not part
                                                ' of DWORD.
                                                If sym.Type.Contains("UINT") Or (sym.Type.Contains("WORD") And Not sym.Type.Contains("DWORD")) Then
                                                    getAnyTypeFromADSType = Type.GetType("System.UInt16")
                                                    If sym.Type.ToUpper.Contains("ARRAY") Then
                                                        getAnyTypeFromADSType = Type.GetType("System.UInt16[]")
                                                        isArr = True
                                                    End If
                                                Else
                                                    ' For example, "ARRAY [1..5] OF UDINT" fails every
                                                    ' earlier test and lands here. It does not contain
                                                    ' "UINT", because the D sits between U and INT, so
                                                    ' it gets System.UInt32[] with isArr True.
                                                    If sym.Type.Contains("UDINT") Or sym.Type.Contains("DWORD") Then
                                                        getAnyTypeFromADSType = Type.GetType("System.UInt32")
                                                        If sym.Type.ToUpper.Contains("ARRAY") Then
                                                            getAnyTypeFromADSType = Type.GetType("System.UInt32[]")
                                                            isArr = True
                                                        End If
                                                    Else
                                                        ' "LREAL" contains "REAL", so it is excluded here
                                                        ' and given Double by the next test.
                                                        If sym.Type.Contains("REAL") And Not sym.Type.Contains("LREAL") Then
                                                            getAnyTypeFromADSType = Type.GetType("System.Single")
                                                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                                                getAnyTypeFromADSType = Type.GetType("System.Single[]")
                                                                isArr = True
                                                            End If
                                                        Else
                                                            If sym.Type.Contains("LREAL") Then
                                                                getAnyTypeFromADSType = Type.GetType("System.Double")
                                                                If sym.Type.ToUpper.Contains("ARRAY") Then
                                                                    getAnyTypeFromADSType = Type.GetType("System.Double[]")
                                                                    isArr = True
                                                                End If
                                                            Else
                                                                If sym.Type.Contains("SINT") Then
                                                                    getAnyTypeFromADSType = Type.GetType("System.Byte")
                                                                    If sym.Type.ToUpper.Contains("ARRAY") Then
                                                                        getAnyTypeFromADSType = Type.GetType("System.Byte[]")
                                                                        isArr = True
                                                                    End If
                                                                Else
                                                                    ' A name that matches none of the tokens keeps the
                                                                    ' Nothing assigned at the start of Case Else, and
                                                                    ' isArr stays False.
                                                                    If sym.Type.Contains("BYTE") Then
                                                                        getAnyTypeFromADSType = Type.GetType("System.Byte")
                                                                        If sym.Type.ToUpper.Contains("ARRAY") Then
                                                                            getAnyTypeFromADSType = Type.GetType("System.Byte[]")
                                                                            isArr = True
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                        End Select
                    Else
                        ' Ids that are neither listed above nor BIGTYPE have no .NET mapping here.
                        getAnyTypeFromADSType = Nothing
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Holds the COM object only while regTcXmlDataSvr checks that the server can be created; it is
    ''' cleared again before that method returns.
    ''' </summary>
    Friend tcTestSvr As Object
    ''' <summary>
    ''' Folder where regTcXmlDataSvr looks for TcXmlDatasrv.exe and installs it.
    ''' </summary>
    Friend systemPath As String
    Friend winPath As String
    ''' <summary>
    ''' Installs or updates TcXmlDatasrv.exe from the application's dll folder and registers it as a
    ''' COM server matching the detected TwinCAT generation. It then confirms that loadXMLObject can
    ''' create it. Every step is wrapped so failures end silently or as a message box, never as an
    ''' exception. Copy and registration work is preceded by stopSystem.
    ''' </summary>
    Friend Sub regTcXmlDataSvr()
        ' Passed ByRef to every stopSystem call. stopSystem clears it after its first run, so the
        ' warning box and the 4-second wait happen at most once per install.
        Dim sbWarnMsg As Boolean = True
        Dim isInstalled2 As Boolean = False
        Dim isInstalled3 As Boolean = False
        Dim isInstalledApp2 As Boolean = False
        Dim targetPath As String = ""
        Dim regStr As String = ""
        Dim srcPath As String = ""
        Dim tcV2or3 As Short = 0
        Dim xmlV2or3 As Short = 0

        ' Nothing is installed in office mode or when no TwinCAT generation is configured.
        If office Then
            Exit Sub
        End If
        If TwinCATVersion = 0 Then
            Exit Sub
        End If

        Try
            ' Fills tcV2or3 with the detected TwinCAT generation (0, 2 or 3) and xmlV2or3 with the
            ' registered XML server class (0 none, 2, 3, or 4 for an unknown class).
            getSystemType(tcV2or3, xmlV2or3)
        Catch ex As Exception
        End Try

        Try
            If tcV2or3 = 0 Then Exit Sub
        Catch ex As Exception
        End Try
        Try
            ' The installer acts only when the configured TwinCATVersion equals the detected
            ' generation, so after this point tcV2or3 is 2 or 3.
            If TwinCATVersion <> tcV2or3 Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            ' isInstalled2 means an executable is already present under systemPath; this is
            ' checked for both generations.
            If tcV2or3 = 2 Or tcV2or3 = 3 Then
                targetPath = systemPath

                targetPath += "\TcXmlDatasrv.exe"
                If System.IO.File.Exists(targetPath) Then
                    isInstalled2 = True
                End If
            End If
            If tcV2or3 = 3 Then
                ' For generation 3, a fixed function folder is also checked. If no executable is
                ' found there, targetPath falls back to systemPath, so a later copy goes to
                ' systemPath.
                targetPath = "C:\TwinCAT\Functions\TF6421-XML-Server\Win32"
                targetPath += "\TcXmlDatasrv.exe"
                If System.IO.File.Exists(targetPath) Then
                    isInstalled3 = True
                Else
                    targetPath = systemPath

                    targetPath += "\TcXmlDatasrv.exe"
                End If
            End If
            ' The source file is the bundled executable under appPath\dll, with a separate file
            ' name for generation 3. isInstalledApp2 means that file exists.
            If tcV2or3 = 2 Then
                srcPath = appPath

                srcPath += "\dll\TcXmlDatasrv.exe"
                If System.IO.File.Exists(srcPath) Then
                    isInstalledApp2 = True
                End If
            End If
            If tcV2or3 = 3 Then
                srcPath = appPath

                srcPath += "\dll\TcXmlDatasrv-v3.exe"
                If System.IO.File.Exists(srcPath) Then
                    isInstalledApp2 = True
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            ' Copies in both locations make the target ambiguous, so installation stops here.
            If isInstalled3 And isInstalled2 Then
                MsgBox("Error: XMLDataSvr existiert mehrfach! XMLDataSvr wird nicht installiert!", MsgBoxStyle.SystemModal)
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            ' Without the bundled source there is nothing to copy or register, so nothing more is
            ' done.
            If Not isInstalledApp2 Then Exit Sub
        Catch ex As Exception
        End Try

        Try
            ' A first install copies the source to targetPath, overwriting allowed, after stopping
            ' the system.
            If (Not isInstalled3 And Not isInstalled2) Then
                Try
                    stopSystem(sbWarnMsg)
                    System.IO.File.Copy(srcPath, targetPath, True)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
        ' The flags are reset and the same search is repeated, so the checks below see the files
        ' as they are after the copy.
        isInstalled3 = False
        isInstalled2 = False


        Try
            If tcV2or3 = 2 Or tcV2or3 = 3 Then
                targetPath = systemPath

                targetPath += "\TcXmlDatasrv.exe"
                If System.IO.File.Exists(targetPath) Then
                    isInstalled2 = True
                End If
            End If
            If tcV2or3 = 3 Then
                targetPath = "C:\TwinCAT\Functions\TF6421-XML-Server\Win32"
                targetPath += "\TcXmlDatasrv.exe"
                If System.IO.File.Exists(targetPath) Then
                    isInstalled3 = True
                Else
                    targetPath = systemPath

                    targetPath += "\TcXmlDatasrv.exe"
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            If isInstalled3 And isInstalled2 Then
                MsgBox("Error: XMLDataSvr existiert mehrfach! XMLDataSvr wird nicht installiert!", MsgBoxStyle.SystemModal)
                Exit Sub
            End If

            ' Neither copy found even after the copy attempt means the copy failed, so
            ' registration is not tried.
            If (Not isInstalled3 And Not isInstalled2) Then
                MsgBox("Error: XMLDataSvr kommte nicht  kopiert werden!", MsgBoxStyle.SystemModal)
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            ' A registered class from the other generation, or an unknown one (4), counts as a
            ' mismatch. The old server is unregistered, the current file is overwritten from the
            ' source and registered again.
            If xmlV2or3 <> 0 Then
                If Not (tcV2or3 = xmlV2or3) Then
                    Try
                        stopSystem(sbWarnMsg)
                    Catch ex As Exception
                    End Try
                    Try
                        regStr = targetPath + " /UnRegServer"

                        ' Shell's third argument makes it wait for the process to exit, so
                        ' unregistration finishes before the next step starts.
                        Shell(regStr, vbNormalFocus, True)
                    Catch ex As Exception
                    End Try
                    Try
                        regStr = targetPath + " /unregtcserver2 "
                        Shell(regStr, vbNormalFocus, True)
                    Catch ex As Exception
                    End Try
                    Try

                        stopSystem(sbWarnMsg)


                        ' /RegServer is used for generation 2 and /regtcserver2 for generation 3;
                        ' tcV2or3 is always one of the two here.
                        If tcV2or3 = 2 Then regStr = targetPath + " /RegServer"
                        If tcV2or3 = 3 Then regStr = targetPath + " /regtcserver2 "
                        System.IO.File.Copy(srcPath, targetPath, True)
                        Shell(regStr, vbNormalFocus, True)

                    Catch ex As Exception
                    End Try
                End If
                If tcV2or3 = xmlV2or3 Then
                    Dim srcLastWriteTime As DateTime = System.IO.File.GetLastWriteTime(srcPath)
                    Dim regLastWriteTime As DateTime = System.IO.File.GetLastWriteTime(targetPath)

                    ' DateDiff with "d" counts calendar-day boundaries from the installed file to
                    ' the source. A source written one calendar day later gives 1 and triggers a
                    ' copy and re-registration. A later time on the same day, or an older source,
                    ' gives 0 or less and leaves the installed file alone.
                    Dim dDiff2 As Long = DateDiff("d", regLastWriteTime, srcLastWriteTime)
                    If dDiff2 > 0 Then
                        Try
                            stopSystem(sbWarnMsg)

                            If tcV2or3 = 2 Then regStr = targetPath + " /RegServer"
                            If tcV2or3 = 3 Then regStr = targetPath + " /regtcserver2 "

                            System.IO.File.Copy(srcPath, targetPath, True)
                            Shell(regStr, vbNormalFocus, True)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If

        Catch ex As Exception
        End Try


        Try
            ' No server class is registered yet. The installed file is refreshed by the same day
            ' rule, then registered unconditionally.
            If xmlV2or3 = 0 Then

                If isInstalled3 Or isInstalled2 Then
                    Dim srcLastWriteTime As DateTime = System.IO.File.GetLastWriteTime(srcPath)
                    Dim regLastWriteTime As DateTime = System.IO.File.GetLastWriteTime(targetPath)

                    Dim dDiff2 As Long = DateDiff("d", regLastWriteTime, srcLastWriteTime)
                    If dDiff2 > 0 Then
                        Try
                            stopSystem(sbWarnMsg)
                            System.IO.File.Copy(srcPath, targetPath, True)

                        Catch ex As Exception
                        End Try
                    End If

                End If
                Try
                    stopSystem(sbWarnMsg)

                    If tcV2or3 = 2 Then regStr = targetPath + " /RegServer"
                    If tcV2or3 = 3 Then regStr = targetPath + " /regtcserver2 "

                    Shell(regStr, vbNormalFocus, True)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
        Try
            tcTestSvr = Nothing
            ' Creating the COM object confirms that registration worked. loadXMLObject returns
            ' Nothing, after its own error box, when creation fails.
            tcTestSvr = loadXMLObject()
        Catch ex As Exception
            tcTestSvr = Nothing
        End Try
        Try
            If tcTestSvr Is Nothing Then
                MsgBox("XMLDataSvr Component missing ! ", MsgBoxStyle.SystemModal)
            End If
        Catch ex As Exception
        End Try
        Try
            ' The probe object is released at once; it is only needed for the check.
            tcTestSvr = Nothing

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reports through its ByRef parameters which TwinCAT generation is installed and which
    ''' TcXmlDataSrv class is registered. Both start at 0, and each registry probe is wrapped on its
    ''' own, so a failing read just leaves its value unchanged.
    ''' </summary>
    Friend Function getSystemType(ByRef twincat As Short, ByRef xmlDataSvr As Short) As Boolean
        getSystemType = False

        twincat = 0
        xmlDataSvr = 0

        Try
            Dim key As String

            ' Retrieve the GUID of the XMLDataSvr
            key = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\TcXmlDataSrv.TcXmlDataSrv\CLSID", "", "")
            ' Trim the blank spaces before and after the GUID.
            If key <> Nothing Then
                ' The `<> Nothing` test before this is also false for an empty string, because VB
                ' compares strings against Nothing as empty. Trimming here then catches a value
                ' made only of whitespace.
                key = key.Trim.ToUpper
                If (key <> "") Then
                    ' These are the class ids loadXMLObject uses for versions 2 and 3. Any other
                    ' non-empty class id is recorded as 4.
                    If (key.ToUpper = "{5854028A-3EA7-416B-A6DE-73415F774CFB}") Then
                        xmlDataSvr = 2
                    Else
                        If (key.ToUpper = "{D5B23EF9-D745-440E-BC83-B3A97BFC0A08}") Then
                            xmlDataSvr = 3
                        Else
                            xmlDataSvr = 4
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            Dim key2 As String

            ' Registry.GetValue returns Nothing when the key does not exist. It returns the "-1"
            ' default when the key exists without a default value, so the mere presence of the key
            ' sets generation 2.
            key2 = My.Computer.Registry.GetValue(
                "HKEY_LOCAL_MACHINE\SOFTWARE\Beckhoff\TwinCAT\2.11.000", "", "-1")

            If key2 <> Nothing Then
                twincat = 2
            End If
        Catch ex As Exception
        End Try

        Try
            Dim key3 As String

            ' If this key exists, the generation 3 check is skipped, and twincat stays 2 or 0.
            key3 = My.Computer.Registry.GetValue(
                "HKEY_LOCAL_MACHINE\Software\Beckhoff\TwinCAT3Disabled", "", "-1")
            If key3 <> Nothing Then
                GoTo checkDirectory
            End If
        Catch ex As Exception
        End Try

        Try
            Dim key4 As String

            ' A generation 3 key under the current user overrides a 2 found above.
            key4 = My.Computer.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\Beckhoff\TwinCAT3", "", "-1")

            If key4 <> Nothing Then
                twincat = 3
            End If

        Catch ex As Exception
        End Try
checkDirectory:
        Try
            ' Applied last to every path, including the jump above: without the c:\twincat folder,
            ' the generation is reported as 0 whatever the registry says.
            If Not IO.Directory.Exists("c:\twincat") Then
                twincat = 0
            End If
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Asks a COM object created from a fixed class id to stop the system before files are replaced
    ''' or registered. When msg is True, it first shows a message chosen by isAdmin() and afterwards
    ''' waits 4 seconds. It then clears msg, so the caller's shared flag silences later calls.
    ''' </summary>
    Private Sub stopSystem(ByRef msg As Boolean)
        Dim guidStr As Guid
        If TwinCATVersion = 0 Then Exit Sub
        Try
            guidStr = New Guid("4460C5E0-394F-11d4-99D8-00E01890498A")
            If guidStr.ToString <> "" Then
                ' If the class is not registered, creating the instance throws and control goes to
                ' the outer Catch, which skips the StopSystem call.
                Dim t As Type = Type.GetTypeFromCLSID(guidStr)
                Dim xmlDataSvr As Object = Activator.CreateInstance(t)
                Try
                    If msg Then
                        If isAdmin() Then
                            MsgBox("To register TcXMLDataSvr the System will be stopped!", MsgBoxStyle.SystemModal)
                        Else
                            MsgBox("TcXMLDataSvr is not correct installed!" + vbCrLf +
                                   "Please restart the Application as Administrator to finish the Installation!",
                                   MsgBoxStyle.SystemModal)
                        End If
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Late-bound call; a failure here is ignored, and the wait and cleanup still
                    ' run.
                    xmlDataSvr.StopSystem()
                Catch ex As Exception
                End Try
                Try
                    If msg Then
                        ' The wait runs only on the call that showed a message, giving the stop
                        ' time to complete before files are touched.
                        System.Threading.Thread.Sleep(4000)
                    End If
                Catch ex As Exception
                End Try
                Try
                    xmlDataSvr = Nothing
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            Try
                ' The creation error is shown only when the C:\Twincat folder exists.
                If System.IO.Directory.Exists("C:\Twincat") Then
                    MsgBox("Error stop System: " + ex.ToString, MsgBoxStyle.SystemModal)
                End If
            Catch ex2 As Exception
            End Try
        End Try
        ' Reached after success and after a caught error, so msg is False after any call that
        ' passes the version check.
        msg = False
    End Sub
    ''' <summary>
    ''' Creates the TcXmlDataSvr COM object for the configured TwinCATVersion and returns it. It
    ''' returns Nothing in office mode, for version 0, and after showing an error box when creation
    ''' fails.
    ''' </summary>
    Private Function loadXMLObject() As Object
        Dim xmlDataSvr As Object = Nothing
        Dim guidStr As Guid
        If office Then
            Exit Function
        End If
        If TwinCATVersion = 0 Then
            ' Side effect: a version 0 switches the whole module into office mode, so later calls
            ' of this method and of regTcXmlDataSvr return immediately.
            office = True
            Exit Function
        End If
        Try


            ' Versions 2 and 3 each select their own class id, the same ids getSystemType
            ' recognises in the registry.
            If TwinCATVersion = 2 Then
                ' Instantiate the TcXmlDataSvr server.
                guidStr = New Guid("5854028A-3EA7-416B-A6DE-73415F774CFB")
            End If
            If TwinCATVersion = 3 Then
                guidStr = New Guid("D5B23EF9-D745-440e-BC83-B3A97BFC0A08")
            End If


            Dim t As Type = Type.GetTypeFromCLSID(guidStr)
            xmlDataSvr = Activator.CreateInstance(t)
            ' Set through late binding on the new instance; if the property is missing, the
            ' exception sends control to the error box and the function returns Nothing.
            xmlDataSvr.IgnoreOrder = True

        Catch ex As Exception
            MsgBox("Error load XMLDataSvr by GUID: " + ex.ToString, MsgBoxStyle.SystemModal)
        End Try
        ' On failure xmlDataSvr is still Nothing, which regTcXmlDataSvr treats as a missing
        ' component.
        Return xmlDataSvr
    End Function
End Module
