''' <summary>
''' Decides whether the application runs registered by comparing a code stored per index in the
''' registry with one derived from the machine's system ID, mirroring the result in regOk.
''' testRegCode returns True (demo) when either registry value is empty, False for an index above 7
''' or a blank stored code, and adds 2^32 to a negative system ID first. ROTcode keeps the first two
''' characters, runs rcode passes adding numRot modulo 10 to each digit (letters stay unchanged),
''' then swaps neighbours pairwise from position 3: with rcode 2 and numRot 3, "00129" passes
''' through "00452" and "00785" to "00875".
''' </summary>
Module modRegCode
    Friend regOk As Boolean

    Friend Function testRegCode(ByVal nr As Integer) As Boolean

        On Error Resume Next

        Dim RetVal As Boolean = False
        regOk = False

        Dim nr_idx As Integer
        Dim code As String = ""
        Dim scode As String

        Dim rcode As String
        Dim tmp_double As Double

        Dim tempRegistryHKML As Microsoft.Win32.RegistryKey
        tempRegistryHKML = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat\System", False)
        Dim mysysid As String = CStr(tempRegistryHKML.GetValue("SysId"))
        tempRegistryHKML.Close()
        If mysysid = "" Then
            'keinen sysid bereitschlag -> demo
            RetVal = True
            regOk = True
        Else
            code = mysysid

            If CDbl(code) < 0 Then
                tmp_double = CDbl(code)
                code = CStr(tmp_double + (2 ^ 16) * (2 ^ 16))
            End If

            nr_idx = nr

            If nr_idx > 7 Then Exit Function
            scode = ""
            tempRegistryHKML = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application\Hardware-Settings", False)
            mysysid = CStr(tempRegistryHKML.GetValue("SysId" & CStr(nr_idx + 1)))
            tempRegistryHKML.Close()
            If mysysid = "" Then
                'schlag beim neuen verfahren keinen sysid bereit -> demo
                RetVal = True
                regOk = True
            Else
                scode = mysysid
                scode = Trim(scode)
                If scode = "" Then Exit Function

                rcode = ROTcode(code, nr_idx + 1, 3)

                If rcode = scode Then
                    'rcode ok
                    RetVal = True
                    regOk = True
                Else
                    'rcode nok
                End If
            End If
        End If

        testRegCode = RetVal

    End Function

    Friend Function ROTcode(ByVal Text As String, ByVal rcode As Integer, ByVal numRot As Integer) As String

        Dim temp As String
        Dim I As Integer, Num As Integer
        Dim Baset As Byte, Tempt As Byte
        Dim Imax As Integer

        temp = Text

        'rot
        For I = 1 To rcode
            Num = Len(temp)
            For Imax = 3 To Num
                'ascii-wert auswerten
                Tempt = Asc(Mid(temp, Imax, 1))
                Select Case Tempt

                    Case Asc("A") To Asc("Z") 'Baset = 65
                        Baset = Asc("A")
                        Tempt = (Tempt - Baset) Mod 26 + Baset
                    Case Asc("a") To Asc("z") 'Baset = 97
                        Baset = Asc("a")
                        Tempt = (Tempt - Baset) Mod 26 + Baset
                    Case Asc("0") To Asc("9")  'Baset = 48
                        Baset = Asc("0")
                        Tempt = ((Tempt - Baset) + numRot) Mod 10 + Baset

                    Case Else
                        GoTo Nextit

                End Select

                'mening ist es vorne anzufangen und die nummer hinten anzufügen
                Mid(temp, Imax, 1) = Chr(Tempt)
Nextit:
            Next

        Next

        Num = Len(temp)
        For Imax = 3 To Num Step 2
            If (Imax + 1) <= Len(temp) Then
                Tempt = Mid(temp, Imax, 1)
                'mening ist es vorne anzufangen und die nummer hinten anzufügen
                Mid(temp, Imax, 1) = Mid(temp, Imax + 1, 1)
                Mid(temp, Imax + 1, 1) = CStr(Tempt)
            End If
        Next

        ROTcode = temp

    End Function

End Module
