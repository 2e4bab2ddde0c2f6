''' <summary>
''' Connects to the ProjNetMain library. initApp creates the application object only once, takes its
''' connection builder and registers the NordaRa LoadDataFile function with it. Because cBuild is
''' declared WithEvents, that assignment attaches the handlers below. They answer language changes
''' and user logins by passing a text to msgBoxComm, while error lines are received and ignored.
''' initApp must run before any of these events can arrive.
''' </summary>
Module Mod_OberflaechenAnbindung
    Friend WithEvents cApp As ProjNetMain.clsAppData
    Public WithEvents cBuild As ProjNetMain.clsConnBuilder
    Friend currendLanguage As ProjNetMain.clsConnBuilder.enumLanguageID


    Friend Sub initApp()
        Try
            If cApp Is Nothing Then
                cApp = New ProjNetMain.clsAppData
                cBuild = cApp.ConnBuilder
                cBuild.addUserFkt("NordaRa", "LoadDataFile")
                cApp.msgBoxComm("SYRINEX cBuild.addUserFkt(""NordaRa"", ""LoadDataFile"")")
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub


    Private Sub cBuild_changeLanguage(ByVal langId As ProjNetMain.clsConnBuilder.enumLanguageID, ByVal langString As String) Handles cBuild.changeLanguage
        cApp.msgBoxComm("SYRINEX Change Language")
    End Sub

    Private Sub cBuild_errLine(ByVal e As ProjNetMain.clsFormRes.evErrLineArgs) Handles cBuild.errLine

    End Sub

    Private Sub cBuild_userLogin(ByVal userName As String, ByVal UserRights As ProjNetMain.clsConnBuilder.enumUserRights, ByVal language As ProjNetMain.clsConnBuilder.enumLanguageID, ByVal hideSystem As Integer) Handles cBuild.userLogin
        cApp.msgBoxComm("SYRINEX Change User:" + userName)
    End Sub
End Module
