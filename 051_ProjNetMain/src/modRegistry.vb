' Wraps reads, writes and deletions of string values below the application's subtree of
' HKEY_LOCAL_MACHINE, each addressed by a path relative to that subtree, and adds a probe and a
' permission grant for the same subtree. Reading gives an empty string on any failure, writing
' gives 0 on success and 1 on failure, and deleting gives 0 on every path. testRegistryAccess
' checks whether the process can create or remove a subkey there. setRegistryAccess adds
' full-control allow rules for the built-in Users group and the world SID when no matching rule is
' already present.
Imports System.Security.AccessControl
Imports System.Security.Principal

Module modRegistry

    Friend Function readOptionRegistry(ByVal path As String, ByVal key As String) As String

        Dim tempRegistryHKLM As Microsoft.Win32.RegistryKey
        Dim RetVal As String = ""

        Try
            ' When the key is missing, OpenSubKey returns Nothing and the GetValue call then
            ' throws; the catch turns that into an empty result, so a missing path and a missing
            ' value look the same to callers.
            tempRegistryHKLM = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application\" & path, False)
            RetVal = ""
            RetVal = CStr(tempRegistryHKLM.GetValue(key))
            ' CStr of an absent value yields Nothing; the comparison with vbNullString also
            ' matches it, so callers always receive a String.
            If RetVal = vbNullString Then RetVal = ""
            tempRegistryHKLM.Close()
        Catch Ex As Exception
            RetVal = ""
        End Try

        readOptionRegistry = RetVal

    End Function

    Friend Function writeOptionRegistry(ByVal path As String, _
                                        ByVal key As String, _
                                        ByVal value As String) As Int64

        Dim tempRegistryHKLM As Microsoft.Win32.RegistryKey
        Dim RetVal As String
        Dim RetValDouble As Int64

        RetVal = ""
        RetValDouble = 0

        Try
            ' Opened writable because SetValue needs write access; for a missing key the branch
            ' below creates the whole path, including absent intermediate keys.
            tempRegistryHKLM = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application\" & path, True)
            If tempRegistryHKLM Is Nothing Then
                tempRegistryHKLM = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Beckhoff\TWinCat-Application\" & path)
            End If
            tempRegistryHKLM.SetValue(key, value)
            tempRegistryHKLM.Close()
        Catch Ex As Exception
            RetVal = ""
            ' Any failure, such as lacking write rights under HKEY_LOCAL_MACHINE, is reported only
            ' through this 1; the exception itself is discarded.
            RetValDouble = 1
        End Try

        writeOptionRegistry = RetValDouble

    End Function

    Friend Function deleteOptionRegistry(ByVal path As String, _
                                         ByVal key As String, _
                                         ByVal value As String) As Int64

        Dim tempRegistryHKLM As Microsoft.Win32.RegistryKey
        Dim RetVal As String
        Dim RetValDouble As Int64

        RetVal = ""
        RetValDouble = 0

        Try
            tempRegistryHKLM = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application\" & path, True)
            If tempRegistryHKLM Is Nothing Then
                tempRegistryHKLM = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Beckhoff\TWinCat-Application\" & path)
            End If

            ' Passing False makes deleting an absent value a no-op instead of an error; an absent
            ' path has already been created just above.
            tempRegistryHKLM.DeleteValue(key, False)

            tempRegistryHKLM.Close()
        Catch Ex As Exception
            RetVal = ""
        End Try

        ' Returns 0 on every path, including when an exception was caught above.
        deleteOptionRegistry = RetValDouble

    End Function

    'ermittelt, ob registryeinträge für den benutzer erstellt werden können
    Friend Function testRegistryAccess() As Boolean

        Dim tempRegistryHKLM As Microsoft.Win32.RegistryKey
        ' The probe uses a subkey named "test" whose state flips on each successful call: if it is
        ' absent it is created and left in place, and if it is present it is deleted and the
        ' deletion is confirmed.
        Dim path As String = "test"
        Dim RetVal As String = ""
        Dim retOk As Boolean = False


        Try
            ' Opening an existing key writable throws when the process lacks write rights; that
            ' exception and any other leave retOk False.
            tempRegistryHKLM = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application\" & path, True)
            If tempRegistryHKLM Is Nothing Then
                'test reg wird neu angelegt
                tempRegistryHKLM = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Beckhoff\TWinCat-Application\" & path)
                If Not tempRegistryHKLM Is Nothing Then
                    'reg ist gültig
                    tempRegistryHKLM.Close()
                    retOk = True
                End If
            Else
                'reg existiert schon
                tempRegistryHKLM.Close()
                'löscht den teststring
                tempRegistryHKLM = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application", True)
                If Not tempRegistryHKLM Is Nothing Then
                    'reg ist gültig
                    tempRegistryHKLM.DeleteSubKey(path)
                    tempRegistryHKLM.Close()
                    'neu und test, ob löschung wirklich erfolgt ist
                    tempRegistryHKLM = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application\" & path, True)
                    If tempRegistryHKLM Is Nothing Then
                        retOk = True
                    Else
                        tempRegistryHKLM.Close()
                    End If
                End If

            End If
        Catch Ex As Exception
            RetVal = ""
        End Try

        Return retOk

    End Function

    'setzt vollzugriff für die benutzergruppe users und für jeden, falls noch nicht vorhanden
    Friend Function setRegistryAccess() As Boolean

        Dim tempRegistryHKLM As Microsoft.Win32.RegistryKey
        Dim RetVal As String = ""
        Dim retOk As Boolean
        Dim myaccessrule As RegistryAccessRule
        Dim mysecurity As RegistrySecurity
        Dim myenum As System.Collections.IEnumerator
        Dim myidentity As String
        Dim UserReadOk, WorldOk As Boolean

        ' Account names are resolved from well-known SIDs, so they match the localised names that
        ' IdentityReference.ToString returns for NTAccount rules on any Windows language; if a
        ' lookup throws, the name stays empty.
        Dim userbuiltin As String = ""    'Builtin\users
        Dim world As String = ""          'Everybody

        retOk = True

        UserReadOk = False
        WorldOk = False

        Try

            Try
                Dim SidUsers As SecurityIdentifier = New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing)
                Dim SidUsersName As NTAccount = TryCast(SidUsers.Translate(GetType(NTAccount)), NTAccount)
                userbuiltin = SidUsersName.ToString()
            Catch ex As Exception

            End Try

            Try
                Dim SidEvery As SecurityIdentifier = New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)
                Dim SidEveryName As NTAccount = TryCast(SidEvery.Translate(GetType(NTAccount)), NTAccount)
                world = SidEveryName.ToString()
            Catch ex As Exception

            End Try


            Try

                ' If opening the key or reading its ACL fails, both flags stay False, so both
                ' grants below are attempted; this failure alone doesn't clear retOk.
                tempRegistryHKLM = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application", True)
                mysecurity = tempRegistryHKLM.GetAccessControl()
                ' Lists both explicit and inherited rules, each translated to an account name so
                ' it can be compared with the two names resolved above.
                myenum = mysecurity.GetAccessRules(True, True, GetType(NTAccount)).GetEnumerator

                Do While myenum.MoveNext
                    myaccessrule = myenum.Current
                    myidentity = myaccessrule.IdentityReference.ToString
                    Select Case myidentity
                        Case userbuiltin
                            Try
                                'wenn eigener user existiert und etws ungeeignetes drinsteht
                                If myaccessrule.RegistryRights = RegistryRights.FullControl Then
                                    UserReadOk = True
                                End If
                            Catch ex As Exception

                            End Try
                        Case world
                            Try
                                'wenn eigener user existiert und etws ungeeignetes drinsteht
                                If myaccessrule.RegistryRights = RegistryRights.FullControl Then
                                    WorldOk = True
                                End If
                            Catch ex As Exception

                            End Try
                        Case Else
                    End Select
                Loop
                tempRegistryHKLM.Close()

            Catch ex As Exception

            End Try

            Try
                'fehlt der vollzugriff, wird er für "users" neu gesetzt
                If UserReadOk = False Then
                    Try
                        tempRegistryHKLM = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application", True)
                        Dim _security As RegistrySecurity = tempRegistryHKLM.GetAccessControl()
                        ' ContainerInherit and ObjectInherit make the rule apply to every subkey
                        ' below, including paths later created by writeOptionRegistry;
                        ' SetAccessRule replaces existing allow rules for the same account rather
                        ' than adding another.
                        Dim myaccess As New RegistryAccessRule(userbuiltin, _
                                                   RegistryRights.FullControl, _
                                                   InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, _
                                                   PropagationFlags.None, _
                                                   AccessControlType.Allow)
                        _security.SetAccessRule(myaccess)

                        ' Writing the ACL needs permission to change the key's security; if that
                        ' or any earlier step in this block throws, retOk becomes False.
                        tempRegistryHKLM.SetAccessControl(_security)
                        tempRegistryHKLM.Close()

                    Catch ex As Exception
                        retOk = False
                    Finally
                        If tempRegistryHKLM IsNot Nothing Then tempRegistryHKLM.Close()
                    End Try
                End If

                'keyname world ...
                If WorldOk = False Then
                    Try
                        tempRegistryHKLM = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application", True)
                        Dim _security As RegistrySecurity = tempRegistryHKLM.GetAccessControl()
                        Dim myaccess As New RegistryAccessRule(world, _
                                                   RegistryRights.FullControl, _
                                                   InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, _
                                                   PropagationFlags.None, _
                                                   AccessControlType.Allow)
                        _security.SetAccessRule(myaccess)

                        tempRegistryHKLM.SetAccessControl(_security)
                        tempRegistryHKLM.Close()

                    Catch ex As Exception
                        retOk = False
                    Finally
                        If tempRegistryHKLM IsNot Nothing Then tempRegistryHKLM.Close()
                    End Try
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        ' True unless one of the two grants threw; a key that already carries both full-control
        ' rules returns True without any change.
        Return retOk

    End Function

End Module
