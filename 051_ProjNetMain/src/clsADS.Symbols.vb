' Resolves PLC variables by symbol name through the TwinCAT ADS client held in ads. It then uses
' each symbol's data type, byte size, index group and index offset to measure, read or write it.
' Every method follows the same path: do nothing unless isRunning, prefix names that begin with
' "." with GVLName on TwinCAT 3, look the symbol up with ReadSymbolInfo, then branch on its
' AdsDatatypeId. ReadSymbolSize and getSymbol turn the byte size into an element count, the
' ReadFromPLC overloads pull whole arrays with ReadAny, and WriteToPLC converts an arbitrary value
' to a matching .NET type before WriteAny. All methods return 0 on success and 1 on failure, and
' Option Strict Off is what lets the Double quotients and Object results below be assigned to
' Integer and array variables without casts.
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports TwinCAT.Ads

Partial Public Class clsADS

    Dim u As Boolean


    ''' <summary>
    ''' Returns through size the element count of the symbol rather than its byte count, by dividing
    ''' the byte Size by the element width implied by the ADS datatype. For example, an ADST_INT32
    ''' array with Size 40 gives size 10 and result 0. If the symbol is missing, the size is 0. If
    ''' the type is rejected, size keeps the raw byte size and the result is still 1.
    ''' </summary>
    Friend Function ReadSymbolSize(ByVal SPSVarName As String, ByRef size As Integer, Optional ByVal silent As Boolean = False) As Long
        Dim AdsSymbolInfo1 As ITcAdsSymbol
        Dim dValues32(0) As Int32

        Dim adsTyp As String = "ADST_VOID"
        ' These defaults come first so that every early Exit Function reports failure with a zero
        ' size.
        size = 0
        ReadSymbolSize = 1
        ' When the connection is not running nothing is attempted, and the caller gets 1 with size
        ' 0.
        If (Not isRunning) Then

        Else
            Try
                'ADS raw channel
                If TwinCATVersion = 3 Then
                    ' On TwinCAT 3 a name starting with "." is made absolute by prefixing GVLName,
                    ' so ".Speed" becomes GVLName followed by ".Speed".
                    If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
                End If
                ' Exceptions from ReadSymbolInfo are swallowed and treated exactly like a missing
                ' symbol, so they take the not-found branch instead of the outer Catch.
                Try
                    AdsSymbolInfo1 = ads.ReadSymbolInfo(SPSVarName)
                Catch exS1 As Exception
                    AdsSymbolInfo1 = Nothing
                End Try
                If AdsSymbolInfo1 Is Nothing Then
                    ' With silent set, a missing symbol returns 1 without any log entry; without
                    ' it the name is passed to cLog.msgBoxComm.
                    If silent Then Exit Function
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, flagLogAllSymbolNotFound)
                    Exit Function
                Else
                    size = AdsSymbolInfo1.Size
                    ' The "Datatype/Type/Size/Name" text only feeds error messages. A failure
                    ' while building it is ignored and keeps whatever prefix was already built, at
                    ' worst "ADST_VOID".
                    Try
                        adsTyp = AdsSymbolInfo1.Datatype.ToString
                        adsTyp = adsTyp & "/" & AdsSymbolInfo1.Type.ToString
                        adsTyp = adsTyp & "/" & AdsSymbolInfo1.Size.ToString
                        adsTyp = adsTyp & "/" & AdsSymbolInfo1.Name.ToString
                    Catch ex As Exception
                    End Try

                End If
                ' This is reached only with a non-null symbol, because the not-found branch always
                ' exits. Because "/" is floating division, each quotient is rounded to Integer
                ' with banker's rounding: a Size of 81 divided by 2 is 40.5, which is stored as
                ' 40.
                Select Case (AdsSymbolInfo1.Datatype)

                    Case AdsDatatypeId.ADST_INT16
                        size = AdsSymbolInfo1.Size / 2

                    Case AdsDatatypeId.ADST_INT32
                        size = AdsSymbolInfo1.Size / 4

                    Case AdsDatatypeId.ADST_INT64
                        size = AdsSymbolInfo1.Size / 8

                    Case AdsDatatypeId.ADST_INT8
                        size = AdsSymbolInfo1.Size

                    Case AdsDatatypeId.ADST_UINT16
                        size = AdsSymbolInfo1.Size / 2

                    Case AdsDatatypeId.ADST_UINT32
                        size = AdsSymbolInfo1.Size / 4

                    Case AdsDatatypeId.ADST_UINT64
                        size = AdsSymbolInfo1.Size / 8

                    Case AdsDatatypeId.ADST_UINT8
                        size = AdsSymbolInfo1.Size

                    Case AdsDatatypeId.ADST_REAL32
                        size = AdsSymbolInfo1.Size / 4

                    Case AdsDatatypeId.ADST_REAL64
                        size = AdsSymbolInfo1.Size / 8

                    Case AdsDatatypeId.ADST_STRING
                        size = AdsSymbolInfo1.Size / 2

                    Case AdsDatatypeId.ADST_BIT
                        size = AdsSymbolInfo1.Size

                    ' ADST_BIGTYPE is accepted only when the PLC type name is "INT", counted as
                    ' 2-byte elements. Any other named type goes to adsErrOut and leaves the
                    ' result at 1.
                    Case AdsDatatypeId.ADST_BIGTYPE
                        If AdsSymbolInfo1.Type = "INT" Then
                            size = AdsSymbolInfo1.Size / 2
                        Else
                            adsErrOut("Wrong BigType ReadSymbolSize", SPSVarName, adsTyp.ToString, Nothing)
                            Exit Function
                        End If

                    ' Any datatype without a case here is passed to adsErrOut under the label
                    ' "Wrong Type WriteToPLC" and leaves the result at 1.
                    Case Else
                        adsErrOut("Wrong Type WriteToPLC", SPSVarName, adsTyp.ToString, Nothing)
                        Exit Function

                End Select

                adsTyp = AdsSymbolInfo1.Type

                ' Success is signalled only after one of the datatype cases matched.
                ReadSymbolSize = 0
            Catch ex As Exception
                ' Any exception after the lookup goes to adsErrOut with the diagnostic text, and
                ' the result stays 1.
                adsErrOut("ReadSymbolSize", SPSVarName, adsTyp, ex)
            Finally
            End Try
        End If
    End Function


    ''' <summary>
    ''' Bestimmt Symbolgröße
    ''' </summary>
    Public Function getSymbol(ByVal SPSVarName As String, ByRef typName As String, ByRef size As Integer) As Long
        ' getSymbol works like ReadSymbolSize but also returns through typName the .NET type name
        ' matching the element type. For example, ADST_UINT16 with Size 8 gives typName "UInt16"
        ' and size 4. It has no silent option, so a missing symbol always goes to cLog.msgBoxComm.
        Dim AdsSymbolInfo1 As ITcAdsSymbol
        Dim dValues32(0) As Int32

        ' An empty name, zero size and result 1 are what the caller keeps on every path that exits
        ' before a type matches.
        typName = ""
        size = 0
        getSymbol = 1
        If (Not isRunning) Then

        Else
            Try

                If TwinCATVersion = 3 Then
                    If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
                End If
                Try
                    AdsSymbolInfo1 = ads.ReadSymbolInfo(SPSVarName)
                Catch exS1 As Exception
                    AdsSymbolInfo1 = Nothing
                End Try
                If AdsSymbolInfo1 Is Nothing Then
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, flagLogAllSymbolNotFound)
                    Exit Function
                Else
                    ' The raw byte size is stored first, so if the type is rejected below the
                    ' caller still sees that byte size, with an empty typName and result 1.
                    size = AdsSymbolInfo1.Size
                    Select Case (AdsSymbolInfo1.Datatype)

                        Case AdsDatatypeId.ADST_INT16
                            size = AdsSymbolInfo1.Size / 2
                            typName = "Int16"

                        Case AdsDatatypeId.ADST_INT32
                            size = AdsSymbolInfo1.Size / 4
                            typName = "Int32"

                        Case AdsDatatypeId.ADST_INT64
                            size = AdsSymbolInfo1.Size / 8
                            typName = "Int64"

                        Case AdsDatatypeId.ADST_INT8
                            size = AdsSymbolInfo1.Size
                            typName = "SByte"

                        Case AdsDatatypeId.ADST_UINT16
                            size = AdsSymbolInfo1.Size / 2
                            typName = "UInt16"

                        Case AdsDatatypeId.ADST_UINT32
                            size = AdsSymbolInfo1.Size / 4
                            typName = "UInt32"

                        Case AdsDatatypeId.ADST_UINT64
                            size = AdsSymbolInfo1.Size / 8
                            typName = "UInt64"

                        Case AdsDatatypeId.ADST_UINT8
                            size = AdsSymbolInfo1.Size
                            typName = "Byte"

                        Case AdsDatatypeId.ADST_REAL32
                            size = AdsSymbolInfo1.Size / 4
                            typName = "Single"

                        Case AdsDatatypeId.ADST_REAL64
                            size = AdsSymbolInfo1.Size / 8
                            typName = "Double"

                        Case AdsDatatypeId.ADST_STRING
                            size = AdsSymbolInfo1.Size / 2
                            typName = "String"

                        Case AdsDatatypeId.ADST_BIT
                            size = AdsSymbolInfo1.Size
                            typName = "Boolean"

                        Case AdsDatatypeId.ADST_BIGTYPE
                            ' BIGTYPE symbols of type "INT" get the same mapping as ADST_INT16:
                            ' Int16 with a count of Size / 2.
                            If AdsSymbolInfo1.Type = "INT" Then
                                size = AdsSymbolInfo1.Size / 2
                                typName = "Int16"
                            Else
                                adsErrOut("Wrong BigType ReadSymbolSize", SPSVarName, AdsSymbolInfo1.Type.ToString, Nothing)
                                Exit Function
                            End If

                        Case Else
                            adsErrOut("Wrong Type WriteToPLC", SPSVarName, AdsSymbolInfo1.Type.ToString, Nothing)
                            Exit Function

                    End Select


                End If


                getSymbol = 0
            Catch ex As Exception
                ' Unlike the other methods, the diagnostic text passed here is the fixed "None".
                adsErrOut("ReadSymbolSize", SPSVarName, "None", ex)
            Finally
            End Try
        End If



    End Function

    ''' <summary>
    ''' Reads a Boolean array that starts offset bytes past the symbol's start. The element count
    ''' equals the symbol's byte Size, capped by a positive maxValues. For example, Size 100, offset
    ''' 20 and maxValues 10 read 10 Booleans from IndexOffset + 20 and return 0.
    ''' </summary>
    Friend Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByVal offset As Long, ByRef bool() As Boolean, Optional ByVal maxValues As Integer = 0, Optional ByVal silent As Boolean = False) As Long

        Dim AdsSymbolInfo1 As ITcAdsSymbol
        Dim dValues32(0) As Int32
        Dim val32 As Object
        Dim adsTyp As String = "ADST_VOID"

        ReadFromPLC = 1

        ' The caller's array is replaced by a one-element array before anything else. Every
        ' failure path therefore hands back a single False element rather than the array passed
        ' in.
        ReDim bool(0)


        If (Not isRunning) Then

        Else
            Try
                'ADS raw channel

                If TwinCATVersion = 3 Then
                    If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
                End If
                Try
                    AdsSymbolInfo1 = ads.ReadSymbolInfo(SPSVarName)
                Catch exS1 As Exception
                    AdsSymbolInfo1 = Nothing
                End Try
                If AdsSymbolInfo1 Is Nothing Then
                    If silent Then Exit Function
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, flagLogAllSymbolNotFound)
                    Exit Function
                Else
                    Try
                        adsTyp = AdsSymbolInfo1.Datatype.ToString
                        adsTyp = adsTyp & "/" & AdsSymbolInfo1.Type.ToString
                        adsTyp = adsTyp & "/" & AdsSymbolInfo1.Size.ToString
                        adsTyp = adsTyp & "/" & AdsSymbolInfo1.Name.ToString
                    Catch ex As Exception
                    End Try

                    dValues32(0) = AdsSymbolInfo1.Size
                    ' The cap applies only when maxValues is positive and below Size; the default
                    ' 0 reads Size elements.
                    If maxValues > 0 Then
                        If AdsSymbolInfo1.Size > maxValues Then
                            dValues32(0) = maxValues
                        End If
                    End If
                    ' ReadAny returns an array of the requested type sized by dValues32(0), and
                    ' offset is added to the symbol's index offset as a byte address.
                    val32 = ads.ReadAny(AdsSymbolInfo1.IndexGroup, AdsSymbolInfo1.IndexOffset + offset, bool.GetType, dValues32)
                    'Ergebnis übertragen
                    bool = val32

                    ReadFromPLC = 0
                End If

            Catch ex As Exception
                ' After an exception the array keeps the single element set by ReDim, and the
                ' result stays 1.
                adsErrOut("ReadFromPLC bool()", SPSVarName, adsTyp.ToString, ex)
            Finally
            End Try
            ' This Return sits only in the running branch. When not running, the function ends
            ' with the 1 assigned at the top and the one-element array.
            Return ReadFromPLC
        End If


    End Function

    ''' <summary>
    ''' Integer overload that reads the whole symbol as 4-byte integers, Size / 4 of them, with no
    ''' offset or cap; for example, Size 40 reads 10 values. It follows the same
    ''' reset-to-one-element and 0/1 result rules as the Boolean overload.
    ''' </summary>
    Friend Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef val() As Integer, Optional ByVal silent As Boolean = False) As Long

        Dim AdsSymbolInfo1 As ITcAdsSymbol
        Dim dValues32(0) As Int32
        Dim val32 As Object
        Dim adsTyp As String = "ADST_VOID"

        ReadFromPLC = 1

        ReDim val(0)


        If (Not isRunning) Then

        Else
            Try
                'ADS raw channel

                If TwinCATVersion = 3 Then
                    If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
                End If
                Try
                    AdsSymbolInfo1 = ads.ReadSymbolInfo(SPSVarName)
                Catch exS1 As Exception
                    AdsSymbolInfo1 = Nothing
                End Try
                If AdsSymbolInfo1 Is Nothing Then
                    If silent Then Exit Function
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, flagLogAllSymbolNotFound)
                    Exit Function
                Else
                    Try
                        adsTyp = AdsSymbolInfo1.Datatype.ToString
                        adsTyp = adsTyp & "/" & AdsSymbolInfo1.Type.ToString
                        adsTyp = adsTyp & "/" & AdsSymbolInfo1.Size.ToString
                        adsTyp = adsTyp & "/" & AdsSymbolInfo1.Name.ToString
                    Catch ex As Exception
                    End Try

                    ' Size / 4 is a floating quotient rounded to Integer, so a size that is not a
                    ' multiple of 4 gets a rounded count: Size 6 gives 1.5, which becomes 2.
                    dValues32(0) = AdsSymbolInfo1.Size / 4
                    val32 = ads.ReadAny(AdsSymbolInfo1.IndexGroup, AdsSymbolInfo1.IndexOffset, val.GetType(), dValues32)
                    'Ergebnis übertragen
                    val = val32

                    ReadFromPLC = 0
                End If

            Catch ex As Exception
                adsErrOut("ReadFromPLC Int32()", SPSVarName, adsTyp.ToString, ex)
            Finally
            End Try
        End If
    End Function

    ''' <summary>
    ''' Writes one value after converting it to the .NET type whose width matches the symbol's ADS
    ''' datatype. WriteAny marshals val by its runtime type, so the conversion decides how many
    ''' bytes are written. For example, the Integer 5 written to an ADST_INT16 symbol becomes an
    ''' Int16 and fills 2 bytes.
    ''' </summary>
    Public Overridable Function WriteToPLC(ByVal SPSVarName As String, ByVal value As Object, Optional ByVal silent As Boolean = False) As Long


        Dim AdsSymbolInfo1 As ITcAdsSymbol
        Dim val As Object                     ' Value
        Dim dValues32(0) As Int32

        Dim rvStr As String
        Dim adsTyp As String = "ADST_VOID"
        ' val starts as "" and the result as 1, so any exit before a successful WriteAny reports
        ' failure.
        val = ""
        WriteToPLC = 1 'Failure
        ' Unlike the read methods, the not-running check sits outside the Try and exits at once
        ' with 1.
        If (Not isRunning) Then Exit Function
        Try
            'ADS raw channel
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
            End If
            Try
                AdsSymbolInfo1 = ads.ReadSymbolInfo(SPSVarName)

            Catch exS1 As Exception

                AdsSymbolInfo1 = Nothing
            End Try

            If AdsSymbolInfo1 Is Nothing Then
                ' With silent set, a missing symbol returns 1 without a log entry.
                If silent Then Exit Function

                'Fehler: Symbol nicht vorhanden ...
                Dim msg = "Symbol not found ! Var:" & SPSVarName
                cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, flagLogAllSymbolNotFound)
                Exit Function
            Else
                Try
                    adsTyp = AdsSymbolInfo1.Datatype.ToString
                    adsTyp = adsTyp & "/" & AdsSymbolInfo1.Type.ToString
                    adsTyp = adsTyp & "/" & AdsSymbolInfo1.Size.ToString
                    adsTyp = adsTyp & "/" & AdsSymbolInfo1.Name.ToString
                Catch ex As Exception
                End Try

                ' Conversion errors are caught by this inner Try rather than the outer handler, so
                ' the fallback below can decide whether a default is still written.
                Try

                    Select Case (AdsSymbolInfo1.Datatype)

                        Case AdsDatatypeId.ADST_INT16
                            val = Convert.ToInt16(value)

                        Case AdsDatatypeId.ADST_INT32
                            val = Convert.ToInt32(value)

                        Case AdsDatatypeId.ADST_INT64
                            val = Convert.ToInt64(value)

                        Case AdsDatatypeId.ADST_INT8
                            val = Convert.ToSByte(value)

                        Case AdsDatatypeId.ADST_UINT16
                            val = Convert.ToUInt16(value)

                        Case AdsDatatypeId.ADST_UINT32
                            val = Convert.ToUInt32(value)

                        Case AdsDatatypeId.ADST_UINT64
                            val = Convert.ToUInt64(value)

                        Case AdsDatatypeId.ADST_UINT8
                            val = Convert.ToByte(value)

                        ' For string input the decimal separator is swapped to the current
                        ' culture's one before Convert.ToSingle, which parses with the current
                        ' culture. In a culture using ",", "3.5" becomes "3,5" and parses as 3.5.
                        ' A string holding both separators, such as "1.000,5", becomes "1,000,5",
                        ' fails to parse and takes the fallback path.
                        Case AdsDatatypeId.ADST_REAL32
                            'Kontrolle Gleitkomma...
                            Try
                                ' If value is Nothing, GetType throws. That exception is ignored
                                ' here, and the conversion below still runs on the original value.
                                If value.GetType().Name = "String" Then
                                    rvStr = value
                                    If CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                                        If rvStr.Contains(".") Then
                                            rvStr = rvStr.Replace(".", ",")
                                            value = rvStr
                                        End If
                                    End If

                                    If CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "." Then
                                        If rvStr.Contains(",") Then
                                            rvStr = rvStr.Replace(",", ".")
                                            value = rvStr
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            val = Convert.ToSingle(value)

                        Case AdsDatatypeId.ADST_REAL64
                            'Kontrolle Gleitkomma...
                            Try
                                If value.GetType().Name = "String" Then
                                    rvStr = value
                                    If CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                                        If rvStr.Contains(".") Then
                                            rvStr = rvStr.Replace(".", ",")
                                            value = rvStr
                                        End If
                                    End If

                                    If CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "." Then
                                        If rvStr.Contains(",") Then
                                            rvStr = rvStr.Replace(",", ".")
                                            value = rvStr
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            val = Convert.ToDouble(value)

                        ' Strings are passed through unconverted; the length is handled at the
                        ' write below.
                        Case AdsDatatypeId.ADST_STRING
                            val = value

                        Case AdsDatatypeId.ADST_BIT
                            ' CBool accepts numbers and "True"/"False" text, and any nonzero
                            ' number gives True.
                            val = CBool(value)

                        Case AdsDatatypeId.ADST_BIGTYPE
                            'TwinCAT 3 small Endian
                            adsTyp = AdsSymbolInfo1.Type.ToString
                            ' For BIGTYPE the upper-cased PLC type name picks the conversion, so
                            ' "dint" and "DINT" are treated alike, and TIME is written as UInt32.
                            ' adsTyp has just been narrowed to that type name, so later conversion
                            ' errors report it.
                            Select Case (AdsSymbolInfo1.Type.ToString.ToUpper)

                                Case "SINT"
                                    val = Convert.ToSByte(value)
                                Case "INT"
                                    val = Convert.ToInt16(value)
                                Case "UINT"
                                    val = Convert.ToUInt16(value)
                                Case "DINT"
                                    val = Convert.ToInt32(value)
                                Case "UDINT"
                                    val = Convert.ToUInt32(value)
                                Case "LREAL"
                                    val = Convert.ToDouble(value)
                                Case "REAL"
                                    val = Convert.ToSingle(value)
                                Case "TIME"
                                    val = Convert.ToUInt32(value)
                                Case Else
                                    ' Unnamed types fall back to their byte size. An 8-byte value
                                    ' is written as a 64-bit integer, and any size other than 1, 2, 4 or 8
                                    ' is rejected.
                                    Select Case (AdsSymbolInfo1.Size)
                                        Case 1
                                            val = Convert.ToByte(value)
                                        Case 2
                                            val = Convert.ToInt16(value)
                                        Case 4
                                            val = Convert.ToInt32(value)
                                        Case 8
                                            val = Convert.ToInt64(value)
                                        Case Else
                                            adsErrOut("Wrong BigType WriteToPLC", SPSVarName, AdsSymbolInfo1.Type.ToString, Nothing)
                                            Exit Function
                                    End Select
                            End Select

                        Case Else
                            adsErrOut("Wrong Type WriteToPLC", SPSVarName, AdsSymbolInfo1.Datatype.ToString, Nothing)
                            Exit Function

                    End Select

                Catch ex As Exception
                    'Fehler bei der Konvertierung
                    Try

                        ' After a failed conversion, val is set to the datatype's zero value (""
                        ' for strings, False for BIT). For BIGTYPE the same conversion is tried
                        ' again on the same input. If it fails again, the ex2 handler reports it.
                        ' Names that used the size-based fallback above fall into Case Else here
                        ' and are reported as a wrong BigType.
                        Select Case (AdsSymbolInfo1.Datatype)

                            Case AdsDatatypeId.ADST_INT16
                                val = Convert.ToInt16(0)

                            Case AdsDatatypeId.ADST_INT32
                                val = Convert.ToInt32(0)

                            Case AdsDatatypeId.ADST_INT64
                                val = Convert.ToInt64(0)

                            Case AdsDatatypeId.ADST_INT8
                                val = Convert.ToByte(0)

                            Case AdsDatatypeId.ADST_UINT16
                                val = Convert.ToUInt16(0)

                            Case AdsDatatypeId.ADST_UINT32
                                val = Convert.ToUInt32(0)

                            Case AdsDatatypeId.ADST_UINT64
                                val = Convert.ToUInt64(0)

                            Case AdsDatatypeId.ADST_UINT8
                                val = Convert.ToByte(0)

                            Case AdsDatatypeId.ADST_REAL32
                                val = Convert.ToSingle(0)

                            Case AdsDatatypeId.ADST_REAL64
                                val = Convert.ToDouble(0)

                            Case AdsDatatypeId.ADST_STRING
                                val = ""

                            Case AdsDatatypeId.ADST_BIT
                                val = Convert.ToBoolean(0)

                            Case AdsDatatypeId.ADST_BIGTYPE
                                'TwinCAT 3 small Endian
                                Select Case (AdsSymbolInfo1.Type.ToString.ToUpper)

                                    Case "INT"
                                        val = Convert.ToInt16(value)

                                    Case "UINT"
                                        val = Convert.ToUInt16(value)

                                    Case "DINT"
                                        val = Convert.ToInt32(value)

                                    Case "UDINT"
                                        val = Convert.ToUInt32(value)

                                    Case "LREAL"
                                        val = Convert.ToDouble(value)

                                    Case "REAL"
                                        val = Convert.ToSingle(value)

                                    Case "TIME"
                                        val = Convert.ToUInt32(value)

                                    Case Else
                                        adsErrOut("Wrong BigType WriteToPLC", SPSVarName, AdsSymbolInfo1.Type.ToString, Nothing)
                                        Exit Function
                                End Select

                            Case Else
                                adsErrOut("Wrong Type WriteToPLC", SPSVarName, AdsSymbolInfo1.Datatype.ToString, Nothing)
                                Exit Function
                        End Select

                        'Fehlermeldung hinzufügen.
                        If value.ToString <> "" Then
                            ' A non-empty input that failed to convert is reported and returns 1
                            ' without writing. Only an empty input gets past this check: writing
                            ' "" to an ADST_INT16 symbol fails Convert.ToInt16, falls back to 0,
                            ' and then writes 0 with result 0.
                            adsErrOut("Error convert Value: " & value.ToString & " (WriteToPLC)", SPSVarName, adsTyp.ToString, ex)
                            Exit Function
                        End If
                    Catch ex2 As Exception
                        ' Reached when the fallback itself throws, such as a BIGTYPE input failing
                        ' its second conversion. The original exception ex is what gets reported,
                        ' not ex2.
                        adsErrOut("Error convert Value: " & value.ToString & " (WriteToPLC)", SPSVarName, adsTyp.ToString, ex)
                        Exit Function
                    End Try
                Finally

                End Try

                ' Only ADST_STRING passes an explicit element count. Every other type relies on
                ' the width of the converted val.
                If AdsSymbolInfo1.Datatype = AdsDatatypeId.ADST_STRING Then
                    ' The STRING buffer size (the "SIZE" attribute of a declared
                    ' STRING variable) is used as the array size parameter
                    ' to make sure the complete buffer is written (0-terminated)
                    ' even if the string contains more than one '0' char at the end...
                    dValues32(0) = AdsSymbolInfo1.Size
                    ads.WriteAny(AdsSymbolInfo1.IndexGroup, AdsSymbolInfo1.IndexOffset, val, dValues32)
                    Return 0
                Else
                    ' val always holds a converted value of the symbol's width here, because every
                    ' unmatched datatype or type name exited above.
                    ads.WriteAny(AdsSymbolInfo1.IndexGroup, AdsSymbolInfo1.IndexOffset, val)
                    Return 0
                End If

            End If
        Catch ex As Exception
            ' Lookup exceptions are already handled inside, so this catches failures of WriteAny
            ' and anything outside the conversion Try; the result stays 1.
            adsErrOut("WriteToPLC", SPSVarName, adsTyp.ToString, ex)
        Finally

        End Try
    End Function

End Class
