' Reads PLC variables over TwinCAT ADS into typed .NET values, and registers bindings between PLC
' variables and Windows Forms controls. Most ReadFromPLC overloads take the same path. They preset
' the return code to 1 and stop if isRunning is False. Under TwinCAT 3 they prefix names that
' start with "." with GVLName. They then look up the symbol with ads.ReadSymbolInfo and map it to
' a .NET type through getTypeFromADSType or getAnyTypeFromADSType. Finally they read it with
' ads.ReadAny and convert the result into the ByRef target. A missing symbol is reported through
' modMsg.msgboxComm unless silent is set, and other failures go to adsErrOut. The addConnect
' overloads fill a clsAdsConnData and hand it to connectVar, and they skip all of this while
' office is True.
Imports TwinCAT.Ads
Imports System.Runtime.InteropServices
Imports System
Imports System.Windows.Forms

Partial Public Class clsADS
    Private f As Integer

#Region "Read/Write Overloads"


    ''' <summary>
    ''' Returns 0 on success and 1 on any failure. strVal is "" on failure. When isRunning is
    ''' False it returns 1 without any message.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef strVal As String, Optional ByVal silent As Boolean = False) As Long
        ' The return code stays 1 until the value has been stored in strVal. Every GoTo L0 and
        ' every caught exception therefore ends with 1, and only a completed read returns 0.
        ReadFromPLC = 1
        Dim d As TwinCAT.Ads.ITcAdsSymbol
        Dim anz() As Integer = New Integer() {0}
        Dim wert As Object
        Dim typ As System.Type
        ' Starts as the VOID type name, so an error report made before the symbol is known still
        ' carries some type text.
        Dim ADSDatatypeName As String = TwinCAT.Ads.AdsDatatypeId.ADST_VOID.ToString

        ' strVal is cleared before the isRunning check, so a caller sees "" even when the method
        ' returns 1 without doing anything.
        strVal = ""
        If isRunning = False Then GoTo L0
        Try
            If TwinCATVersion = 3 Then
                ' TwinCAT 3 names starting with "." are qualified with GVLName. If GVLName were
                ' "GVL", ".bStart" would become "GVL.bStart". Other names and TwinCAT 2 names pass
                ' through unchanged.
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If

            Try
                ' Any exception from the symbol lookup is swallowed and leaves d as Nothing, so it
                ' is handled exactly like a symbol that does not exist.
                d = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                d = Nothing
            End Try

            If d Is Nothing Then
                ' silent suppresses only the "Symbol not found" dialog. Type and read errors later
                ' on are still sent to adsErrOut.
                If silent = True Then GoTo L0
                Dim txt As String
                txt = "Symbol not found ! Var:" & SPSVarName
                modMsg.msgboxComm(txt, True)
                GoTo L0
            End If
            ' Builds diagnostic text in the form Datatype/Type/Size/Name, for example
            ' "ADST_INT16/INT/2/MAIN.nCount". It is used only in error output. The inner Try makes
            ' a failing property leave partial text instead of aborting the read.
            Try
                ADSDatatypeName = d.Datatype.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Type.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Size.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Name.ToString
            Catch ex As Exception

            End Try

            ' anz(0) holds the symbol's byte size. It is passed to ReadAny only for strings, where
            ' it gives the length to read.
            anz(0) = d.Size
            typ = getTypeFromADSType(d)
            If typ Is Nothing Then
                adsErrOut("Type not supported! ReadFromPLC strVal", SPSVarName, ADSDatatypeName.ToString, Nothing)
                GoTo L0
            Else
                ' STRING symbols are read with anz, so ReadAny reads d.Size bytes as text. Every
                ' other type is read by its .NET type alone.
                If d.Datatype = AdsDatatypeId.ADST_STRING Then
                    wert = ads.ReadAny(d.IndexGroup, d.IndexOffset, typ, anz)
                Else
                    wert = ads.ReadAny(d.IndexGroup, d.IndexOffset, typ)
                End If
            End If
            ' A late-bound conversion from Object to String. Numeric and Boolean results become
            ' their text form. A conversion failure raises an exception, which the Catch turns
            ' into return code 1.
            strVal = wert
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC bool()", SPSVarName, ADSDatatypeName.ToString, ex)
        End Try
L0:
    End Function

    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef boolVal As Boolean, Optional ByVal silent As Boolean = False) As Long
        ReadFromPLC = 1
        Dim d As TwinCAT.Ads.ITcAdsSymbol
        Dim anz() As Integer = New Integer() {0}
        Dim wert As Object
        Dim typ As System.Type
        Dim ADSDatatypeName As String = TwinCAT.Ads.AdsDatatypeId.ADST_VOID.ToString

        ' boolVal defaults to False, so every failure path returns False together with code 1.
        boolVal = False
        If isRunning = False Then GoTo L0
        Try
            wert = False
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If

            Try
                d = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                d = Nothing
            End Try

            If d Is Nothing Then
                If silent = True Then GoTo L0
                Dim txt As String
                txt = "Symbol not found ! Var:" & SPSVarName
                modMsg.msgboxComm(txt, True)
                GoTo L0
            End If
            Try
                ADSDatatypeName = d.Datatype.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Type.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Size.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Name.ToString
            Catch ex As Exception

            End Try

            anz(0) = d.Size
            typ = getTypeFromADSType(d)
            If typ Is Nothing Then
                ' An unsupported type ends this overload with code 1 and no adsErrOut report,
                ' unlike the String overload.
                GoTo L0
            Else
                wert = ads.ReadAny(d.IndexGroup, d.IndexOffset, typ)
            End If
            ' Converts with VB rules, so a numeric PLC value counts as True when it is nonzero.
            ' For example, 5 gives True.
            boolVal = wert
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC boolVal", SPSVarName, ADSDatatypeName.ToString, ex)
        End Try
L0:
    End Function

    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Short, Optional ByVal silent As Boolean = False) As Long
        ReadFromPLC = 1
        Dim d As TwinCAT.Ads.ITcAdsSymbol
        Dim anz() As Integer = New Integer() {0}
        Dim wert As Object
        Dim typ As System.Type
        Dim ADSDatatypeName As String = TwinCAT.Ads.AdsDatatypeId.ADST_VOID.ToString

        Val = 0
        If isRunning = False Then GoTo L0
        Try
            wert = 0
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If
            Try
                d = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                d = Nothing
            End Try

            If d Is Nothing Then
                If silent = True Then GoTo L0
                Dim txt As String
                txt = "Symbol not found ! Var:" & SPSVarName
                modMsg.msgboxComm(txt, True)
                GoTo L0
            End If
            Try
                ADSDatatypeName = d.Datatype.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Type.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Size.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Name.ToString
            Catch ex As Exception

            End Try

            anz(0) = d.Size
            typ = getTypeFromADSType(d)
            If typ Is Nothing Then
                ' An unsupported type ends this overload silently with code 1.
                GoTo L0

            End If
            wert = ads.ReadAny(d.IndexGroup, d.IndexOffset, typ)
            ' This is a narrowing conversion. A PLC value outside -32768 to 32767, such as a UDINT
            ' holding 40000, throws an OverflowException. The Catch reports it, Val stays 0, and
            ' the method returns 1.
            Val = wert
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC Int16", SPSVarName, ADSDatatypeName.ToString, ex)
        End Try
L0:
    End Function


    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Integer, Optional ByVal silent As Boolean = False) As Long
        ReadFromPLC = 1
        Dim d As TwinCAT.Ads.ITcAdsSymbol
        Dim anz() As Integer = New Integer() {0}
        Dim wert As Object
        Dim typ As System.Type
        Dim ADSDatatypeName As String = TwinCAT.Ads.AdsDatatypeId.ADST_VOID.ToString
        Val = 0
        If isRunning = False Then GoTo L0
        Try
            wert = 0
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If

            Try
                d = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                d = Nothing
            End Try

            If d Is Nothing Then
                If silent = True Then GoTo L0
                Dim txt As String
                txt = "Symbol not found ! Var:" & SPSVarName
                modMsg.msgboxComm(txt, True)
                GoTo L0
            End If
            Try
                ADSDatatypeName = d.Datatype.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Type.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Size.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Name.ToString
            Catch ex As Exception

            End Try

            anz(0) = d.Size
            typ = getTypeFromADSType(d)
            If typ Is Nothing Then
                adsErrOut("Type not implemented ReadFromPLC Int32", SPSVarName, ADSDatatypeName.ToString, Nothing)
                GoTo L0

            End If
            ' STRING symbols are rejected outright rather than having their text parsed as an
            ' integer.
            If d.Datatype <> AdsDatatypeId.ADST_STRING Then
                wert = ads.ReadAny(d.IndexGroup, d.IndexOffset, typ)
            Else
                adsErrOut("Wrong Type ReadFromPLC Int32", SPSVarName, ADSDatatypeName.ToString, Nothing)
                GoTo L0
            End If
            ' A value above 2147483647, possible from a UDINT, overflows here and is reported
            ' through the Catch.
            Val = wert
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC Int32", SPSVarName, ADSDatatypeName.ToString, ex)
        End Try
L0:
    End Function


    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Byte, Optional ByVal silent As Boolean = False) As Long
        ReadFromPLC = 1
        Dim d As TwinCAT.Ads.ITcAdsSymbol
        Dim anz() As Integer = New Integer() {0}
        Dim wert As Object
        Dim typ As System.Type
        Dim ADSDatatypeName As String = TwinCAT.Ads.AdsDatatypeId.ADST_VOID.ToString

        Val = 0
        If isRunning = False Then GoTo L0
        Try
            wert = 0
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If
            Try
                d = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                d = Nothing
            End Try

            If d Is Nothing Then
                If silent = True Then GoTo L0
                Dim txt As String
                txt = "Symbol not found ! Var:" & SPSVarName
                modMsg.msgboxComm(txt, True)
                GoTo L0
            End If
            Try
                ADSDatatypeName = d.Datatype.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Type.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Size.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Name.ToString
            Catch ex As Exception

            End Try

            anz(0) = d.Size
            typ = getTypeFromADSType(d)
            If typ Is Nothing Then
                adsErrOut("Type not implemented ReadFromPLC Byte", SPSVarName, ADSDatatypeName.ToString, Nothing)
                GoTo L0

            End If

            wert = ads.ReadAny(d.IndexGroup, d.IndexOffset, typ)
            ' Only values from 0 to 255 fit. An INT holding -1 throws on this assignment and
            ' returns 1.
            Val = wert
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC Byte", SPSVarName, ADSDatatypeName.ToString, ex)
        End Try
L0:
    End Function

    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Single, Optional ByVal silent As Boolean = False) As Long
        ReadFromPLC = 1
        Dim d As TwinCAT.Ads.ITcAdsSymbol
        Dim anz() As Integer = New Integer() {0}
        Dim wert As Object
        Dim typ As System.Type
        Dim ADSDatatypeName As String = TwinCAT.Ads.AdsDatatypeId.ADST_VOID.ToString

        Val = 0
        If isRunning = False Then GoTo L0
        Try
            wert = 0
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If
            Try
                d = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                d = Nothing
            End Try

            If d Is Nothing Then
                If silent = True Then GoTo L0
                Dim txt As String
                txt = "Symbol not found ! Var:" & SPSVarName
                modMsg.msgboxComm(txt, True)
                GoTo L0
            End If
            Try
                ADSDatatypeName = d.Datatype.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Type.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Size.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Name.ToString
            Catch ex As Exception

            End Try

            anz(0) = d.Size
            typ = getTypeFromADSType(d)
            If typ Is Nothing Then
                adsErrOut("Type not implemented ReadFromPLC Single", SPSVarName, ADSDatatypeName.ToString, Nothing)
                GoTo L0

            End If

            wert = ads.ReadAny(d.IndexGroup, d.IndexOffset, typ)
            ' A Double read from an LREAL is narrowed to Single precision here.
            Val = wert
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC Single", SPSVarName, ADSDatatypeName.ToString, ex)
        End Try
L0:
    End Function


    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Double, Optional ByVal silent As Boolean = False) As Long
        ReadFromPLC = 1
        Dim d As TwinCAT.Ads.ITcAdsSymbol
        Dim anz() As Integer = New Integer() {0}
        Dim wert As Object
        Dim typ As System.Type
        Dim ADSDatatypeName As String = TwinCAT.Ads.AdsDatatypeId.ADST_VOID.ToString

        Val = 0
        If isRunning = False Then GoTo L0
        Try
            wert = 0
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If
            Try
                d = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                d = Nothing
            End Try

            If d Is Nothing Then
                If silent = True Then GoTo L0
                Dim txt As String
                txt = "Symbol not found ! Var:" & SPSVarName
                modMsg.msgboxComm(txt, True)
                GoTo L0
            End If
            Try
                ADSDatatypeName = d.Datatype.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Type.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Size.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Name.ToString
            Catch ex As Exception

            End Try

            anz(0) = d.Size
            typ = getTypeFromADSType(d)
            If typ Is Nothing Then
                adsErrOut("Type not implemented ReadFromPLC Double", SPSVarName, ADSDatatypeName.ToString, Nothing)
                GoTo L0

            End If

            wert = ads.ReadAny(d.IndexGroup, d.IndexOffset, typ)
            ' Integer and Single results widen to Double without loss.
            Val = wert
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC Single", SPSVarName, ADSDatatypeName.ToString, ex)
        End Try
L0:
    End Function


    ''' <summary>
    ''' Reads a whole PLC array of fixed-length strings into strVal in one transfer. It accepts only
    ''' BIGTYPE symbols whose type text has the form "ARRAY [lo..hi] OF STRING(n)".
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef strVal() As String, Optional ByVal silent As Boolean = False) As Long
        ReadFromPLC = 1
        Dim d As TwinCAT.Ads.ITcAdsSymbol
        Dim anz() As Integer = New Integer() {0}
        Dim typ As System.Type
        Dim ds As TwinCAT.Ads.AdsStream
        Dim dr As TwinCAT.Ads.AdsBinaryReader
        Dim s As String
        Dim c As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim ADSDatatypeName As String = TwinCAT.Ads.AdsDatatypeId.ADST_VOID.ToString


        ' strVal is not cleared here. On any failure before the ReDim, the caller's array is left
        ' as it was.
        If isRunning = False Then GoTo L0
        Try
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If
            Try
                d = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                d = Nothing
            End Try

            If d Is Nothing Then
                If silent = True Then GoTo L0
                Dim txt As String
                txt = "Symbol not found ! Var:" & SPSVarName
                modMsg.msgboxComm(txt, True)
                GoTo L0
            End If
            Try
                ADSDatatypeName = d.Datatype.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Type.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Size.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Name.ToString
            Catch ex As Exception

            End Try
            anz(0) = d.Size
            typ = getTypeFromADSType(d)

            ' Only BIGTYPE symbols are parsed. Every other datatype skips this block and is
            ' reported as "no String".
            If d.Datatype = AdsDatatypeId.ADST_BIGTYPE Then
                anz(0) = 80
                ' The whole symbol is read as raw bytes into an AdsStream sized to d.Size, and the
                ' strings are then cut from that stream locally.
                ds = New AdsStream(d.Size)
                dr = New AdsBinaryReader(ds)
                ads.Read(d.IndexGroup, d.IndexOffset, ds, 0, d.Size)
                s = d.Type.ToString
                If s.StartsWith("ARRAY") Then
                    ' Parses the type text with 1-based InStr positions fed to 0-based Substring.
                    ' For "ARRAY [0..9] OF STRING(20)", Substring(i) starts just after "[" and Val
                    ' gives 0. Substring(j + 1) starts after the two dots and gives 9.
                    i = InStr(s, "[")
                    If i > 0 Then
                        i = Val(s.Substring(i))
                        j = InStr(s, "..")
                        If j > 0 Then
                            j = Val(s.Substring(j + 1))
                            k = InStr(s, "STRING(")
                            If k > 0 Then
                                ' k + 6 moves past the seven characters of "STRING(", so Val reads
                                ' the declared length. In the example that is 20.
                                k = Val(s.Substring(k + 6))
                                If k > 0 Then
                                    ' The element width is the declared length plus one byte, so
                                    ' STRING(20) takes 21 bytes per element.
                                    k += 1
                                    ' An upper bound of 0 (a one-element [0..0] array) stops the
                                    ' parse here, and the method returns code 1.
                                    If j > 0 Then
                                        c = j - i
                                        ' The element count is the byte size divided by the
                                        ' element width, for example 210 / 21 = 10, which gives
                                        ' strVal indices 0 to 9.
                                        c = d.Size / k
                                        ReDim strVal(c - 1)
                                        For Anzi As Integer = 0 To c - 1
                                            ' Each ReadPlcString(k) consumes exactly k bytes, so
                                            ' the reader steps through the elements in order.
                                            s = dr.ReadPlcString(k)
                                            strVal(Anzi) = s
                                        Next
                                        ReadFromPLC = 0
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
                ' If any parse step failed to match, the code is still 1 and the type text is
                ' reported.
                If ReadFromPLC <> 0 Then
                    adsErrOut("Wrong Type ReadFromPLC String()", SPSVarName, ADSDatatypeName.ToString, Nothing)
                End If
                GoTo L0
            End If
            ' Reached only for symbols that are not BIGTYPE.
            adsErrOut("Wrong Type ReadFromPLC String() (no String)", SPSVarName, ADSDatatypeName.ToString, Nothing)
        Catch ex As Exception
            adsErrOut("Wrong Type ReadFromPLC String()", SPSVarName, ADSDatatypeName.ToString, ex)
        End Try
