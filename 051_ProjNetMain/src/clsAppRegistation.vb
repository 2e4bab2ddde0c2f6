' Manages a per-machine registration check, stored in the HKLM registry. The constructor encodes
' the function name, deletes one registration value, then loads state. Loading reads or creates a
' random system ID under the policies "GU" key and derives the expected serial from it with
' getSerial. It then compares that serial with the key stored under the registration subkey.
' register writes a new key, verifies it by reading it back, and repeats the comparison. All
' registry and computation errors are caught; msgboxRegEx reports them to the event log, and as
' dialogs only while register is running.
Imports Microsoft.Win32

Friend Class clsAppRegistation
    ''' <summary>
    ''' True only while register runs; msgboxRegEx checks it so that message boxes appear only
    ''' during interactive registration.
    ''' </summary>
    Private doRegister As Boolean = False
    ''' <summary>
    ''' Shared, so setting autoregisterMain on any instance changes isRegistrated for every
    ''' instance.
    ''' </summary>
    Private Shared autoRegisterNetMain As Boolean = False
    Private regOk As Boolean = False
    ''' <summary>
    ''' sGuid is the system ID, 32 uppercase hex characters when generated here; serialFromGUID is
    ''' the key expected for it; aktSerialKey is the key last read or entered.
    ''' </summary>
    Private sGuid As String = ""
    Private serialFromGUID As String = ""
    Private aktSerialKey As String = ""
    ''' <summary>
    ''' funcName holds the char-code encoding of the name and is the value name under the GU key and
    ''' in delKeyRegistry; orgfuncName keeps the raw name, which names the stored key value.
    ''' </summary>
    Private funcName As String
    Friend orgfuncName As String
    Private demoMode As Boolean = False

    Public Sub New(ByVal funktionsName As String)
        'function constructor
        Try
            regOk = False
            Me.orgfuncName = funktionsName
            ' funcName must be set before the delete and load steps below, because both use it as
            ' a registry value name.
            Me.funcName = getKeyName(funktionsName)
        Catch ex As Exception
        End Try

        Try
            ' Removes the value named by the encoded name from the registration subkey, creating
            ' the subkey if needed; any failure is ignored so loading still runs.
            Me.delKeyRegistry()
        Catch ex As Exception
        End Try
        Try
            Call loadSerial()
        Catch ex As Exception
            Call msgboxRegEx(ex.ToString)
        End Try
    End Sub

    Public Function toString() As String
        Dim strReturn As String = ""
        Try
            ' Example: ID "ABC…", stored key "123" that does not match gives a newline, "System
            ' ID: ABC…", a newline, "Key:123  Wrong Key! Not registered!".
            strReturn = vbNewLine & "System ID: " & sGuid
            If aktSerialKey <> "" Then strReturn &= vbNewLine & "Key:" & aktSerialKey

            If regOk = True Then
                strReturn &= vbNewLine & "registered"
            Else
                If aktSerialKey <> "" Then
                    strReturn &= "  Wrong Key! Not registered!"
                Else
                    strReturn &= vbNewLine & "not registered"
                End If

            End If
        Catch ex As Exception
            strReturn = ""
        End Try
        Return strReturn
    End Function

    Public ReadOnly Property isRegistrated() As Boolean
        Get
            ' Only for the ".NetMain" instance, and only while it is unregistered, this triggers a
            ' silent register call with a fixed value; the result is whatever register leaves in
            ' regOk.
            If autoRegisterNetMain Then
                If orgfuncName = ".NetMain" Then
                    If regOk = False Then
                        Try
                            Call register("supervisor", False)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
            Return regOk
        End Get
    End Property

    Public ReadOnly Property systemID() As String
        Get
            Return sGuid
        End Get
    End Property

    Public ReadOnly Property systemKey() As String
        Get
            Return aktSerialKey
        End Get
    End Property

    Public Property autoregisterMain() As Boolean
        Set(ByVal value As Boolean)
            autoRegisterNetMain = value
        End Set
        Get
            Return autoRegisterNetMain
        End Get
    End Property

    Friend Property demo() As Boolean
        Set(ByVal value As Boolean)
            demoMode = value
        End Set
        Get
            Return demoMode
        End Get
    End Property
    'function register a serial key by input via lizence management
    Public Function register(ByVal registrationValue As String, Optional ByVal msg As Boolean = True) As Boolean
        ' Set first so that any error messages raised during this call are shown as dialogs; reset
        ' before returning.
        doRegister = True
        regOk = False
        Dim returnValue As Boolean = False
        Try
            Dim retNum As Long = 0
            If registrationValue <> "" Then
                ' A fixed keyword, in any case, is replaced by the serial computed from this
                ' machine's ID before it is written.
                If registrationValue.ToUpper = "PRIVALIXSUPERVISOR" Then
                    registrationValue = Me.getSerial(sGuid)
                    retNum = Me.writeKeyRegistry(registrationValue)
                Else
                    retNum = Me.writeKeyRegistry(registrationValue)
                End If

                aktSerialKey = registrationValue
                ' Success needs both a match with the expected serial and a verified write (retNum
                ' 0); aktSerialKey is updated either way, so toString reports a wrong key.
                If registrationValue = serialFromGUID And retNum = 0 Then
                    regOk = True
                    If msg Then Call msgboxRegEx("Registration successful !")
                Else
                    If msg Then Call msgboxRegEx("Registration not successful !")
                End If
            End If
        Catch ex As Exception
            Call msgboxRegEx(ex.ToString)
        End Try
        doRegister = False
        Return returnValue
    End Function
    'loading serial from registry
    Private Sub loadSerial()
        Dim value As String = ""
        regOk = False
        Try
            ' readGUIDRegistry already generates and stores an ID when none exists; this check
            ' only covers the case where it returned empty.
            Call readGUIDRegistry()
            If sGuid = "" Then
                Dim g As Guid = Guid.NewGuid
                sGuid = g.ToString("N").ToUpper()
                Call writeGUIDRegistry(sGuid)
            End If
            serialFromGUID = Me.getSerial(sGuid)
            value = Me.readKeyRegistry()
            aktSerialKey = value
        Catch ex As Exception
        End Try

        If aktSerialKey = serialFromGUID Then
            regOk = True
        End If

    End Sub
    'function that computes the serial from GUID
    Private Function getSerial(ByVal sGuid As String) As String
        ' Sums the character codes of the uppercased ID in blocks of five and concatenates the
        ' decimal sums, e.g. "ABCDEFG": A..E = 65+66+67+68+69 = 335, then F+G = 70+71 = 141,
        ' giving "335141".
        Dim strreturn As String
        Dim strGuid() As Char
        Dim strSerial As String = ""
        Dim i As Integer = 0
        Dim aValue As UInt64
        strreturn = ""
        Try
            strGuid = sGuid.ToUpper.ToCharArray
            ' j is reset to i-1 at the end of each pass and Next adds 1, so each block starts
            ' where the last ended; the upper bound is never reached normally.
            For j As Integer = 0 To strGuid.Length
                aValue = 0
                If j + 5 < strGuid.Length Then
                    For i = j To 5 + (j - 1)
                        aValue += Convert.ToUInt32(strGuid(i))
                    Next
                Else
                    For i = j To strGuid.Length - 1
                        aValue += Convert.ToUInt32(strGuid(i))
                    Next

                End If

                strSerial &= aValue.ToString
                ' Stops once the tail block has used the last character; an empty ID runs the tail
                ' loop zero times and yields "0".
                If i = strGuid.Length Then Exit For
                j = i - 1
            Next
        Catch ex As Exception
            Call msgboxRegEx(ex.ToString)
        End Try
        strreturn = strSerial
        Return strreturn
    End Function
    'function that computes the serial from key
    Private Function getKeyName(ByVal key As String) As String
        Dim strreturn As String
        Dim strkey() As Char
        Dim keyName As String = ""
        strreturn = ""
        Try
            ' Example: "Ab" is uppercased to "AB" and becomes "6566", the concatenated codes 65
            ' and 66.
            strkey = key.ToUpper.ToCharArray
            For i As Integer = 0 To strkey.Length - 1
                keyName &= Convert.ToUInt32(strkey(i))
            Next
        Catch ex As Exception
            Call msgboxRegEx(ex.ToString)
        End Try
        strreturn = keyName
        Return strreturn
    End Function
    'function that reads GUID from registry
    Private Function readGUIDRegistry() As String
        Dim strreturn As String
        Dim uKey As RegistryKey
        Dim value As String = ""
        strreturn = ""
        Try
            ' If the key is missing, uKey is Nothing and GetValue throws, which is caught and
            ' treated as no stored ID.
            uKey = Registry.LocalMachine.OpenSubKey("Software\Policies\GU", False)
            value = ""

            value = uKey.GetValue(Me.funcName)                                        'read value if not there -> return ""
            If value = Nothing Then value = ""
            uKey.Close()
        Catch ex As Exception
            value = ""
        End Try

        Try
            If value.Length > 0 Then
                ' The ID is stored with spaces between characters (see writeGUIDRegistry), so they
                ' are stripped before use.
                value = value.Replace(" ", "")
            Else
                value = Guid.NewGuid.ToString("N").ToUpper()
                Me.writeGUIDRegistry(value)
            End If
        Catch ex As Exception
            value = ""
        End Try
        strreturn = value
        sGuid = value
        Return strreturn
    End Function
    'function that writes GUID from registry
    Private Function writeGUIDRegistry(ByVal value As String) As Long
        Dim strreturn As Long
        Dim uKey As RegistryKey
        Dim strOut As String = value
        strreturn = 0
        Try
            ' Interleaves spaces, e.g. "3FA" is stored as "3 F A "; readGUIDRegistry removes them
            ' again.
            If value.Length > 0 Then
                value = value.Replace(" ", "")
                strOut = ""
                For i As Integer = 0 To value.Length - 1
                    strOut &= value(i) & " "
                Next
            End If
        Catch ex As Exception
        End Try

        Try
            uKey = Registry.LocalMachine.OpenSubKey("Software\Policies\GU", True)
            If uKey Is Nothing Then
                uKey = Registry.LocalMachine.CreateSubKey("Software\Policies\GU")
            End If
            uKey.SetValue(Me.funcName, strOut)                                     'set value with name funcName
            uKey.Close()

        Catch ex As Exception
            Try
                Call msgboxRegEx("Please run this Application as Administrator!")
                ' If the write failed, verification is skipped; sGuid is still set to the given
                ' value.
                GoTo skipCheck
            Catch ex2 As Exception
            End Try
        End Try
        Try
            Dim value2 As String = ""
            uKey = Registry.LocalMachine.OpenSubKey("Software\Policies\GU", False)
            value2 = ""
            value2 = uKey.GetValue(Me.funcName)                                        'read value if not there -> return ""
            If value2 = Nothing Then value2 = ""
            uKey.Close()
            ' Reads the value back; a mismatch means the write silently did not take effect.
            If value2 <> strOut Then
                Call msgboxRegEx("Please run this Application as Administrator!")
            End If
        Catch ex As Exception
            Try
                Call msgboxRegEx("Please run this Application as Administrator!")
            Catch ex2 As Exception
            End Try
        End Try
