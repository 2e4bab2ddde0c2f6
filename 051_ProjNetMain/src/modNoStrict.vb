' Collects small helpers that reach objects late-bound: reading a number or a Name, opening a mail
' draft and building a connection string through COM objects, getting a C1TrueDBGrid parent,
' checking a grid's edit row and setting its first split caption. Most helpers catch their own
' exceptions and fall back to Nothing, 0 or an empty string instead of raising an error.
' getSystemType reads registry keys, partly through regGetValue, and checks a folder to set its
' twincat and xmlDataSvr outputs and the globals isTwinCATVersion and isXMLDataSvrVersion.
Imports System.IO
Imports C1.Win.C1TrueDBGrid

Module modNoStrict
    'F#/IriP
    Friend cfC As F_IP.Context = Nothing
    Friend cfE As F_IP.Expression = Nothing

    '********************************************************************************************************
    '*
    '* Function: getValue(s as String) as Integer
    '*
    '* Description: gets value from Givertext
    '*
    '* Parameters:  sVal     data with text (Type xyz.Text) ...
    '*                       value Text
    '*                       value Name.Text
    '*
    '* History:    03.03.2007    erstellt
    '*
    '********************************************************************************************************
    Friend Function getValue(ByVal sVal As String) As Integer
        '------------------------------------------------------------
        'Ret Value
        '------------------------------------------------------------
        Try
            ' Val reads only the leading number and ignores the rest, always with "." as the
            ' decimal point: "12abc" gives 12, "abc" gives 0, and "2.5" becomes 2 when rounded to
            ' Integer. A value beyond the Integer range throws on conversion and is caught,
            ' returning 0.
            getValue = Val(sVal)

        Catch ex As Exception
            getValue = 0
        End Try

    End Function


    '--------------------------------------------------------------------------------------------------------------------------------------------
    'get Object Name
    '--------------------------------------------------------------------------------------------------------------------------------------------
    Friend Function getName(ByVal c As Object) As String
        getName = ""

        Try
            ' The member is resolved late-bound: an object without a Name member, or Nothing,
            ' throws and yields an empty string.
            getName = c.Name
        Catch ex As Exception
            getName = ""
        End Try

    End Function

    '--------------------------------------------------------------------------------------------------------------------------------------------
    'Send Outlook e-Mail (.Net)
    '--------------------------------------------------------------------------------------------------------------------------------------------
    Friend Sub SendOutlookMail(ByVal Betreff As String, ByVal Body As String, ByVal Empfaenger As String)
        ' The mail item is only displayed, not sent, so the user still sends it. Nothing here
        ' catches a missing COM server, so that error reaches the caller.
        Dim appOL As Object = CreateObject("Outlook.Application")
        Dim objMail As Object = appOL.CreateItem(0)   'olMailItem

        'With Mail Object
        With objMail
            .Recipients.Add(Empfaenger).type = 1    'olTo
            .Subject = Betreff
            .Body = Body
            .Importance = 1     'normal
            .Display()
        End With

        objMail = Nothing
        appOL = Nothing

    End Sub

    ''' <summary>
    ''' get DB ConnString from Normal DB-Connectionstring
    ''' </summary>
    ''' <param name="connect"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function getDBConnString(ByVal [connect] As String) As String
        Dim sRet As String = [connect]

        Try
            ' When the COM object cannot be created or its call fails, the input string is
            ' returned unchanged; even a failure while showing the error is swallowed.
            Dim objws As Object = CreateObject("projGetConnectionString.clsGetConnectionString")
            sRet = objws.getDBConnString([connect])

        Catch ex As Exception
            Try
                cBuild.msgBoxComm(ex, "Error build connectionstring:")
            Catch
            End Try
        End Try

        Return sRet
    End Function

    ''' <summary>
    ''' Gets Parent from Object
    ''' </summary>
    ''' <param name="Obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function getParent(ByVal Obj As Object) As C1TrueDBGrid
        Dim objRet As C1TrueDBGrid = Nothing

        Try
            ' CType throws when parent is missing or is not a C1TrueDBGrid; the exception is
            ' swallowed and Nothing is returned.
            objRet = CType(Obj.parent, C1TrueDBGrid)
        Catch ex As Exception
        End Try

        Return objRet
    End Function

    '--------------------------------------------------------------------------------------------------------------------------------------------
    'testRow
    '--------------------------------------------------------------------------------------------------------------------------------------------
    Friend Sub testRow(ByVal obj As Object)
        Try
            'If EditRow <> Row then ErrorMessage ( Cancel ) because Before update allways Row:=EditRow
            If obj.Row <> obj.RowPosition Then
                ' A mismatch only shows a message and is not reported to the caller; any error
                ' reading Row or RowPosition is ignored.
                cLog.msgBoxComm("Selectionerror (Current Row:" & obj.Row & "/EditRow=" & obj.RowPosition & ")!")
                Exit Sub
            End If

        Catch ex As Exception
        End Try

    End Sub

