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
    Private Declare Function XTestFakeMotionEvent Lib "libXtst.so.6" (dpy As IntPtr, screen As Integer, x As Integer, y As Integer, delay As IntPtr) As Integer
    Private Declare Function XTestFakeKeyEvent Lib "libXtst.so.6" (dpy As IntPtr, keycode As Integer, press As Boolean, delay As IntPtr) As Integer
    Private Declare Function XStringToKeysym Lib "libX11.so.6" (name As String) As IntPtr
    Private Declare Function XKeysymToKeycode Lib "libX11.so.6" (dpy As IntPtr, keysym As IntPtr) As Byte
    Private Declare Function XTestFakeButtonEvent Lib "libXtst.so.6" (dpy As IntPtr, button As Integer, press As Boolean, delay As IntPtr) As Integer

    ''' <summary>The X server's display name, for the programs started on this desktop.</summary>
    Public ReadOnly Display As String
    ''' <summary>Set once an icon has docked; the tray shows it at the top left of the screen.</summary>
    Public ReadOnly Angedockt As New Threading.ManualResetEventSlim()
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
                    Angedockt.Set()
                End If
            End While
            Threading.Thread.Sleep(50)
        End While
        Runtime.InteropServices.Marshal.FreeHGlobal(ev)
        XCloseDisplay(dpy)
    End Sub

    ''' <summary>The user's click with the pointer at x, y of the screen (button 1 left, 3 right).</summary>
    Public Sub Klicke(x As Integer, y As Integer, taste As Integer)
        Dim dpy = XOpenDisplay(Display)
        XTestFakeMotionEvent(dpy, -1, x, y, IntPtr.Zero)
        XFlush(dpy)
        Threading.Thread.Sleep(300)
        XTestFakeButtonEvent(dpy, taste, True, IntPtr.Zero)
        XFlush(dpy)
        Threading.Thread.Sleep(200)
        XTestFakeButtonEvent(dpy, taste, False, IntPtr.Zero)
        XCloseDisplay(dpy)
    End Sub

    ''' <summary>
    ''' Starts the program (an exe beside the tests) with the switches on this desktop, as the user starts it from machine/:
    ''' a fresh copy of it (ordner Nothing) or the given one, which is also its HOME and TMPDIR. Mono's registry there holds
    ''' the TwinCAT key only where twinCAT is set (the README's step to TwinCAT mode).
    ''' </summary>
    Public Function Starte(exe As String, Optional schalter As String = "", Optional ByRef ordner As String = Nothing, Optional twinCAT As Boolean = False) As Process
        If ordner Is Nothing Then
            Dim d As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            While Not IO.Directory.Exists(IO.Path.Combine(d.FullName, "machine"))
                d = d.Parent
            End While
            ordner = IO.Path.Combine(IO.Path.GetTempPath(), "TrayTests", Guid.NewGuid.ToString("N"))
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(ordner))
            Process.Start("cp", "-a """ & IO.Path.Combine(d.FullName, "machine") & """ """ & ordner & """").WaitForExit()
            If twinCAT Then IO.Directory.CreateDirectory(IO.Path.Combine(ordner, ".mono", "registry", "CurrentUser", "software", "beckhoff", "twincat3"))
        End If
        Dim psi As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe) & """ " & schalter) With {.WorkingDirectory = ordner, .UseShellExecute = False}
        psi.EnvironmentVariables("DISPLAY") = Display
        psi.EnvironmentVariables("HOME") = ordner
        psi.EnvironmentVariables("TMPDIR") = ordner
        Return Process.Start(psi)
    End Function

    ''' <summary>The user types the text (small letters) on the keyboard.</summary>
    Public Sub Tippe(text As String)
        Dim dpy = XOpenDisplay(Display)
        For Each c In text
            Dim taste = XKeysymToKeycode(dpy, XStringToKeysym(c))
            XTestFakeKeyEvent(dpy, taste, True, IntPtr.Zero)
            XTestFakeKeyEvent(dpy, taste, False, IntPtr.Zero)
            XFlush(dpy)
            Threading.Thread.Sleep(100)
        Next
        XCloseDisplay(dpy)
    End Sub

    ''' <summary>
    ''' The user picks the first item of the program's tray menu: a right click on its docked icon opens the menu at the
    ''' pointer. Its result is EndeCode's.
    ''' </summary>
    Public Function WaehleErstenMenuepunkt(p As Process) As Integer?
        Angedockt.Wait(60000)
        Threading.Thread.Sleep(3000)
        Klicke(8, 8, 3)
        Threading.Thread.Sleep(2000)
        Klicke(40, 22, 1)
        Return EndeCode(p)
    End Function

    ''' <summary>The program's exit code once it has ended, or Nothing where it still runs 30 s later (it is then ended).</summary>
    Public Function EndeCode(p As Process) As Integer?
        If p.WaitForExit(30000) Then Return p.ExitCode
        p.Kill()
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ende = True
        t.Join(10000)
        xvfb.Kill()
        xvfb.WaitForExit()
    End Sub
End Class
