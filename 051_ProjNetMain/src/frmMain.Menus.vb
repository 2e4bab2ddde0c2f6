' Routes the main form's menu, toolbar and user-function events to region views, download actions
' and helper dialogs. It also loads the sets of hidden areas and chooses the first region to show.
' User-function events reach cFormRes_evUserFkt with a function name and a sub-function string.
' That handler first runs SPS-Hand bit commands against cHand for the selected grid row, then
' turns the sub-function into a region path, rebinds the grid and resizes the form through cBuild.
' Most plain menu clicks pass straight to cBuild and ignore exceptions. initInvisibleCols fills
' the hidden collections from config files, and getFirstRegion later reads them to skip hidden
' areas.
Imports C1.Win.C1Command
Imports C1.Win.C1SuperTooltip

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles a user-function event in stages. An Exit Sub in any stage ends the whole handler, so
    ''' later stages, including the System block, run only when earlier ones fall through. Each
    ''' stage swallows its own exceptions.
    ''' </summary>
    Private Sub cFormRes_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles cFormRes.evUserFkt
        Try
            Try
                If aktClsConn IsNot Nothing Then

                    ' Direct hand commands act only while the current connection shows the
                    ' SPS-Hand region. They use the selected grid row and return at once, so they
                    ' never reach the message-box check below.
                    If aktClsConn.region = clsConnBuilder.enumRegion.SPSHand Then

                        If e.fktName = "SPS-Hand" Then

                            If e.subFktName = "setBit" Then
                                ' setBit works like a push button: a press sets the bit for the
                                ' selected row, and the release clears it.
                                If e.buttonUp Then
                                    cHand.clearBit()
                                Else
                                    cHand.setBit(grid1.Row) 'Click
                                End If
                                Exit Sub
                            End If

                            If e.subFktName = "toggleRastend" Then
                                If e.buttonUp Then
                                    'nix
                                Else
                                    cHand.toggleRastend(grid1.Row)
                                End If
                                Exit Sub
                            End If

                            If e.subFktName = "getInput" Then
                                If e.buttonUp Then
                                    'nix
                                Else
                                    cHand.getInput(grid1.Row)
                                End If
                                Exit Sub
                            End If

                        End If
                    End If
                End If
            Catch ex As Exception

            End Try

            ' Processing goes on only when the dialog result is Ok or the event is a button
            ' release. A press with any other result stops here.
            If Not e.msgBoxResult = MsgBoxResult.Ok Then
                If Not e.buttonUp Then
                    Exit Sub
                End If
            End If
            Try
                If Not e.subFktName Is Nothing Then

                    ' A sub-function of the form "area#name" targets a stored region:
                    ' "Maschdat#A1" gives region appPath & "Maschdat#A1". Any other part count
                    ' leaves region empty, so only "Show" or "download" act. Without "#", s(0) is
                    ' the whole string.
                    Dim s As String() = e.subFktName.Split(New [Char]() {"#"c})

                    Dim region As String = ""
                    If s.GetUpperBound(0) = 1 Then
                        region = appPath & s(0) & "#" & s(1)
                    End If

                    ' For each data area, "download" ends the handler, and Maschdat and Maschkonst
                    ' first download the grid. "Show" rebinds to the area's default view. A parsed
                    ' region path rebinds to that stored view. currendRegion is set before each
                    ' rebind.
                    Select Case e.fktName
                        Case "SPS-Hand"
                            If s(0) = "download" Then
                                Exit Sub
                            End If
                            If s(0) = "Show" Then
                                currendRegion = clsConnBuilder.enumRegion.SPSHand
                                rebind(clsConnBuilder.enumRegion.SPSHand)
                                cBuild.resizeFrm(Me)
                            Else
                                If Not region = "" Then
                                    currendRegion = clsConnBuilder.enumRegion.SPSHand
                                    rebind(region)
                                    cBuild.resizeFrm(Me)
                                End If
                            End If
                        Case "SPS-Fehler"
                            If s(0) = "download" Then
                                Exit Sub
                            End If
                            If s(0) = "Show" Then
                                ' For SPS-Fehler, "Show" opens the PLC error list instead of
                                ' rebinding, and currendRegion stays unchanged.
                                cBuild.showPlcErrList()
                            Else
                                If Not region = "" Then
                                    currendRegion = clsConnBuilder.enumRegion.SPSFehler
                                    rebind(region)
                                    cBuild.resizeFrm(Me)
                                End If
                            End If
                        Case "Maschdat"
                            If s(0) = "download" Then
                                downloadGrid()
                                Exit Sub
                            End If
                            If s(0) = "Show" Then
                                currendRegion = clsConnBuilder.enumRegion.Maschdat
                                rebind(clsConnBuilder.enumRegion.Maschdat)
                                cBuild.resizeFrm(Me)
                            Else
                                If Not region = "" Then
                                    currendRegion = clsConnBuilder.enumRegion.Maschdat
                                    rebind(region)
                                    cBuild.resizeFrm(Me)
                                End If
                            End If
                        Case "Maschkonst"
                            If s(0) = "download" Then
                                downloadGrid()
                                Exit Sub
                            End If
                            If s(0) = "Show" Then
                                currendRegion = clsConnBuilder.enumRegion.Maschkonst
                                rebind(clsConnBuilder.enumRegion.Maschkonst)
                                cBuild.resizeFrm(Me)
                            Else
                                If Not region = "" Then
                                    currendRegion = clsConnBuilder.enumRegion.Maschkonst
                                    rebind(region)
                                    cBuild.resizeFrm(Me)
                                End If
                            End If
                        ' Watch opens the unfiltered watch list here whenever subFktName is set.
                        ' The block below may open it again with a file path.
                        Case "Watch"
                            cBuild.showWatchList("")
                    End Select
                End If
            Catch
            End Try
            Try
                If e.fktName = "Watch" Then
                    If e.subFktName = "download" Then
                        Exit Sub
                    End If
                    If e.subFktName = "Show" Then
                    Else
                        ' Any sub-function other than "download" or "Show" is appended to appPath
                        ' and passed as the watch list to open.
                        Dim region As String = appPath & e.subFktName
                        cBuild.showWatchList(region)
                    End If
                End If

                If e.fktName = "Maschine" Then
                    Select Case e.subFktName
                        Case "download"
                            Exit Sub
                        Case "Ende"
                            ' Ende closes the form only on button release, so a press alone does
                            ' not close it.
                            If e.buttonUp Then
                                formClose()
                            End If
                        Case "EditOnOff"
                            ' Passes the opposite of the menu's check state, which toggles edit
                            ' mode.
                            editOnOff(Not mnuEditOnOff.Checked, Nothing)
                        Case "DownloadAll"
                            Try
                                ' A failed write is swallowed here without any message.
                                cBuild.writeMaschdat(True)
                            Catch
                            End Try
                    End Select

                End If
            Catch
            End Try
        Catch
        End Try

        ' Runs outside the earlier Try, so it is reached whenever no earlier stage exited.
        ' EditGridOnOff has no action.
        Try
            If e.fktName = "System" Then
                Select Case e.subFktName
                    Case "EditGridOnOff"

                    Case "PLC-Errorlist"
                        cBuild.showPlcErrList()
                    Case "UserList"
                        cBuild.showUserList()
                    Case "Login"
                        cUser.login()
                    Case "ChangeLanguage"
                        Dim l As New frmLanguage
                        l.ShowDialog()
                    Case "ShowLogdatei"
                        Using l As New frmLogdatei
                            l.ShowDialog()
                        End Using
                    Case "ShowWatchlist"
                        cBuild.showWatchList("")
                End Select

            End If
        Catch
        End Try
    End Sub

    Private Sub ToolMenuStrip_Click(sender As Object, e As System.EventArgs) Handles ToolMenuStrip.Click
        Try
            ' DirectCast throws when the sender is not a ToolStripItem, and the Catch then ignores
            ' the click.
            Dim mnu As ToolStripItem = DirectCast(sender, ToolStripItem)
            callToolMenuItemClicked(mnu)
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Rebinds the grid to the region string stored in the item's Tag. Items without a Tag are
    ''' ignored, and the return value is always 0.
    ''' </summary>
    Public Function callToolMenuItemClicked(ByRef menu As ToolStripItem) As Integer
        callToolMenuItemClicked = 0
        If menu.Tag Is Nothing Then Exit Function
        Dim s As String = menu.Tag.ToString
        rebind(s)
    End Function

    ''' <summary>
    ''' Resets the watch menu to an empty entry and makes it visible through flagMnuWatch. No
    ''' sub-items are added here.
    ''' </summary>
    Private Sub getWatchMenu(ByVal mnuWatch As ToolStripMenuItem)
        Try
            mnuWatch.Text = "WatchListe"
            mnuWatch.Name = "WatchListe"
            mnuWatch.DropDownItems.Clear()
            Dim dirToSearch As String = appPath & "\Watch"
            flagMnuWatch = True
            mnuWatch.Visible = flagMnuWatch
        Catch
        End Try
    End Sub

    Private Sub mnuWatch_Click(sender As Object, e As EventArgs) Handles mnuWatch.Click
        Try
            cBuild.showWatchList("")
        Catch
        End Try
    End Sub

    Private Sub frmMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try

        Catch
        End Try
    End Sub

    Private Sub mnuMeldungen_Click(sender As Object, e As EventArgs) Handles mnuMeldungen.Click
        Try
            cBuild.showPlcErrList()
        Catch
        End Try
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Try
            formClose()
        Catch
        End Try
    End Sub

    Private Sub mnuAchshand_Click(sender As Object, e As EventArgs) Handles mnuAchshand.Click
        Try
            cBuild.showAchshand()
        Catch
        End Try
    End Sub

    Private Sub mnuNCIKanal_Click(sender As Object, e As EventArgs) Handles mnuNCIKanal.Click
        Try
            cBuild.showNCIKanal()
        Catch
        End Try
    End Sub

    Private Sub mnuAnlagenstatus_Click(sender As Object, e As EventArgs) Handles mnuAnlagenstatus.Click
        Try
            cBuild.showAnlagenstatus()
        Catch
        End Try
    End Sub

    Private Sub mnuTeileverfolgung_Click(sender As Object, e As EventArgs) Handles mnuTeileverfolgung.Click
        Try
            cBuild.showTeileverfolgung(1)
        Catch
        End Try
    End Sub

    Private Sub mnuCNC_Click(sender As Object, e As EventArgs) Handles mnuCNC.Click
        Try
            ' Starts the CNC shell from the CNC subfolder of appPath, maximized and focused,
            ' without waiting for it to exit. If the file is missing, a message is shown instead.
            Dim cncManuellPath As String = appPath & "\CNC\Beckhoff.App.Shell.Core.exe"
            If IO.File.Exists(cncManuellPath) Then
                Dim res As Integer = Shell(cncManuellPath, AppWinStyle.MaximizedFocus, False)
            Else
                cLog.msgBoxComm("CNC not installed!")
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each hidden set is loaded only once. A collection that already exists is left as it is, so
    ''' file changes after the first call are not read again.
    ''' </summary>
    Private Sub initInvisibleCols()
        Try
            If colInvisibleBereich Is Nothing Then
                colInvisibleBereich = New Collection
                Try
                    ' A missing config file is created empty. A read failure leaves the collection
                    ' empty or only partly filled.
                    If IO.File.Exists(appPath & TreeConfigFile) Then
                        Try
                            Dim lines() As String = IO.File.ReadAllLines(appPath & TreeConfigFile)
                            For Each line As String In lines
                                ' Each line serves as both item and key. Contains checks the key,
                                ' and Collection keys compare without regard to case, so lines
                                ' that differ only in case are added once.
                                If Not colInvisibleBereich.Contains(line) Then colInvisibleBereich.Add(line, line)
                            Next
                        Catch
                        End Try
                    Else
                        IO.File.WriteAllText(appPath & TreeConfigFile, "")
                    End If
                Catch : End Try
            End If

        Catch
        End Try

        Try
            If colInvisibleVars Is Nothing Then
                colInvisibleVars = New Collection
                Try
                    If IO.File.Exists(appPath & VisibleVarsConfigFile) Then
                        Try
                            Dim lines() As String = IO.File.ReadAllLines(appPath & VisibleVarsConfigFile)
                            For Each line As String In lines
                                If Not colInvisibleVars.Contains(line) Then colInvisibleVars.Add(line, line)
                            Next
                        Catch
                        End Try
                    Else
                        IO.File.WriteAllText(appPath & VisibleVarsConfigFile, "")
                    End If
                Catch : End Try
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Picks the region to show first. A pass over colData takes the first Maschdat, Maschkonst or
    ''' SPSHand connection. A second pass over colFlex replaces that choice with the first entry
    ''' that passes its filters. Returns Nothing when neither pass finds one.
    ''' </summary>
    Private Function getFirstRegion() As clsConn
        Dim c As clsConn = Nothing
        Try
            If colData.Count > 0 Then
                For Each kvp As clsConn In colData
                    If kvp.region = clsConnBuilder.enumRegion.Maschdat Or kvp.region = clsConnBuilder.enumRegion.Maschkonst Or kvp.region = clsConnBuilder.enumRegion.SPSHand Then
                        c = kvp
                        Exit For
                    End If
                Next
            End If

        Catch
            c = Nothing
        End Try
        Try
            ' Makes sure colFlex exists, so the loop below runs over an empty dictionary instead
            ' of failing.
            If colFlex Is Nothing Then colFlex = New Dictionary(Of String, clsConn)
        Catch
        End Try
        Try
            For Each kvp As clsConn In colFlex.Values

                Try
                    If kvp.region = clsConnBuilder.enumRegion.SPSHand Then
                        ' With the visibility override off, SPS-Hand is skipped when
                        ' flagSPSHandOnOff is 2 or more. Values below 2 keep it.
                        If mnuVisibleOnOff.Checked = False Then
                            If Not flagSPSHandOnOff < 2 Then
                                Continue For
                            End If
                        End If
                    End If
                    ' Error and text regions are never chosen as the start region.
                    If kvp.region = clsConnBuilder.enumRegion.SPSFehler Then Continue For
                    If kvp.region = clsConnBuilder.enumRegion.SPSTexte Then Continue For

                    Try
                        ' The rights and hidden-area filters apply only when the visibility
                        ' override is off; with it on, any remaining entry qualifies.
                        ' colInvisibleBereich is filled by initInvisibleCols.
                        If mnuVisibleOnOff.Checked = False Then
                            If Not kvp.visibleRights = "" Then
                                If Not cUser.getVisibleAccess(kvp.visibleRights) Then Continue For
                            End If
                            If colInvisibleBereich.Contains(kvp.DBtable) Then Continue For
                        End If
                    Catch : End Try
                Catch
                End Try
                ' If the checks above throw, the exception is swallowed and the entry is still
                ' taken, because this assignment lies outside those Try blocks.
                c = kvp
                Exit For
            Next


        Catch
        End Try
        Return c
    End Function

End Class
