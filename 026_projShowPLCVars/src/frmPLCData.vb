' Windows Forms dialog that shows PLC variables whose data lives in a subdirectory of the
' application path. The parameterless constructor passes default names to the full constructor. On
' load, the form makes sure the shared app object exists and builds the side buttons and form
' resources through refreshFrm. It then hands the form, resF and Panel4 to clsShowPLCVars. Status
' messages from resF appear on lblSPS, and F12 "Ende" closes the form.
Imports ProjNetMain

<System.Runtime.InteropServices.ProgId("projShowPLCVars.frmPLCData")>
Public Class frmPLCData
    Private RESName As String
    Private RESSub As String
    Private WithEvents resF As clsFormRes
    Private resG As clsGridRes
    Private cLeftBtn As clsSideButton
    Private cRightBtn As clsSideButton

    Private cShowPlc As clsShowPLCVars

    Private plcName As String
    Private plcSubDir As String

    ''' <summary>
    ''' Created by its ProgId from a user function "Shell~ShowCOMObject~projShowPLCVars.frmPLCData"
    ''' (ProjNetMain calls show()): the watch files of appPath\Watch, the PLC structure .ShowPlcVars.
    ''' </summary>
    Public Sub New()
        Me.New("ShowPLCVars", "System", ".ShowPlcVars", "Watch")
    End Sub

    Public Sub New(ByVal resSettingName As String, ByVal resSubdirectory As String _
                   , ByVal plcStructName As String, ByVal plcDataSubDirectory As String)
        InitializeComponent()
        RESName = resSettingName
        RESSub = resSubdirectory
        plcName = plcStructName
        plcSubDir = plcDataSubDirectory
    End Sub

#Region "Start- und Close-Routinen des Dialog-Formulars"
    Private Sub frmProdInput_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A close by the user is cancelled and the form is only hidden, so the instance and
            ' its PLC display survive for the next show. Teardown below runs only for other close
            ' reasons.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Hide()

                Exit Sub
            Else
            End If
        Catch ex As Exception
        End Try
        ' Each release step has its own Try, so one failing close does not skip the rest.
        Try
            cLeftBtn.close()
            cRightBtn.close()
        Catch ex As Exception
        End Try
        Try
            Try
                resG.close()
            Catch ex As Exception

            End Try
            Try
                resF.close()
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
        Try
            cShowPlc.Close()
            cShowPlc = Nothing

        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmProdInput_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' app is shared and is created here only if nothing has created it yet; appPath must
            ' be set before the clsShowPLCVars path is built below.
            If app Is Nothing Then app = New clsAppData("ShowPLCVars")
            appPath = app.appPath()
        Catch ex As Exception
        End Try
        Try
            ' refreshFrm must run first so that resF exists when it is passed to clsShowPLCVars.
            refreshFrm()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Try
            ' With appPath "C:\App" and the default plcSubDir, the data folder is "C:\App\Watch".
            cShowPlc = New clsShowPLCVars(appPath & "\" & plcSubDir, Me, resF, Panel4, RESSub, RESName, plcName)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

    End Sub

    Private Sub refreshFrm()
        Try
            ' Closing any earlier resF lets refreshFrm be called again without leaving the old
            ' resource object open.
            If resF IsNot Nothing Then
                resF.close()
                resF = Nothing
            End If

            cLeftBtn = New clsSideButton("Left", Panel2, 10)
            cRightBtn = New clsSideButton("Right", Panel3, 10)

            resF = New clsFormRes(Me, RESName, RESSub, Panel1, Nothing, False, Nothing, "", True, 0)
            ' F12 is registered under function RESName and subfunction "Ende", the pair that
            ' resF_evUserFkt matches.
            resF.setFktButtonText(Keys.F12, 0, "Ende", ImageList1.Images.Item("Exit"), RESName, "Ende", False)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            ' Hiding keeps everything alive, as in a user close.
            Hide()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Formulars / SPS - Events"
    ' Ereignisprozedure definieren, die die aufgetretene Ereignisse abarbeitet

    Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles resF.errLine
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
        Catch ex As Exception
        End Try

        Try
            ' With an area the label reads "area => message"; with no area, an empty message hides
            ' the label and any other message is shown alone.
            If e.bereich <> "" Then
                lblSPS.Text = e.bereich & " => " & e.meldetext
                lblSPS.Visible = True
            Else
                If e.meldetext = "" Then
                    lblSPS.Visible = False
                Else
                    lblSPS.Text = e.meldetext
                    lblSPS.Visible = True
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub


    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static list As New Collection
        Try
            ' Only the button release acts, so one press triggers one action.
            If Not e.buttonUp Then Exit Sub
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Try
            If e.fktName = RESName Then

                Select Case e.subFktName
                    Case "Ende"
                        ' Close goes through the FormClosing handler above, which decides whether
                        ' the form hides or tears down.
                        Close()
                    Case Else
                End Select
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