L0:
    End Function

    ''' <summary>
    ''' Reads the single string element at index offset from a BIGTYPE array whose elements take 81
    ''' bytes each.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByVal offset As Long, ByRef strVal As String, Optional ByVal silent As Boolean = False) As Long
        ReadFromPLC = 1
        Dim d As TwinCAT.Ads.ITcAdsSymbol
        Dim anz() As Integer = New Integer() {0}
        Dim wert As Object
        Dim typ As System.Type
        Dim ADSDatatypeName As String = TwinCAT.Ads.AdsDatatypeId.ADST_VOID.ToString

        strVal = ""
        If isRunning = False Then GoTo L0
        Try
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If
            Try
                d = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                d = Nothing
            End Try

            If d Is Nothing Then
                If silent = True Then GoTo L0
                Dim txt As String
                txt = "Symbol not found ! Var:" & SPSVarName
                modMsg.msgboxComm(txt, True)
                GoTo L0
            End If
            Try
                ADSDatatypeName = d.Datatype.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Type.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Size.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Name.ToString
            Catch ex As Exception

            End Try

            anz(0) = d.Size
            ' Symbols that are not BIGTYPE fall through and return 1 without an error report.
            If d.Datatype = AdsDatatypeId.ADST_BIGTYPE Then
                anz(0) = 81
                ' The symbol size must be an exact multiple of 81. With a size of 810 and offset
                ' 3, the read starts at IndexOffset + 243 and takes 81 bytes. offset is not
                ' compared with the element count, so callers must keep it between 0 and d.Size /
                ' 81 - 1.
                If d.Size Mod 81 = 0 Then
                    typ = System.Type.GetType("System.String")
                    wert = ads.ReadAny(d.IndexGroup, d.IndexOffset + (offset * 81), typ, anz)
                    strVal = wert
                    ReadFromPLC = 0
                    GoTo L0
                End If
                adsErrOut("Wrong Type ReadFromPLC StrVal Typsize <> 80", SPSVarName, ADSDatatypeName.ToString, Nothing)
            End If

        Catch ex As Exception
            adsErrOut("ReadFromPLC StrVal", SPSVarName, ADSDatatypeName.ToString, ex)
        End Try
L0:
    End Function

    ''' <summary>
    ''' Reads any supported symbol into an Object whose type is chosen by getAnyTypeFromADSType. Val
    ''' is Nothing on every failure path.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Object, Optional ByVal silent As Boolean = False) As Long
        ReadFromPLC = 1
        Dim d As TwinCAT.Ads.ITcAdsSymbol
        Dim anz() As Integer = New Integer() {0}
        Dim wert As Object
        Dim typ As System.Type
        Dim retback As Boolean
        Dim ADSDatatypeName As String = TwinCAT.Ads.AdsDatatypeId.ADST_VOID.ToString

        Val = Nothing
        If isRunning = False Then GoTo L0
        Try
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If
            Try
                d = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                d = Nothing
            End Try
            If d Is Nothing Then
                If silent = True Then GoTo L0
                Dim txt As String
                txt = "Symbol not found ! Var:" & SPSVarName
                modMsg.msgboxComm(txt, True)
                GoTo L0
            End If
            Try
                ADSDatatypeName = d.Datatype.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Type.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Size.ToString
                ADSDatatypeName = ADSDatatypeName & "/" & d.Name.ToString
            Catch ex As Exception

            End Try
            anz(0) = d.Size
            ' getAnyTypeFromADSType returns the target type and may set retback. A result of
            ' Nothing means the datatype is not supported.
            typ = getAnyTypeFromADSType(d, retback)
            If typ Is Nothing Then
                Val = Nothing
                adsErrOut("Type not supported! ReadFromPLC strVal", SPSVarName, ADSDatatypeName.ToString, Nothing)
                GoTo L0
            End If

            ' When retback is True, the byte size in anz is passed as the ReadAny argument, as
            ' with string reads.
            If retback = True Then
                wert = ads.ReadAny(d.IndexGroup, d.IndexOffset, typ, anz)
            Else
                wert = ads.ReadAny(d.IndexGroup, d.IndexOffset, typ)
            End If
            Val = wert
            ' A read that yields Nothing keeps code 1, so callers can rely on a non-Nothing Val
            ' whenever the code is 0.
            If Val Is Nothing Then GoTo L0
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC bool()", SPSVarName, ADSDatatypeName.ToString, ex)
            ' Val is reset because the failure may have happened after a partial assignment.
            Val = Nothing
        End Try
