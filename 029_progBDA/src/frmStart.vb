' Runs as a hidden form that hosts a tray icon whose context menu opens screens of a
' projNetBDA.clsNetBDA object. That object is created on first use and shared through the module
' field cBda. The constructor hooks the global exception handlers before InitializeComponent. Load
' stores the form in fStart so module code can close it, and Load, Activated and VisibleChanged
' keep it out of view and close it once flagStop (or, at load, flagEnde) is set. Closing hides the
' tray icon, then closes cBda and cBuild.
Imports System
Imports System.ComponentModel

Public Class frmStart
    ''' <summary>
    ''' initException runs before InitializeComponent so that no window exists yet when it sets the
    ''' unhandled-exception mode; any failure there is swallowed and the form still builds.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            initException()
        Catch ex As Exception
        End Try


        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Activated can fire again later, so the form is hidden again each time, and a flagStop raised
    ''' meanwhile ends it here through Close and its FormClosing cleanup.
    ''' </summary>
    Private Sub frmStart_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.Visible = False
        If flagStop Then Me.Close()

    End Sub

    ''' <summary>
    ''' Each release step has its own Try, so a failure while hiding the icon or closing cBda still
    ''' lets the next object be closed; setting the fields to Nothing makes a repeated close skip
    ''' them.
    ''' </summary>
    Private Sub frmStart_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The icon leaves the tray here, while the message loop still runs: under Mono the form's
            ' components do not dispose it, and an icon left in the tray keeps the ended program from exiting.
            NotifyIcon1.Visible = False
        Catch ex As Exception
        End Try
        ' cBda is Nothing unless one of the menu handlers has created it, so a session that never
        ' opened a BDA screen has nothing to close here.
        Try
            If cBda IsNot Nothing Then
                cBda.close()
                cBda = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            If cBuild IsNot Nothing Then
                cBuild.close()
                cBuild = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Registering in fStart lets stopMe and cBuild_applicationEnd close the program through this
    ''' form; unlike Activated, Load also honours flagEnde.
    ''' </summary>
    Private Sub frmStart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            fStart = Me
        Catch ex As Exception
        End Try

        Me.Visible = False
        If flagStop OrElse flagEnde Then Me.Close()

    End Sub
    Private Sub mnuNotify_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closing the form runs FormClosing, which releases cBda and cBuild.
    ''' </summary>
    Private Sub mnuNotify_Exit(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Close()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Only dismisses the menu; the program and the tray icon stay.
    ''' </summary>
    Private Sub mnuNotify_Close(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            mnuNotify.Close()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each of these handlers creates cBda on first use and then reuses it, so its MachineVersion
    ''' is known when the menu next opens.
    ''' </summary>
    Private Sub mnuNotify_bda(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If cBda Is Nothing Then cBda = New projNetBDA.clsNetBDA
            cBda.showBDA()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuNotify_Wartung(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If cBda Is Nothing Then cBda = New projNetBDA.clsNetBDA
            cBda.showWartung()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuNotify_GetUserReason(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If cBda Is Nothing Then cBda = New projNetBDA.clsNetBDA
            cBda.getUserReason()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuNotify_EditUserReason(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If cBda Is Nothing Then cBda = New projNetBDA.clsNetBDA
            cBda.editUserReason()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuNotify_PauseStart(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If cBda Is Nothing Then cBda = New projNetBDA.clsNetBDA
            cBda.PauseStart()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuNotify_PauseStop(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If cBda Is Nothing Then cBda = New projNetBDA.clsNetBDA
            cBda.PauseStop()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The menu is cleared and rebuilt on every opening, so texts from cBuild.resStr and the
    ''' machine items follow the current cBda. Each text is looked up with the plain key and a
    ''' tilde-marked id built from it, e.g. "Exit" and "~mnu.txt.Notify~Exit". An exception stops
    ''' the build and leaves only the items added so far; if cBuild is Nothing the menu stays empty.
    ''' </summary>
    Private Sub mnuNotify_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuNotify.Opening
        Try
            Dim str As String
            Dim tscmd As ToolStripItem
            mnuNotify.Items.Clear()

            Dim strKey As String = "BDA"
            Dim txt As String = "~mnu.txt.Notify~" & strKey
            str = cBuild.resStr(strKey, txt)
            ' The indented first item, with the form's icon, is a title row; its handler does
            ' nothing.
            tscmd = mnuNotify.Items.Add("     " & str, Icon.ToBitmap(), AddressOf mnuNotify_Click)
            tscmd.BackColor = Color.LightBlue

            strKey = "Exit"
            txt = "~mnu.txt.Notify~" & strKey
            str = cBuild.resStr(strKey, txt)
            tscmd = mnuNotify.Items.Add(str, iml.Images("Exit"), AddressOf mnuNotify_Exit)
            tscmd.BackColor = Color.LightSalmon

            strKey = "Close"
            txt = "~mnu.txt.Notify~" & strKey
            str = cBuild.resStr(strKey, txt)
            tscmd = mnuNotify.Items.Add(str, iml.Images("Close"), AddressOf mnuNotify_Close)
            tscmd.BackColor = Color.LightSalmon

            ' Items with empty text act as coloured spacer rows between groups.
            tscmd = mnuNotify.Items.Add("")
            tscmd.BackColor = Color.FloralWhite

            strKey = "BDA"
            txt = "~mnu.txt.Notify~" & strKey
            str = cBuild.resStr(strKey, txt)
            tscmd = mnuNotify.Items.Add(" " & str, iml.Images(strKey), AddressOf mnuNotify_bda)
            tscmd.BackColor = Color.LightGray

            ' Until a BDA screen has been opened, cBda is Nothing and the menu shows only title,
            ' Exit, Close and BDA; the maintenance, reason and pause items need MachineVersion >
            ' 0.
            If cBda IsNot Nothing Then
                If cBda.MachineVersion > 0 Then
                    tscmd = mnuNotify.Items.Add("")
                    tscmd.BackColor = Color.FloralWhite

                    strKey = "Wartung"
                    txt = "~mnu.txt.Notify~" & strKey
                    str = cBuild.resStr(strKey, txt)
                    ' Image keys in iml are upper-case names, while resource keys keep their
                    ' spaced spelling.
                    tscmd = mnuNotify.Items.Add(" " & str, iml.Images("WARTUNG"), AddressOf mnuNotify_Wartung)
                    tscmd.BackColor = Color.LightGray

                    strKey = "Get User Reason"
                    txt = "~mnu.txt.Notify~" & strKey
                    str = cBuild.resStr(strKey, txt)
                    tscmd = mnuNotify.Items.Add(str, iml.Images("GETUSERREASON"), AddressOf mnuNotify_GetUserReason)
                    tscmd.BackColor = Color.LightGray

                    tscmd = mnuNotify.Items.Add("")
                    tscmd.BackColor = Color.FloralWhite

                    strKey = "Edit User Reason"
                    txt = "~mnu.txt.Notify~" & strKey
                    str = cBuild.resStr(strKey, txt)
                    tscmd = mnuNotify.Items.Add(str, iml.Images("EDITUSERREASON"), AddressOf mnuNotify_EditUserReason)
                    tscmd.BackColor = Color.LightGray


                    tscmd = mnuNotify.Items.Add("")
                    tscmd.BackColor = Color.FloralWhite

                    strKey = "Pause Start"
                    txt = "~mnu.txt.Notify~" & strKey
                    str = cBuild.resStr(strKey, txt)
                    tscmd = mnuNotify.Items.Add(str, iml.Images("PAUSESTART"), AddressOf mnuNotify_PauseStart)
                    tscmd.BackColor = Color.LightGray

                    strKey = "Pause Stop"
                    txt = "~mnu.txt.Notify~" & strKey
                    str = cBuild.resStr(strKey, txt)
                    tscmd = mnuNotify.Items.Add(str, iml.Images("PAUSESTOP"), AddressOf mnuNotify_PauseStop)
                    tscmd.BackColor = Color.LightGray

                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Click and double-click both open the menu at the pointer position.
    ''' </summary>
    Private Sub NotifyIcon1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.Click
        mnuNotify.Show(Cursor.Position)
    End Sub

    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        mnuNotify.Show(Cursor.Position)
    End Sub

    ''' <summary>
    ''' Whenever visibility changes, the form is forced hidden and minimized, so only the tray icon
    ''' is ever seen.
    ''' </summary>
    Private Sub frmStart_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Try
            Me.Visible = False
            Me.WindowState = FormWindowState.Minimized
        Catch ex As Exception
        End Try
    End Sub

End Class
