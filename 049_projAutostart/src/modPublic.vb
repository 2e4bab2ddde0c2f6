''' <summary>
''' Two helpers. formatByte turns a byte count into a value with a binary unit. getSystemType probes
''' the registry and file system and reports what it finds through its two ByRef Short arguments,
''' which start at 0 and stay 0 when nothing matches. Both swallow every exception.
''' </summary>
Module modPublic
    Friend Function formatByte(ByVal TheSize As Long) As String
        Dim RetValue As String = TheSize.ToString
        Try
            Dim SizeDbl As Double = 0
            Dim SuffText As String = "B"
            ' Units step by 1024 and values are rounded to two places, so 1536 gives 1.5 KB, and
            ' 1048575 rounds up to 1024 KB while still in the KB case. Negative sizes fall into
            ' the first case and print unchanged with B.
            Select Case TheSize
                Case Is < 1024
                    SizeDbl = TheSize
                Case 1024 To 1048575 '1KB to 1MB - 1Byte 
                    SizeDbl = System.Math.Round(TheSize / 1024, 2)
                    SuffText = "KB"
                Case 1048576 To 1073741823 '1MB to 1GB - 1Byte
                    SizeDbl = System.Math.Round(TheSize / 1048576, 2)
                    SuffText = "MB"
                Case 1073741824 To 1099511627775 '1GB to 1TB - 1Byte
                    SizeDbl = System.Math.Round(TheSize / 1073741824, 2)
                    SuffText = "GB"
                Case Is > 1099511627775
                    SizeDbl = System.Math.Round(TheSize / 1099511627776, 2)
                    SuffText = "TB"
            End Select
            RetValue = SizeDbl.ToString & " " & SuffText
        Catch
        End Try
        Return RetValue
    End Function

    Friend Function getSystemType(ByRef twincat As Short, ByRef xmlDataSvr As Short) As Boolean
        getSystemType = False
        twincat = 0 : xmlDataSvr = 0
        Try
            ' An empty or missing CLSID leaves the second result at 0. One listed CLSID gives 2,
            ' the other gives 3, and any other non-empty value gives 4.
            Dim strClsid As String = CStr(My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\TcXmlDataSrv.TcXmlDataSrv\CLSID", "", ""))
            If strClsid <> vbNullString Then
                strClsid = strClsid.Trim.ToUpper
                If strClsid <> "" Then
                    If strClsid.ToUpper = "{5854028A-3EA7-416B-A6DE-73415F774CFB}" Then
                        xmlDataSvr = 2
                    Else
                        If strClsid.ToUpper = "{D5B23EF9-D745-440E-BC83-B3A97BFC0A08}" Then
                            xmlDataSvr = 3
                        Else
                            xmlDataSvr = 4
                        End If
                    End If
                End If
            End If
        Catch xe As Exception
        End Try
        Try
            ' Registry.GetValue returns Nothing only when the key itself is absent, and the "-1"
            ' default stands in when the key has no default value. So the key's existence alone
            ' sets the first result to 2.
            Dim bPath As String = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Beckhoff\TwinCAT\2.11.000", "", "-1"))
            If bPath <> vbNullString Then
                twincat = 2
            End If
        Catch : End Try
        ' Later checks overwrite earlier ones. If this key exists, the check that sets 3 is
        ' skipped. A missing folder at the end resets the first result to 0, whatever was found
        ' before.
        Try
            Dim strT3d As String = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Beckhoff\TwinCAT3Disabled", "", "-1"))
            If strT3d <> vbNullString Then GoTo noT3
        Catch : End Try
        '------------------------------
        Try
            Dim bPath As String = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Beckhoff\TwinCAT3", "", "-1"))
            If bPath <> vbNullString Then
                twincat = 3
                If bPath = "-1" Then
                End If
            End If
        Catch : End Try
noT3:
        Try
            If Not System.IO.Directory.Exists("c:\twincat") Then twincat = 0
        Catch : End Try
    End Function
End Module