#Region "System 2"
    '==============================================================================
    '
    '   System
    '
    '==============================================================================
    ''' <summary>
    ''' Registry.GetValue as the checks below read it: Nothing when the key is missing (Mono's GetValue gives
    ''' the default value then, so every key would count as present).
    ''' </summary>
    Private Function regGetValue(ByVal keyName As String, ByVal valueName As String, ByVal defaultValue As Object) As Object
        ' The hive is the text before the first backslash; only HKEY_CURRENT_USER maps to the user
        ' hive, and any other name maps to the local machine. A key name without a backslash
        ' throws here, which the Try blocks in getSystemType absorb.
        Dim hive As String = keyName.Substring(0, keyName.IndexOf("\"))
        Dim root As Microsoft.Win32.RegistryKey = If(hive = "HKEY_CURRENT_USER", My.Computer.Registry.CurrentUser, My.Computer.Registry.LocalMachine)
        Using key As Microsoft.Win32.RegistryKey = root.OpenSubKey(keyName.Substring(hive.Length + 1))
            If key Is Nothing Then Return Nothing
            ' An existing key that lacks the value returns defaultValue, so the callers' default
            ' "-1" still counts as present.
            Return key.GetValue(valueName, defaultValue)
        End Using
    End Function

    Friend Function getSystemType(ByRef twincat As Short, ByRef xmlDataSvr As Short, Optional ByVal disabledTC3 As Boolean = False) As Boolean
        'Objret
        Dim ret As Boolean = False

        ' Outputs and globals start at 0, so each call reports only what this run finds.
        twincat = 0
        xmlDataSvr = 0

        'Global
        isTwinCATVersion = 0
        isXMLDataSvrVersion = 0
        disabledTC3 = False

        Try

            'TcXmlDataSvr.TcXmlDataSvr.3
            '{5854028A-3EA7-416B-A6DE-73415F774CFB}
            'TcXmlDataSvr.TcXmlDataSvr.2
            '{D5B23EF9-D745-440E-BC83-B3A97BFC0A08}

            Dim key As String = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\TcXmlDataSrv.TcXmlDataSrv\CLSID", "", "")

            ' Comparing a String with Nothing in VB treats an empty string as Nothing, so this
            ' branch runs only for a non-empty CLSID. My.Computer.Registry.GetValue returns
            ' Nothing for a missing key.
            If key <> Nothing Then
                key = key.Trim.ToUpper

                If key <> "" Then
                    ' The first known CLSID maps to 2, the second to 3, and any other non-empty
                    ' value to 4.
                    If key.ToUpper = "{5854028A-3EA7-416B-A6DE-73415F774CFB}" Then
                        xmlDataSvr = 2
                        isXMLDataSvrVersion = 2
                    Else
                        If key.ToUpper = "{D5B23EF9-D745-440E-BC83-B3A97BFC0A08}" Then
                            xmlDataSvr = 3
                            isXMLDataSvrVersion = 3
                        Else
                            xmlDataSvr = 4
                            isXMLDataSvrVersion = 4
                        End If

                    End If

                End If

            End If

        Catch ex As Exception
        End Try


        'TwinCAT System
        Try
            'Key=2.x
            Dim key As String = regGetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Beckhoff\TwinCAT\2.11.000", "", "-1")

            ' When the key exists, regGetValue returns its value or "-1", both non-empty, so 2 is
            ' set.
            If key <> Nothing Then
                twincat = 2
                isTwinCATVersion = 2
            End If

        Catch ex As Exception
        End Try

        'TC3
        Dim keys As String

        'TC3 disabled ?
        Try
            'secure switch  TwinCAT3 Disabled
            keys = regGetValue("HKEY_LOCAL_MACHINE\Software\Beckhoff\TwinCAT3Disabled", "", "-1")

            ' When the disable key exists, the 3.x check is skipped by jumping to lbl00, so
            ' twincat stays at 2 or 0.
            If keys <> Nothing Then
                disabledTC3 = True
                GoTo lbl00
            End If

        Catch ex As Exception
        End Try

        'TC3 !!
        Try
            'Key=3.x
            keys = regGetValue("HKEY_CURRENT_USER\Software\Beckhoff\TwinCAT3", "", "-1")

            ' A 3.x key overrides an earlier 2.
            If keys <> Nothing Then
                'Flatcontrols for TwinCAT3
                twincat = 3
                isTwinCATVersion = 3

                If keys = "-1" Then
                    '0.2.3, 09.10.2017 | on x64 DoesNotExisting Branch exists!!! -> don't reset to 0!! PBDIR in Path xx-x32
                End If
            End If

        Catch ex As Exception
        End Try

lbl00:

        Try
            ' Without the c:\twincat folder, both values drop to 0 whatever the registry said: for
            ' example, registry keys for 2 and 3 present but no folder still gives 0.
            If Not Directory.Exists("c:\twincat") Then
                twincat = 0
                isTwinCATVersion = 0
            End If

        Catch ex As Exception
        End Try


        'Return
        Return ret

    End Function

    '--------------------------------------------------------------------------------------------------------------------------------------------
    ' Set Caption on Index for Datagrid/FlexGrid
    '--------------------------------------------------------------------------------------------------------------------------------------------
    Friend Sub adsSetCaption(ByVal g As Object, ByVal s As String)
        Try

            ' The first split is reached late-bound; the caption is assigned only when it differs,
            ' and objects without Splits are ignored through the empty Catch.
            If s <> g.Splits(0).Caption Then g.Splits(0).Caption = s
        Catch ex As Exception
        End Try

    End Sub
#End Region


End Module
