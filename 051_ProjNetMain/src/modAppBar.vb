' Switches the Windows taskbar between always-on-top and auto-hide through the shell function
' SHAppBarMessage. The module declares the interop pieces that call needs: the APPBARDATA layout,
' its embedded RECT, and the ABM message, ABN notification, ABS state and ABE edge values.
' setTaskBar uses only ABM_GETSTATE, ABM_SETSTATE and the two ABS flags.
Imports System.Runtime.InteropServices

Module modAppBar

    ' Messages
    Public Enum ABE
        Left = 0
        Top = 1
        Right = 2
        Bottom = 3
    End Enum

    Public Structure RECT
        Friend left As Int32
        Friend top As Int32
        Friend right As Int32
        Friend bottom As Int32
    End Structure 'RECT

    ''' <summary>
    ''' Sequential layout keeps the fields in their declared order, so the structure passed ByRef
    ''' matches the layout the shell reads.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Structure APPBARDATA
        Dim cbSize As Int32
        Dim hWnd As IntPtr
        Dim uCallbackMessage As Int32
        Dim uEdge As Int32
        Dim rc As RECT
        Dim lParam As Int32
    End Structure

    Public Declare Function SHAppBarMessage Lib "SHELL32" (ByVal dwMessage As Int32, ByRef BarrData As APPBARDATA) As Int32

    Friend Const ABM_NEW As Int32 = 0
    Friend Const ABM_REMOVE As Int32 = 1
    Friend Const ABM_QUERYPOS As Int32 = 2
    Friend Const ABM_SETPOS As Int32 = 3
    Friend Const ABM_GETSTATE As UInt32 = 4
    Friend Const ABM_GETTASKBARPOS As Int32 = 5
    Friend Const ABM_ACTIVATE As Int32 = 6
    Friend Const ABM_GETAUTOHIDEBAR As Int32 = 7
    Friend Const ABM_SETAUTOHIDEBAR As Int32 = 8
    Friend Const ABM_WINDOWPOSCHANGED As Int32 = 9
    Friend Const ABM_SETSTATE As UInt32 = 10

    ' Notifications
    Friend Const ABN_STATECHANGE As Int32 = 0
    Friend Const ABN_POSCHANGED As Int32 = 1
    Friend Const ABN_FULLSCREENAPP As Int32 = 2
    Friend Const ABN_WINDOWARRANGE As Int32 = 3

    ' Flags:
    Friend Const ABS_AUTOHIDE As Int32 = 1
    Friend Const ABS_ALWAYSONTOP As Int32 = 2

    ' Constants:
    Friend Const ABE_LEFT As Int32 = 0
    Friend Const ABE_TOP As Int32 = 1
    Friend Const ABE_RIGHT As Int32 = 2
    Friend Const ABE_BOTTOM As Int32 = 3


    Friend Sub setTaskBar(ByVal Vis As Boolean)


        ' abd is Static, so one structure is reused across calls. cbSize is set on every call
        ' because the shell reads it as the size of the structure.
        Static abd As APPBARDATA
        abd.cbSize = Marshal.SizeOf(abd)
        Try
            Dim state As Long
            ' firstRun is also Static, so the current state is queried only on the first call in
            ' the process.
            Static firstRun As Boolean = False

            If Not firstRun Then
                state = SHAppBarMessage(ABM_GETSTATE, abd)
                firstRun = True
            End If
            ' True sets only ABS_ALWAYSONTOP, which turns auto-hide off. False sets ABS_AUTOHIDE
            ' Or ABS_ALWAYSONTOP, that is 1 Or 2 = 3, so the bar hides but stays on top when
            ' shown.
            If Vis Then
                abd.lParam = ABS_ALWAYSONTOP

            Else
                abd.lParam = ABS_AUTOHIDE Or ABS_ALWAYSONTOP
            End If
            SHAppBarMessage(ABM_SETSTATE, abd)
        Catch ex As Exception

        End Try
    End Sub

End Module
