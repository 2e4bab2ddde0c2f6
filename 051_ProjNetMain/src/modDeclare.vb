' Declares the user32 and kernel32 entry points and constants the kiosk helpers call.
' GetModuleHandleW supplies the module handle that SetWindowsHookExW needs, together with
' WH_KEYBOARD_LL and a HOOKPROCDelegate. The callback hands events on through CallNextHookEx, and
' UnhookWindowsHookEx removes the hook. FindWindow and FindWindowEx locate a window by class or
' title, and ShowWindow hides or shows it with SW_HIDE or SW_SHOW.
Imports System.Runtime.InteropServices

''' <summary>
''' Windows calls of the kiosk helpers (taskbar, keyboard hook), the key polling of long loops and
''' the tab stops of the grid cell editor.
''' </summary>
Module modDeclare
    Friend Const SW_HIDE As Integer = 0
    Friend Const SW_SHOW As Integer = 5
    Friend Const WH_KEYBOARD_LL As Integer = 13

    ''' <summary>
    ''' The delegate instance must stay referenced while the hook is installed; otherwise the
    ''' garbage collector may free it under the native callback.
    ''' </summary>
    Friend Delegate Function HOOKPROCDelegate(ByVal nCode As Integer, ByVal wParam As IntPtr, ByRef lParam As modHook.KBDLLHOOKSTRUCT) As IntPtr

    ''' <summary>
    ''' A negative result (high bit set) means the key is down at the moment of the call.
    ''' </summary>
    Friend Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Short
    Friend Declare Auto Function FindWindow Lib "user32" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Friend Declare Auto Function FindWindowEx Lib "user32" (ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr
    Friend Declare Function ShowWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    Friend Declare Auto Function SendMessage Lib "user32" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
    Friend Declare Unicode Function SetWindowsHookExW Lib "user32" (ByVal idHook As Integer, ByVal lpfn As HOOKPROCDelegate, ByVal hMod As IntPtr, ByVal dwThreadId As UInteger) As IntPtr
    Friend Declare Function CallNextHookEx Lib "user32" (ByVal hhk As IntPtr, ByVal nCode As Integer, ByVal wParam As IntPtr, ByRef lParam As modHook.KBDLLHOOKSTRUCT) As IntPtr
    Friend Declare Function UnhookWindowsHookEx Lib "user32" (ByVal hhk As IntPtr) As Boolean
    ''' <summary>
    ''' Passing IntPtr.Zero returns the handle of the running executable's module.
    ''' </summary>
    Friend Declare Unicode Function GetModuleHandleW Lib "kernel32" (ByVal lpModuleName As IntPtr) As IntPtr
End Module
