' Shows a maintenance question dialog whose text, buttons, picture and auto-close time all come
' from a questionInfos object given to the constructor. The constructor hides the username and
' password panel unless a password is required, adds an optional picture and hint label, and grows
' the form for each. The result goes back through the caller's quitMaintenanceEntry delegate:
' state 1 or 2 from the Yes button, and state 9 from the Closing handler for every other close,
' with isClosing keeping the two apart. The menu button calls callMaintenanceMenu, and the timer
' closes the dialog with DialogResult.Ignore unless the help button has stopped it.
Imports System.ComponentModel
Imports ProjNetMain
Imports valroLix

Public Class frmInpMaintenanceQuestion
    ''' <summary>
    ''' Used to scale the optional picture and to fetch the question icon.
    ''' </summary>
    Private cAppData As New clsAppData 'ProjNetMain

    Private pathHelpFile As String
    ''' <summary>
    ''' Copied from questionInfos.inputID and passed back unchanged as the first argument of every
    ''' quit callback.
    ''' </summary>
    Private inputKennung As String

    ''' <summary>
    ''' Chooses between state 2 (password panel shown) and state 1 when the Yes button reports back.
    ''' </summary>
    Private bGetPasswordData As Boolean
    ''' <summary>
    ''' Taken from QuitLevel and only handed back to the quit callback.
    ''' </summary>
    Private quitRights As Integer
    ''' <summary>
    ''' Set only by the Yes button, so the Closing handler knows the result was already reported.
    ''' </summary>
    Private isClosing As Boolean

    ''' <summary>
    ''' Everything the caller passes to set up one dialog; the constructor reads it once and keeps
    ''' only the ID, the two delegates and the password and level settings.
    ''' </summary>
    Public Class questionInfos
        Public inputID As String = ""
        Public DialogHeader As String
        Public DialogCaption As String
        Public HintText As String
        ''' <summary>
        ''' Four entries: 0 is Yes, 1 is Cancel, 2 is the menu button and 3 is Help; an empty or
        ''' missing entry hides that button.
        ''' </summary>
        Public ButtonText(3) As String
        Public QuitLevel As Integer
        Public QuitOnlyWithPassword As Boolean

        Public pathPictureFile As String = ""
        Public pathHelpFile As String = ""
        Public DialogFont As Font
        ''' <summary>
        ''' Seconds until the dialog closes itself; 0 or less turns the timer off.
        ''' </summary>
        Public Displayzeit As Integer = 20

        Public quitMaintenanceEntry As quitMaintenanceEntry
        Public callMaintenanceMenu As callMaintenanceMenu

    End Class
    ' State = 1:  quit
    ' State = 9:  form closing
    Public Delegate Sub quitMaintenanceEntry(ByVal inputID As String, ByVal state As Integer, ByVal userName As String, ByVal password As String, ByVal quitRights As Integer)
    ''' <summary>
    ''' Besides states 1 and 9, the Yes button passes state 2 when a password was asked for.
    ''' </summary>
    Private Func_QuitMaintenanceEntry As quitMaintenanceEntry

    Public Delegate Sub callMaintenanceMenu()
    Private Func_CallMaintenanceMenu As callMaintenanceMenu

    Public Sub New(ByVal msgInfo As questionInfos, ByVal cUserList As Collection)

        ' This call is required by the designer.
        InitializeComponent()
        ' An exception at any step ends setup silently there, and no step after it is applied.
        Try
            Dim newLabel As MyTempLabel
            Dim newpicture As PictureBox
            Dim bTempLblLocation As Point
            Dim bTempLblOffset As Point
            Dim iscontrolOK As Boolean

            iscontrolOK = False

            ' New controls start at the icon's X and the top of TableLayoutPanel1.
            bTempLblLocation = getLocation(Me.picInfotext.Location.X, TableLayoutPanel1.Location.Y, TableLayoutPanel1)

            With msgInfo
                bGetPasswordData = .QuitOnlyWithPassword
                If bGetPasswordData Then
                    ' With an empty list the combo box keeps its designer style and data.
                    If cUserList.Count > 0 Then
                        Me.cmbUsername.DropDownStyle = ComboBoxStyle.DropDown
                        Me.cmbUsername.DataSource = cUserList
                    End If
                End If
                quitRights = .QuitLevel

                If Not bGetPasswordData Then
                    Me.TableLayoutPanel2.Hide()
                    ' The form shrinks by the hidden panel's height, so no empty space is left.
                    Size = getSize(Me.Width, Me.Height - Me.TableLayoutPanel2.Height, Me)
                End If

                Me.Text = .DialogHeader

                If Not .DialogCaption Is Nothing AndAlso .DialogCaption.Length > 0 Then
                    MyLblCaption.Text = .DialogCaption
                Else
                    MyLblCaption.Visible = False
                End If
                If .pathPictureFile.Length > 0 Then
                    If IO.File.Exists(.pathPictureFile) Then
                        Try
                            newpicture = New PictureBox

                            ' bTempLblOffset is still (0,0) here, so the picture is as wide as
                            ' TableLayoutPanel1 and 250 high.
                            newpicture.Size = getSize((TableLayoutPanel1.Width - (2 * bTempLblOffset.X)), 250, TableLayoutPanel1)
                            newpicture.Location = bTempLblLocation
                            newpicture.Image = New Bitmap(.pathPictureFile)
                            ' Scales the loaded image to fit the 250-high box.
                            newpicture.Image = cAppData.ConnBuilder.StyleIcons.ImageScalToSize(newpicture.Image, newpicture.Width, newpicture.Height, False)
                            newpicture.SizeMode = PictureBoxSizeMode.CenterImage

                            Me.Controls.Add(newpicture)
                            Size = getSize(Me.Size.Width, Me.Height + newpicture.Height, Me)
                            iscontrolOK = True
                        Catch
                            ' A file that is no image shows no picture, as a missing one; the rest of the dialog is still set up.
                        End Try

                    End If
                End If

                If Not .HintText Is Nothing AndAlso .HintText.Trim.Length > 0 Then
                    Dim newPanel As New Panel

                    newLabel = New MyTempLabel

                    If iscontrolOK Then
                        ' 255 puts the hint 5 pixels below the 250-high picture.
                        newPanel.Location = getLocation(bTempLblLocation.X, bTempLblLocation.Y + 255, TableLayoutPanel1)
                    Else
                        newPanel.Location = bTempLblLocation
                    End If


                    ' The hint panel is twice TableLayoutPanel1's height; if that panel is 40
                    ' high, the hint gets 80 and the form grows by 90.
                    newPanel.Size = getSize(TableLayoutPanel1.Width - (2 * bTempLblOffset.X), 2 * TableLayoutPanel1.Height, TableLayoutPanel1)
                    With newLabel
                        .Name = "lbHint"
                        .Dock = DockStyle.Fill
                        .AutoSize = False
                        If msgInfo.DialogFont Is Nothing Then
                            .Font = MyLblCaption.Font
                        Else
                            .Font = msgInfo.DialogFont
                        End If

                        .TextAlign = ContentAlignment.MiddleCenter
                        .Text = msgInfo.HintText
                    End With

                    newPanel.Controls.Add(newLabel)
                    Me.Controls.Add(newPanel)

                    Size = getSize(Me.Width, Me.Height + (2 * TableLayoutPanel1.Height) + 10, Me)
                End If

                ' Yes is shown only if there is a callback to report to, not just a caption.
                If Not .ButtonText(0) Is Nothing AndAlso .ButtonText(0).Length > 0 AndAlso Not .quitMaintenanceEntry Is Nothing Then
                    Me.Yes_Button.Text = .ButtonText(0)
                Else
                    Me.Yes_Button.Visible = False
                End If

                If Not .ButtonText(1) Is Nothing AndAlso .ButtonText(1).Length > 0 Then
                    Me.Cancel_Button.Text = .ButtonText(1)
                Else
                    Me.Cancel_Button.Visible = False
                End If

                ' The menu button likewise needs the menu callback.
                If Not .ButtonText(2) Is Nothing AndAlso .ButtonText(2).Length > 0 AndAlso Not .callMaintenanceMenu Is Nothing Then
                    Me.Mnu_Button.Text = .ButtonText(2)
                Else
                    Me.Mnu_Button.Visible = False
                End If

                If .pathHelpFile.Length > 0 Then
                    If Not IO.File.Exists(.pathHelpFile) Then
                        Me.Help_Button.Visible = False
                    Else
                        ' The field is set only for a file that exists, which Help_Button_Click
                        ' relies on.
                        Me.pathHelpFile = .pathHelpFile
                    End If
                Else
                    Me.Help_Button.Visible = False
                End If

                ' Help stays visible only when both an existing file and a caption are given.
                If Me.Help_Button.Visible Then
                    If Not .ButtonText(3) Is Nothing AndAlso .ButtonText(3).Length > 0 Then
                        Me.Help_Button.Text = .ButtonText(3)
                    Else
                        Me.Help_Button.Visible = False
                    End If

                End If

                'Picture
                '====================
                Me.picInfotext.Image = _
                    cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Question16, -1)

                ShowInTaskbar = True
                ' For example the default 20 gives 20000 ms; for 0 the interval is left as
                ' designed and the timer is just disabled.
                If .Displayzeit > 0 Then tmrToDisplay.Interval = .Displayzeit * 1000
                tmrToDisplay.Enabled = (.Displayzeit > 0)
                inputKennung = .inputID
                ' The delegates are stored last, so if an earlier step threw they stay Nothing and
                ' the handlers invoke nothing.
                Func_QuitMaintenanceEntry = .quitMaintenanceEntry
                Func_CallMaintenanceMenu = .callMaintenanceMenu

            End With
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Builds a Size from the values, with baseCtrl's size as the fallback if that fails.
    ''' </summary>
    Private Function getSize(ByVal width As Integer, ByVal height As Integer, ByVal baseCtrl As Control) As Size
        Dim bTempBestVal As Size
        Try

            bTempBestVal.Width = width
            bTempBestVal.Height = height

        Catch
            bTempBestVal = baseCtrl.Size
        End Try

        getSize = bTempBestVal

    End Function
    ''' <summary>
    ''' Same as getSize, for a Point with baseCtrl's location as the fallback.
    ''' </summary>
    Private Function getLocation(ByVal x As Integer, ByVal y As Integer, ByVal baseCtrl As Control) As Point
        Dim bTempBestVal As Point
        Try

            bTempBestVal.X = x
            bTempBestVal.Y = y

        Catch
            bTempBestVal = baseCtrl.Location
        End Try

        getLocation = bTempBestVal

    End Function
    Private Sub tmrToDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrToDisplay.Tick

        Try
            ' isClosing is still False, so this close also reports state 9 through the Closing
            ' handler.
            Me.DialogResult = DialogResult.Ignore

            Me.Close()
            Me.Dispose()
        Catch
        End Try

    End Sub

    Private Sub Yes_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Yes_Button.Click
        Try
            If Not Func_QuitMaintenanceEntry Is Nothing Then
                If bGetPasswordData Then
                    ' The username and password text are passed in both states; only the state
                    ' number tells the callback whether they were asked for.
                    Func_QuitMaintenanceEntry.Invoke(inputKennung, 2, cmbUsername.Text, txtPassword.Text, quitRights)
                Else
                    Func_QuitMaintenanceEntry.Invoke(inputKennung, 1, cmbUsername.Text, txtPassword.Text, quitRights)
                End If
            End If
            ' Must be set after the callback and before Close, or the Closing handler would report
            ' a second time with state 9.
            isClosing = True
            Me.Close()
        Catch
        End Try

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Try
            ' The Closing handler reports this as state 9.
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub frmInpMaintenanceQuestion_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        Try
            ' Covers Cancel, the menu button, the timer and the window's own close box, since none
            ' of them sets isClosing.
            If Not isClosing Then
                If Not Func_QuitMaintenanceEntry Is Nothing Then
                    Func_QuitMaintenanceEntry.Invoke(inputKennung, 9, cmbUsername.Text, txtPassword.Text, quitRights)
                End If
            End If

        Catch
        End Try
    End Sub

    Private Sub Mnu_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Mnu_Button.Click
        Try
            If Not Func_CallMaintenanceMenu Is Nothing Then
                ' The following Close also reports state 9 to the quit callback, after the menu
                ' has been called.
                Func_CallMaintenanceMenu.Invoke()
            End If
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub Help_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Help_Button.Click

        Dim pProcess As Process
        Dim pStartInfo As ProcessStartInfo

        Try

            ' The Help button is visible only when this path was set, so the call runs only with
            ' an existing file.
            If pathHelpFile.Length > 0 Then
                pProcess = New Process
                pStartInfo = New ProcessStartInfo

                pStartInfo.FileName = pathHelpFile
                pStartInfo.WindowStyle = ProcessWindowStyle.Normal

                pProcess.EnableRaisingEvents = False
                pProcess.StartInfo = pStartInfo
                pProcess.Start()
                pProcess.Dispose()

                ' With the timer stopped, the minimized dialog stays open until the user closes
                ' it.
                tmrToDisplay.Enabled = False

                Me.WindowState = FormWindowState.Minimized

            End If
        Catch

        End Try
    End Sub
End Class
