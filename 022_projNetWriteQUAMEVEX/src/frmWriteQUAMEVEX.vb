' Runs as a hidden tray program. On load it picks a resource folder, makes sure a COM loader DLL
' is copied into the system folder and registered, and checks that the WriteQUAMEVEX COM class can
' be created. It then builds one clsModule per *.bcnf file in the startup folder and starts the
' refresh timer, which only animates the title, the tray menu text and the tray icon. Closing,
' restarting and quitting all go through closeIt, which shuts down the modules and then the
' resource and message objects, once per run. The tray menu's Edit entry opens a module's config;
' with several modules its submenu is rebuilt each time the menu opens.
Imports System.ComponentModel
Imports System.Threading
Imports System.IO

Friend Class frmWriteQUAMEVEX
    ''' <summary>
    ''' Set when shutdown starts and never cleared, so closeIt does its work at most once even when
    ''' restart and FormClosing both call it.
    ''' </summary>
    Dim isEnde As Boolean


    ''' <summary>
    ''' When True, register deletes the installed DLL and returns, and load failures show the
    ''' restart hint.
    ''' </summary>
    Private debug As Boolean = False


    ''' <summary>
    ''' Defaults to the startup folder and is replaced in Load when a System folder is found;
    ''' clsResource is built from it.
    ''' </summary>
    Private rootAppPath As String = Application.StartupPath
    Private WithEvents cRes As clsResource
    Private serverPath As String = ""
    ''' <summary>
    ''' Untyped, so it is late bound; Load only uses it to test that the ProgID can be created.
    ''' </summary>
    Private cWriteQUAMEVEX
    ''' <summary>
    ''' A 1-based VB Collection of clsModule, one per config file; the Edit handlers address its
    ''' single-module case as colModule(1).
    ''' </summary>
    Private colModule As New Collection
    Private Sub frmDllManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        isEnde = False

        rootForm = Me
        Try
            Dim pPath As String = ""
            ' The two checks run in order, and a System folder beside appPath overwrites one
            ' inside it. For example, with appPath C:\A\bin the parent is C:\A, so an existing
            ' C:\A\System wins over C:\A\bin\System.
            If Directory.Exists(appPath + "\System") Then
                rootAppPath = appPath
            End If
            pPath = Directory.GetParent(appPath).FullName
            If Directory.Exists(pPath + "\System") Then
                rootAppPath = pPath + "\System"
            End If

        Catch ex As Exception
        End Try

        Try
            cRes = New clsResource(rootAppPath)
        Catch ex As Exception
        End Try


        Try
            ' startAdmin is passed as force, so when it is True the DLL is unregistered, copied
            ' and registered again even if the timestamps match.
            register(debug, startAdmin)
        Catch ex As Exception
        End Try

        Try
            If cWriteQUAMEVEX Is Nothing Then
                Try
                    ' The instance is released at once; creating it only proves the class is
                    ' registered. On failure End stops the process on the spot, without
                    ' FormClosing or closeIt.
                    cWriteQUAMEVEX = CreateObject("projWriteQUAMEVEX.clsWriteQUAMEVEX")
                    cWriteQUAMEVEX = Nothing
                Catch ex As Exception
                    If debug Then
                        MsgBox("Debugging....Error loading DLL WriteQUAMEVEX!" + vbCrLf + "***** Please restart your VBA IDE! *****" + vbCrLf + ex.ToString())
                        End
                    Else
                        MsgBox("Error loading DLL WriteQUAMEVEX!" + vbCrLf + ex.ToString())
                        End
                    End If

                End Try
            End If
        Catch ex As Exception
            MsgBox("Error initialise DLL WriteQUAMEVEX!" + vbCrLf + ex.ToString)
        End Try

        Try

            ' Only the startup folder itself is searched, not its subfolders. Each config file
            ' gets its own COM instance.
            Dim filesPath() As String = Directory.GetFiles(Application.StartupPath, "*.bcnf")
            If filesPath.Count > 0 Then

                For Each path As String In filesPath
                    Try
                        Dim cWrite = CreateObject("projWriteQUAMEVEX.clsWriteQUAMEVEX")
                        Dim cModule As New clsModule(cWrite, path)
                        colModule.Add(cModule)

                    Catch ex As Exception
                        ' A single file that cannot be set up ends the whole program, including
                        ' modules already built.
                        MsgBox("Error createObject WriteQUAMEVEX!" + vbCrLf + ex.ToString)
                        End
                    End Try

                Next
                ' The timer starts only after every config file has a module.
                tmrRefresh.Enabled = True
            Else
                MsgBox("Error no configfiles (*.bcnf) found! " + Application.StartupPath)
                End
            End If
        Catch ex As Exception
            MsgBox("Error initialise DLL WriteQUAMEVEX!" + vbCrLf + ex.ToString)
            End
        End Try


    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        ' The spinner and title are updated before this guard, so they keep moving even if the
        ' icon step is skipped.
        Static isworking As Boolean = False
        Dim option_ As String

        option_ = ""

        Static ix As Integer = 0
        Static colChecked As New Collection


        ' ix runs 1..4 and resets to 0, giving | / - \. At the 1000 ms interval one full turn
        ' takes 4 s, and the icon alternates quamevex1/quamevex2 every tick.
        ix = ix + 1
        Select Case ix
            Case 1
                option_ = "|"
            Case 2
                option_ = "/"
            Case 3
                option_ = "-"
            Case Else
                option_ = "\"
                ix = 0
        End Select

        Me.Text = option_ + "  " & Application.ProductName

        If isworking = True Then Exit Sub

        isworking = True

        Try

            Static isInfo As Boolean = False
            mnuInfo.Text = "   " + option_
            isInfo = Not isInfo
            If isInfo Then
                NotifyIcon1.Icon = My.Resources.quamevex1
            Else
                NotifyIcon1.Icon = My.Resources.quamevex2
            End If
        Catch ex As Exception

        End Try

        isworking = False

    End Sub
    Private Sub closeIt()
        ' isHere blocks re-entry while the modules are being closed. After it is reset, isEnde
        ' still makes later calls return at once.
        Static isHere As Boolean = False

        If isHere Then Exit Sub
        If isEnde Then Exit Sub
        isHere = True

        isEnde = True

        Try
            ' Each module is closed in its own Try, so one failing module does not stop the others
            ' from closing.
            For Each cModule As clsModule In colModule
                Try
                    cModule.closeIt()
                    cModule = Nothing
                Catch ex As Exception
                End Try

            Next
        Catch ex As Exception

        End Try

        Try
            colModule.Clear()
        Catch ex As Exception

        End Try

        Try

            If Not cRes Is Nothing Then
                cRes.close()
                cRes = Nothing
            End If
        Catch ex As Exception

        End Try
        Try

            ' cMsg is not declared in this class; it is closed here only when set.
            If Not cMsg Is Nothing Then
                cMsg.close()
                cMsg = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
        Catch ex As Exception

        End Try

        isHere = False
    End Sub
    Private Sub frmDllManager_FormClosing(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            ' Under Mono the components do not take the icon out of the tray, which kept the ended program running.
            NotifyIcon1.Visible = False
        Catch ex As Exception
        End Try
        Try
            ' closeIt runs after the icon is hidden, so a failure while closing modules cannot
            ' leave the icon in the tray.
            closeIt()
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Chooses the folder for the 32-bit COM DLL. When System resolves to a System32 folder, the
    ''' nine characters "\System32" are cut off, so C:\Windows\System32 becomes C:\Windows\SysWOW64.
    ''' It falls back to System32 if SysWOW64 does not exist.
    ''' </summary>
    Private Sub register(Optional debug As Boolean = False, Optional force As Boolean = False)
        Dim pathSystem As String = ""
        Dim pathWindow As String = ""

        Try
            pathSystem = Environment.GetFolderPath(Environment.SpecialFolder.System)
            pathWindow = "C:\WINDOWS"
            If pathSystem.ToUpper.EndsWith("\SYSTEM32") Then
                pathSystem = pathSystem.Substring(0, pathSystem.Length - 9)
                pathWindow = pathSystem
                pathSystem += "\SysWOW64"
                If Not Directory.Exists(pathSystem) Then
                    pathSystem = Environment.GetFolderPath(Environment.SpecialFolder.System)
                End If

            End If

        Catch ex As Exception

        End Try


        Try

            Dim fold As String
            Dim nameDll As String = ""
            Dim nameTarget As String = ""
            Dim pathSource As String = ""
            Dim pathTarget As String = ""
            Dim last1 As String = ""
            Dim last2 As String = ""


            ' The leading backslash lets the name be appended straight to a folder path.
            nameDll = "\projXMLLoader.dll"
            nameTarget = pathSystem + nameDll

            Try
                ' In debug mode the installed copy is removed and nothing is installed, whether or
                ' not the copy existed.
                If debug Then
                    If File.Exists(nameTarget) Then
                        File.Delete(nameTarget)
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
            End Try


            ' The source is looked for first in the startup folder and then in its dll subfolder.
            ' last1 keeps the source's write time as text for the comparison below.
            fold = Application.StartupPath
            fold += nameDll
            If File.Exists(fold) Then
                pathSource = fold
                last1 = File.GetLastWriteTime(pathSource).ToString
            End If
            If pathSource = "" Then
                fold = Application.StartupPath
                fold = fold + "\dll" + nameDll
                If File.Exists(fold) Then
                    pathSource = fold
                    last1 = File.GetLastWriteTime(pathSource).ToString
                End If
            End If

            ' Without a source file nothing is installed or checked.
            If (pathSource <> "") Then
                If Not File.Exists(nameTarget) Then
                    MsgBox("Component missing ! " + nameTarget, MsgBoxStyle.SystemModal)
                    ' Copying into the system folder needs admin rights; without them the method
                    ' returns after the message.
                    If isAdmin() = False Then Exit Sub
                    File.Copy(pathSource, nameTarget, True)
                    fold = pathSystem + "\regsvr32.exe"
                    ' The last Shell argument makes each regsvr32 call block until it finishes, so
                    ' the copy and the registration run in sequence.
                    Shell(fold + " " + nameTarget, AppWinStyle.NormalFocus, True)
                Else
                    last2 = File.GetLastWriteTime(nameTarget).ToString
                    ' The timestamps are compared as strings, so any difference, older or newer,
                    ' counts as a mismatch.
                    If (last1 <> last2) Or force Then
                        If force Then
                            If isAdmin() = False Then Exit Sub
                            ' The old copy is unregistered before being overwritten, then the new
                            ' file is registered.
                            fold = pathSystem + "\regsvr32.exe /u"
                            Shell(fold + " " + nameTarget, AppWinStyle.NormalFocus, True)
                            File.Copy(pathSource, nameTarget, True)
                            fold = pathSystem + "\regsvr32.exe"
                            Shell(fold + " " + nameTarget, AppWinStyle.NormalFocus, True)
                        Else
                            ' Without force the user decides; Cancel leaves the installed copy as
                            ' it is.
                            Dim  res =  MsgBox("Component differs ! " + nameTarget + vbCrLf + "Will you install the current version?", MsgBoxStyle.SystemModal + MsgBoxStyle.OkCancel)
                            If res = vbOK Then
                                If isAdmin() = False Then Exit Sub
                                fold = pathSystem + "\regsvr32.exe /u"
                                Shell(fold + " " + nameTarget, AppWinStyle.NormalFocus, True)
                                File.Copy(pathSource, nameTarget, True)
                                fold = pathSystem + "\regsvr32.exe"
                                Shell(fold + " " + nameTarget, AppWinStyle.NormalFocus, True)
                            End If
                        End If
                    End If
                End If
            End If


        Catch ex As Exception

            msgboxComm("Error register XML-Loader!" + vbCrLf + ex.ToString, True)

        End Try

    End Sub
    ''' <summary>
    ''' Any attempt to show the form hides it again, so the tray icon and its menu are the only
    ''' interface.
    ''' </summary>
    Private Sub frmDllManager_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Try
            If Me.Visible Then
                Me.Visible = False
            End If

        Catch ex As Exception

        End Try
    End Sub


    Private Sub mnuEnde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnde.Click
        Try
            Me.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This only hides the tray menu; the program keeps running.
    ''' </summary>
    Private Sub mnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        Try
            mnuNotify.Visible = False

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Tries a normal restart after closing the modules. Only if that throws does it fall through
    ''' to the go label, which restarts through a batch file instead.
    ''' </summary>
    Private Sub restart()
        Try
            closeIt()
            Application.Restart()
        Catch ex As Exception
            GoTo go
        End Try

        Exit Sub
go:

        Try
            Dim fname As String
            Dim name As String
            Dim bat As String

            name = Path.GetFileName(Application.ExecutablePath)


            bat = "ECHO ON" + vbCrLf
            bat += "ECHO Wait while closing running application" + vbCrLf
            bat += "ECHO OFF" + vbCrLf
            bat += ":test" + vbCrLf
            ' The batch loops while tasklist still lists an image with this executable's name. It
            ' then waits 4 seconds and starts the program again from the startup folder.
            bat += "tasklist /FI " + Chr(34) + "IMAGENAME eq " + name + Chr(34) + " | find /I " + Chr(34) + name + Chr(34) + " > nul" + vbCrLf
            bat += "IF %ERRORLEVEL% equ 0 goto test" + vbCrLf
            bat += "echo Program " + name + " closed!" + vbCrLf
            bat += "TIMEOUT /T 4" + vbCrLf
            bat += "cd  " + Chr(34) + Application.StartupPath + Chr(34) + vbCrLf
            bat += Chr(34) + name + Chr(34) + vbCrLf
            bat += "PAUSE" + vbCrLf

            fname = Application.StartupPath + "\update.bat"
            File.WriteAllText(fname, bat)

            Process.Start(Application.StartupPath + "\update.bat")
            ' Closing runs FormClosing, whose call to closeIt returns at once because isEnde is
            ' already set.
            Me.Close()


        Catch ex As Exception

        End Try


    End Sub

    Private Sub mnuRestart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRestart.Click
        Try
            restart()

        Catch ex As Exception

        End Try

    End Sub
    Private Sub mnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Click
        Try
            ' Only with exactly one module does clicking Edit open its config directly; with
            ' several modules the submenu items do this instead.
            If colModule.Count = 1 Then
                colModule(1).editconfig()
            End If

        Catch ex As Exception
            msgboxComm("Error edit: " + vbCrLf + ex.ToString, True)
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the Edit submenu every time the menu opens, so it always matches colModule. Each
    ''' item's Tag holds its module. A repeated connectVar is reported but still gets its own item:
    ''' two files both named A give two A entries and one error.
    ''' </summary>
    Private Sub mnuNotify_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuNotify.Opening
        Try
            Dim connectVar As String
            Dim colConnect As New Collection


            mnuEdit.DropDownItems.Clear()
            If colModule.Count > 0 Then
                If colModule.Count > 1 Then
                    For Each ele As clsModule In colModule
                        connectVar = ""
                        connectVar = ele.connectVar
                        Dim menuItem As ToolStripMenuItem
                        If connectVar = "" Then
                            menuItem = CType(mnuEdit.DropDownItems.Add("Empty Modulname!"), ToolStripMenuItem)
                        Else
                            menuItem = CType(mnuEdit.DropDownItems.Add(connectVar), ToolStripMenuItem)
                        End If

                        menuItem.Tag = ele

                        If connectVar <> "" Then
                            If Not colConnect.Contains(connectVar) Then
                                colConnect.Add(connectVar, connectVar)
                            Else
                                msgboxComm("Error connection variable doubles :" & ele.connectVar + vbCrLf + "Plaese remove :" + ele.cnfPath, True)
                            End If
                        End If
                    Next


                Else
                    connectVar = ""
                    ' With one module there are no submenu items, and the caption shows that
                    ' module's name instead.
                    connectVar = colModule(1).connectvar
                    mnuEdit.Text = "Edit (" & connectVar & ")"
                End If

            End If



        Catch ex As Exception
            msgboxComm("Error add edit: " + vbCrLf + ex.ToString, True)

        End Try

    End Sub

    Private Sub mnuEdit_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuEdit.DropDownItemClicked
        Try
            ' Tag holds the clsModule stored in mnuNotify_Opening, and editconfig is called on it
            ' late bound.
            e.ClickedItem.Tag.editconfig()
        Catch ex As Exception

        End Try

    End Sub

End Class