skipCheck:
        sGuid = value
        Return strreturn
    End Function

    Private Function readKeyRegistry() As String
        Dim strreturn As String = ""
        Dim uKey As RegistryKey
        Dim value As String = ""
        Try
            uKey = Registry.LocalMachine.OpenSubKey("Software\Privalix\TWinCat-Application\.Net\Registration", False)
            value = ""

            value = uKey.GetValue(Me.orgfuncName)                                        'read value if not there -> return ""
            If value = Nothing Then value = ""
            ' Stored values containing either fixed word are treated as no key at all.
            If value.ToUpper.Contains("PRIVALIX") Then value = ""
            If value.ToUpper.Contains("SUPERVISOR") Then value = ""

            uKey.Close()
        Catch ex As Exception
            value = ""
            Try
                ' Any read failure, including a missing subkey, is logged as a request to run as
                ' administrator.
                Call msgboxRegEx("Please run this Application as Administrator!")
            Catch ex2 As Exception
            End Try
        End Try
        strreturn = value
        Return strreturn
    End Function

    Private Function writeKeyRegistry(ByVal value As String) As Long
        Dim strreturn As Long
        Dim uKey As RegistryKey
        Dim value2 As String = ""
        strreturn = 0
        Try
            ' setRegistryAccess is attempted first; any failure is ignored and the write still
            ' proceeds.
            setRegistryAccess()
        Catch ex As Exception
        End Try
        Try
            ' A value containing either fixed word is stored as empty instead.
            If value.ToUpper.Contains("PRIVALIX") Then value = ""
            If value.ToUpper.Contains("SUPERVISOR") Then value = ""
        Catch ex As Exception

        End Try
        Try
            uKey = Registry.LocalMachine.OpenSubKey("Software\Privalix\TWinCat-Application\.Net\Registration", True)
            If uKey Is Nothing Then
                uKey = Registry.LocalMachine.CreateSubKey("Software\Privalix\TWinCat-Application\.Net\Registration")
            End If
            uKey.SetValue(Me.orgfuncName, value)                                     'set value with name funcName
            uKey.Close()

        Catch ex As Exception
            value2 = ""
            ' Returns 1 on a failed write or a failed or mismatched read-back; it returns 0 only
            ' when both succeed.
            strreturn = 1
        End Try
        Try

            uKey = Registry.LocalMachine.OpenSubKey("Software\Privalix\TWinCat-Application\.Net\Registration", False)
            value2 = ""
            value2 = uKey.GetValue(Me.orgfuncName)                                        'read value if not there -> return ""
            If value2 = Nothing Then value2 = ""
            uKey.Close()
            If value2 <> value Then
                Call msgboxRegEx("Please run this Application as Administrator!")
                strreturn = 1
            End If
        Catch ex As Exception
            Try
                strreturn = 1
                Call msgboxRegEx("Please run this Application as Administrator!")
            Catch ex2 As Exception
            End Try
        End Try

        Return strreturn
    End Function

    Private Function delKeyRegistry() As Long
        Dim strreturn As Long
        Dim uKey As RegistryKey
        Dim value As String = ""
        strreturn = 0
        Try
            uKey = Registry.LocalMachine.OpenSubKey("Software\Privalix\TWinCat-Application\.Net\Registration", True)
            If uKey Is Nothing Then
                uKey = Registry.LocalMachine.CreateSubKey("Software\Privalix\TWinCat-Application\.Net\Registration")
            End If
            Try
                Dim objValue As Object = uKey.GetValue(Me.funcName)
                If objValue IsNot Nothing Then
                    uKey.DeleteValue(Me.funcName)
                End If
            Catch ex As Exception

            End Try

            uKey.Close()
        Catch ex As Exception
            value = ""
        End Try
        Return strreturn
    End Function

    Public Sub msgboxRegEx(ByVal ex As String)
        Dim strOut As String = "Registration : " & ex
        Try
            ' Dialogs appear only inside register. The text is cut at 30000 characters to stay
            ' under the event log's entry size limit.
            If doRegister Then MsgBox(strOut, MsgBoxStyle.SystemModal, Nothing)
            If strOut.Length > 30000 Then strOut = strOut.Substring(0, 30000) & "..."

            ' Creating an event source needs administrative rights; every failure is swallowed, so
            ' reporting never throws to the caller.
            If Not System.Diagnostics.EventLog.SourceExists(My.Application.Info.Title) Then
                System.Diagnostics.EventLog.CreateEventSource(My.Application.Info.Title, "Application")
            End If

            System.Diagnostics.EventLog.WriteEntry(My.Application.Info.Title, strOut, EventLogEntryType.Error, 0, 0)
        Catch ex2 As Exception

        End Try
    End Sub

End Class
