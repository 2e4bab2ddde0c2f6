''' <summary>
''' Holds the ADS objects shared across the program and turns TwinCAT ADS symbol descriptions into
''' .NET types. getTypeFromADSType handles scalar symbols only. getAnyTypeFromADSType also
''' recognises arrays and reports them through its ByRef flag, and for TwinCAT 2 it falls back to a
''' keyword search in the PLC type name. logIt forwards connection messages to the ADS log through
''' cLog, and a reConnectAds event raised by cAds triggers a fresh write of project settings to the
''' PLC. Each routine catches its own exceptions, so a caller gets Nothing or no effect instead of
''' an error.
''' </summary>
Module modADS

    ''' <summary>
    ''' Trace of the ADS connections (start and end of a client, errors) in the ADS log.
    ''' </summary>
    Friend Sub logIt(ByVal txt As String, ByVal category As String)
        ' The catch is empty, so a failure inside the logger is dropped and never reaches the ADS
        ' code that reported the connection event.
        Try
            ' The message is written as "category: txt" under the ADSLog entry kind with
            ' Information severity; for example, category "Client" and txt "started" give "Client:
            ' started".
            cLog.msgBoxComm(category & ": " & txt, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Information, 1, False, True)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' WithEvents lets cAds_reConnectAds at the end of this module receive this object's
    ''' reConnectAds event; assigning a new instance moves the handler to that instance.
    ''' </summary>
    Friend WithEvents cAds As ProjNetMain.clsADS
    ''' <summary>
    ''' These module fields are shared by all code that reads them and hold Nothing until something
    ''' assigns them.
    ''' </summary>
    Friend cAdsForm As ProjNetMain.clsADS
    Friend cXMLDataSvr As clsXMLDataSvr
    Friend cAdsError As ProjNetMain.clsADS
    Friend cErrorList As ProjNetMain.clsErrorList
    Friend fNotify As frmNotify = Nothing

    ''' <summary>
    ''' Maps the symbol's ADS data type id to the matching .NET scalar type. It returns Nothing for
    ''' unlisted ids, for unknown type names, or when reading sym throws, for example when sym is
    ''' Nothing.
    ''' </summary>
    Friend Function getTypeFromADSType(ByVal sym As TwinCAT.Ads.ITcAdsSymbol) As Type
        Dim ty As Type = Nothing
        Try
            ' The numeric id decides the type directly; only ADST_BIGTYPE falls through to the PLC
            ' type name in sym.Type.
            Select Case sym.Datatype
                Case TwinCAT.Ads.AdsDatatypeId.ADST_INT16 : ty = System.Type.GetType("System.Int16")
                Case TwinCAT.Ads.AdsDatatypeId.ADST_INT32 : ty = System.Type.GetType("System.Int32")
                Case TwinCAT.Ads.AdsDatatypeId.ADST_STRING : ty = System.Type.GetType("System.String")
                Case TwinCAT.Ads.AdsDatatypeId.ADST_REAL32 : ty = System.Type.GetType("System.Single")
                Case TwinCAT.Ads.AdsDatatypeId.ADST_REAL64 : ty = System.Type.GetType("System.Double")
                Case TwinCAT.Ads.AdsDatatypeId.ADST_BIT : ty = System.Type.GetType("System.Boolean")
                Case TwinCAT.Ads.AdsDatatypeId.ADST_INT8 : ty = System.Type.GetType("System.SByte")
                Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT8 : ty = System.Type.GetType("System.Byte")
                Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT16 : ty = System.Type.GetType("System.UInt16")
                Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT32 : ty = System.Type.GetType("System.UInt32")
                Case TwinCAT.Ads.AdsDatatypeId.ADST_BIGTYPE
                    ' This is an exact, case-sensitive match on the type name, so "ARRAY [0..9] OF
                    ' INT" or "int" gives Nothing here; getAnyTypeFromADSType handles such names.
                    Select Case sym.Type
                        ' TIME is returned as an unsigned 32-bit value, the same width as DWORD
                        ' and UDINT.
                        Case "TIME" : ty = System.Type.GetType("System.UInt32")
                        Case "INT" : ty = System.Type.GetType("System.Int16")
                        Case "DINT" : ty = System.Type.GetType("System.Int32")
                        Case "LINT" : ty = System.Type.GetType("System.Int64")
                        Case "REAL" : ty = System.Type.GetType("System.Single")
                        Case "LREAL" : ty = System.Type.GetType("System.Double")
                        Case "BOOL" : ty = System.Type.GetType("System.Boolean")
                        Case "SINT" : ty = System.Type.GetType("System.SByte")
                        Case "BYTE" : ty = System.Type.GetType("System.Byte")
                        ' The .NET type follows only width and sign, so WORD and UINT both give
                        ' UInt16, and DWORD and UDINT both give UInt32.
                        Case "WORD" : ty = System.Type.GetType("System.UInt16")
                        Case "DWORD" : ty = System.Type.GetType("System.UInt32")
                        Case "UINT" : ty = System.Type.GetType("System.UInt16")
                        Case "UDINT" : ty = System.Type.GetType("System.UInt32")
                        Case Else : ty = Nothing
                    End Select
                Case Else : ty = Nothing
            End Select
        Catch ex As Exception

        End Try
        Return ty
    End Function
    ''' <summary>
    ''' Uses the same mapping as getTypeFromADSType but also returns array types such as Int32[],
    ''' setting isArr when the PLC type name contains "ARRAY" in any letter case. isArr is cleared
    ''' before the Try, so a symbol that cannot be mapped leaves it False.
    ''' </summary>
    Friend Function getAnyTypeFromADSType(ByVal sym As TwinCAT.Ads.ITcAdsSymbol, ByRef isArr As Boolean) As Type
        Dim ty As Type = Nothing
        isArr = False
        Try
            Select Case sym.Datatype
                Case TwinCAT.Ads.AdsDatatypeId.ADST_INT16 : ty = System.Type.GetType("System.Int16")
                    ' The data type id alone does not tell an array apart here, so the name is
                    ' searched as well. For example, ADST_INT16 with the name "ARRAY [0..9] OF
                    ' INT" yields Int16[] with isArr True.
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        ty = System.Type.GetType("System.Int16[]")
                        isArr = True
                    End If
                Case TwinCAT.Ads.AdsDatatypeId.ADST_INT32 : ty = System.Type.GetType("System.Int32")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        ty = System.Type.GetType("System.Int32[]")
                        isArr = True
                    End If
                Case TwinCAT.Ads.AdsDatatypeId.ADST_STRING : isArr = True : ty = System.Type.GetType("System.String")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        ty = System.Type.GetType("System.String[]")
                        isArr = True
                    End If
                Case TwinCAT.Ads.AdsDatatypeId.ADST_REAL32 : ty = System.Type.GetType("System.Single")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        ty = System.Type.GetType("System.Single[]")
                        isArr = True
                    End If
                Case TwinCAT.Ads.AdsDatatypeId.ADST_REAL64 : ty = System.Type.GetType("System.Double")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        ty = System.Type.GetType("System.Double[]")
                        isArr = True
                    End If
                Case TwinCAT.Ads.AdsDatatypeId.ADST_BIT : ty = System.Type.GetType("System.Boolean")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        ty = System.Type.GetType("System.Boolean[]")
                        isArr = True
                    End If
                Case TwinCAT.Ads.AdsDatatypeId.ADST_INT8 : ty = System.Type.GetType("System.SByte")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        ty = System.Type.GetType("System.SByte[]")
                        isArr = True
                    End If
                Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT8 : ty = System.Type.GetType("System.Byte")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        ty = System.Type.GetType("System.Byte[]")
                        isArr = True
                    End If
                Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT16 : ty = System.Type.GetType("System.UInt16")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        ty = System.Type.GetType("System.UInt16[]")
                        isArr = True
                    End If
                Case TwinCAT.Ads.AdsDatatypeId.ADST_UINT32 : ty = System.Type.GetType("System.UInt32")
                    If sym.Type.ToUpper.Contains("ARRAY") Then
                        ty = System.Type.GetType("System.UInt32[]")
                        isArr = True
                    End If
                Case TwinCAT.Ads.AdsDatatypeId.ADST_BIGTYPE
                    ' The name must equal one of the listed keywords exactly to hit these cases. A
                    ' name such as "ARRAY [0..3] OF WORD" matches none of them and goes to Case
                    ' Else.
                    Select Case sym.Type
                        Case "TIME"
                            ty = System.Type.GetType("System.UInt32")
                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                ty = System.Type.GetType("System.UInt32[]")
                                isArr = True
                            End If
                        Case "INT"
                            ty = System.Type.GetType("System.Int16")
                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                ty = System.Type.GetType("System.Int16[]")
                                isArr = True
                            End If
                        Case "DINT"
                            ty = System.Type.GetType("System.Int32")
                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                ty = System.Type.GetType("System.Int32[]")
                                isArr = True
                            End If
                        Case "LINT"
                            ty = System.Type.GetType("System.Int64")
                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                ty = System.Type.GetType("System.Int64[]")
                                isArr = True
                            End If
                        Case "REAL"
                            ty = System.Type.GetType("System.Single")
                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                ty = System.Type.GetType("System.Single[]")
                                isArr = True
                            End If
                        Case "LREAL"
                            ty = System.Type.GetType("System.Double")
                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                ty = System.Type.GetType("System.Double[]")
                                isArr = True
                            End If
                        Case "BOOL"
                            ty = System.Type.GetType("System.Boolean")
                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                ty = System.Type.GetType("System.Boolean[]")
                                isArr = True
                            End If
                        Case "SINT"
                            ty = System.Type.GetType("System.SByte")
                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                ty = System.Type.GetType("System.SByte[]")
                                isArr = True
                            End If
                        Case "BYTE"
                            ty = System.Type.GetType("System.Byte")
                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                ty = System.Type.GetType("System.Byte[]")
                                isArr = True
                            End If
                        Case "WORD"
                            ty = System.Type.GetType("System.UInt16")
                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                ty = System.Type.GetType("System.UInt16[]")
                                isArr = True
                            End If
                        Case "DWORD"
                            ty = System.Type.GetType("System.UInt32")
                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                ty = System.Type.GetType("System.UInt32[]")
                                isArr = True
                            End If
                        Case "UINT"
                            ty = System.Type.GetType("System.UInt16")
                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                ty = System.Type.GetType("System.UInt16[]")
                                isArr = True
                            End If
                        Case "UDINT"
                            ty = System.Type.GetType("System.UInt32")
                            If sym.Type.ToUpper.Contains("ARRAY") Then
                                ty = System.Type.GetType("System.UInt32[]")
                                isArr = True
                            End If
                        ' ty starts as Nothing. The name is searched by substring only when
                        ' modConnBuilder.TwinCATVersion is 2; for any other version, or when no
                        ' keyword matches, Nothing is returned and isArr stays False.
                        Case Else : ty = Nothing
                            If modConnBuilder.TwinCATVersion = 2 Then
                                ' The tests run top to bottom and the first hit wins. BOOL is
                                ' tested first, and later tests rule out longer keywords that
                                ' contain a shorter one: DINT, UINT and SINT contain INT, DWORD
                                ' contains WORD, and LREAL contains REAL. Keyword tests are
                                ' case-sensitive, while the ARRAY test upper-cases the name.
                                If sym.Type.Contains("BOOL") Then
                                    ty = System.Type.GetType("System.Boolean")
                                    If sym.Type.ToUpper.Contains("ARRAY") Then
                                        ty = System.Type.GetType("System.Boolean[]")
                                        isArr = True
                                    End If
                                ElseIf sym.Type.Contains("INT") And Not (sym.Type.Contains("DINT") Or sym.Type.Contains("UINT") Or sym.Type.Contains("SINT")) Then
                                    ' This branch is reached only when INT appears without DINT,
                                    ' UINT or SINT, so a name such as "ARRAY [0..9] OF INT" gives
                                    ' Int16[].
                                    ty = System.Type.GetType("System.Int16")
                                    If sym.Type.ToUpper.Contains("ARRAY") Then
                                        ty = System.Type.GetType("System.Int16[]")
                                        isArr = True
                                    End If
                                ElseIf sym.Type.Contains("DINT") And Not sym.Type.Contains("UDINT") Then
                                    ' "ARRAY [0..9] OF DINT" skips the INT test because it
                                    ' contains DINT, and lands here because it lacks UDINT, giving
                                    ' Int32[] with isArr True.
                                    ty = System.Type.GetType("System.Int32")
                                    If sym.Type.ToUpper.Contains("ARRAY") Then
                                        ty = System.Type.GetType("System.Int32[]")
                                        isArr = True
                                    End If
                                ElseIf sym.Type.Contains("UINT") Or (sym.Type.Contains("WORD") And Not sym.Type.Contains("DWORD")) Then
                                    ' "ARRAY [0..3] OF WORD" contains no INT, so it passes the two
                                    ' tests above and matches WORD without DWORD, giving UInt16[].
                                    ty = System.Type.GetType("System.UInt16")
                                    If sym.Type.ToUpper.Contains("ARRAY") Then
                                        ty = System.Type.GetType("System.UInt16[]")
                                        isArr = True
                                    End If
                                ElseIf sym.Type.Contains("UDINT") Or sym.Type.Contains("DWORD") Then
                                    ' "ARRAY [1..4] OF UDINT" skips the INT and DINT tests because
                                    ' it contains DINT. It also contains neither UINT nor WORD, so
                                    ' it reaches this branch and gives UInt32[].
                                    ty = System.Type.GetType("System.UInt32")
                                    If sym.Type.ToUpper.Contains("ARRAY") Then
                                        ty = System.Type.GetType("System.UInt32[]")
                                        isArr = True
                                    End If
                                ElseIf sym.Type.Contains("REAL") And Not sym.Type.Contains("LREAL") Then
                                    ' REAL is accepted only when LREAL is absent, because LREAL
                                    ' also contains REAL.
                                    ty = System.Type.GetType("System.Single")
                                    If sym.Type.ToUpper.Contains("ARRAY") Then
                                        ty = System.Type.GetType("System.Single[]")
                                        isArr = True
                                    End If
                                ElseIf sym.Type.Contains("LREAL") Then
                                    ty = System.Type.GetType("System.Double")
                                    If sym.Type.ToUpper.Contains("ARRAY") Then
                                        ty = System.Type.GetType("System.Double[]")
                                        isArr = True
                                    End If

                                ElseIf sym.Type.Contains("SINT") Then
                                    ' A name that still contains SINT after the earlier tests maps
                                    ' to Byte, the same as BYTE below.
                                    ty = System.Type.GetType("System.Byte")
                                    If sym.Type.ToUpper.Contains("ARRAY") Then
                                        ty = System.Type.GetType("System.Byte[]")
                                        isArr = True
                                    End If
                                ElseIf sym.Type.Contains("BYTE") Then
                                    ty = System.Type.GetType("System.Byte")
                                    If sym.Type.ToUpper.Contains("ARRAY") Then
                                        ty = System.Type.GetType("System.Byte[]")
                                        isArr = True
                                    End If
                                End If
                            End If
                    End Select
                ' Ids not listed give Nothing with isArr still False.
                Case Else : ty = Nothing
            End Select
        Catch ex As Exception

        End Try
        Return ty
    End Function
    ''' <summary>
    ''' Runs when cAds raises reConnectAds and calls modConnBuilder.writeProjectSettingsToPLC to
    ''' push the project settings again. Any failure is discarded, so the event source is not
    ''' interrupted.
    ''' </summary>
    Private Sub cAds_reConnectAds() Handles cAds.reConnectAds
        Try
            modConnBuilder.writeProjectSettingsToPLC()
        Catch ex As Exception

        End Try
    End Sub
End Module
