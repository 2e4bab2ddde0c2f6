' Declares events for application-wide notifications and provides helpers that raise them, plus a
' lookup from region values to display names. raiseApplicationEnd uses the isClosing flag so that
' shutdown work runs once, and it also sets modConnBuilder.isEnde. Both raise helpers swallow any
' exception thrown by a handler, so callers never see handler failures.
Partial Public Class clsConnBuilder

    Public preCallFunction_ShutDown As Delegate_PreCallShutDown

    Public Event errLine As clsFormRes.errLineEventHandler
    Public Event evUserFkt As clsFormRes.evUserFktEventHandler
    Public Event userLogin As userLoginEventHandler
    Public Event changeLanguage As changeLanguageEventHandler
    Public Event changeStyle As changeStyleEventHandler
    Public Event userText As userTextEventHandler
    Public Event changeMaschdatValue As changeMaschdatValueEventHandler
    Public Event refreshResourceAfterEdit As refreshResourceAfterEditEventHandler
    Public Event applicationEnd As applicationEndEventHandler

    Public Const BTNTEXT_OK As String = "Ok"
    Public Const BTNTEXT_CANCEL As String = "Abbruch"
    Public Const BTNTEXT_YES As String = "Ja"
    Public Const BTNTEXT_NO As String = "Nein"
    Public Const BTNTEXT_HELP As String = "Hilfe"

    Private notify As NotifyIcon
    Private dbtab As DataTable
    Private msgRows As DataRowCollection

    Private Const lifeVarReq As String = ".GlobalAliveRequest"
    Private Const lifeVarResp As String = ".GlobalAliveResponse"

    Private Declare Ansi Function GetTickCount Lib "kernel32" () As Long

    Friend Sub raiseRefreshResourceAfterEdit()
        Try
            ' Any exception from a subscriber is discarded, and the caller continues as if the
            ' refresh succeeded.
            RaiseEvent refreshResourceAfterEdit()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub raiseApplicationEnd()
        Try
            ' isClosing is set before the event is raised, so a handler that calls
            ' raiseApplicationEnd again returns at once instead of raising applicationEnd a second
            ' time.
            If Not isClosing Then
                isClosing = True
                modConnBuilder.isEnde = True
                Try
                    ' This logging call has its own Try block, so a logging failure still lets
                    ' applicationEnd be raised.
                    If modLogdatei.cLog IsNot Nothing Then modLogdatei.cLog.msgBoxComm("Application End!", False, True)
                Catch ex As Exception

                End Try
                RaiseEvent applicationEnd()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function regionStr(ByVal reg As enumRegion) As String
        Dim sRet As String = ""
        Try
            ' Values without a Case fall through and return the empty string. Some names differ
            ' from the enum member, for example enumRegion.SPSFehler gives "SPS-Fehler".
            Select Case reg
                Case enumRegion.Maschdat
                    sRet = "Maschdat"
                Case enumRegion.Maschkonst
                    sRet = "Maschkonst"
                Case enumRegion.SPSFehler
                    sRet = "SPS-Fehler"
                Case enumRegion.SPSHand
                    sRet = "SPS-Hand"
                Case enumRegion.Watch
                    sRet = "Watch"
                Case enumRegion.SPSTexte
                    sRet = "SPS-Texte"
            End Select

        Catch ex As Exception

        End Try

        Return sRet
    End Function
End Class
