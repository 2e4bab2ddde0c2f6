Imports TwinCAT.Ads
Imports TwinCAT.TypeSystem
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports TwinCAT.Ads.TypeSystem
Imports System

Partial Public Class clsADS



    '*** Variables ***


#Region "Write"
    ''' <summary>
    ''' Converts value to the .NET type that matches the symbol's ADS data type, then writes it with
    ''' WriteAny. Returns 0 once the write call returns, and 1 on any earlier exit: not running,
    ''' unknown symbol, unsupported type, failed conversion or an ADS exception. Example: a REAL32
    ''' symbol given the string "1.5" under a comma-decimal culture is rewritten to "1,5" and then
    ''' passed to Convert.ToSingle.
    ''' </summary>
    Public Overridable Function WriteToPLC(ByVal SPSVarName As String, ByVal value As Object, Optional ByVal silent As Boolean = False) As Long

        Dim symbol As TwinCAT.Ads.ITcAdsSymbol
        Dim itemlength(0) As Integer
        ' Diagnostic text for adsErrOut. It stays "ADST_VOID" until the symbol is found, then
        ' becomes Datatype/Type/Size/Name joined by slashes.
        Dim aus As String = "ADST_VOID"
        ' Every accepted branch below replaces this initial empty string before the write.
        Dim plcValue As Object = ""
        WriteToPLC = 1

        If Not isRunning Then Exit Function
        Try

            ' Only TwinCAT 3 names are prefixed, so ".nCount" becomes GVLName & ".nCount". Names
            ' without a leading dot are used as given.
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If

            ' A lookup that throws is turned into Nothing, so a thrown failure and a null result
            ' both take the single not-found path below.
            Try
                symbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                symbol = Nothing
            End Try
            If symbol Is Nothing Then
                ' silent suppresses only the message; the function still returns 1 and writes
                ' nothing.
                If silent Then Exit Function
                Dim msg As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(msg, True)
                Exit Function
            End If

            ' Building the diagnostic text is isolated, so a failing ToString leaves aus partly
            ' filled instead of aborting the write.
            Try
                aus = symbol.Datatype.ToString
                aus = aus & "/" & symbol.Type.ToString
                aus = aus & "/" & symbol.Size.ToString
                aus = aus & "/" & symbol.Name.ToString
            Catch ex As Exception
            End Try

            Try
                ' Each Convert call throws on text that cannot be parsed or on a number out of
                ' range, such as 70000 for INT16. That throw leads to the outer Catch instead of a
                ' write.
                Select Case symbol.Datatype

                    Case AdsDatatypeId.ADST_INT16

                        plcValue = Convert.ToInt16(value)


                    Case AdsDatatypeId.ADST_INT32

                        plcValue = Convert.ToInt32(value)


                    Case AdsDatatypeId.ADST_INT64

                        plcValue = Convert.ToInt64(value)


                    Case AdsDatatypeId.ADST_INT8
                        plcValue = Convert.ToSByte(value)

                    Case AdsDatatypeId.ADST_UINT16

                        plcValue = Convert.ToUInt16(value)


                    Case AdsDatatypeId.ADST_UINT32

                        plcValue = Convert.ToUInt32(value)


                    Case AdsDatatypeId.ADST_UINT64

                        plcValue = Convert.ToUInt64(value)

                    Case AdsDatatypeId.ADST_UINT8
                        plcValue = Convert.ToByte(value)

                    Case AdsDatatypeId.ADST_REAL32

                        ' If value is Nothing, GetType throws here and the exception is swallowed.
                        ' Convert.ToSingle then receives Nothing and returns 0.
                        Try
                            ' Only String input is normalised. The separator is swapped to match
                            ' the current culture's decimal separator, because Convert parses with
                            ' the current culture. On a dot culture "2,25" becomes "2.25" and
                            ' converts to 2.25 rather than failing or misreading.
                            If value.GetType.Name = "String" Then

                                Dim tmpStr As String
                                tmpStr = value
                                If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                                    If tmpStr.Contains(".") Then
                                        tmpStr = tmpStr.Replace(".", ",")
                                        value = tmpStr
                                    End If
                                End If
                                If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "." Then
                                    If tmpStr.Contains(",") Then
                                        tmpStr = tmpStr.Replace(",", ".")
                                        value = tmpStr
                                    End If
                                End If

                            End If
                        Catch ex As Exception

                        End Try
                        plcValue = Convert.ToSingle(value)


                    Case AdsDatatypeId.ADST_REAL64

                        Try
                            If value.GetType.Name = "String" Then

                                Dim tmpStr As String
                                tmpStr = value
                                If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                                    If tmpStr.Contains(".") Then
                                        tmpStr = tmpStr.Replace(".", ",")
                                        value = tmpStr
                                    End If
                                End If
                                If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "." Then
                                    If tmpStr.Contains(",") Then
                                        tmpStr = tmpStr.Replace(",", ".")
                                        value = tmpStr
                                    End If
                                End If

                            End If
                        Catch ex As Exception

                        End Try

                        plcValue = Convert.ToDouble(value)

                    Case AdsDatatypeId.ADST_STRING
                        ' Strings are passed through unchanged. Their buffer length is supplied at
                        ' write time from the symbol's byte size.
                        plcValue = value
                    Case AdsDatatypeId.ADST_BIT
                        ' CBool turns any nonzero number into True and zero into False.
                        plcValue = CBool(value)

                    Case AdsDatatypeId.ADST_BIGTYPE

                        ' The BIGTYPE branch dispatches on the IEC type name. It is uppercased
                        ' first, so "dint" and "DINT" match the same case.
                        aus = symbol.Type.ToString
                        Select Case symbol.Type.ToString.ToUpper

                            Case "INT" ' 16 Bit Short
                                plcValue = Convert.ToInt16(value)

                            Case "UINT" ' 16 Bit Short
                                plcValue = Convert.ToUInt16(value)

                            Case "DINT" ' 32 Bit Integer
                                plcValue = Convert.ToInt32(value)

                            Case "UDINT" ' 32 Bit Integer
                                plcValue = Convert.ToUInt32(value)

                            Case "LREAL"
                                plcValue = Convert.ToDouble(value)

                            Case "REAL"
                                plcValue = Convert.ToSingle(value)

                            Case "TIME"
                                ' TIME is written as an unsigned 32-bit value, the same as UDINT.
                                plcValue = Convert.ToUInt32(value)

                            Case Else
                                ' An unrecognised BIGTYPE is converted by its byte size. An 8-byte
                                ' type is written as a 64-bit integer, and any size other than 1,
                                ' 2, 4 or 8 is reported with nothing written.
                                Select Case symbol.Size
                                    Case 1
                                        plcValue = Convert.ToByte(value)

                                    Case 2
                                        plcValue = Convert.ToInt16(value)

                                    Case 4
                                        plcValue = Convert.ToInt32(value)

                                    Case 8
                                        plcValue = Convert.ToInt64(value)
                                    Case Else
                                        adsErrOut("Wrong BigType WriteToPLC", SPSVarName, symbol.Type.ToString, Nothing)
                                        Exit Function
                                End Select
                        End Select

                    ' Any other ADS data type is reported and nothing is written, so the result
                    ' stays 1.
                    Case Else
                        adsErrOut("Wrong Type WriteToPLC", SPSVarName, symbol.Datatype.ToString, Nothing)
                        Exit Function
                End Select
            Catch ex As Exception

                ' Reached when a conversion above threw. For plain types a zero of the matching
                ' type is prepared, but the write only goes ahead when value.ToString is empty.
                ' Example: "" for an INT32 symbol writes 0, while "abc" is reported and not
                ' written.
                Try

                    ' eventuell wird an einen globalen Int nur mit Wert .lTest kein Wert übergeben

                    Select Case symbol.Datatype

                        Case AdsDatatypeId.ADST_INT16

                            plcValue = Convert.ToInt16(0)


                        Case AdsDatatypeId.ADST_INT32

                            plcValue = Convert.ToInt32(0)


                        Case AdsDatatypeId.ADST_INT64

                            plcValue = Convert.ToInt64(0)


                        Case AdsDatatypeId.ADST_INT8
                            plcValue = Convert.ToByte(0)

                        Case AdsDatatypeId.ADST_UINT16

                            plcValue = Convert.ToUInt16(0)


                        Case AdsDatatypeId.ADST_UINT32

                            plcValue = Convert.ToUInt32(0)


                        Case AdsDatatypeId.ADST_UINT64

                            plcValue = Convert.ToUInt64(0)

                        Case AdsDatatypeId.ADST_UINT8
                            plcValue = Convert.ToByte(0)

                        Case AdsDatatypeId.ADST_REAL32
                            plcValue = Convert.ToSingle(0)


                        Case AdsDatatypeId.ADST_REAL64
                            plcValue = Convert.ToDouble(0)

                        Case AdsDatatypeId.ADST_STRING
                            plcValue = ""
                        Case AdsDatatypeId.ADST_BIT
                            plcValue = Convert.ToBoolean(0)

                        ' BIGTYPE names convert value itself again rather than zero. An empty
                        ' string therefore throws again here and is reported by the inner Catch.
                        Case AdsDatatypeId.ADST_BIGTYPE

                            Select Case symbol.Type.ToString.ToUpper

                                Case "INT" ' 16 Bit Short
                                    plcValue = Convert.ToInt16(value)

                                Case "UINT" ' 16 Bit Short
                                    plcValue = Convert.ToUInt16(value)

                                Case "DINT" ' 32 Bit Integer
                                    plcValue = Convert.ToInt32(value)

                                Case "UDINT" ' 32 Bit Integer
                                    plcValue = Convert.ToUInt32(value)

                                Case "LREAL"
                                    plcValue = Convert.ToDouble(value)

                                Case "REAL"
                                    plcValue = Convert.ToSingle(value)

                                Case "TIME"
                                    plcValue = Convert.ToUInt32(value)

                                Case Else
                                    adsErrOut("Wrong BigType WriteToPLC", SPSVarName, symbol.Type.ToString, Nothing)
                                    Exit Function
                            End Select

                        Case Else
                            adsErrOut("Wrong Type WriteToPLC", SPSVarName, symbol.Datatype.ToString, Nothing)
                            Exit Function
                    End Select

                    ' This check runs only after a zero was prepared above. It separates an empty
                    ' input, which is allowed to write the zero, from real bad input.
                    If value.ToString <> "" Then
                        adsErrOut("Error convert Value: " & value.ToString & " (WriteToPLC)", SPSVarName, aus.ToString, ex)
                        Exit Function
                    End If

                Catch ex2 As Exception
                    ' Reports the first conversion exception ex rather than ex2, so the log shows
                    ' why the original value failed.
                    adsErrOut("Error convert Value: " & value.ToString & " (WriteToPLC)", SPSVarName, aus.ToString, ex)
                    Exit Function
                End Try
            End Try

            ' For strings, the symbol's byte size is passed as the length argument so WriteAny
            ' fills the PLC string buffer. Other types are written using the size of the converted
            ' value's own type.
            If symbol.Datatype = AdsDatatypeId.ADST_STRING Then

                itemlength(0) = symbol.Size
                ads.WriteAny(symbol.IndexGroup, symbol.IndexOffset, plcValue, itemlength)
                WriteToPLC = 0
            Else
                ' plcValue is already the exact .NET type of the PLC variable, so WriteAny sends
                ' that type's byte width.
                ads.WriteAny(symbol.IndexGroup, symbol.IndexOffset, plcValue)
                WriteToPLC = 0

            End If
        Catch ex As Exception
            ' Exceptions from the ADS write or lookup stages end here, with the result left at 1.
            adsErrOut("WriteToPLC", SPSVarName, aus.ToString, ex)
            Exit Function

        End Try

    End Function

#End Region

#Region "Read"
    ''' <summary>
    ''' Returns through size the number of elements the symbol holds, found by dividing its byte
    ''' size by the element width. For example, a 40-byte INT32 array gives 10. Returns 0 on
    ''' success. size is 0 when the symbol is missing, and the raw byte size when the type is
    ''' rejected.
    ''' </summary>
    Friend Function ReadSymbolSize(ByVal SPSVarName As String, ByRef size As Integer, Optional ByVal silent As Boolean = False) As Long

        Dim symbol As TwinCAT.Ads.ITcAdsSymbol
        Dim itemlength(0) As Integer
        Dim aus As String = "ADST_VOID"
        size = 0
        ReadSymbolSize = 1
        If Not isRunning Then Exit Function

        Try

            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If

            Try
                symbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                symbol = Nothing
            End Try
            If symbol Is Nothing Then
                If silent Then Exit Function
                Dim msg As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(msg, True)
                Exit Function
            End If

            ' The raw byte size is stored first, so every exit after this point leaves at least
            ' the byte count in size.
            size = symbol.Size

            Try
                aus = symbol.Datatype.ToString
                aus = aus & "/" & symbol.Type.ToString
                aus = aus & "/" & symbol.Size.ToString
                aus = aus & "/" & symbol.Name.ToString
            Catch ex As Exception
            End Try

            ' The / operator yields a Double that is rounded back into the Integer size with
            ' banker's rounding. So 6 bytes / 4 gives 2, and 5 bytes / 2 also gives 2.
            Select Case symbol.Datatype

                Case AdsDatatypeId.ADST_INT16

                    size = symbol.Size / 2

                Case AdsDatatypeId.ADST_INT32

                    size = symbol.Size / 4

                Case AdsDatatypeId.ADST_INT64

                    size = symbol.Size / 8

                Case AdsDatatypeId.ADST_INT8
                    size = symbol.Size

                Case AdsDatatypeId.ADST_UINT16

                    size = symbol.Size / 2

                Case AdsDatatypeId.ADST_UINT32

                    size = symbol.Size / 4

                Case AdsDatatypeId.ADST_UINT64

                    size = symbol.Size / 8

                Case AdsDatatypeId.ADST_UINT8
                    size = symbol.Size

                Case AdsDatatypeId.ADST_REAL32
                    size = symbol.Size / 4

                Case AdsDatatypeId.ADST_REAL64
                    size = symbol.Size / 8

                Case AdsDatatypeId.ADST_STRING
                    ' STRING byte size is halved, so an 81-byte string gives 40, because 40.5
                    ' rounds to even.
                    size = symbol.Size / 2
                Case AdsDatatypeId.ADST_BIT
                    size = symbol.Size

                Case AdsDatatypeId.ADST_BIGTYPE
                    ' Only a BIGTYPE whose Type is exactly "INT" is accepted. This comparison is
                    ' case-sensitive, unlike the uppercased match in WriteToPLC.
                    If symbol.Type = "INT" Then
                        size = symbol.Size / 2
                    Else

                        adsErrOut("Wrong BigType ReadSymbolSize", SPSVarName, aus.ToString, Nothing)
                        Exit Function

                    End If
                Case Else
                    adsErrOut("Wrong Type WriteToPLC", SPSVarName, aus.ToString, Nothing)
                    Exit Function
            End Select

            aus = symbol.Type

            ' Success is signalled only after a recognised type has set size.
            ReadSymbolSize = 0
        Catch ex As Exception
            adsErrOut("ReadSymbolSize", SPSVarName, aus, ex)
            Exit Function

        End Try

    End Function
    ''' <summary>
    ''' Like ReadSymbolSize, it returns an element count through size, and it also returns through
    ''' typName the .NET type name matching the ADS data type. For example, a 16-byte ADST_REAL64
    ''' symbol gives "Double" and 2. There is no silent option, so a missing symbol always raises
    ''' the message. typName stays empty on every failure path.
    ''' </summary>
    Public Function getSymbol(ByVal SPSVarName As String, ByRef typName As String, ByRef size As Integer) As Long

        Dim symbol As TwinCAT.Ads.ITcAdsSymbol
        Dim itemlength(0) As Integer
        typName = ""
        size = 0

        getSymbol = 1
        If Not isRunning Then Exit Function

        Try

            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If

            Try
                symbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                symbol = Nothing
            End Try
            If symbol Is Nothing Then
                Dim msg As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(msg, True)
                Exit Function
            End If

            ' size holds the raw byte count until a type branch divides it, with the same banker's
            ' rounding as in ReadSymbolSize.
            size = symbol.Size
            Select Case symbol.Datatype

                Case AdsDatatypeId.ADST_INT16

                    size = symbol.Size / 2
                    typName = "Int16"

                Case AdsDatatypeId.ADST_INT32

                    size = symbol.Size / 4
                    typName = "Int32"

                Case AdsDatatypeId.ADST_INT64

                    size = symbol.Size / 8
                    typName = "Int64"


                Case AdsDatatypeId.ADST_INT8
                    size = symbol.Size
                    typName = "SByte"

                Case AdsDatatypeId.ADST_UINT16

                    size = symbol.Size / 2
                    typName = "UInt16"

                Case AdsDatatypeId.ADST_UINT32

                    size = symbol.Size / 4
                    typName = "UInt32"

                Case AdsDatatypeId.ADST_UINT64

                    size = symbol.Size / 8
                    typName = "UInt64"

                Case AdsDatatypeId.ADST_UINT8
                    size = symbol.Size
                    typName = "Byte"

                Case AdsDatatypeId.ADST_REAL32
                    size = symbol.Size / 4
                    typName = "Single"

                Case AdsDatatypeId.ADST_REAL64
                    size = symbol.Size / 8
                    typName = "Double"

                Case AdsDatatypeId.ADST_STRING
                    size = symbol.Size / 2
                    typName = "String"

                Case AdsDatatypeId.ADST_BIT
                    size = symbol.Size
                    typName = "Boolean"

                Case AdsDatatypeId.ADST_BIGTYPE
                    ' Mirrors ReadSymbolSize: an exact "INT" type name is the only accepted
                    ' BIGTYPE, and it is reported as Int16.
                    If symbol.Type = "INT" Then
                        size = symbol.Size / 2
                        typName = "Int16"
                    Else

                        adsErrOut("Wrong BigType ReadSymbolSize", SPSVarName, symbol.Type.ToString, Nothing)
                        Exit Function

                    End If
                Case Else
                    adsErrOut("Wrong Type WriteToPLC", SPSVarName, symbol.Type.ToString, Nothing)
                    Exit Function
            End Select

            getSymbol = 0
        Catch ex As Exception
            ' Only the exception is logged here, not the symbol description.
            adsErrOut("ReadSymbolSize", SPSVarName, "None", ex)
            Exit Function

        End Try

    End Function
    ''' <summary>
    ''' Reads a Boolean array that starts offset bytes past the symbol's address. The element count
    ''' is the symbol's byte size, capped at maxValues when maxValues is positive. Example: a
    ''' 100-byte symbol with maxValues 10 reads 10 values, while maxValues 0 reads all 100.
    ''' </summary>
    Friend Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByVal offset As Long,
                                             ByRef [bool] As Boolean(), Optional ByVal maxValues As Integer = 0, Optional ByVal silent As Boolean = False) As Long

        Dim symbol As TwinCAT.Ads.ITcAdsSymbol
        Dim itemlength(0) As Integer
        Dim aus As String = "ADST_VOID"
        Dim plcValue
        ReadFromPLC = 1
        ' The caller's array is reset to one element before any check. A failed call therefore
        ' hands back that single default False, not earlier data.
        ReDim [bool](0)
        If Not isRunning Then Exit Function
        Try
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If

            Try
                symbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                symbol = Nothing
            End Try
            If symbol Is Nothing Then
                If silent Then Exit Function
                Dim msg As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(msg, True)
                Exit Function
            End If

            Try
                aus = symbol.Datatype.ToString
                aus = aus & "/" & symbol.Type.ToString
                aus = aus & "/" & symbol.Size.ToString
                aus = aus & "/" & symbol.Name.ToString
            Catch ex As Exception
            End Try

            itemlength(0) = symbol.Size
            ' A maxValues of zero or less means no cap. A cap larger than the symbol has no effect
            ' either.
            If maxValues > 0 Then
                If symbol.Size > maxValues Then
                    itemlength(0) = maxValues
                End If
            End If
            ' ReadAny builds an array of the requested type whose length is taken from itemlength,
            ' reading from the shifted offset.
            plcValue = ads.ReadAny(symbol.IndexGroup, (symbol.IndexOffset + offset), [bool].GetType, itemlength)

            [bool] = plcValue
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC bool()", SPSVarName, aus.ToString, ex)
            Exit Function

        End Try

    End Function