L0:
    End Function

    ''' <summary>
    ''' Registers a binding between PLC variable varName and property propName of ctrl, to be
    ''' updated by name through the doUpdate callback. It returns connectVar's result, or 1 on
    ''' failure.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal ctrl As System.Windows.Forms.Control, ByVal propName As String, ByVal resName As String, Optional ByVal refresh As Integer = 0) As Long
        Dim cD As New clsAdsConnData
        Dim ADSDatatypeName As String = TwinCAT.Ads.AdsDatatypeId.ADST_VOID.ToString

        addConnect = 1
        ' While office is True no binding is registered, and the method returns 1.
        If office = True Then GoTo L0
        Try
            If TwinCATVersion = 3 Then
                ' This uses the same GVLName qualification as the reads, so a binding and a direct
                ' read with the same short name address the same variable.
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If
            cD.varName = varName
            cD.connectID = connectId
            cD.ctrl = ctrl
            cD.propName = propName

            cD.connectType = clsAdsConnData.enumAdsConnectType.CallByName
            cD.refresh = refresh
            cD.resourceName = resName
            ' The key combines the resource name and the connect id. For example, resName
            ' "frmMain" with connectId "speed" gives "frmMain#speed", so the same pair always
            ' yields the same key.
            cD.key = resName & "#" & connectId
            ' doUpdate is the callback invoked for this binding.
            cD.callBackInvoke = AddressOf doUpdate
            ' Any exception thrown while building or registering the binding leaves the return
            ' code at 1 and is reported with the variable, resource, property and id.
            addConnect = connectVar(cD, False, False)
        Catch ex As Exception
            adsErrOut("Connect " & varName & "  Res:" & resName & "  Prop:" & propName & "  ConnectId:" & connectId, "", ADSDatatypeName.ToString, ex)
        End Try
