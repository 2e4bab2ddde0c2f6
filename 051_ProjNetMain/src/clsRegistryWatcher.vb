' Watches registry keys or single values through WMI notification queries and forwards each change
' as RegistryChanged. AddWatcher creates one Monitor per ID; its constructor starts a background
' thread that issues the query, then waits for events in one-second steps and raises Changed on
' that thread for each event received, so handlers run off the UI thread. RemoveWatcher asks the
' monitor to stop and drops it from MonitorCollection. RegDelKey deletes a key tree under the
' chosen root.
Imports Microsoft.Win32

Class clsRegistryWatcher

#Region "Declaration"
    ''' <summary>
    ''' The member names are put into the WMI query as the Hive value through ToString;
    ''' VB_AND_VBA_PROGRAM_SETTINGS maps in RegDelKey to a subkey of HKEY_CURRENT_USER.
    ''' </summary>
    Enum HKEY_ROOTS
        HKEY_CLASSES_ROOT = 0
        HKEY_CURRENT_USER = 1
        HKEY_LOCAL_MACHINE = 2
        HKEY_USERS = 3
        HKEY_CURRENT_CONFIG = 4
        VB_AND_VBA_PROGRAM_SETTINGS = 5
    End Enum

    ''' <summary>
    ''' Raised on the monitor's background thread, not the caller's.
    ''' </summary>
    Event RegistryChanged(ByVal M As Monitor)

    ''' <summary>
    ''' One monitor per caller-chosen ID.
    ''' </summary>
    Public MonitorCollection As New Dictionary(Of String, Monitor) 'ID , object

#End Region

