''' <summary>
''' Declares user32 window functions and provides two helpers. ActivateApp maximizes the main window
''' of a given process. getDBConnString builds a database connection string through a COM object
''' created by ProgID. When that object cannot be created or its call fails, the string passed in
''' comes back unchanged. The late-bound call on an Object variable compiles only with Option Strict
''' Off.
''' </summary>
Module modStrictOff
    Const GWL_STYLE As Integer = -16
    Const WS_CAPTION As Integer = &HC00000
    Const WS_BORDER As Integer = &H800000
    Const WS_MAXIMIZE As Integer = &H100000
    Const WM_SYSCOMMAND As UInteger = &H112
    Const SC_RESTORE As UInteger = &HF120
    Const SC_MAXIMIZE As UInteger = &HF030
    Const SC_MINIMIZE As UInteger = &HF020
    Public Declare Auto Function SetParent Lib "user32.dll" Alias "SetParent" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr
    Private Declare Auto Function ShowWindow Lib "user32.dll" Alias "ShowWindow" (ByVal hwnd As IntPtr, ByVal nCmdShow As ShowWindowCommands) As Boolean
    Private Declare Auto Function FindWindow Lib "user32.dll" Alias "FindWindow" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Private Declare Function GetWindowLong Lib "user32.dll" Alias "GetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Integer) As Integer
    Private Declare Function SetWindowLong Lib "user32.dll" Alias "SetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer

    ''' <summary>
    ''' Values are the nCmdShow codes passed to ShowWindow; Maximize and ShowMaximized share the
    ''' value 3.
    ''' </summary>
    Enum ShowWindowCommands As Integer
        Hide = 0
        Normal = 1
        ShowMinimized = 2
        Maximize = 3
        ShowMaximized = 3
        ShowNoActivate = 4
        Show = 5
        Minimize = 6
        ShowMinNoActive = 7
        ShowNA = 8
        Restore = 9
        ShowDefault = 10
        ForceMinimize = 11
    End Enum
    Public Sub ActivateApp(ByVal p As System.Diagnostics.Process)
        ' Test 16.8.2016
        Dim style As Integer
        ' Any failure, such as the process having already exited, is skipped and the next
        ' statement runs.
        On Error Resume Next
        Dim tmp As IntPtr = p.MainWindowHandle
        style = GetWindowLong(tmp, GWL_STYLE)
        SetWindowLong(tmp, GWL_STYLE, style)
        ' Maximize passes 3 to ShowWindow, which maximizes and activates the window.
        ShowWindow(tmp, ShowWindowCommands.Maximize)

    End Sub
    Friend Function getDBConnString(ByVal connect As String) As String
        ' 12.9.2016
        ' Funktion zum Bilden des Connectionstrings
        getDBConnString = connect
        Try
            ' The class must be registered for COM under this ProgID; if it is not, CreateObject
            ' throws and the catch block runs.
            Dim getConnString As Object = CreateObject("projGetConnectionString.clsGetConnectionString")
            getDBConnString = getConnString.getDBConnString(connect)
            Exit Function
        Catch ex As Exception
            ' A failure while reporting the error is ignored, so the function still returns the
            ' unchanged string.
            Try
                app.msgBoxComm(ex, "Error build connectionstring:")
            Catch
            End Try

        End Try
    End Function
End Module
