''' <summary>Windows: stops (hWnd) and restarts (0) the drawing of a window.</summary>
Public Module Mod_LockWindowUpdate
    Public Declare Function LockWindowUpdate Lib "user32" (ByVal hWnd As IntPtr) As Boolean
End Module
