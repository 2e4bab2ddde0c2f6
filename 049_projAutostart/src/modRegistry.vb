' Reads, writes and deletes values below one fixed application key under
' HKEY_LOCAL_MACHINE\Software, grants the local Users and Everyone groups access to that key, and
' relaunches the program elevated. Every path is the same base key with regSubpath appended, and
' setRegistryAccess adds rules to that base key with container inheritance, so the rules reach the
' subkeys the other functions use. The Long results use 0 for success and 1 for failure.
' readKeyRegistry and writeKeyRegistry report access problems through modMsg.msgboxComm with a
' hint to run as administrator.
Option Explicit On 
Option Strict On
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports Microsoft.Win32
Module modRegistry
    ''' <summary>
    ''' Returns "" when the subkey is missing or any error occurs. A missing value gives
    ''' CStr(Nothing), which VB string comparisons treat as equal to "". Errors are always reported
    ''' as a need for administrator rights.
    ''' </summary>
    Friend Function readKeyRegistry(ByVal regSubpath As String, ByVal regKey As String) As String
        Dim regKeyHklm As RegistryKey, RegistryValue As String = ""
        Try
            '##########################################################
            'read registry
            regKeyHklm = Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application\" & regSubpath, False)
            If regKeyHklm Is Nothing = True Then Return ""
            RegistryValue = ""
            RegistryValue = CStr(regKeyHklm.GetValue(regKey))
            regKeyHklm.Close()
        Catch ex As Exception
            RegistryValue = ""
            Try : modMsg.msgboxComm("Please run this Application as Administrator!", True) : Catch : End Try
        End Try
        Return RegistryValue
    End Function

    ''' <summary>
    ''' Writes value as a string, creating the subkey if needed. It then reopens the key read-only
    ''' and compares what is stored, so a stored value that differs from value also yields 1 and the
    ''' administrator message.
    ''' </summary>
    Friend Function writeKeyRegistry(ByVal regSubpath As String, ByVal regKey As String, ByVal value As String) As Long
        Dim regKeyHklm As RegistryKey, RegistryValue As String = ""
        writeKeyRegistry = 0
        Try
            '##########################################################
            'set registry
            regKeyHklm = Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application\" & regSubpath, True)
            If regKeyHklm Is Nothing = True Then
                regKeyHklm = Registry.LocalMachine.CreateSubKey("Software\Beckhoff\TWinCat-Application\" & regSubpath)
            End If
            regKeyHklm.SetValue(regKey, value)
            regKeyHklm.Close()
        Catch ex As Exception
            RegistryValue = ""
            writeKeyRegistry = 1
        End Try
        Try
            '##########################################################
            'read registry
            regKeyHklm = Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application\" & regSubpath, False)
            RegistryValue = ""
            RegistryValue = CStr(regKeyHklm.GetValue(regKey))
            ' Turns a missing value into "", so an empty value argument compares equal.
            If RegistryValue = CStr(Nothing) Then RegistryValue = ""
            regKeyHklm.Close()

            If RegistryValue <> value Then
                modMsg.msgboxComm("Please run this Application as Administrator!", True)
                writeKeyRegistry = 1
            End If
        Catch ex As Exception
            Try : writeKeyRegistry = 1 : modMsg.msgboxComm("Please run this Application as Administrator!", True) : Catch : End Try
        End Try
    End Function

    ''' <summary>
    ''' Stores an Integer, which RegistryKey.SetValue writes as a DWORD. Unlike writeKeyRegistry, it
    ''' returns 1 for a missing subkey instead of creating it, and it neither verifies nor reports
    ''' anything.
    ''' </summary>
    Friend Function setKeyRegistry(ByVal regSubpath As String, ByVal regKey As String, ByVal value As Integer) As Long
        Dim regKeyHklm As RegistryKey, RegistryValue As String = ""
        setKeyRegistry = 0
        Try
            '##########################################################
            'set registry
            regKeyHklm = Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application\" & regSubpath, True)
            If regKeyHklm Is Nothing = True Then
                setKeyRegistry = 1 : Exit Function
            End If
            regKeyHklm.SetValue(regKey, value)
            regKeyHklm.Close()
        Catch ex As Exception
            RegistryValue = ""
            setKeyRegistry = 1
        End Try
    End Function

    ''' <summary>
    ''' Creates the subkey when it is missing, so the subkey exists afterwards even when nothing was
    ''' deleted. The value is deleted only when present, and the function returns 0 in every path.
    ''' </summary>
    Friend Function delKeyRegistry(ByVal regSubpath As String, ByVal regKey As String) As Long
        Dim regKeyHklm As RegistryKey, RegistryValue As String = ""
        delKeyRegistry = 0
        Try
            '##########################################################
            'set registry
            regKeyHklm = Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application\" & regSubpath, True)
            If regKeyHklm Is Nothing = True Then
                regKeyHklm = Registry.LocalMachine.CreateSubKey("Software\Beckhoff\TWinCat-Application\" & regSubpath)
            End If
            Try
                Dim o As Object = regKeyHklm.GetValue(regKey)
                If o IsNot Nothing Then
                    regKeyHklm.DeleteValue(regKey)
                End If
            Catch : End Try
            regKeyHklm.Close()
        Catch ex As Exception
            RegistryValue = ""
        End Try
    End Function

    ''' <summary>
    ''' Returns False when reading or changing the base key's ACL fails. That includes a missing
    ''' base key, because OpenSubKey then returns Nothing and the next call throws.
    ''' </summary>
    Friend Function setRegistryAccess() As Boolean
        Dim regKeyHklm As RegistryKey
        Dim strLuaRegAccessName As String = ""
        Dim strEveryOneRegAccessName As String = ""
        Dim strUserReadRegAccessName As String = ""
        setRegistryAccess = True
        'These two accounts are accessed by their WellKnownSidType.
        Dim foundUserReadRegAccess As Boolean = False
        Dim foundEveryOneRegAccess As Boolean = False
        Try
            Try
                'Use BuiltinUsersSid to get the account name:
                Dim securityId As SecurityIdentifier = New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing)
                Dim ntAcct As NTAccount = TryCast(securityId.Translate(GetType(NTAccount)), NTAccount)
                strUserReadRegAccessName = ntAcct.ToString
            Catch innerEx2 As Exception
            End Try
            Try
                'Use WorldSid (S-1-1-0) to get the account name:
                Dim securityId As SecurityIdentifier = New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)
                Dim ntAcct As NTAccount = TryCast(securityId.Translate(GetType(NTAccount)), NTAccount)
                strEveryOneRegAccessName = ntAcct.ToString
            Catch innerEx2 As Exception
            End Try
            Try
                regKeyHklm = Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application", True)
                Dim regsecHKLM As System.Security.AccessControl.RegistrySecurity = regKeyHklm.GetAccessControl()
                ' Rules are read both explicit and inherited, as NTAccount names. A group counts
                ' as covered only when a rule's rights equal the expected set exactly, so a rule
                ' with wider or narrower rights still leads to a new rule below.
                For Each regAccess As System.Security.AccessControl.RegistryAccessRule In regsecHKLM.GetAccessRules(True, True, GetType(NTAccount))
                    Dim strRegAccesscurrentRow As String = regAccess.IdentityReference.ToString
                    If strRegAccesscurrentRow = strUserReadRegAccessName Then
                        Try
                            If regAccess.RegistryRights = (RegistryRights.ReadKey Or RegistryRights.WriteKey) Then foundUserReadRegAccess = True
                        Catch : End Try
                    Else
                        If strRegAccesscurrentRow = strEveryOneRegAccessName Then
                            Try
                                If regAccess.RegistryRights = RegistryRights.ReadKey Then foundEveryOneRegAccess = True
                            Catch : End Try
                        Else
                        End If
                    End If
                Next
                regKeyHklm.Close()
            Catch ex As Exception
                setRegistryAccess = False
            End Try

            Try
                Try
                    If foundUserReadRegAccess = False Then
                        regKeyHklm = Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application", True)
                        Dim securityOut As RegistrySecurity = regKeyHklm.GetAccessControl()
                        ' SetAccessRule replaces this group's existing Allow rules on the key. The
                        ' inheritance flags carry the rule down to subkeys.
                        Dim usersAccount As RegistryAccessRule = _
                            New RegistryAccessRule(strUserReadRegAccessName, RegistryRights.ReadKey Or RegistryRights.WriteKey, _
                            InheritanceFlags.ObjectInherit Or InheritanceFlags.ContainerInherit, _
                                PropagationFlags.None, AccessControlType.Allow)
                        securityOut.SetAccessRule(usersAccount)
                        regKeyHklm.SetAccessControl(securityOut)
                        regKeyHklm.Close()
                    End If
                Catch
                    setRegistryAccess = False
                Finally
                    ' Runs whether or not the change succeeded. Closing an already closed
                    ' RegistryKey does nothing, so the extra Close is harmless.
                    If regKeyHklm IsNot Nothing Then regKeyHklm.Close()
                End Try
                Try
                    If foundEveryOneRegAccess = False Then
                        regKeyHklm = Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application", True)
                        Dim securityOut As RegistrySecurity = regKeyHklm.GetAccessControl()
                        Dim usersAccount As RegistryAccessRule = _
                            New RegistryAccessRule(strEveryOneRegAccessName, RegistryRights.ReadKey, _
                            InheritanceFlags.ObjectInherit Or InheritanceFlags.ContainerInherit, _
                                PropagationFlags.None, AccessControlType.Allow)
                        securityOut.SetAccessRule(usersAccount)
                        regKeyHklm.SetAccessControl(securityOut)
                        regKeyHklm.Close()
                    End If
                Catch
                    setRegistryAccess = False
                Finally
                    If regKeyHklm IsNot Nothing Then regKeyHklm.Close()
                End Try
            Catch : End Try
        Catch : End Try


    End Function


    ''' <summary>
    ''' Writes runAs.bat beside the executable and starts it with the runas verb, which asks the
    ''' user for elevation. The elevated batch waits until no process with this executable's image
    ''' name remains, waits 4 seconds, and starts the program again. The current instance exits
    ''' right after the start so that the wait loop can end.
    ''' </summary>
    Friend Sub requestAdminRights()
        Try
            Dim strCommand As String = ""
            Dim strAppPath As String = ""
            Dim strExeFilename As String = ""
            strExeFilename = System.IO.Path.GetFileName(Application.ExecutablePath)
            strAppPath = Application.StartupPath & "\" & strExeFilename
            strCommand = "ECHO ON" & vbCrLf
            strCommand &= "ECHO Wait while closing running application" & vbCrLf
            strCommand &= "ECHO OFF" & vbCrLf
            strCommand &= ":test" & vbCrLf
            ' find sets ERRORLEVEL to 0 while tasklist still lists the image name, so the loop
            ' repeats until every instance with that name is gone.
            strCommand &= "tasklist /FI ""IMAGENAME eq " & strExeFilename & """ | find /I """ & strExeFilename & """ > nul" & vbCrLf
            strCommand &= "IF %ERRORLEVEL% equ 0 goto test" & vbCrLf
            strCommand &= "echo Program " & strAppPath & " closed!" & vbCrLf
            strCommand &= "TIMEOUT /T 4" & vbCrLf
            strCommand &= "cd  """ & Application.StartupPath & """" & vbCrLf
            strCommand &= """" & strAppPath & """" & vbCrLf
            strCommand &= "PAUSE" & vbCrLf
            IO.File.WriteAllText(Application.StartupPath & "\runAs.bat", strCommand)
            Try
                Dim processInfo As ProcessStartInfo = New ProcessStartInfo
                processInfo.UseShellExecute = True
                processInfo.WorkingDirectory = Environment.CurrentDirectory
                processInfo.FileName = Application.StartupPath & "\runAs.bat"
                processInfo.Verb = "runas"
                Try
                    ' If the start fails, for example when the elevation prompt is declined, the
                    ' method returns and the current instance keeps running.
                    Process.Start(processInfo)
                Catch
                    Exit Sub
                End Try
            Catch ex As Exception
            End Try
            Try : Application.Exit() : Catch : End Try
        Catch ex As Exception
            MsgBox("Error update Application!" & vbNewLine & ex.ToString, MsgBoxStyle.SystemModal)
        End Try
    End Sub

End Module
