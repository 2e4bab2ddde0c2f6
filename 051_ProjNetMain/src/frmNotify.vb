' Hosts an ADS OCX control on a form that hides itself once shown, so the form exists only to
' receive log notifications. Loading the form runs reConnectNotify, which points the control at
' the local server port chosen by TwinCATVersion and registers for log notifications filtered by
' flagNotifyLevel. Router-start and symbol-change events repeat that registration. Each incoming
' log message is filtered by the same level mask, labelled by its server port and passed to
' cErrorList.addNotify. Closing the form runs terminate, which unregisters, disconnects and sets
' flagProgEnde, after which every event handler returns at once.
Imports ProjNetMain.modADS
Imports ADSOCXLib
Friend Class frmNotify


    ''' <summary>
    ''' Message categories passed to addNotify; the log handler uses only cMsgPlcErr (2) and
    ''' cmsNcErr (5).
    ''' </summary>
    Private Enum MsgArt
        cmsguser = 1
        cMsgPlcErr = 2
        cmsgsystem = 3
        cmsAdsErr = 4
        cmsNcErr = 5
        cmsUserModal = 6
    End Enum


    ''' <summary>
    ''' Set by terminate and cleared on load; while True, the event handlers do nothing and
    ''' terminate skips its unregister and disconnect.
    ''' </summary>
    Private flagProgEnde As Boolean = False
    ''' <summary>
    ''' Bit mask of log message types to accept, used both when registering and when filtering each
    ''' message; zero switches registration off.
    ''' </summary>
    Private flagNotifyLevel As Long = 4

    Private Sub frmNotify_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Call terminate()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmNotify_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        flagProgEnde = False
        Try
            Call reConnectNotify()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hiding in Shown instead of never showing lets Load run and the control be created while the
    ''' form stays invisible.
    ''' </summary>
    Private Sub frmNotify_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Public so other code can re-register; errors from the control are suppressed, so a failed
    ''' call leaves iret unchecked and the method still returns normally.
    ''' </summary>
    Public Sub reConnectNotify()
        On Error Resume Next
        Dim iret As Long
        ' Version 3 uses server port 851, any other value 801; the port is written only when it
        ' differs.
        Select Case TwinCATVersion
            Case 3
                If AxAdsOcx1.AdsAmsServerPort <> 851 Then
                    AxAdsOcx1.AdsAmsServerPort = 851
                End If
            Case Else
                If AxAdsOcx1.AdsAmsServerPort <> 801 Then
                    AxAdsOcx1.AdsAmsServerPort = 801
                End If
        End Select
        ' Targets the local system by copying the client net id into the server net id.
        If AxAdsOcx1.AdsAmsServerNetId <> AxAdsOcx1.AdsAmsClientNetId Then
            AxAdsOcx1.AdsAmsServerNetId = AxAdsOcx1.AdsAmsClientNetId
        End If
        If (flagNotifyLevel <> 0) Then
            ' Keeps only the low three bits, e.g. 12 And 7 = 4, so at most three message types can
            ' be enabled.
            flagNotifyLevel = flagNotifyLevel And 7
            iret = AxAdsOcx1.AdsEnableLogNotification(1, &HFFFF&, flagNotifyLevel)
        Else
            ' With a zero level, registration is called with zeros, the same call terminate uses
            ' to stop notifications.
            iret = AxAdsOcx1.AdsEnableLogNotification(1, 0, 0)
        End If

        Err.Clear()

    End Sub
    ''' <summary>
    ''' After the first call the flag makes later calls skip the unregister and disconnect.
    ''' </summary>
    Private Sub terminate()
        On Error Resume Next
        ' Also covers closing after the control has already been released.
        If AxAdsOcx1 Is Nothing Then Exit Sub
        If flagProgEnde = False Then
            AxAdsOcx1.AdsEnableLogNotification(1, 0, 0)
            AxAdsOcx1.AdsAmsDisconnect()
        End If
        Err.Clear()
        flagProgEnde = True
    End Sub


Private Sub AxAdsOcx1_AdsLogNotification(ByVal sender As System.Object, ByVal e As AxADSOCXLib._DAdsOcxEvents_AdsLogNotificationEvent) Handles AxAdsOcx1.AdsLogNotification
    Try
        Dim msgtext As String
        Dim flagNotifyVisible As Boolean = True
        If flagProgEnde Then Exit Sub
        ' Drops messages whose control bits share none with the mask, e.g. with mask 4, dwMsgCtrl
        ' 6 gives 4 and is kept while dwMsgCtrl 3 gives 0 and is dropped.
        If (e.dwMsgCtrl And flagNotifyLevel) = 0 Then Exit Sub
        ' A value of 2 still records the message but marks it as not visible.
        If flagSystemNotifyMsgbox = 2 Then flagNotifyVisible = False
        msgtext = "Server: " & e.szDeviceName & " (" & e.nServerPort & ")    " & e.szLogMsg
        ' Without a list, messages are discarded silently.
        If Not cErrorList Is Nothing Then
            ' Each port pair gets its own label; ports 100/101 and all listed 8xx ports are filed
            ' as cMsgPlcErr, every other port as cmsNcErr, and unlisted ports get a generic label
            ' without the port number.
            Select Case (e.nServerPort)
                Case 300
                    cErrorList.addNotify("TwinCAT-I/O-System notification Port:" & e.nServerPort, msgtext, MsgArt.cmsNcErr, flagNotifyVisible)
                Case 301
                    cErrorList.addNotify("TwinCAT-I/O-System notification Port:" & e.nServerPort, msgtext, MsgArt.cmsNcErr, flagNotifyVisible)
                Case 500
                    cErrorList.addNotify("NC-System notification Port:" & e.nServerPort, msgtext, MsgArt.cmsNcErr, flagNotifyVisible)
                Case 501
                    cErrorList.addNotify("NC-System notification Port:" & e.nServerPort, msgtext, MsgArt.cmsNcErr, flagNotifyVisible)
                Case 100
                    cErrorList.addNotify("Logger System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 101
                    cErrorList.addNotify("Logger System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 900
                    cErrorList.addNotify("System notification Port:" & e.nServerPort, msgtext, MsgArt.cmsNcErr, flagNotifyVisible)
                Case 901
                    cErrorList.addNotify("System notification Port:" & e.nServerPort, msgtext, MsgArt.cmsNcErr, flagNotifyVisible)
                Case 800
                    cErrorList.addNotify("PLC Runtime 1 System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 801
                    cErrorList.addNotify("PLC Runtime 1 System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 810
                    cErrorList.addNotify("PLC Runtime 2 System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 811
                    cErrorList.addNotify("PLC Runtime 2 System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 820
                    cErrorList.addNotify("PLC Runtime 3 System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 821
                    cErrorList.addNotify("PLC Runtime 3 System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 830
                    cErrorList.addNotify("PLC Runtime 4 System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 831
                    cErrorList.addNotify("PLC Runtime 4 System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 851
                    cErrorList.addNotify("PLC Runtime 1 System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 852
                    cErrorList.addNotify("PLC Runtime 2 System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 853
                    cErrorList.addNotify("PLC Runtime 3 System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 854
                    cErrorList.addNotify("PLC Runtime 4 System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case 855
                    cErrorList.addNotify("PLC Runtime 5 System notification Port:" & e.nServerPort, msgtext, MsgArt.cMsgPlcErr, flagNotifyVisible)
                Case Else
                    cErrorList.addNotify("System notification", msgtext, MsgArt.cmsNcErr, flagNotifyVisible)
            End Select
        End If
    Catch ex As Exception

    End Try

End Sub

''' <summary>
''' Registration is repeated when the router starts, unless the form is already shutting down.
''' </summary>
Private Sub AxAdsOcx1_AdsRouterStart(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AxAdsOcx1.AdsRouterStart
    On Error Resume Next
    If flagProgEnde Then Exit Sub
    reConnectNotify()
    Err.Clear()
End Sub

''' <summary>
''' Same re-registration when the server's symbols change, again skipped after terminate has run.
''' </summary>
Private Sub AxAdsOcx1_AdsServerSymChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AxAdsOcx1.AdsServerSymChanged
    On Error Resume Next
    If flagProgEnde Then Exit Sub
    reConnectNotify()
    Err.Clear()
End Sub
End Class
