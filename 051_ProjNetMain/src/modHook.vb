' Installs and removes a system-wide low-level keyboard hook that swallows Windows-key, Alt+Tab,
' Alt+Esc, Alt+F4 and Ctrl+Esc presses. KeyHookEnable is the one switch: True registers
' KeyboardHookProc and keeps the returned handle in mHandle, False unhooks and clears it, and
' reading it reports whether a handle is held.
Imports System.Runtime.InteropServices

Module modHook
    Friend flagShowLogin As Boolean
    Private mHandle As IntPtr
    Friend PrevWndProc As Integer
    ' Create instance of HookProc delegate
    Private HookProc As New HOOKPROCDelegate(AddressOf KeyboardHookProc)
    Friend Property KeyHookEnable() As Boolean
        Get
            Return mHandle <> IntPtr.Zero
        End Get
        Set(ByVal value As Boolean)
            ' On/Off button
            If KeyHookEnable = value Then Exit Property
            If value Then
                ' Install the keyboard hook
                mHandle = SetWindowsHookExW(WH_KEYBOARD_LL, HookProc, GetModuleHandleW(IntPtr.Zero), 0)
            Else
                ' Uninstall the keyboard hook
                UnhookWindowsHookEx(mHandle)
                mHandle = IntPtr.Zero
            End If
        End Set
    End Property
    '
    Private Function KeyboardHookProc(ByVal nCode As Integer, ByVal wParam As IntPtr, ByRef lParam As KBDLLHOOKSTRUCT) As IntPtr
        ' Only nCode 0 carries a key event to inspect; other codes go straight on to
        ' CallNextHookEx.
        If nCode = 0 Then
            ' Disable the key shortcuts
            Dim disableKey As Boolean
            '
            Select Case lParam.vkCode
                Case Windows.Forms.Keys.LWin, Windows.Forms.Keys.RWin
                    ' Windows keys
                    disableKey = True
                Case Windows.Forms.Keys.Tab, Windows.Forms.Keys.Escape, Windows.Forms.Keys.F4
                    ' Tab, Esc and F4 are blocked only when the event's Alt flag (0x20) is set;
                    ' plain presses pass.
                    If (lParam.flags And KBDLLHOOKSTRUCT.KBDLLHOOKSTRUCTFlags.LLKHF_ALTDOWN) <> 0 Then disableKey = True ' Alt+Tab and Alt+Esc and Alt+F4
                    ' The 32768 bit of GetAsyncKeyState is set while Ctrl is held down, which
                    ' catches Ctrl+Esc.
                    If lParam.vkCode = Windows.Forms.Keys.Escape And (GetAsyncKeyState(Windows.Forms.Keys.ControlKey) And 32768) <> 0 Then disableKey = True ' Ctrl+Esc
            End Select
            '
            If disableKey Then Return New IntPtr(1)
        End If
        ' Blocked keys returned 1 above and stop there; all other events continue down the hook
        ' chain.
        Return CallNextHookEx(mHandle, nCode, wParam, lParam)
    End Function
    '
    <StructLayout(LayoutKind.Sequential)> Friend Structure KBDLLHOOKSTRUCT
        Public vkCode As Windows.Forms.Keys
        Public scanCode As UInteger
        Public flags As KBDLLHOOKSTRUCTFlags
        Public time As UInteger
        Public dwExtraInfo As UInteger
        '
        Public Sub New(ByVal key As Windows.Forms.Keys, ByVal scancod As UInteger, ByVal flagss As UInteger, ByVal zeit As UInteger, ByVal extra As UInteger)
            '
            vkCode = key
            scanCode = scancod
            flags = CType(flagss, KBDLLHOOKSTRUCTFlags)
            time = zeit
            dwExtraInfo = extra
            '
        End Sub

        <FlagsAttribute()> Public Enum KBDLLHOOKSTRUCTFlags As UInteger
            LLKHF_EXTENDED = &H1
            LLKHF_INJECTED = &H10
            LLKHF_ALTDOWN = &H20
            LLKHF_UP = &H80
        End Enum
    End Structure

End Module