#End Region

#Region "MassReading"
    ''' <summary>
    ''' Reads the whole symbol as an Int32 array, whatever its declared data type. The element count
    ''' is its byte size divided by 4, so a 40-byte symbol gives 10 values. val is reset to one
    ''' element first, so a failure leaves it holding a single 0.
    ''' </summary>
    Friend Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef val As Integer(), Optional ByVal silent As Boolean = False) As Long

        Dim symbol As TwinCAT.Ads.ITcAdsSymbol
        Dim itemlength(0) As Integer
        Dim aus As String = "ADST_VOID"

        Dim plcValue
        ReadFromPLC = 1
        ReDim val(0)
        If Not isRunning Then Exit Function
        Try
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If

            Try
                symbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                symbol = Nothing
            End Try
            If symbol Is Nothing Then
                If silent Then Exit Function
                Dim msg As String = "Symbol not found ! Var:" & SPSVarName
                msgboxComm(msg, True)
                Exit Function
            End If

            Try
                aus = symbol.Datatype.ToString
                aus = aus & "/" & symbol.Type.ToString
                aus = aus & "/" & symbol.Size.ToString
                aus = aus & "/" & symbol.Name.ToString
            Catch ex As Exception
            End Try

            ' The count is rounded to an Integer, so 42 bytes gives 10 elements (10.5 rounds to
            ' even) and the trailing bytes are not read.
            itemlength(0) = symbol.Size / 4
            plcValue = ads.ReadAny(symbol.IndexGroup, symbol.IndexOffset, val.GetType, itemlength)
            ' The returned object replaces the caller's array only after ReadAny succeeds.
            val = plcValue
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC Int32()", SPSVarName, aus.ToString, ex)
            Exit Function

        End Try

    End Function

#End Region

End Class
