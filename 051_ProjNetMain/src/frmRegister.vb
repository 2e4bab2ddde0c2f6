' Shows a registration form for a function that is not registered. The form lists the machine
' name, domain, user, local IP addresses and every assembly loaded in the app domain, so the user
' can pass these details and the system ID to the vendor by clipboard, mailto link or SMTP e-mail,
' then enter a key. The clsAppRegistation object given to the constructor supplies the function
' name, system ID and registration call. Load builds the sip field, which the copy and mail-link
' handlers reuse, so those handlers rely on Load having run first.
Imports System.ComponentModel
Imports System.Net
Imports System.Net.Mail


Friend Class frmRegister
    ''' <summary>
    ''' Holds the "IP: " text built in Load, with each local address in single quotes followed by
    ''' three spaces. The copy and mail-link handlers read it again.
    ''' </summary>
    Dim sip As String
    Private cReg As clsAppRegistation
    ''' <summary>
    ''' Shared between instances and set by the send callback once an asynchronous send finishes.
    ''' </summary>
    Private Shared mailSent As Boolean = False


    Public Sub New(ByVal cAppReg As clsAppRegistation)
        InitializeComponent()
        cReg = cAppReg
    End Sub

    Private Sub frmRegister_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each step sits in its own Try, so a failure in one step leaves the other labels still
        ' filled.
        Try
            lblApp.Text = cReg.orgfuncName + " not registered!"
        Catch ex As Exception

        End Try

        Try
            Me.Text = "Registration  / " & cUser.currentUser & " / " & getUserStatus()
        Catch ex As Exception

        End Try

        Try
            Dim sInfo As String = ""
            Try
                sip = "IP: "
                Dim strHostName As String
                Dim i As IPAddress
                strHostName = System.Net.Dns.GetHostName()
                ' Resolves the host's own name, so the list holds every address Dns reports for
                ' this machine, IPv4 and IPv6 alike.
                For Each i In System.Net.Dns.GetHostAddresses(strHostName)
                    sip = sip + "'" & i.ToString & "'" & "   "
                Next
            Catch ex As Exception

            End Try

            Try
                sInfo = My.Application.Info.Description + ControlChars.NewLine & ControlChars.NewLine


                Try
                    sInfo = "Function: " & cReg.orgfuncName + ControlChars.NewLine + "Computer: " & System.Windows.Forms.SystemInformation.ComputerName + ControlChars.NewLine + "Domain: " & System.Windows.Forms.SystemInformation.UserDomainName + ControlChars.NewLine + "User: " & System.Windows.Forms.SystemInformation.UserName + ControlChars.NewLine
                    sInfo &= sip
                    sInfo &= ControlChars.NewLine
                Catch ex As Exception

                End Try


                Try
                    ' Adds one line per loaded assembly with its full name and code base, plus the
                    ' entry point's method name for assemblies that have one. A failure on one
                    ' assembly skips only that line.
                    For Each assem As System.Reflection.Assembly In System.AppDomain.CurrentDomain.GetAssemblies
                        Try
                            sInfo &= assem.FullName & "   " & assem.CodeBase
                            If Not assem.EntryPoint Is Nothing Then
                                sInfo &= "    " & assem.EntryPoint.Name
                            End If
                            sInfo &= ControlChars.NewLine
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try

            Me.txtSystem.Text = sInfo
        Catch ex As Exception

        End Try

        Try
            Me.lblSystemID.Text = cReg.toString
        Catch ex As Exception

        End Try

        Try
            ' The default is set first and again in the Catch, so the label never stays empty. A
            ' non-empty regCall replaces it, and regMail below works the same way.
            lblCall.Text = "Call +00 (0)0000 000-000"
            If Not regCall = "" Then lblCall.Text = regCall
        Catch ex As Exception
            lblCall.Text = "Call +00 (0)0000 000-000"
        End Try

        Try
            lblMail.Text = "registration@vendor.example"
            If Not regMail = "" Then lblMail.Text = regMail
        Catch ex As Exception
            lblMail.Text = "registration@vendor.example"
        End Try

    End Sub


    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Try
            ' The form closes only if register returns without throwing, so a rejected key leaves
            ' the form open.
            cReg.register(Me.txtRegister.Text, True)
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' On each tick, the form takes focus back and is centered again whenever it has lost
            ' focus.
            If Not Me.Focused Then
                Me.Focus()
                cBuild.centerToScreen(Me)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnCopyID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyID.Click
        Try

            System.Windows.Forms.Clipboard.SetText( _
            "Function: " & cReg.orgfuncName + "  " + _
            "Computer: " & System.Windows.Forms.SystemInformation.ComputerName + "   " + _
            "Domain: " & System.Windows.Forms.SystemInformation.UserDomainName + "   " + _
            "User: " & System.Windows.Forms.SystemInformation.UserName + "   " + _
            sip + "   " + _
            "System ID: " + cReg.systemID)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblMail.LinkClicked
        Try
            ' Builds a mailto URI with subject and body. Percent signs in the IP text, such as
            ' IPv6 scope IDs, become "(Percent)" because % starts an escape in a URI. Unlike the
            ' other handlers, a failure here is shown to the user.
            System.Diagnostics.Process.Start("mailto:" + lblMail.Text + "?subject=Registration request&body=" + _
            "Function: " & cReg.orgfuncName + "  " + _
            "Computer: " & System.Windows.Forms.SystemInformation.ComputerName + "   " + _
            "Domain: " & System.Windows.Forms.SystemInformation.UserDomainName + "   " + _
            "User: " & System.Windows.Forms.SystemInformation.UserName + "    " + sip.ToString.Replace("%", "(Percent)") + "   " + _
            "System ID: " + cReg.systemID)
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Runs when SendAsync completes. UserState carries the token string passed to SendAsync, and
    ''' each outcome is reported through msgBoxComm.
    ''' </summary>
    Private Shared Sub SendCompletedCallback(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)
        Dim token As String = CStr(e.UserState)
        If e.Cancelled Then
            cBuild.msgBoxComm("[" + token + "] Send canceled.")
        End If
        If e.Error IsNot Nothing Then
            cBuild.msgBoxComm(token + ControlChars.NewLine + e.Error.ToString())
        Else
            cBuild.msgBoxComm("Message sent!")
        End If
        mailSent = True
    End Sub

    Public Sub sendMail()
        Dim cred As System.Net.NetworkCredential = New NetworkCredential("fromemail@mydomain.com", "mypassword")
        Dim mailClient As New SmtpClient("smtp.gmail.com")
        mailClient.EnableSsl = True

        mailClient.UseDefaultCredentials = True

        ' The sender address is built from the user name and the user domain name.
        Dim fromaddress As New MailAddress(SystemInformation.UserName & "@" & SystemInformation.UserDomainName)
        Dim toaddress As New MailAddress("support@vendor.example")

        Dim mailobj As New MailMessage(fromaddress, toaddress)
        mailobj.Body = "Registration request from:" + ControlChars.NewLine + _
        "Computer: " & System.Windows.Forms.SystemInformation.ComputerName + ControlChars.NewLine + _
        "Domain: " & System.Windows.Forms.SystemInformation.UserDomainName + ControlChars.NewLine + _
        "User: " & System.Windows.Forms.SystemInformation.UserName + ControlChars.NewLine + _
        "System ID: " + cReg.systemID

        Dim myString As String = New String(New Char() {"←"c, "↑"c, "→"c, "↓"c})

        mailobj.Body &= System.Environment.NewLine + myString

        ' UTF-8 on both body and subject keeps the appended non-ASCII arrow characters intact.
        mailobj.BodyEncoding = System.Text.Encoding.UTF8

        mailobj.Subject = "Registration request" + myString
        mailobj.SubjectEncoding = System.Text.Encoding.UTF8

        ' SendAsync returns at once, so the result arrives only through the callback.
        AddHandler mailClient.SendCompleted, AddressOf SendCompletedCallback
        Dim userState As String = "Registration request"
        mailClient.SendAsync(mailobj, userState)

    End Sub
End Class
