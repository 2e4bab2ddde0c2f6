''' <summary>
''' Switches the desktop between a locked and a normal state. TaskBarVisible finds the taskbar,
''' start button, notification area and Progman desktop windows by class name, then hides or shows
''' each window it found. It also toggles the keyboard hook in modHook through KeyHookEnable and
''' adjusts the main form through setRootFormProp and setTaskBar. Two Static flags keep state
''' between calls: a show request acts only as the very first call or after a hide has happened, and
''' is ignored otherwise. Every step runs in its own Try, so one failing call does not stop the
''' rest.
''' </summary>
Module modHideSystem
    ' ---------------------------------------------------------------
    ' Function: TaskBarVisible
    '
    ' Description: Hides show the Taskbar
    '
    ' Parameters:
    '     Visible - if true show TaskBar
    '
    ' Returns:
    '
    ' ---------------------------------------------------------------
    Friend Sub TaskBarVisible(ByVal Visible As Boolean)
        ' Set True by the first hide and never reset; once set, every later Visible=True call goes
        ' through the restore branch.
        Static freigeschaltet As Boolean = False
        ' True only until the first call ends, because the last line clears it; so a show request
        ' as the very first call still restores, even though nothing was hidden before.
        Static TBSichbar As Boolean = True
        Dim hTB As IntPtr = IntPtr.Zero             'Taskbar
        Dim hBTN As IntPtr = IntPtr.Zero            'Startbutton
        Dim Desktop As IntPtr = IntPtr.Zero
        Dim hNot As IntPtr = IntPtr.Zero
        Dim WinvMaj As Integer = 0
        '
        ' get win version
        Try
            WinvMaj = 5
            WinvMaj = 6
            ' Only this assignment decides WinvMaj; if reading the OS version throws, the 6 from
            ' the line before stays and the lookup for major version 6 and later is used.
            WinvMaj = Environment.OSVersion.Version.Major
        Catch ex As Exception
            '
        End Try
        Try
            '   Get the taskbar and startbutton window handles
            Try
                '
                hTB = FindWindow("Shell_TrayWnd", vbNullString)
                ' Handles stay IntPtr.Zero when a window is not found, and every later ShowWindow
                ' call checks for that, so a missing window is simply skipped.
                If hTB <> IntPtr.Zero Then
                    ' Below major version 6 the start button is searched as a child of the
                    ' taskbar; from 6 on it is searched under the window of class Desktop instead.
                    If WinvMaj < 6 Then
                        hBTN = FindWindowEx(hTB, IntPtr.Zero, "Button", vbNullString)
                    Else
                        hBTN = FindWindowEx(FindWindow("Desktop", vbNullString), IntPtr.Zero, "Button", vbNullString)
                    End If
                    hNot = FindWindowEx(hTB, IntPtr.Zero, "TrayNotifyWnd", vbNullString)
                End If
                ' Progman is looked up among top-level windows whether or not the taskbar was
                ' found, so the desktop can be hidden even when no taskbar exists.
                Desktop = FindWindowEx(IntPtr.Zero, IntPtr.Zero, "Progman", vbNullString)
            Catch ex As Exception
                '
            End Try
            '
            If Visible Then
                '
                If freigeschaltet Or TBSichbar Then
                    '
                    KeyHookEnable = False
                    '
                    Try
                    Catch ex As Exception
                        '
                    End Try
                    '   -- task activar --
                    '   Task und Taskleiste wieder einblenden
                    Try
                        If hTB <> IntPtr.Zero Then ShowWindow(hTB, 1)
                    Catch ex As Exception
                        '
                    End Try
                    '
                    Try
                        If hBTN <> IntPtr.Zero Then ShowWindow(hBTN, SW_SHOW)  'Startbutton
                    Catch ex As Exception
                        '
                    End Try
                    '
                    Try
                        If Desktop <> IntPtr.Zero Then ShowWindow(Desktop, SW_SHOW)
                    Catch ex As Exception
                        '
                    End Try

                    Try
                        If hNot <> IntPtr.Zero Then ShowWindow(hNot, SW_SHOW)
                    Catch ex As Exception
                        '
                    End Try
                    '
                    Try
                    Catch ex As Exception
                        '
                    End Try
                    ' Try restore
                    Try
                        ' Gives the main form back its sizable border, minimize box and control
                        ' box before the program window is handled by setTaskBar.
                        setRootFormProp(True)
                    Catch ex As Exception
                        '
                    End Try
                    '
                    '   Programm window
                    Try
                        setTaskBar(True)
                    Catch ex As Exception
                        '
                    End Try
                    '
                End If
            Else
                ' Records that a hide has happened, so later show requests are honoured.
                freigeschaltet = True
                ' Installing the hook blocks the Windows keys, Alt+Tab, Alt+Esc, Alt+F4 and
                ' Ctrl+Esc while the shell windows are hidden.
                KeyHookEnable = True
                '
                Try
                Catch ex As Exception
                    '
                End Try
                '   -- task desactivar --
                '   Tastaturabfrage
                '   Aufgabe: Programm soll nicht mit Neustart über Strg + F4 fertig gebracht werden über modHook klasse;
                '   Task und Taskleiste verstecken
                Try
                    If hTB <> IntPtr.Zero Then ShowWindow(hTB, SW_HIDE) 'Taskbar
                Catch ex As Exception
                    '
                End Try
                '
                Try
                    If hBTN <> IntPtr.Zero Then ShowWindow(hBTN, SW_HIDE)  'Startbutton
                Catch ex As Exception
                    '
                End Try
                '
                Try
                    If Desktop <> IntPtr.Zero Then ShowWindow(Desktop, SW_HIDE)
                Catch ex As Exception
                    '
                End Try
                '
                Try
                    If hNot <> IntPtr.Zero Then ShowWindow(hNot, SW_HIDE)
                Catch ex As Exception
                    '
                End Try
                '
                Try
                    ' Locks the main form maximized, with a fixed border and no control box,
                    ' unless cUser.currentProgrammer is set.
                    setRootFormProp(False)
                Catch ex As Exception
                    '
                End Try

                Try
                    setTaskBar(False)
                Catch ex As Exception
                    '
                End Try
                '
            End If
        Catch ex As Exception
            '
        End Try
        ' Runs on every path, so after the first call only the hide flag above can let a show
        ' request through.
        TBSichbar = False
    End Sub
    '
    ' now sets root form..
    Friend Sub setRootFormProp(Optional ByVal vis As Boolean = False)
        '
        Try
            '
            If rootForm Is Nothing Then Exit Sub
            '
            If vis Or cUser.currentProgrammer Then
                ' Visible mode or a programmer user gets a normal resizable window; WindowState is
                ' not touched here, so a maximized form stays maximized.
                rootForm.MinimizeBox = True
                rootForm.ControlBox = True
                rootForm.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            Else
                ' With no control box, no minimize box and a fixed border, the maximized form has
                ' no title-bar button to minimize, resize or close it.
                rootForm.WindowState = Windows.Forms.FormWindowState.Maximized
                rootForm.MinimizeBox = False
                rootForm.ControlBox = False
                rootForm.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
            End If
            '
        Catch ex As Exception
            '
        End Try
        '
    End Sub
    '
End Module
