' Reads and writes PLC variables over ADS by symbolic name, and reports a variable's element count
' and matching .NET type name. Every method first checks isRunning. On TwinCAT 3 it then gives
' names that start with "." the GVLName prefix. Next it looks up symbol info through
' AdsClient.ReadSymbolInfo, and a lookup exception counts as a missing symbol. From that symbol
' info, WriteToPLC converts the caller's value to the .NET type matching the symbol's datatype and
' writes it by index group and offset. ReadSymbolSize and getSymbol divide the byte size into
' elements, and the ReadFromPLC overloads read whole arrays. Each returns 1 on any failure and 0
' only when it finishes, reporting problems through adsErrOut or modMsg.msgboxComm.
Option Strict Off
Option Explicit On

Imports TwinCAT
Imports TwinCAT.Ads

Partial Public Class AdsConnection



#Region "read/write variables from PLC in SPS datatypes"

    ''' <summary>
    ''' write a generic type variable to PLC
    ''' </summary>
    ''' <param name="SPSVarName">Variable to set</param>
    ''' <param name="value">Value to write (object)</param>
    ''' <returns>0 if OK else 1</returns>
    Public Overridable Function WriteToPLC(ByVal SPSVarName As String, ByVal value As Object, Optional silent As Boolean = False) As Long

        Dim SPS_symbol As Ads.ITcAdsSymbol
        Dim ValArray(0) As Integer
        Dim debugtype As String = "ADST_VOID"  'Debug
        ' plcValue receives the value after conversion to the .NET type chosen from the PLC
        ' datatype, and it is this object, not the caller's value, that WriteAny receives.
        Dim plcValue As Object = ""

        ' The result stays 1 on every early exit and is set to 0 only after WriteAny returns, so
        ' callers can treat any nonzero result as failure.
        WriteToPLC = 1   ' pessimistic
        If isRunning = False Then Exit Function  ' check connection

        Try

            ' With GVLName = "GVL" a name such as ".Speed" becomes "GVL.Speed"; names without the
            ' leading dot, and every name on other TwinCAT versions, are used unchanged.
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") = True Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If

            ' A ReadSymbolInfo exception is folded into Nothing, so an unknown name and a failed
            ' lookup both take the same not-found path below.
            Try
                SPS_symbol = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                SPS_symbol = Nothing
            End Try

            ' silent suppresses only the message box; the result is 1 either way and nothing is
            ' written.
            If SPS_symbol Is Nothing Then
                If silent = True Then
                    Exit Function
                Else
                    Dim msg As String = "Symbol not found ! Var:" & SPSVarName
                    modMsg.msgboxComm(msg, True)
                    Exit Function
                End If
            End If

            ' debugtype joins Datatype, Type, Size and Name with "/" for error reports; if
            ' building it throws, it keeps whatever part was built, starting from "ADST_VOID".
            Try  ' Debug
                debugtype = SPS_symbol.Datatype.ToString
                debugtype &= "/" & SPS_symbol.Type.ToString
                debugtype &= "/" & SPS_symbol.Size.ToString
                debugtype &= "/" & SPS_symbol.Name.ToString
            Catch ex As Exception

            End Try

            ' The conversion is chosen by the symbol's ADS datatype id, not by the runtime type of
            ' value. Convert throws on text that does not parse or on numbers out of range, such
            ' as 300 for ADST_UINT8, and that sends control to the fallback Catch below.
            Try
                Select Case SPS_symbol.Datatype
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_INT16
                        plcValue = Convert.ToInt16(value)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_INT32
                        plcValue = Convert.ToInt32(value)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_INT64
                        plcValue = Convert.ToInt64(value)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_INT8
                        plcValue = Convert.ToSByte(value)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT16
                        plcValue = Convert.ToUInt16(value)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT32
                        plcValue = Convert.ToUInt32(value)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT64
                        plcValue = Convert.ToUInt64(value)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT8
                        plcValue = Convert.ToByte(value)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_REAL32
                        ' For string input the decimal separator is switched to the current
                        ' culture's one before Convert.ToSingle, which parses with the current
                        ' culture. Under a "," culture "2.5" becomes "2,5" and yields 2.5.
                        ' Non-string values are passed through unchanged.
                        Try
                            If value.GetType.Name = "String" Then
                                Dim myString As String = CStr(value)
                                If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                                    If myString.Contains(".") Then
                                        myString = myString.Replace(".", ",")
                                        value = myString
                                    End If
                                End If
                                If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "." Then
                                    If myString.Contains(",") Then
                                        myString = myString.Replace(",", ".")
                                        value = myString
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                        plcValue = Convert.ToSingle(value)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_REAL64
                        Try
                            If value.GetType.Name = "String" Then
                                Dim myString As String = CStr(value)
                                If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                                    If myString.Contains(".") Then
                                        myString = myString.Replace(".", ",")
                                        value = myString
                                    End If
                                End If
                                If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "." Then
                                    If myString.Contains(",") Then
                                        myString = myString.Replace(",", ".")
                                        value = myString
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                        plcValue = Convert.ToDouble(value)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_STRING
                        ' String values are passed through as given, with no conversion or length
                        ' check at this point.
                        plcValue = value
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_BIT
                        ' CBool gives True for any nonzero number and also accepts Boolean text;
                        ' other text throws and goes to the fallback.
                        plcValue = CBool(value)
                    ' debugtype is replaced by the bare type name here, so later conversion errors
                    ' for BIGTYPE symbols report only that name.
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_BIGTYPE
                        ' something different (string,date types,...)
                        debugtype = SPS_symbol.Type.ToString
                        ' The match is on the upper-cased type name, so "Int" and "INT" both map
                        ' to Int16, and TIME is written as UInt32.
                        Select Case SPS_symbol.Type.ToString.ToUpper
                            Case "INT"
                                plcValue = Convert.ToInt16(value)
                            Case "UINT"
                                plcValue = Convert.ToUInt16(value)
                            Case "DINT"
                                plcValue = Convert.ToInt32(value)
                            Case "UDINT"
                                plcValue = Convert.ToUInt32(value)
                            Case "LREAL"
                                plcValue = Convert.ToDouble(value)
                            Case "REAL"
                                plcValue = Convert.ToSingle(value)
                            Case "TIME"
                                plcValue = Convert.ToUInt32(value)
                            Case Else
                                ' Type names not listed are written by byte size alone: 1 as Byte,
                                ' 2 as Int16, 4 as Int32, 8 as Int64. Any other size is reported
                                ' and nothing is written.
                                Select Case SPS_symbol.Size
                                    Case 1
                                        plcValue = Convert.ToByte(value)
                                    Case 2
                                        plcValue = Convert.ToInt16(value)
                                    Case 4
                                        plcValue = Convert.ToInt32(value)
                                    Case 8
                                        plcValue = Convert.ToInt64(value)
                                    Case Else
                                        adsErrOut("Wrong BigType WriteToPLC", SPSVarName, SPS_symbol.Type.ToString, Nothing)
                                        Exit Function
                                End Select
                        End Select

                    ' Datatype ids not listed are reported through adsErrOut and nothing is
                    ' written, with result 1.
                    Case Else
                        adsErrOut("Wrong Type WriteToPLC", SPSVarName, SPS_symbol.Datatype.ToString, Nothing)
                        Exit Function
                End Select
            Catch ex As Exception
                ' Reached only when a conversion above throws. A type-specific zero is prepared so
                ' that empty input can still be written as zero. For example, "" for ADST_INT16
                ' fails in Convert.ToInt16, plcValue becomes Int16 0, the check below finds
                ' value.ToString empty, and 0 is written.
                Try
                    Select Case SPS_symbol.Datatype
                        Case TwinCAT.Ads.AdsDatatypeId.ADST_INT16
                            plcValue = Convert.ToInt16(0)
                        Case TwinCAT.Ads.AdsDatatypeId.ADST_INT32
                            plcValue = Convert.ToInt32(0)
                        Case TwinCAT.Ads.AdsDatatypeId.ADST_INT64
                            plcValue = Convert.ToInt64(0)
                        Case TwinCAT.Ads.AdsDatatypeId.ADST_INT8
                            plcValue = Convert.ToByte(0)
                        Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT16
                            plcValue = Convert.ToUInt16(0)
                        Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT32
                            plcValue = Convert.ToUInt32(0)
                        Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT64
                            plcValue = Convert.ToUInt64(0)
                        Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT8
                            plcValue = Convert.ToByte(0)
                        Case TwinCAT.Ads.AdsDatatypeId.ADST_REAL32
                            plcValue = Convert.ToSingle(0)
                        Case TwinCAT.Ads.AdsDatatypeId.ADST_REAL64
                            plcValue = Convert.ToDouble(0)
                        Case TwinCAT.Ads.AdsDatatypeId.ADST_STRING
                            plcValue = ""
                        Case TwinCAT.Ads.AdsDatatypeId.ADST_BIT
                            plcValue = Convert.ToBoolean(0)
                        ' For BIGTYPE the fallback retries converting value itself rather than
                        ' using zero; if that throws again the exConv handler reports it. Unlisted
                        ' type names are reported here, and no size-based conversion is tried.
                        Case TwinCAT.Ads.AdsDatatypeId.ADST_BIGTYPE
                            ' something different (string,date types,...)
                            Dim workstring As String = SPS_symbol.Type.ToString.ToUpper
                            Select Case workstring
                                Case "INT"
                                    plcValue = Convert.ToInt16(value)
                                Case "UINT"
                                    plcValue = Convert.ToUInt16(value)
                                Case "DINT"
                                    plcValue = Convert.ToInt32(value)
                                Case "UDINT"
                                    plcValue = Convert.ToUInt32(value)
                                Case "LREAL"
                                    plcValue = Convert.ToDouble(value)
                                Case "REAL"
                                    plcValue = Convert.ToSingle(value)
                                Case "TIME"
                                    plcValue = Convert.ToUInt32(value)
                                Case Else
                                    adsErrOut("Wrong BigType WriteToPLC", SPSVarName, SPS_symbol.Type.ToString, Nothing)
                                    Exit Function
                            End Select
                        Case Else
                            adsErrOut("Wrong Type WriteToPLC", SPSVarName, SPS_symbol.Datatype.ToString, Nothing)
                            Exit Function
                    End Select
                    ' Any non-empty input that failed conversion is reported and nothing is
                    ' written; for example, "abc" for ADST_INT32 ends here with result 1.
                    If value.ToString <> "" Then
                        adsErrOut("Error convert Value: " & value.ToString & " (WriteToPLC)", SPSVarName, debugtype, ex)
                        Exit Function
                    End If
                Catch exConv As Exception
                    ' The report passes the first conversion exception ex, not exConv.
                    adsErrOut("Error convert Value: " & value.ToString & " (WriteToPLC)", SPSVarName, debugtype, ex)
                    Exit Function
                End Try
            End Try

            ' For datatype id 30 the symbol's byte size is passed to WriteAny as a one-entry
            ' argument array; every other datatype is written with the value alone.
            If SPS_symbol.Datatype = 30 Then
                ValArray(0) = SPS_symbol.Size
                AdsClient.WriteAny(SPS_symbol.IndexGroup, SPS_symbol.IndexOffset, plcValue, ValArray)
                WriteToPLC = 0  ' OK
            Else
                AdsClient.WriteAny(SPS_symbol.IndexGroup, SPS_symbol.IndexOffset, plcValue)
                WriteToPLC = 0  ' OK
            End If

        Catch ex As Exception
            ' Any failure during the write itself, including an exception from WriteAny, is
            ' reported here and leaves the result at 1.
            adsErrOut("WriteToPLC", SPSVarName, debugtype, ex)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Returns through size the number of elements in the named variable, found by dividing the
    ''' symbol's byte size by the element width of its ADS datatype. For example, an ADST_INT32
    ''' symbol of 40 bytes gives 10. The result is 0 on success and 1 otherwise.
    ''' </summary>
    Friend Function ReadSymbolSize(ByVal SPSVarName As String, ByRef size As Integer, Optional silent As Boolean = False) As Long

        Dim SPS_symbol As Ads.ITcAdsSymbol
        Dim ValArray(0) As Integer
        Dim debugtype As String = "ADST_VOID"  'Debug


        ' size and the result are set before the connection check, so a caller sees size 0 and
        ' result 1 even when not connected.
        size = 0
        ReadSymbolSize = 1   ' pessimistic
        If isRunning = False Then Exit Function  ' check connection

        Try

            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") = True Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If
            Try
                SPS_symbol = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                SPS_symbol = Nothing
            End Try

            ' A missing symbol shows a message unless silent is set, and returns 1 with size still
            ' 0.
            If SPS_symbol Is Nothing Then
                If silent = True Then
                Else
                    Dim msg As String = "Symbol not found ! Var:" & SPSVarName
                    modMsg.msgboxComm(msg, True)
                End If
                Exit Function
            Else
                ' size first holds the raw byte count; the rejecting branches below exit with that
                ' byte count still in size but result 1, so callers must check the result before
                ' using size.
                size = CInt(SPS_symbol.Size)
                Try  ' Debug
                    debugtype = SPS_symbol.Datatype.ToString
                    debugtype &= "/" & SPS_symbol.Type.ToString
                    debugtype &= "/" & SPS_symbol.Size.ToString
                    debugtype &= "/" & SPS_symbol.Name.ToString
                Catch ex As Exception

                End Try

                ' Division with / yields a Double and CInt rounds it to the nearest whole number,
                ' halves going to the even one. A byte size that is not a multiple of the width is
                ' therefore rounded, e.g. 6 bytes as ADST_INT32 gives 1.5 and becomes 2.
                Select Case SPS_symbol.Datatype
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_INT16
                        size = CInt(SPS_symbol.Size / 2)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_INT32
                        size = CInt(SPS_symbol.Size / 4)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_INT64
                        size = CInt(SPS_symbol.Size / 8)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_INT8
                        size = SPS_symbol.Size
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT16
                        size = CInt(SPS_symbol.Size / 2)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT32
                        size = CInt(SPS_symbol.Size / 4)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT64
                        size = CInt(SPS_symbol.Size / 8)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT8
                        size = SPS_symbol.Size
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_REAL32
                        size = CInt(SPS_symbol.Size / 4)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_REAL64
                        size = CInt(SPS_symbol.Size / 8)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_STRING
                        ' ADST_STRING is divided by 2, the same as the 16-bit integer types.
                        size = CInt(SPS_symbol.Size / 2)
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_BIT
                        size = SPS_symbol.Size
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_BIGTYPE
                        ' something different (string,date types,...)
                        If SPS_symbol.Type = "INT" Then
                            size = CInt(SPS_symbol.Size / 2)
                        Else
                            adsErrOut("Wrong BigType ReadSymbolSize", SPSVarName, debugtype, Nothing)
                            Exit Function
                        End If
                    Case Else
                        adsErrOut("Wrong Type WriteToPLC", SPSVarName, debugtype, Nothing)
                        Exit Function
                End Select

                debugtype = SPS_symbol.Type
                ReadSymbolSize = 0  ' OK

            End If
        Catch ex As Exception
            adsErrOut("ReadSymbolSize", SPSVarName, debugtype, ex)
        End Try
    End Function
    ''' <summary>
    ''' Get dataTypeString and length for reserving memory to read new variable 
    ''' </summary>
    ''' <param name="SPSVarName">name of SPS variable</param>
    ''' <param name="typName">function will fill this in as string (e.g. "Int16")</param>
    ''' <param name="size">function will fill this number in byte (1..n)</param>
    ''' <returns>0-no error, >0 error</returns>
    Public Function getSymbol(ByVal SPSVarName As String, ByRef typName As String, ByRef size As Integer) As Long
        ' read Symbol in string to verify type, length and params
        Dim SPS_symbol As Ads.ITcAdsSymbol
        Dim ValArray(0) As Integer


        ' Outputs are cleared first, so typName stays empty on every failing path; size can still
        ' hold the raw byte count when the datatype is rejected after the lookup.
        typName = ""
        size = 0
        getSymbol = 1   ' pessimistic
        If isRunning = False Then Exit Function  ' check connection

        Try

            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") = True Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If
            Try
                SPS_symbol = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                SPS_symbol = Nothing
            End Try

            ' This method has no silent flag, so a missing symbol always raises the message box
            ' before it returns 1.
            If SPS_symbol Is Nothing Then
                Dim msg As String = "Symbol not found ! Var:" & SPSVarName
                modMsg.msgboxComm(msg, True)
                Exit Function
            Else
                size = CInt(SPS_symbol.Size)
                ' The element count follows the same rule as ReadSymbolSize, and the method adds
                ' the .NET type name a caller can use to size a receiving array. For example,
                ' ADST_REAL64 of 24 bytes gives size 3 and "Double".
                Select Case SPS_symbol.Datatype
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_INT16
                        size = CInt(SPS_symbol.Size / 2)
                        typName = "Int16"
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_INT32
                        size = CInt(SPS_symbol.Size / 4)
                        typName = "Int32"
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_INT64
                        size = CInt(SPS_symbol.Size / 8)
                        typName = "Int64"
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_INT8
                        size = SPS_symbol.Size
                        typName = "SByte"
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT16
                        size = CInt(SPS_symbol.Size / 2)
                        typName = "UInt16"
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT32
                        size = CInt(SPS_symbol.Size / 4)
                        typName = "UInt32"
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT64
                        size = CInt(SPS_symbol.Size / 8)
                        typName = "UInt64"
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT8
                        size = SPS_symbol.Size
                        typName = "Byte"
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_REAL32
                        size = CInt(SPS_symbol.Size / 4)
                        typName = "Single"
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_REAL64
                        size = CInt(SPS_symbol.Size / 8)
                        typName = "Double"
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_STRING
                        size = CInt(SPS_symbol.Size / 2)
                        typName = "String"
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_BIT
                        size = SPS_symbol.Size
                        typName = "Boolean"
                    Case TwinCAT.Ads.AdsDatatypeId.ADST_BIGTYPE
                        ' something different (string,date types,...)
                        If SPS_symbol.Type = "INT" Then
                            size = CInt(SPS_symbol.Size / 2)
                            typName = "Int16"
                        Else
                            adsErrOut("Wrong BigType ReadSymbolSize", SPSVarName, SPS_symbol.Type.ToString, Nothing)
                            Exit Function
                        End If
                    Case Else
                        adsErrOut("Wrong Type WriteToPLC", SPSVarName, SPS_symbol.Type.ToString, Nothing)
                        Exit Function
                End Select

                getSymbol = 0  ' OK

            End If
        Catch ex As Exception
            adsErrOut("ReadSymbolSize", SPSVarName, "None", ex)
        End Try
    End Function

    ''' <summary>
    ''' read any array of bool from PLC with given symbolic name
    ''' if it fails, you cannot access the SPS-Variable or it is 0 or not the right type 
    ''' 
    ''' </summary>
    ''' <param name="SPSVarName">variable name on PLC</param>
    ''' <param name="offset">start offset added to the index offset of the PLC variable</param>
    ''' <param name="bool">bool array filled with the values read</param>
    ''' <param name="maxValues">maximum number of values to read (0 = all)</param>
    ''' <returns>0 ok else 1</returns>
    ''' <remarks>instable - uncatched errors have to be checked </remarks>
    Friend Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByVal offset As Long, ByRef bool() As Boolean, Optional maxValues As Integer = 0, Optional silent As Boolean = False) As Long


        ' Reads a Boolean array from the symbol's index group, starting offset past its index
        ' offset, and replaces the caller's array with the result.
        Dim SPS_symbol As Ads.ITcAdsSymbol
        Dim ValArray(0) As Integer
        Dim help As Object
        Dim debugtype As String = "ADST_VOID" 'Debug

        ReadFromPLC = 1   ' pessimistic
        ' bool is reset to a single False element before any check, so every failing path returns
        ' a one-element array rather than the caller's old contents.
        ReDim bool(0)
        If isRunning = False Then Exit Function  ' check connection

        Try

            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") = True Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If

            'PLCVariable auslesen
            Try
                SPS_symbol = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                SPS_symbol = Nothing
            End Try

            If SPS_symbol Is Nothing Then
                If silent = True Then
                Else
                    Dim msg As String = "Symbol not found ! Var:" & SPSVarName
                    modMsg.msgboxComm(msg, True)
                End If
                Exit Function
            End If

            Try
                debugtype = SPS_symbol.Datatype.ToString
                debugtype &= "/" & SPS_symbol.Type.ToString
                debugtype &= "/" & SPS_symbol.Size.ToString
                debugtype &= "/" & SPS_symbol.Name.ToString
            Catch ex As Exception

            End Try

            ' The element count is the symbol's byte size, i.e. one byte per Boolean, capped by
            ' maxValues when it is positive. Size 64 with maxValues 10 reads 10 values, and
            ' maxValues 0 reads all 64.
            ValArray(0) = CInt(SPS_symbol.Size)

            If maxValues > 0 Then
                If SPS_symbol.Size > maxValues Then ValArray(0) = maxValues
            End If

            ' offset is added to the symbol's IndexOffset, so the read starts that many bytes into
            ' the variable while the count still comes from the whole symbol. ReadAny returns an
            ' Object, which is cast back to Boolean() and replaces bool.
            help = AdsClient.ReadAny(SPS_symbol.IndexGroup, SPS_symbol.IndexOffset + offset, bool.GetType(), ValArray)
            bool = CType(help, Boolean())

            ReadFromPLC = 0  ' OK

        Catch ex As Exception
            ' Any exception from ReadAny or the cast is reported with debugtype, leaving bool as
            ' the one-element array and the result at 1.
            adsErrOut("ReadFromPLC bool()", SPSVarName, debugtype, ex)
        End Try
    End Function
    ''' <summary>
    ''' direct access to the PLC via ads
    ''' </summary>
    ''' <param name="SPSVarName">variable name on PLC</param>
    ''' <param name="val">out: value</param>
    ''' <returns>0 ok else 1</returns>
    Friend Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef val() As Integer, Optional silent As Boolean = False) As Long  'Return value is errorCode as number

        ' Reads the whole named variable as an Int32 array from its own index group and offset,
        ' with no start offset and no limit on the count.
        Dim SPS_symbol As Ads.ITcAdsSymbol
        Dim ValArray(0) As Integer
        Dim help As Object
        Dim debugtype As String = "ADST_VOID" 'Debug


        ReadFromPLC = 1   ' pessimistic
        ' val is reset to one zero element first, so every failing path hands back a one-element
        ' array instead of the caller's previous data.
        ReDim val(0)
        If isRunning = False Then Exit Function  ' check connection

        Try
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") = True Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If

            'PLCVariable auslesen
            Try
                SPS_symbol = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                SPS_symbol = Nothing
            End Try

            If SPS_symbol Is Nothing Then
                If silent = True Then
                Else
                    Dim msg As String = "Symbol not found ! Var:" & SPSVarName
                    modMsg.msgboxComm(msg, True)
                End If
                Exit Function
            End If

            Try
                debugtype = SPS_symbol.Datatype.ToString
                debugtype &= "/" & SPS_symbol.Type.ToString
                debugtype &= "/" & SPS_symbol.Size.ToString
                debugtype &= "/" & SPS_symbol.Name.ToString
            Catch ex As Exception

            End Try


            ' The count assumes 4-byte Int32 elements whatever the symbol's datatype, so 40 bytes
            ' are read as 10 values; CInt rounds any remainder, so 6 bytes would ask for 2.
            ValArray(0) = CInt(SPS_symbol.Size / 4)


            ' The read starts at the symbol's own IndexOffset; the Object returned by ReadAny is
            ' cast to Int32() and replaces val.
            help = AdsClient.ReadAny(SPS_symbol.IndexGroup, SPS_symbol.IndexOffset, val.GetType(), ValArray)
            val = CType(help, Int32())

            ReadFromPLC = 0  ' OK

        Catch ex As Exception
            ' Exceptions from ReadAny or the cast are reported here with the collected debugtype,
            ' and the result stays 1.
            adsErrOut("ReadFromPLC Int32()", SPSVarName, debugtype, ex)
        End Try
    End Function




#End Region

End Class