#Region "Subs"
    ''' <summary>
    ''' An ID already present is ignored, even with another path. An empty Value watches the whole
    ''' key, otherwise the named value. If the query cannot be started the Monitor constructor
    ''' throws and nothing is added.
    ''' </summary>
    Public Sub AddWatcher(ByVal Root As HKEY_ROOTS, ByVal Path As String, ByVal ID As String, Optional ByVal Value As String = "")
        'example syntax --> AddWatcher(HKEY_ROOTS.HKEY_CURRENT_USER, "Control Panel\Desktop","CChgLstLm")
        If Not MonitorCollection.ContainsKey(ID) Then
            Dim NewMonitor As New Monitor(Root, Path, ID, Value)
            AddHandler NewMonitor.Changed, AddressOf OnRegistryChanged
            MonitorCollection.Add(ID, NewMonitor)
        End If
    End Sub
    Public Sub RemoveWatcher(ByVal ID As String)
        If MonitorCollection.ContainsKey(ID) Then
            ' StopWatch only sets a flag; the thread ends after its current wait of up to one
            ' second, and an event received in that wait still raises the event.
            MonitorCollection(ID).StopWatch()
            MonitorCollection.Remove(ID)
        End If
    End Sub
    Private Sub OnRegistryChanged(ByVal M As Monitor)
        RaiseEvent RegistryChanged(M)
    End Sub

    ''' <summary>
    ''' Deletes the key with all subkeys; any error, such as a missing key or no access, gives
    ''' False.
    ''' </summary>
    Public Function RegDelKey(Root As HKEY_ROOTS, Path As String) As Boolean
        Try
            Select Case Root
                Case HKEY_ROOTS.HKEY_CLASSES_ROOT
                    Registry.ClassesRoot.DeleteSubKeyTree(Path)
                Case HKEY_ROOTS.HKEY_CURRENT_CONFIG
                    Registry.CurrentConfig.DeleteSubKeyTree(Path)
                Case HKEY_ROOTS.HKEY_CURRENT_USER
                    Registry.CurrentUser.DeleteSubKeyTree(Path)
                Case HKEY_ROOTS.HKEY_LOCAL_MACHINE
                    Registry.LocalMachine.DeleteSubKeyTree(Path)
                Case HKEY_ROOTS.HKEY_USERS
                    Registry.Users.DeleteSubKeyTree(Path)
                Case HKEY_ROOTS.VB_AND_VBA_PROGRAM_SETTINGS
                    Registry.CurrentUser.DeleteSubKeyTree("Software\VB and VBA Program Settings\" & Path)

            End Select
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Monitor"

    Class Monitor

#Region "Declaration"
        Private mRoot As HKEY_ROOTS
        Private mPath, mID, mValue As String
        Private mStop As Boolean
        ''' <summary>
        ''' Lets the constructor wait until the thread has issued the query or failed; mError
        ''' carries the failure.
        ''' </summary>
        Private mReady As New Threading.ManualResetEvent(False)
        Private mError As Exception


        ReadOnly Property Root() As HKEY_ROOTS
            Get
                Return mRoot
            End Get
        End Property
        ReadOnly Property Path() As String
            Get
                Return mPath
            End Get
        End Property
        ReadOnly Property ID() As String
            Get
                Return mID
            End Get
        End Property
        ReadOnly Property Value() As String
            Get
                Return mValue
            End Get
        End Property

#End Region

#Region "Events"
        Event Changed As ChangedEventHandler
        Delegate Sub ChangedEventHandler(ByVal M As Monitor)
#End Region

#Region "Contructor"
        Public Sub New(ByVal NewRoot As HKEY_ROOTS, ByVal NewPath As String, ByVal NewID As String, ByVal NewValue As String)
            mRoot = NewRoot
            mPath = NewPath
            mID = NewID
            mValue = NewValue

            Dim t As New Threading.Thread(AddressOf Watcher)
            t.IsBackground = True
            t.Start()
            ' Blocks until the query is registered, so a setup error reaches the caller as an
            ' exception.
            mReady.WaitOne()
            If mError IsNot Nothing Then
                Throw New InvalidOperationException("The registry notification query could not be started for " & NewID & ".", mError)
            End If
        End Sub

#End Region

#Region "Subs"

        Public Sub StopWatch()
            mStop = True
        End Sub

        Private Sub Watcher()

            Dim WMI, ro, evt
            Dim qry As String
            Dim Obj(0), eventObj
            ' Backslashes are doubled for the WQL string literal, e.g. "Software\App" becomes
            ' "Software\\App"; this also changes what Path returns afterwards.
            mPath = Replace(mPath, "\", "\\")
            ro = Nothing

            Try
                WMI = GetObject("winmgmts:")
                If mValue = "" Then
                    qry = "SELECT * FROM RegistryKeyChangeEvent WHERE Hive='" & mRoot.ToString & "' AND KeyPath='" & Replace(mPath, "'", "\'") & "'"
                    Obj(0) = qry
                    ro = CallByName(WMI, "ExecNotificationQuery", CallType.Method, Obj)
                Else
                    qry = "SELECT * FROM RegistryValueChangeEvent WHERE Hive='" & mRoot.ToString & "' AND KeyPath='" & Replace(mPath, "'", "\'") & "' AND ValueName='" & Replace(Replace(mValue, "\", "\\"), "'", "\'") & "'"
                    Obj(0) = qry
                    ro = CallByName(WMI, "ExecNotificationQuery", CallType.Method, Obj)
                End If
            Catch ex As Exception
                mError = ex
                mReady.Set()
                Exit Sub
            End Try
            mReady.Set()

            While (True)
                Try
                    ' Checked once per pass, so stopping takes effect only after the current wait.
                    If mStop Then
                        mStop = False
                        Exit While
                    End If


                    ' NextEvent waits up to 1000 ms; a timeout throws, is caught below and the
                    ' loop goes round, so Changed is raised only for a received event.
                    Obj(0) = 1000
                    evt = CallByName(ro, "NextEvent", CallType.Method, Obj)

                    RaiseEvent Changed(Me)

                Catch
                End Try

            End While

        End Sub
#End Region


    End Class

#End Region

End Class