L0:

    End Function

    ''' <summary>
    ''' Does the same as the single-control addConnect, but also stores a second control in ctrl2 on
    ''' the same binding.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal ctrl1 As System.Windows.Forms.Control, ByVal ctrl2 As System.Windows.Forms.Control, ByVal propName As String, ByVal resName As String, Optional ByVal refresh As Integer = 0) As Long
        Dim cD As New clsAdsConnData
        Dim ADSDatatypeName As String = TwinCAT.Ads.AdsDatatypeId.ADST_VOID.ToString

        addConnect = 1
        If office = True Then GoTo L0
        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If
            cD.varName = varName
            cD.connectID = connectId
            cD.ctrl = ctrl1
            cD.ctrl2 = ctrl2
            cD.propName = propName

            cD.connectType = clsAdsConnData.enumAdsConnectType.CallByName
            cD.refresh = refresh
            cD.resourceName = resName
            ' Uses the same key format as the single-control overload, so both overloads give the
            ' same key for the same resName and connectId.
            cD.key = resName & "#" & connectId
            cD.callBackInvoke = AddressOf doUpdate
            ' The result comes from connectVar, with the same two False flags as the
            ' single-control overload.
            addConnect = connectVar(cD, False, False)
        Catch ex As Exception
            adsErrOut("Connect " & varName & "  Res:" & resName & "  Prop:" & propName & "  ConnectId:" & connectId, "", ADSDatatypeName.ToString, ex)
        End Try
L0:

    End Function


#End Region


End Class
