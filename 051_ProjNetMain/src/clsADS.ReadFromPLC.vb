' Reads single PLC variables over TwinCAT ADS by symbol name and converts them into the caller's
' variable, and registers control bindings for later updates. Every ReadFromPLC overload follows
' the same path: give up unless isRunning, prefix dot-leading names with the global variable list
' name when TwinCAT 3 is configured, look the symbol up with ReadSymbolInfo, map its ADS datatype
' to a .NET type through modADS, read it by index group and offset, then cast. Each returns 1
' until the read and conversion succeed and only then 0, so callers test for 0. Failures are
' reported through adsErrOut or cLog.msgBoxComm instead of being thrown. addConnect hands a filled
' clsAdsConnData to connectVar with doUpdate as its callback.
Option Strict Off
Option Explicit On

Imports System.Diagnostics
Imports TwinCAT.Ads

Partial Public Class clsADS

#Region "Connector"


    ''' <summary>
    ''' Reads a variable as text. For STRING symbols the one-element length array carries the symbol
    ''' size into ReadAny, so the whole declared string buffer is read. Every other mapped type is
    ''' read as its scalar and turned into text by CStr, so a BOOL comes back as "True" or "False".
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef strVal As String, Optional ByVal silent As Boolean = False) As Long
        Dim adsSymbol As TwinCAT.Ads.ITcAdsSymbol
        Dim typ As Type
        Dim length(0) As Integer
        Dim value As Object
        Dim adstype As String = "ADST_VOID"

        ' Failure is the default result and is switched to 0 only after the value has been
        ' converted. Any early Exit Function or caught exception therefore leaves 1 and an empty
        ' strVal.
        ReadFromPLC = 1
        strVal = ""
        ' When not running, nothing is logged at all; the caller only sees 1 and the cleared
        ' output.
        If Not isRunning Then Exit Function

        Try
            If modConnBuilder.TwinCATVersion = 3 Then
                ' Only names beginning with a dot are qualified, so ".bStart" becomes GVLName &
                ' ".bStart". Names that already carry a prefix pass through unchanged, as do all
                ' names when the version is not 3.
                If SPSVarName.StartsWith(".") Then SPSVarName = modConnBuilder.GVLName & SPSVarName
            End If
            ' Lookup errors are turned into Nothing here, so an unknown symbol goes through the
            ' silent check below instead of the outer handler, which would log regardless of
            ' silent.
            Try
                adsSymbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                adsSymbol = Nothing
            End Try
            If adsSymbol Is Nothing Then
                ' With silent set, a missing symbol is not reported at all, which lets callers
                ' probe for optional variables; the result is still 1.
                If Not silent Then
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, modConnBuilder.flagLogAllSymbolNotFound)
                End If
                Exit Function
            Else
                ' The datatype, type name, size and name are joined with slashes only for the
                ' error text passed to adsErrOut. A failure part-way keeps what was built so far,
                ' and an unresolved symbol leaves "ADST_VOID".
                Try
                    adstype = adsSymbol.Datatype.ToString
                    adstype = adstype & "/" & adsSymbol.Type.ToString
                    adstype = adstype & "/" & adsSymbol.Size.ToString
                    adstype = adstype & "/" & adsSymbol.Name.ToString
                Catch ex As Exception
                End Try
            End If
            length(0) = adsSymbol.Size
            ' A Nothing type means modADS has no mapping for this ADS datatype. This is reported
            ' even when silent is set, since silent only covers the not-found case.
            typ = modADS.getTypeFromADSType(adsSymbol)
            If (typ Is Nothing) Then
                adsErrOut("Type not supported! ReadFromPLC strVal", SPSVarName, adstype.ToString, Nothing)
                Exit Function
            End If
            ' The length array, holding the symbol size, is passed to ReadAny only for string
            ' symbols; other types are read by type alone.
            If (adsSymbol.Datatype = TwinCAT.Ads.AdsDatatypeId.ADST_STRING) Then
                value = ads.ReadAny(adsSymbol.IndexGroup, adsSymbol.IndexOffset, typ, length)
            Else
                value = ads.ReadAny(adsSymbol.IndexGroup, adsSymbol.IndexOffset, typ)
            End If
            strVal = CStr(value)
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC bool()", SPSVarName, adstype.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads a variable as Boolean. The symbol may be of any datatype modADS can map, and the read
    ''' object is converted with CBool, so a numeric PLC value of 0 gives False and any other number
    ''' gives True.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef boolVal As Boolean, Optional ByVal silent As Boolean = False) As Long
        Dim adsSymbol As TwinCAT.Ads.ITcAdsSymbol
        Dim typ As Type
        Dim length(0) As Integer
        Dim value As Object
        Dim adstype As String = "ADST_VOID"

        ReadFromPLC = 1
        boolVal = False
        If Not isRunning Then Exit Function

        Try
            value = False
            If modConnBuilder.TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = modConnBuilder.GVLName & SPSVarName
            End If
            Try
                adsSymbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                adsSymbol = Nothing
            End Try
            If adsSymbol Is Nothing Then
                If Not silent Then
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, modConnBuilder.flagLogAllSymbolNotFound)
                End If
                Exit Function
            Else
                Try
                    adstype = adsSymbol.Datatype.ToString
                    adstype = adstype & "/" & adsSymbol.Type.ToString
                    adstype = adstype & "/" & adsSymbol.Size.ToString
                    adstype = adstype & "/" & adsSymbol.Name.ToString
                Catch ex As Exception
                End Try
            End If
            length(0) = adsSymbol.Size
            typ = modADS.getTypeFromADSType(adsSymbol)
            ' Unlike the string overload, an unmapped type exits here without any log entry, so
            ' the caller only sees the result 1 with boolVal False.
            If (typ Is Nothing) Then Exit Function

            value = ads.ReadAny(adsSymbol.IndexGroup, adsSymbol.IndexOffset, typ)
            ' If the read object cannot be converted to Boolean, CBool throws into the outer
            ' handler, which logs the error and keeps the result at 1.
            boolVal = CBool(value)
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC boolVal", SPSVarName, adstype.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads a variable into a 16-bit signed integer. The output is cleared to 0 before any check,
    ''' so callers never see a stale value after a failure.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Int16, Optional ByVal silent As Boolean = False) As Long
        Dim adsSymbol As TwinCAT.Ads.ITcAdsSymbol
        Dim typ As Type
        Dim length(0) As Integer
        Dim value As Object
        Dim adstype As String = "ADST_VOID"

        ReadFromPLC = 1
        Val = 0
        If Not isRunning Then Exit Function

        Try
            value = 0
            If modConnBuilder.TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = modConnBuilder.GVLName & SPSVarName
            End If
            Try
                adsSymbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                adsSymbol = Nothing
            End Try
            If adsSymbol Is Nothing Then
                If Not silent Then
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, modConnBuilder.flagLogAllSymbolNotFound)
                End If
                Exit Function
            Else
                Try
                    adstype = adsSymbol.Datatype.ToString
                    adstype = adstype & "/" & adsSymbol.Type.ToString
                    adstype = adstype & "/" & adsSymbol.Size.ToString
                    adstype = adstype & "/" & adsSymbol.Name.ToString
                Catch ex As Exception
                End Try
            End If
            length(0) = adsSymbol.Size
            typ = modADS.getTypeFromADSType(adsSymbol)
            ' As in the Boolean overload, an unmapped type returns 1 silently without reaching
            ' adsErrOut.
            If (typ Is Nothing) Then Exit Function

            value = ads.ReadAny(adsSymbol.IndexGroup, adsSymbol.IndexOffset, typ)
            ' CShort rejects values outside -32768 to 32767, so a DINT holding 40000 raises an
            ' overflow that the outer handler logs, leaving Val at 0 and the result at 1. A REAL
            ' of 2.5 becomes 2, because Visual Basic rounds halves to even.
            Val = CShort(value)
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC Int16", SPSVarName, adstype.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads a variable into a 32-bit signed integer. Both unmapped types and string symbols are
    ''' logged as errors; no text-to-number conversion is attempted.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Int32, Optional ByVal silent As Boolean = False) As Long
        Dim adsSymbol As TwinCAT.Ads.ITcAdsSymbol
        Dim typ As Type
        Dim length(0) As Integer
        Dim value As Object
        Dim adstype As String = "ADST_VOID"

        ReadFromPLC = 1
        Val = 0
        If Not isRunning Then Exit Function

        Try
            value = 0
            If modConnBuilder.TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = modConnBuilder.GVLName & SPSVarName
            End If
            Try
                adsSymbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                adsSymbol = Nothing
            End Try
            If adsSymbol Is Nothing Then
                If Not silent Then
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, modConnBuilder.flagLogAllSymbolNotFound)
                End If
                Exit Function
            Else
                Try
                    adstype = adsSymbol.Datatype.ToString
                    adstype = adstype & "/" & adsSymbol.Type.ToString
                    adstype = adstype & "/" & adsSymbol.Size.ToString
                    adstype = adstype & "/" & adsSymbol.Name.ToString
                Catch ex As Exception
                End Try
            End If
            length(0) = adsSymbol.Size
            typ = modADS.getTypeFromADSType(adsSymbol)
            If (typ Is Nothing) Then
                adsErrOut("Type not implemented ReadFromPLC Int32", SPSVarName, adstype.ToString, Nothing)
                Exit Function
            End If
            ' String symbols are refused before reading, so a STRING holding "42" is reported as a
            ' wrong type instead of being parsed.
            If (adsSymbol.Datatype <> TwinCAT.Ads.AdsDatatypeId.ADST_STRING) Then
                value = ads.ReadAny(adsSymbol.IndexGroup, adsSymbol.IndexOffset, typ)
            Else
                adsErrOut("Wrong Type ReadFromPLC Int32", SPSVarName, adstype.ToString, Nothing)
                Exit Function
            End If
            ' CInt rounds fractional values to the nearest integer with halves to even, so a REAL
            ' 3.5 gives 4 and 2.5 gives 2. Values beyond the Int32 range throw into the outer
            ' handler.
            Val = CInt(value)
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC Int32", SPSVarName, adstype.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads a variable into a Byte, with the same lookup and error path as the Int32 overload
    ''' except that string symbols are not refused before the read.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Byte, Optional ByVal silent As Boolean = False) As Long
        Dim adsSymbol As TwinCAT.Ads.ITcAdsSymbol
        Dim typ As Type
        Dim length(0) As Integer
        Dim value As Object
        Dim adstype As String = "ADST_VOID"

        ReadFromPLC = 1
        Val = 0
        If Not isRunning Then Exit Function

        Try
            value = 0
            If modConnBuilder.TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = modConnBuilder.GVLName & SPSVarName
            End If
            Try
                adsSymbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                adsSymbol = Nothing
            End Try
            If adsSymbol Is Nothing Then
                If Not silent Then
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, modConnBuilder.flagLogAllSymbolNotFound)
                End If
                Exit Function
            Else
                Try
                    adstype = adsSymbol.Datatype.ToString
                    adstype = adstype & "/" & adsSymbol.Type.ToString
                    adstype = adstype & "/" & adsSymbol.Size.ToString
                    adstype = adstype & "/" & adsSymbol.Name.ToString
                Catch ex As Exception
                End Try
            End If
            length(0) = adsSymbol.Size
            typ = modADS.getTypeFromADSType(adsSymbol)
            If (typ Is Nothing) Then
                adsErrOut("Type not implemented ReadFromPLC Byte", SPSVarName, adstype.ToString, Nothing)
                Exit Function
            End If

            value = ads.ReadAny(adsSymbol.IndexGroup, adsSymbol.IndexOffset, typ)
            ' CByte only accepts 0 to 255. A PLC value of 300 or -1 throws an overflow, which the
            ' outer handler logs, leaving Val at 0 and the result at 1.
            Val = CByte(value)
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC Byte", SPSVarName, adstype.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads a variable as a single-precision float. Integer PLC values are widened by CSng, so a
    ''' DINT 16777217 loses precision and arrives as 16777216.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Single, Optional ByVal silent As Boolean = False) As Long
        Dim adsSymbol As TwinCAT.Ads.ITcAdsSymbol
        Dim typ As Type
        Dim length(0) As Integer
        Dim value As Object
        Dim adstype As String = "ADST_VOID"

        ReadFromPLC = 1
        Val = 0.0!
        If Not isRunning Then Exit Function

        Try
            value = 0
            If modConnBuilder.TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = modConnBuilder.GVLName & SPSVarName
            End If
            Try
                adsSymbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                adsSymbol = Nothing
            End Try
            If adsSymbol Is Nothing Then
                If Not silent Then
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, modConnBuilder.flagLogAllSymbolNotFound)
                End If
                Exit Function
            Else
                Try
                    adstype = adsSymbol.Datatype.ToString
                    adstype = adstype & "/" & adsSymbol.Type.ToString
                    adstype = adstype & "/" & adsSymbol.Size.ToString
                    adstype = adstype & "/" & adsSymbol.Name.ToString
                Catch ex As Exception
                End Try
            End If
            length(0) = adsSymbol.Size
            typ = modADS.getTypeFromADSType(adsSymbol)
            If (typ Is Nothing) Then
                adsErrOut("Type not implemented ReadFromPLC Single", SPSVarName, adstype.ToString, Nothing)
                Exit Function
            End If

            value = ads.ReadAny(adsSymbol.IndexGroup, adsSymbol.IndexOffset, typ)
            Val = CSng(value)
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC Single", SPSVarName, adstype.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads a variable as a double-precision float. Numeric types widen through CDbl, while a
    ''' string value is parsed, so non-numeric text throws into the outer handler and the result
    ''' stays 1.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Double, Optional ByVal silent As Boolean = False) As Long
        Dim adsSymbol As TwinCAT.Ads.ITcAdsSymbol
        Dim typ As Type
        Dim length(0) As Integer
        Dim value As Object
        Dim adstype As String = "ADST_VOID"

        ReadFromPLC = 1
        Val = 0.0
        If Not isRunning Then Exit Function

        Try
            value = 0
            If modConnBuilder.TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = modConnBuilder.GVLName & SPSVarName
            End If
            Try
                adsSymbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                adsSymbol = Nothing
            End Try
            If adsSymbol Is Nothing Then
                If Not silent Then
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, modConnBuilder.flagLogAllSymbolNotFound)
                End If
                Exit Function
            Else
                Try
                    adstype = adsSymbol.Datatype.ToString
                    adstype = adstype & "/" & adsSymbol.Type.ToString
                    adstype = adstype & "/" & adsSymbol.Size.ToString
                    adstype = adstype & "/" & adsSymbol.Name.ToString
                Catch ex As Exception
                End Try
            End If
            length(0) = adsSymbol.Size
            typ = modADS.getTypeFromADSType(adsSymbol)
            If (typ Is Nothing) Then
                adsErrOut("Type not implemented ReadFromPLC Double", SPSVarName, adstype.ToString, Nothing)
                Exit Function
            End If

            value = ads.ReadAny(adsSymbol.IndexGroup, adsSymbol.IndexOffset, typ)
            Val = CDbl(value)
            ReadFromPLC = 0
        Catch ex As Exception
            adsErrOut("ReadFromPLC Single", SPSVarName, adstype.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads a PLC array of fixed-length strings into a new .NET string array. The element count
    ''' comes from the symbol size divided by the per-element byte length parsed from the type name,
    ''' not from the declared bounds. strVal is replaced by a freshly dimensioned array only when
    ''' every parse step succeeds.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef strVal() As String, Optional ByVal silent As Boolean = False) As Long
        Dim adsSymbol As TwinCAT.Ads.ITcAdsSymbol
        Dim typ As Type
        Dim ArrayVal As TwinCAT.Ads.AdsStream
        Dim ArrayReader As TwinCAT.Ads.AdsBinaryReader
        Dim length(0) As Integer
        Dim str As String
        Dim lBound As Integer
        Dim uBound As Integer
        Dim strLen As Integer
        Dim countElements As Integer
        Dim adstype As String = "ADST_VOID"

        ' Unlike the scalar overloads, strVal is not cleared first, so on failure the caller keeps
        ' whatever array it passed in.
        ReadFromPLC = 1
        If Not isRunning Then Exit Function

        Try
            If modConnBuilder.TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = modConnBuilder.GVLName & SPSVarName
            End If
            Try
                adsSymbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                adsSymbol = Nothing
            End Try
            If adsSymbol Is Nothing Then
                If Not silent Then
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, modConnBuilder.flagLogAllSymbolNotFound)
                End If
                Exit Function
            Else
                Try
                    adstype = adsSymbol.Datatype.ToString
                    adstype = adstype & "/" & adsSymbol.Type.ToString
                    adstype = adstype & "/" & adsSymbol.Size.ToString
                    adstype = adstype & "/" & adsSymbol.Name.ToString
                Catch ex As Exception
                End Try
            End If
            length(0) = adsSymbol.Size
            typ = modADS.getTypeFromADSType(adsSymbol)

            ' Only structured symbols (ADST_BIGTYPE) are accepted here. Any other datatype is
            ' reported as not being a string array.
            If (adsSymbol.Datatype = TwinCAT.Ads.AdsDatatypeId.ADST_BIGTYPE) Then
                length(0) = 80
                ' The raw bytes of the whole array are read into a stream sized to the symbol, and
                ' the binary reader then walks that buffer element by element.
                ArrayVal = New TwinCAT.Ads.AdsStream(adsSymbol.Size)
                ArrayReader = New TwinCAT.Ads.AdsBinaryReader(ArrayVal)
                ads.Read(adsSymbol.IndexGroup, adsSymbol.IndexOffset, ArrayVal, 0, adsSymbol.Size)
                str = adsSymbol.Type.ToString
                ' The declaration text is parsed by character position. For "ARRAY [0..9] OF
                ' STRING(80)", InStr finds "[" at 1-based position 7, so the 0-based Substring(7)
                ' starts at "0..9]" and Val reads 0 as the lower bound.
                If (str.StartsWith("ARRAY")) Then
                    lBound = InStr(str, "[")
                    If (lBound > 0) Then
                        lBound = CInt(Val(str.Substring(lBound)))
                        uBound = InStr(str, "..")
                        If (uBound > 0) Then
                            ' InStr gives the 1-based position of "..", which is 9 in the example.
                            ' Substring(10) skips both dots and starts at "9]", so Val yields 9 as
                            ' the upper bound, which must be above 0 to continue.
                            uBound = CInt(Val(str.Substring(uBound + 1)))
                            strLen = InStr(str, "STRING(")
                            If (strLen > 0) Then
                                ' "STRING(" starts at 1-based position 17 in the example, and
                                ' adding 6 lands Substring just past the parenthesis at "80)", so
                                ' Val reads 80. A type name without an explicit string length
                                ' fails this test, and the result stays 1.
                                strLen = CInt(Val(str.Substring(strLen + 6)))
                                If (strLen > 0) Then
                                    ' Each PLC string occupies one extra byte for its terminator,
                                    ' so STRING(80) takes 81 bytes per element.
                                    strLen = strLen + 1
                                    If (uBound > 0) Then
                                        countElements = uBound - lBound
                                        ' The count comes from the byte size: 810 bytes divided by
                                        ' 81 gives 10 elements in the example. Assigning the
                                        ' division result to an Integer rounds it under Option
                                        ' Strict Off.
                                        countElements = adsSymbol.Size / strLen
                                        ReDim strVal(countElements - 1)
                                        For idx As Integer = 0 To countElements - 1
                                            ' Each call consumes strLen bytes from the stream, so
                                            ' successive calls step through the elements in order.
                                            str = ArrayReader.ReadPlcString(strLen)
                                            strVal(idx) = str
                                        Next
                                        ReadFromPLC = 0
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' Any parse step that falls through leaves the result at 1 and is logged once
                ' here, without saying which step failed.
                If (ReadFromPLC <> 0) Then adsErrOut("Wrong Type ReadFromPLC String()", SPSVarName, adstype.ToString, Nothing)
            Else
                adsErrOut("Wrong Type ReadFromPLC String() (no String)", SPSVarName, adstype.ToString, Nothing)
            End If
        Catch ex As Exception
            adsErrOut("Wrong Type ReadFromPLC String()", SPSVarName, adstype.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads one element of a PLC array of 81-byte strings, chosen by a zero-based offset, without
    ''' fetching the rest of the array.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByVal offset As Int64, ByRef strVal As String, Optional ByVal silent As Boolean = False) As Long
        Dim adsSymbol As TwinCAT.Ads.ITcAdsSymbol
        Dim typ As Type
        Dim length(0) As Integer
        Dim value As Object
        Dim adstype As String = "ADST_VOID"

        ReadFromPLC = 1
        strVal = ""
        If Not isRunning Then Exit Function

        Try
            If modConnBuilder.TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = modConnBuilder.GVLName & SPSVarName
            End If
            Try
                adsSymbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                adsSymbol = Nothing
            End Try
            If adsSymbol Is Nothing Then
                If Not silent Then
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, modConnBuilder.flagLogAllSymbolNotFound)
                End If
                Exit Function
            Else
                Try
                    adstype = adsSymbol.Datatype.ToString
                    adstype = adstype & "/" & adsSymbol.Type.ToString
                    adstype = adstype & "/" & adsSymbol.Size.ToString
                    adstype = adstype & "/" & adsSymbol.Name.ToString
                Catch ex As Exception
                End Try
            End If
            length(0) = adsSymbol.Size
            ' Only structured symbols are handled. For any other datatype the function returns 1
            ' without logging anything.
            If (adsSymbol.Datatype = TwinCAT.Ads.AdsDatatypeId.ADST_BIGTYPE) Then
                length(0) = 81
                ' The symbol must be a whole number of 81-byte elements, that is 80 characters
                ' plus a terminator. A size of 810 passes; a size of 800 does not.
                If ((adsSymbol.Size Mod 81) = 0) Then
                    typ = Type.GetType("System.String")
                    ' The element address is derived from the base offset, so offset 2 reads at
                    ' IndexOffset + 162. The length of 81 makes ReadAny return just that one
                    ' string.
                    value = ads.ReadAny(adsSymbol.IndexGroup, adsSymbol.IndexOffset + (offset * 81), typ, length)
                    strVal = CStr(value)
                    ReadFromPLC = 0
                Else
                    adsErrOut("Wrong Type ReadFromPLC StrVal Typsize <> 80", SPSVarName, adstype.ToString, Nothing)
                    Exit Function
                End If
            End If
        Catch ex As Exception
            adsErrOut("ReadFromPLC StrVal", SPSVarName, adstype.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads a variable of any type modADS can map, including arrays, and hands it back untyped.
    ''' modADS decides both the .NET type and whether the symbol is treated as an array.
    ''' </summary>
    Public Overridable Function ReadFromPLC(ByVal SPSVarName As String, ByRef Val As Object, Optional ByVal silent As Boolean = False) As Long
        Dim adsSymbol As TwinCAT.Ads.ITcAdsSymbol
        Dim typ As Type
        Dim length(0) As Integer
        Dim value As Object
        Dim adstype As String = "ADST_VOID"
        Dim isArray As Boolean = False

        ReadFromPLC = 1
        Val = Nothing
        If Not isRunning Then Exit Function

        Try
            If modConnBuilder.TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then SPSVarName = modConnBuilder.GVLName & SPSVarName
            End If
            Try
                adsSymbol = ads.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                adsSymbol = Nothing
            End Try
            If adsSymbol Is Nothing Then
                If Not silent Then
                    Dim msg = "Symbol not found ! Var:" & SPSVarName
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, modConnBuilder.flagLogAllSymbolNotFound)
                End If
                Exit Function
            Else
                Try
                    adstype = adsSymbol.Datatype.ToString
                    adstype = adstype & "/" & adsSymbol.Type.ToString
                    adstype = adstype & "/" & adsSymbol.Size.ToString
                    adstype = adstype & "/" & adsSymbol.Name.ToString
                Catch ex As Exception
                End Try
            End If
            length(0) = adsSymbol.Size
            ' isArray starts as False and is tested right after this call, so only
            ' getAnyTypeFromADSType decides which ReadAny form is used.
            typ = modADS.getAnyTypeFromADSType(adsSymbol, isArray)
            If (typ Is Nothing) Then
                Val = Nothing
                adsErrOut("Type not supported! ReadFromPLC strVal", SPSVarName, adstype.ToString, Nothing)
                Exit Function
            End If
            If isArray Then
                ' For arrays, the length array set to the symbol size above is passed along with
                ' the type. Scalars are read by type alone.
                value = ads.ReadAny(adsSymbol.IndexGroup, adsSymbol.IndexOffset, typ, length)
            Else
                value = ads.ReadAny(adsSymbol.IndexGroup, adsSymbol.IndexOffset, typ)
            End If

            Val = value

            ' Success also requires a non-Nothing result, so a read that yields Nothing returns 1
            ' without any log entry.
            If (Val IsNot Nothing) Then
                ReadFromPLC = 0
            End If
        Catch ex As Exception
            adsErrOut("ReadFromPLC bool()", SPSVarName, adstype.ToString, ex)
            ' Val is reset here so the output is always Nothing whenever the handler runs.
            Val = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Registers a binding between a PLC variable and a named property of a Windows Forms control,
    ''' identified by resource name and connect id. Returns connectVar's result, or 1 if skipped or
    ''' failed.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal ctrl As System.Windows.Forms.Control, ByVal propName As String, ByVal resName As String, Optional ByVal refresh As Integer = 0) As Long
        Dim adsConnection As New clsAdsConnData
        Dim adstype As String = "ADST_VOID"

        addConnect = 1
        ' When modConnBuilder.office is set, the function returns 1 without registering anything
        ' and without writing a log.
        If modConnBuilder.office Then Exit Function
        Try
            If modConnBuilder.TwinCATVersion = 3 Then
                ' This applies the same dot-prefix qualification as the read overloads, so the
                ' stored name is qualified the same way a read would qualify it.
                If varName.StartsWith(".") Then varName = modConnBuilder.GVLName & varName
            End If
            adsConnection.varName = varName
            adsConnection.connectID = connectId
            adsConnection.ctrl = ctrl
            adsConnection.propName = propName
            adsConnection.connectType = clsAdsConnData.enumAdsConnectType.CallByName
            adsConnection.refresh = refresh
            adsConnection.resourceName = resName
            ' The key joins the resource name and connect id with "#", so resource "Main" with id
            ' "Start" gives "Main#Start". Two calls with the same pair produce the same key.
            adsConnection.key = resName & "#" & connectId
            ' doUpdate is wrapped in a CallbackInvoke delegate and stored on the connection
            ' record, so later updates for this binding go through it.
            adsConnection.callBackInvoke = New clsADS.CallbackInvoke(AddressOf doUpdate)
            ' connectVar receives the filled record with both flags False, and its return code
            ' becomes this function's result. Any exception above is logged with variable,
            ' resource, property and id, and leaves 1.
            addConnect = connectVar(adsConnection, False, False)
        Catch ex As Exception
            adsErrOut("Connect " & varName & "  Res:" & resName & "  Prop:" & propName & "  ConnectId:" & connectId, "", adstype.ToString, ex)
        End Try
    End Function

#End Region

End Class
