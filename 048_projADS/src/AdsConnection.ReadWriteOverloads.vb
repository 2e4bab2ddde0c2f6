' Reads single PLC variables over ADS by symbol name into typed ByRef targets, and registers
' variables to be bound to Windows Forms controls. Every ReadFromPLC overload follows the same
' path: return 1 unless isRunning, prefix TwinCAT 3 names that start with "." with GVLName, look
' the symbol up with ReadSymbolInfo, build a diagnostic text, map the symbol to a .NET type, read
' it with the AdsClient, and set the return to 0 only after the value is stored. Failures go to
' msgboxComm when the symbol is missing, or to adsErrOut otherwise. addConnect does not read
' anything itself; it fills a clsAdsConnData and hands it to connectVar.
Imports TwinCAT.Ads

Partial Public Class AdsConnection

    ''' <summary>
    ''' Reads a symbol as a string. Returns 0 on success and 1 otherwise. strVal is cleared first,
    ''' so it is "" on every failure. The scalar overloads below
    ''' follow the same pattern with their own reset value.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef strVal As String, Optional ByVal silent As Boolean = False) As Long
        Dim s As ITcAdsSymbol
        Dim sz(0) As Integer
        Dim sret As String = "ADST_VOID"
        Dim obj As Object
        Dim typ As Type
        ReadFromPLC = 1
        strVal = ""
        ' When the connection is not running the call returns 1 with no message of any kind,
        ' whatever silent says.
        If isRunning = False Then Exit Function

        Try
            ' Only TwinCAT 3 gets the prefix, and only for a leading dot: if GVLName were "GVL",
            ' ".bStart" would become "GVL.bStart", while "MAIN.bStart" stays unchanged.
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If

            ' Any exception from the lookup is turned into Nothing, so a bad name and a lookup
            ' error both take the "Symbol not found" path below.
            Try
                s = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch e2 As Exception
                s = Nothing
            End Try
            If s Is Nothing Then
                ' silent only hides the missing-symbol box; type and read errors further down are
                ' still reported through adsErrOut.
                If silent Then Exit Function
                Dim text As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(text, True)
                Exit Function
            Else
                ' Builds a "Datatype/Type/Size/Name" text for error reports, for example
                ' "ADST_INT16/INT/2/MAIN.nCount". Its own Try keeps whatever parts were built; if
                ' the first property fails, the text stays "ADST_VOID".
                Try
                    sret = s.Datatype.ToString
                    sret = sret & "/" & s.Type.ToString
                    sret = sret & "/" & s.Size.ToString
                    sret = sret & "/" & s.Name.ToString
                Catch ex As Exception
                End Try
                ' The one-element array carries the symbol's byte size, which is the form ReadAny
                ' takes for its extra arguments.
                sz(0) = s.Size
                typ = getTypeFromADSType(s)
                ' Unlike several of the scalar overloads, an unsupported type is reported here
                ' instead of exiting quietly.
                If typ Is Nothing Then
                    adsErrOut("Type not supported! ReadFromPLC strVal", SPSVarName, sret.ToString, Nothing)
                    Exit Function
                Else
                    ' For a string the library needs the length in sz to know how many bytes to
                    ' read; other types are read by type alone.
                    If s.Datatype = AdsDatatypeId.ADST_STRING Then
                        obj = AdsClient.ReadAny(s.IndexGroup, s.IndexOffset, typ, sz) 'das hier nicht wegoptimieren. sz wird benötigt
                    Else
                        obj = AdsClient.ReadAny(s.IndexGroup, s.IndexOffset, typ)
                    End If
                    ' The Object is converted to String at run time; if that conversion throws,
                    ' the outer Catch reports it and the result stays 1 with strVal "".
                    strVal = obj
                    ReadFromPLC = 0
                End If
            End If
        Catch ex As Exception
            ' Any read or conversion exception ends here; the return value is still 1 because it
            ' is set to 0 only after the value is stored.
            adsErrOut("ReadFromPLC bool()", SPSVarName, sret.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Boolean overload: boolVal is reset to False first and is only changed by a read that
    ''' succeeds.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef boolVal As Boolean, Optional ByVal silent As Boolean = False) As Long
        Dim s As ITcAdsSymbol
        Dim sz(0) As Integer
        Dim sret As String = "ADST_VOID"
        Dim obj As Object
        Dim typ As Type
        ReadFromPLC = 1
        boolVal = False
        If isRunning = False Then Exit Function

        Try
            obj = False
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If

            Try
                s = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch e2 As Exception
                s = Nothing
            End Try
            If s Is Nothing Then
                If silent Then Exit Function
                Dim text As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(text, True)
                Exit Function
            Else
                Try
                    sret = s.Datatype.ToString
                    sret = sret & "/" & s.Type.ToString
                    sret = sret & "/" & s.Size.ToString
                    sret = sret & "/" & s.Name.ToString
                Catch ex As Exception
                End Try
                sz(0) = s.Size
                typ = getTypeFromADSType(s)
                ' An unsupported type makes this overload return 1 without any message.
                If typ Is Nothing Then Exit Function

                obj = AdsClient.ReadAny(s.IndexGroup, s.IndexOffset, typ)
                ' The read Object is converted to Boolean at run time; a failing conversion lands
                ' in the Catch below.
                boolVal = obj
                ReadFromPLC = 0
            End If
        Catch ex As Exception
            adsErrOut("ReadFromPLC boolVal", SPSVarName, sret.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Int16 overload: same flow, with Val reset to 0.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Short, Optional ByVal silent As Boolean = False) As Long
        Dim s As ITcAdsSymbol
        Dim sz(0) As Integer
        Dim sret As String = "ADST_VOID"
        Dim obj As Object
        Dim typ As Type
        ReadFromPLC = 1
        Val = 0
        If isRunning = False Then Exit Function

        Try
            obj = 0
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If

            Try
                s = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch e2 As Exception
                s = Nothing
            End Try
            If s Is Nothing Then
                If silent Then Exit Function
                Dim text As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(text, True)
                Exit Function
            Else
                Try
                    sret = s.Datatype.ToString
                    sret = sret & "/" & s.Type.ToString
                    sret = sret & "/" & s.Size.ToString
                    sret = sret & "/" & s.Name.ToString
                Catch ex As Exception
                End Try
                sz(0) = s.Size
                typ = getTypeFromADSType(s)
                ' As in the Boolean overload, an unmapped type exits with 1 and no report.
                If typ Is Nothing Then Exit Function

                obj = AdsClient.ReadAny(s.IndexGroup, s.IndexOffset, typ)
                ' The conversion to Short is done at run time, so a value that does not fit throws
                ' and is reported by the Catch, leaving Val at 0.
                Val = obj
                ReadFromPLC = 0
            End If
        Catch ex As Exception
            adsErrOut("ReadFromPLC Int16", SPSVarName, sret.ToString, ex)
        End Try
    End Function


    ''' <summary>
    ''' Int32 overload: it reports unmapped types and refuses string symbols outright before
    ''' reading.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Integer, Optional ByVal silent As Boolean = False) As Long
        Dim s As ITcAdsSymbol
        Dim sz(0) As Integer
        Dim sret As String = "ADST_VOID"
        Dim obj As Object
        Dim typ As Type
        ReadFromPLC = 1
        Val = 0
        If isRunning = False Then Exit Function

        Try
            obj = 0
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If

            Try
                s = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch e2 As Exception
                s = Nothing
            End Try
            If s Is Nothing Then
                If silent Then Exit Function
                Dim text As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(text, True)
                Exit Function
            Else
                Try
                    sret = s.Datatype.ToString
                    sret = sret & "/" & s.Type.ToString
                    sret = sret & "/" & s.Size.ToString
                    sret = sret & "/" & s.Name.ToString
                Catch ex As Exception
                End Try
                sz(0) = s.Size
                typ = getTypeFromADSType(s)
                If typ Is Nothing Then
                    adsErrOut("Type not implemented ReadFromPLC Int32", SPSVarName, sret.ToString, Nothing)
                    Exit Function
                Else
                    ' A string symbol is rejected even when a type was found for it, so a STRING
                    ' variable never reaches the Integer conversion.
                    If s.Datatype = AdsDatatypeId.ADST_STRING Then
                        adsErrOut("Wrong Type ReadFromPLC Int32", SPSVarName, sret.ToString, Nothing)
                        Exit Function
                    Else
                        obj = AdsClient.ReadAny(s.IndexGroup, s.IndexOffset, typ)
                    End If
                    Val = obj
                    ReadFromPLC = 0
                End If
            End If
        Catch ex As Exception
            adsErrOut("ReadFromPLC Int32", SPSVarName, sret.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Byte overload: an unmapped type is reported, and values outside 0..255 fail at the
    ''' conversion and are caught.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Byte, Optional ByVal silent As Boolean = False) As Long
        Dim s As ITcAdsSymbol
        Dim sz(0) As Integer
        Dim sret As String = "ADST_VOID"
        Dim obj As Object
        Dim typ As Type
        ReadFromPLC = 1
        Val = 0
        If isRunning = False Then Exit Function

        Try
            obj = 0
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If

            Try
                s = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch e2 As Exception
                s = Nothing
            End Try
            If s Is Nothing Then
                If silent Then Exit Function
                Dim text As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(text, True)
                Exit Function
            Else
                Try
                    sret = s.Datatype.ToString
                    sret = sret & "/" & s.Type.ToString
                    sret = sret & "/" & s.Size.ToString
                    sret = sret & "/" & s.Name.ToString
                Catch ex As Exception
                End Try
                sz(0) = s.Size
                typ = getTypeFromADSType(s)
                If typ Is Nothing Then
                    adsErrOut("Type not implemented ReadFromPLC Byte", SPSVarName, sret.ToString, Nothing)
                    Exit Function
                End If
                obj = AdsClient.ReadAny(s.IndexGroup, s.IndexOffset, typ)
                Val = obj
                ReadFromPLC = 0
            End If
        Catch ex As Exception
            adsErrOut("ReadFromPLC Byte", SPSVarName, sret.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Single overload: the read value is converted with an explicit CSng.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Single, Optional ByVal silent As Boolean = False) As Long
        Dim s As ITcAdsSymbol
        Dim sz(0) As Integer
        Dim sret As String = "ADST_VOID"
        Dim obj As Object
        Dim typ As Type
        ReadFromPLC = 1
        Val = 0
        If isRunning = False Then Exit Function

        Try
            obj = 0
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If

            Try
                s = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch e2 As Exception
                s = Nothing
            End Try
            If s Is Nothing Then
                If silent Then Exit Function
                Dim text As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(text, True)
                Exit Function
            Else
                Try
                    sret = s.Datatype.ToString
                    sret = sret & "/" & s.Type.ToString
                    sret = sret & "/" & s.Size.ToString
                    sret = sret & "/" & s.Name.ToString
                Catch ex As Exception
                End Try
                sz(0) = s.Size
                typ = getTypeFromADSType(s)
                If typ Is Nothing Then
                    adsErrOut("Type not implemented ReadFromPLC Single", SPSVarName, sret.ToString, Nothing)
                    Exit Function
                Else
                    obj = AdsClient.ReadAny(s.IndexGroup, s.IndexOffset, typ)
                    ' CSng accepts any numeric read result, so a REAL or an integer symbol both
                    ' end up as Single.
                    Val = CSng(obj)
                    ReadFromPLC = 0
                End If
            End If
        Catch ex As Exception
            adsErrOut("ReadFromPLC Single", SPSVarName, sret.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Double overload: Val is reset to 0.0 and is only changed by a read that succeeds.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Double, Optional ByVal silent As Boolean = False) As Long
        Dim s As ITcAdsSymbol
        Dim sz(0) As Integer
        Dim sret As String = "ADST_VOID"
        Dim obj As Object
        Dim typ As Type
        ReadFromPLC = 1
        Val = 0.0
        If isRunning = False Then Exit Function

        Try
            obj = 0
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If

            Try
                s = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch e2 As Exception
                s = Nothing
            End Try
            If s Is Nothing Then
                If silent Then Exit Function
                Dim text As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(text, True)
                Exit Function
            Else
                Try
                    sret = s.Datatype.ToString
                    sret = sret & "/" & s.Type.ToString
                    sret = sret & "/" & s.Size.ToString
                    sret = sret & "/" & s.Name.ToString
                Catch ex As Exception
                End Try
                sz(0) = s.Size
                typ = getTypeFromADSType(s)
                If typ Is Nothing Then
                    adsErrOut("Type not implemented ReadFromPLC Double", SPSVarName, sret.ToString, Nothing)
                    Exit Function
                End If
                obj = AdsClient.ReadAny(s.IndexGroup, s.IndexOffset, typ)
                Val = obj
                ReadFromPLC = 0
            End If
        Catch ex As Exception
            adsErrOut("ReadFromPLC Single", SPSVarName, sret.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads a PLC array of fixed-length strings into strVal. Unlike the other overloads, strVal is
    ''' not cleared first, so on failure the caller's array is left as it was.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef strVal() As String, Optional ByVal silent As Boolean = False) As Long
        Dim s As ITcAdsSymbol
        Dim sz(0) As Integer
        Dim typ As Type
        Dim sret As String = "ADST_VOID"
        ReadFromPLC = 1

        If isRunning = False Then Exit Function

        Try
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If

            Try
                s = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                s = Nothing
            End Try
            If s Is Nothing Then
                If silent Then Exit Function
                Dim text As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(text, True)
                Exit Function
            Else
                Try
                    sret = s.Datatype.ToString
                    sret = sret & "/" & s.Type.ToString
                    sret = sret & "/" & s.Size.ToString
                    sret = sret & "/" & s.Name.ToString
                Catch ex As Exception
                End Try
                sz(0) = s.Size
                typ = getTypeFromADSType(s)
                ' Only an ADST_BIGTYPE symbol is treated as a string array; every other data type
                ' is reported as not being a string.
                If s.Datatype = AdsDatatypeId.ADST_BIGTYPE Then
                    'Special Char-Array
                    'http://www.beckhoff.com/english/high-performance-control/pc-based-control.htm?id=136136147771
                    sz(0) = 80 'nur 80 Zeichen pro String
                    Dim stream As AdsStream
                    Dim binreader As AdsBinaryReader
                    ' The stream is sized to the whole symbol, so one Read request fetches every
                    ' element before they are split up.
                    stream = New AdsStream(s.Size)
                    binreader = New AdsBinaryReader(stream)
                    AdsClient.Read(s.IndexGroup, s.IndexOffset, stream, 0, s.Size)
                    Dim pos1 As Integer
                    Dim pos2 As Integer
                    Dim Dim1 As Integer
                    Dim Dim2 As Integer
                    Dim strLen As Integer
                    Dim strArrSz As Integer
                    Dim str1 As String
                    str1 = s.Type.ToString
                    ' The element count and length come from parsing the type text; a type text
                    ' that does not start with "ARRAY" leaves the return at 1.
                    If str1.StartsWith("ARRAY") Then
                        'ARRAY [0..27] OF STRING(79)
                        pos1 = InStr(str1, "[", CompareMethod.Binary)
                        If pos1 > 0 Then
                            Dim1 = Val(str1.Substring(pos1))
                            ' InStr finds ".." at 1-based position 9, so Substring(10) starts at
                            ' "27]" and Val reads 27.
                            pos2 = InStr(str1, "..", CompareMethod.Binary)
                            If pos2 > 0 Then
                                Dim2 = Val(str1.Substring(pos2 + 1))
                                ' "STRING(" starts at 1-based position 18, so Substring(24) starts
                                ' at "79)" and Val reads 79.
                                strLen = InStr(str1, "STRING(", CompareMethod.Binary)
                                If strLen > 0 Then
                                    strLen = Val(str1.Substring(strLen + 6))
                                    If strLen > 0 Then
                                        ' One byte is added for the string terminator, giving 80
                                        ' bytes per element for STRING(79).
                                        strLen = strLen + 1
                                        ' Only ranges whose upper bound is above zero are read; an
                                        ' array declared [0..0] leaves the return at 1.
                                        If Dim2 > 0 Then
                                            strArrSz = Dim2 - Dim1
                                            ' The element count is taken from the byte size: 28
                                            ' elements of 80 bytes make a size of 2240, and 2240 /
                                            ' 80 gives 28.
                                            strArrSz = CInt(s.Size / strLen)
                                            ' strVal is rebuilt with exactly that many slots,
                                            ' indexed from 0 whatever the PLC's lower bound is.
                                            ReDim strVal(strArrSz - 1)
                                            For i As Integer = 0 To strArrSz - 1
                                                ' Each call reads one fixed 80-byte slot from the
                                                ' stream in order, so element i starts at byte i *
                                                ' 80.
                                                str1 = binreader.ReadPlcString(strLen)
                                                strVal(i) = str1
                                            Next
                                            ReadFromPLC = 0
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        'we are quite lazy and dont scan for all variations :-)
                    End If
                    ' Any parse step that failed leaves the return at 1, which is reported here as
                    ' a wrong type.
                    If ReadFromPLC <> 0 Then
                        adsErrOut("Wrong Type ReadFromPLC String()", SPSVarName, sret.ToString, Nothing)
                    End If
                Else
                    adsErrOut("Wrong Type ReadFromPLC String() (no String)", SPSVarName, sret.ToString, Nothing)
                End If
            End If
        Catch ex As Exception
            adsErrOut("Wrong Type ReadFromPLC String()", SPSVarName, sret.ToString, ex)
        End Try
    End Function


    ''' <summary>
    ''' Reads one element of an array of 81-byte strings, chosen by offset. It handles only
    ''' ADST_BIGTYPE symbols whose size is a multiple of 81; any other data type returns 1 with no
    ''' message.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, offset As Long, ByRef strVal As String, Optional ByVal silent As Boolean = False) As Long
        Dim s As ITcAdsSymbol
        Dim sz(0) As Integer
        Dim sret As String = "ADST_VOID"
        Dim obj As Object
        Dim typ As Type
        ReadFromPLC = 1
        strVal = ""
        If isRunning = False Then Exit Function
        Try
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If
            Try
                s = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch e2 As Exception
                s = Nothing
            End Try
            If s Is Nothing Then
                If silent Then Exit Function
                Dim text As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(text, True)
                Exit Function
            Else
                Try
                    sret = s.Datatype.ToString
                    sret = sret & "/" & s.Type.ToString
                    sret = sret & "/" & s.Size.ToString
                    sret = sret & "/" & s.Name.ToString
                Catch ex As Exception
                End Try
                sz(0) = s.Size
                If s.Datatype = AdsDatatypeId.ADST_BIGTYPE Then
                    ' 81 bytes per element matches STRING(80) plus its terminator, and it is also
                    ' the length passed to ReadAny.
                    sz(0) = 81
                    'also check if (value mod 81)=0
                    If (s.Size Mod 81) = 0 Then
                        typ = Type.GetType("System.String")
                        ' The element's address is the symbol's offset plus offset * 81, so offset
                        ' 3 starts at byte 243. offset is not checked against the array size.
                        obj = AdsClient.ReadAny(s.IndexGroup, s.IndexOffset + (offset * 81), typ, sz)
                        strVal = obj
                        ReadFromPLC = 0
                    Else
                        ' A size that is not a multiple of 81 cannot be split into elements of
                        ' this layout, so it is reported and nothing is read.
                        adsErrOut("Wrong Type ReadFromPLC StrVal Typsize <> 80", SPSVarName, sret.ToString, Nothing)
                    End If
                End If
            End If
        Catch ex As Exception
            adsErrOut("ReadFromPLC StrVal", SPSVarName, sret.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads a symbol into an Object whose type comes from getAnyTypeFromADSType. The type helper's
    ''' isPrimitive flag decides how the read is done.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Object, Optional ByVal silent As Boolean = False) As Long
        Dim s As ITcAdsSymbol

        Dim sz(0) As Integer
        Dim isPrimitive As Boolean = False
        Dim sret As String = "ADST_VOID"
        Dim obj As Object
        Dim typ As Type
        ReadFromPLC = 1
        Val = Nothing
        If isRunning = False Then Exit Function

        Try
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If

            Try
                s = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch e2 As Exception
                s = Nothing
            End Try
            If s Is Nothing Then
                If silent Then Exit Function
                Dim text As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(text, True)
                Exit Function
            Else
                Try
                    sret = s.Datatype.ToString
                    sret = sret & "/" & s.Type.ToString
                    sret = sret & "/" & s.Size.ToString
                    sret = sret & "/" & s.Name.ToString
                Catch ex As Exception
                End Try
                sz(0) = s.Size
                ' isPrimitive is passed ByRef and is read again below to choose which ReadAny call
                ' to use.
                typ = getAnyTypeFromADSType(s, isPrimitive)
                If typ Is Nothing Then
                    Val = Nothing
                    adsErrOut("Type not supported! ReadFromPLC strVal", SPSVarName, sret.ToString, Nothing)
                    Exit Function
                Else
                    ' When isPrimitive is set, the size in sz goes along with the type; otherwise
                    ' ReadAny works from the type alone.
                    If isPrimitive Then
                        obj = AdsClient.ReadAny(s.IndexGroup, s.IndexOffset, typ, sz) 'das hier nicht wegoptimieren. sz wird benötigt
                    Else
                        obj = AdsClient.ReadAny(s.IndexGroup, s.IndexOffset, typ)
                    End If
                    Val = obj
                    ' Success here also needs a non-Nothing result, so a read that yields Nothing
                    ' still returns 1.
                    If Val IsNot Nothing Then ReadFromPLC = 0
                End If
            End If
        Catch ex As Exception
            adsErrOut("ReadFromPLC bool()", SPSVarName, sret.ToString, ex)
            ' Val is cleared again so that a read that failed halfway never hands a partial value
            ' back.
            Val = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Registers a PLC variable to be pushed into a property of ctrl through doUpdate. It returns
    ''' connectVar's result, or 1 when office is set or an exception occurs.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, connectId As String, ctrl As System.Windows.Forms.Control, ByVal propName As String, resName As String, Optional refresh As Integer = 0) As Long
        Dim cd As New clsAdsConnData
        Dim sret As String = "ADST_VOID"
        addConnect = 1
        ' With office set, nothing is registered and the result is 1 with no message.
        If office Then Exit Function
        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then
                    varName = GVLName & varName
                End If
            End If
            ' The connection is marked CallByName, so updates go through the property name given
            ' in propName.
            cd.varName = varName : cd.connectID = connectId : cd.ctrl = ctrl : cd.propName = propName : cd.connectType = clsAdsConnData.enumAdsConnectType.CallByName
            cd.refresh = refresh
            cd.resourceName = resName
            ' The key joins the resource and the connect id with "#", so resName "Main" and
            ' connectId "17" give "Main#17".
            cd.key = resName & "#" & connectId
            ' Each update is passed to doUpdate through this delegate.
            cd.callBackInvoke = New CallbackInvoke(AddressOf doUpdate) ' übergabe einer funktionsadresse -->delegate
            ' Both False flags are passed through to connectVar unchanged, and its return value
            ' becomes this method's result.
            addConnect = connectVar(cd, False, False)
        Catch ex As Exception
            ' Errors are reported with the variable name after any GVLName prefix, together with
            ' the resource, property and connect id.
            adsErrOut("Connect " & varName & "  Res:" & resName & "  Prop:" & propName & "  ConnectId:" & connectId, "", sret.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Same as the single-control overload, but stores a second control in ctrl2 next to the first.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, connectId As String, ctrl1 As System.Windows.Forms.Control, ctrl2 As System.Windows.Forms.Control, ByVal propName As String, resName As String, Optional refresh As Integer = 0) As Long
        Dim cd As New clsAdsConnData
        Dim sret As String = "ADST_VOID"
        addConnect = 1
        If office Then Exit Function
        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then
                    varName = GVLName & varName
                End If
            End If
            ' Both controls share one key, one property name and one callback, so they are
            ' registered as a single connection.
            cd.varName = varName : cd.connectID = connectId : cd.ctrl = ctrl1 : cd.ctrl2 = ctrl2 : cd.propName = propName : cd.connectType = clsAdsConnData.enumAdsConnectType.CallByName
            cd.refresh = refresh
            cd.resourceName = resName
            cd.key = resName & "#" & connectId
            cd.callBackInvoke = New CallbackInvoke(AddressOf doUpdate) ' übergabe einer funktionsadresse -->delegate
            ' connectVar's result is returned unchanged; an exception leaves the result at 1 after
            ' it is reported.
            addConnect = connectVar(cd, False, False)
        Catch ex As Exception
            adsErrOut("Connect " & varName & "  Res:" & resName & "  Prop:" & propName & "  ConnectId:" & connectId, "", sret.ToString, ex)
        End Try
    End Function

End Class
