''' <summary>
''' A desktop with a system tray: an X server of its own (Xvfb has no tray) and on it a tray that owns the tray selection
''' and, as a tray does, takes each icon that asks to dock into its own window and shows it there. Its Xlib calls all run
''' on its own thread.
''' </summary>
Friend Class Tray
    Implements IDisposable

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (name As String) As IntPtr
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (dpy As IntPtr) As IntPtr
    Private Declare Function XCreateSimpleWindow Lib "libX11.so.6" (dpy As IntPtr, parent As IntPtr, x As Integer, y As Integer, w As Integer, h As Integer, border As Integer, borderColor As IntPtr, background As IntPtr) As IntPtr
    Private Declare Function XInternAtom Lib "libX11.so.6" (dpy As IntPtr, name As String, onlyIfExists As Boolean) As IntPtr
    Private Declare Function XSetSelectionOwner Lib "libX11.so.6" (dpy As IntPtr, selection As IntPtr, owner As IntPtr, time As IntPtr) As Integer
    Private Declare Function XMapWindow Lib "libX11.so.6" (dpy As IntPtr, w As IntPtr) As Integer
    Private Declare Function XReparentWindow Lib "libX11.so.6" (dpy As IntPtr, w As IntPtr, parent As IntPtr, x As Integer, y As Integer) As Integer
    Private Declare Function XPending Lib "libX11.so.6" (dpy As IntPtr) As Integer
    Private Declare Function XNextEvent Lib "libX11.so.6" (dpy As IntPtr, ev As IntPtr) As Integer
    Private Declare Function XFlush Lib "libX11.so.6" (dpy As IntPtr) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (dpy As IntPtr) As Integer

    ''' <summary>The X server's display name, for the programs started on this desktop.</summary>
    Public ReadOnly Display As String
    Private ReadOnly xvfb As Process
    Private ReadOnly bereit As New Threading.ManualResetEventSlim()
    Private ende As Boolean
    Private ReadOnly t As Threading.Thread

    Public Sub New()
        ' -displayfd: the server takes the first free display and writes its number to standard output.
        xvfb = Process.Start(New ProcessStartInfo("Xvfb", "-displayfd 1 -screen 0 1280x1024x24 -noreset") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Display = ":" & xvfb.StandardOutput.ReadLine()
        t = New Threading.Thread(AddressOf laufe) With {.IsBackground = True}
        t.Start()
        bereit.Wait(10000)
    End Sub

    Private Sub laufe()
        Dim dpy = XOpenDisplay(Display)
        Dim fenster = XCreateSimpleWindow(dpy, XDefaultRootWindow(dpy), 0, 0, 200, 32, 0, IntPtr.Zero, IntPtr.Zero)
        XMapWindow(dpy, fenster)
        XSetSelectionOwner(dpy, XInternAtom(dpy, "_NET_SYSTEM_TRAY_S0", False), fenster, IntPtr.Zero)
        Dim opcode = XInternAtom(dpy, "_NET_SYSTEM_TRAY_OPCODE", False)
        XFlush(dpy)
        bereit.Set()
        Dim ev = Runtime.InteropServices.Marshal.AllocHGlobal(192)
        While Not ende
            While XPending(dpy) > 0
                XNextEvent(dpy, ev)
                ' A ClientMessage (33) of the tray opcode whose data.l[1] is 0 (dock) names the icon's window in data.l[2].
                If Runtime.InteropServices.Marshal.ReadInt32(ev) = 33 AndAlso Runtime.InteropServices.Marshal.ReadIntPtr(ev, 40) = opcode AndAlso Runtime.InteropServices.Marshal.ReadInt64(ev, 64) = 0 Then
                    XReparentWindow(dpy, Runtime.InteropServices.Marshal.ReadIntPtr(ev, 72), fenster, 0, 0)
                    XMapWindow(dpy, Runtime.InteropServices.Marshal.ReadIntPtr(ev, 72))
                    XFlush(dpy)
                End If
            End While
            Threading.Thread.Sleep(50)
        End While
        Runtime.InteropServices.Marshal.FreeHGlobal(ev)
        XCloseDisplay(dpy)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ende = True
        t.Join(10000)
        xvfb.Kill()
        xvfb.WaitForExit()
    End Sub
End Class
