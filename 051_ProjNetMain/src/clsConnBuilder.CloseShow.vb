Option Strict Off
Option Explicit On

Imports System.Threading
Imports ProjNetMain.clsFormRes
Imports System.Windows.Forms

Partial Public Class clsConnBuilder

    ''' <summary>
    ''' Every step of the shutdown sits in its own Try, so a failing object never stops the later
    ''' steps. The order matters: forms close before the ADS objects, then resources, users and
    ''' finally the log.
    ''' </summary>
    Public Sub close()

        Try
            ' Saving resources and raising the application end run only while isClosing is False.
            ' The release steps below run on every call.
            If Not isClosing Then

                Try
                    ' Resources are saved here, well before res itself is closed further down.
                    res.saveResourceDB(True)
                Catch ex As Exception

                End Try

                Try
                    raiseApplicationEnd()
                Catch ez As Exception

                End Try
            End If
        Catch ey As Exception

        End Try

        Try
            If Not (cXMLDataSvr Is Nothing) Then
                cXMLDataSvr = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not (cConnData Is Nothing) Then
                ' This data connection is closed before the collections below are cleared.
                cConnData.close()
                cConnData = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            colData.Clear()
            colHand.Clear()
            colWatch.Clear()
            colWindowID.Clear()
        Catch ex As Exception

        End Try

        Try
            If Not (cConstr Is Nothing) Then
                cConstr.close()
                cConstr = Nothing
            End If
        Catch ex As Exception

        End Try


        Try
            If Not (colObj Is Nothing) Then
                ' With Option Strict Off, close is bound at run time. An entry without a close
                ' method throws, is skipped, and the loop goes on with the next entry.
                For Each f As Object In colObj
                    Try
                        f.close()
                    Catch ed As Exception

                    End Try
                    f = Nothing
                Next
                colObj.Clear()
            End If
        Catch ex As Exception

        End Try

        Try
            ' The taskbar is shown again before the forms close, so it is not left hidden after
            ' the panel ends.
            TaskBarVisible(True)
        Catch ex As Exception

        End Try

        Try
            ' aktFinalyse runs while the handlers, error list and ADS objects still exist. fMain
            ' itself is only closed further down.
            If Not (fMain Is Nothing) Then fMain.aktFinalyse()
        Catch ex As Exception

        End Try

        Try
            If Not (fRefresh Is Nothing) Then
                fRefresh.Dispose()
                fRefresh = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not (cHand Is Nothing) Then
                cHand.close()
                cHand = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not (cErrorList Is Nothing) Then
                cErrorList.close()
                cErrorList = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
        Catch ex As Exception

        End Try

        Try
            If Not (fAchshand Is Nothing) Then
                fAchshand.Close()
                fAchshand = Nothing
            End If
        Catch ex As Exception

        End Try


        Try
            If Not (fNCIKanal Is Nothing) Then
                fNCIKanal.Close()
                fNCIKanal = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not (fWatchTree Is Nothing) Then
                fWatchTree.Close()
                fWatchTree = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not (fAnlagenstatus Is Nothing) Then
                ' endIt is called before Close on each tracking and status form.
                fAnlagenstatus.endIt()
                fAnlagenstatus.Close()
                fAnlagenstatus = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not (fVerfolgungTeil Is Nothing) Then
                fVerfolgungTeil.endIt()
                fVerfolgungTeil.Close()
                fVerfolgungTeil = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not (fVerfolgung Is Nothing) Then
                fVerfolgung.endIt()
                fVerfolgung.Close()
                fVerfolgung = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not (fMain Is Nothing) Then
                fMain.Close()
                fMain = Nothing
            End If
        Catch ex As Exception

        End Try


        Try
            If Not (fNotify Is Nothing) Then
                fNotify.Close()
                fNotify = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            ' The ADS form and error objects are closed before the ADS connection cAds.
            If Not (cAdsForm Is Nothing) Then
                cAdsForm.close()
                cAdsForm = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not (cAdsError Is Nothing) Then
                cAdsError.close()
                cAdsError = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not (cAds Is Nothing) Then
                cAds.close()
                cAds = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not (res Is Nothing) Then
                ' res closes after all forms, so they can still use it while closing.
                res.close()
                res = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If Not (cUser Is Nothing) Then
                cUser.close()
                cUser = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            ' cLog is released last, after every other object.
            If Not (cLog Is Nothing) Then
                cLog.close()
                cLog = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            cBuild = Nothing
        Catch ex As Exception

        End Try

        Try
            ' isEnde is set only after all release steps have been tried.
            isEnde = True
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Switches the debug mode on or off. If true then all errors will be written to the event viewer. Thereby it makes absolute sense to switch on auto save and auto refresh in order to read the configuration.
    ''' </summary>
    Public Property debug() As Boolean
        Get
            Return flagDebug
        End Get
        Set(ByVal Value As Boolean)
            flagDebug = Value
        End Set
    End Property

    ''' <summary>
    ''' get- or sets the path to the directory that contains the company logo, respectively.
    ''' </summary>
    ''' <value>Property is String</value>
    Public Property logoPicturePath() As String
        Get
            Return projLogoPicPath
        End Get
        Set(ByVal Value As String)
            projLogoPicPath = Value
        End Set
    End Property
    Public Property setOfficeVers() As Boolean
        Get
            Return office
        End Get
        Set(ByVal Value As Boolean)
            office = Value
        End Set
    End Property

    Public ReadOnly Property LockResize() As Integer
        Get
            Try
                ' Falls back to 0 when cUser is Nothing or its read throws.
                LockResize = cUser.currentLockResize
            Catch ex As Exception
                LockResize = 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' 0 = OFF,1 = ON
    ''' </summary>
    Public ReadOnly Property prodDatOnOff() As Integer
        Get
            Try
                prodDatOnOff = flagProdDatOnOff
            Catch ex As Exception
                prodDatOnOff = 0
            End Try
        End Get
    End Property


    ''' <summary>
    ''' 0 = OFF,1 = ON
    ''' </summary>
    Public ReadOnly Property profDatOnOff() As Integer
        Get
            Try
                profDatOnOff = flagProfilOnOff
            Catch ex As Exception
                profDatOnOff = 0
            End Try
        End Get
    End Property


    ''' <summary>
    ''' returns the data table of the registered data source with the given key
    ''' </summary>
    Protected Friend Property sourceData(ByVal key As String) As System.Data.DataTable
        Get
            ' Returns Nothing when the key is not in colData or the table is missing. The setter
            ' does nothing.
            Dim data As System.Data.DataTable = Nothing

            Try
                Dim src As clsConn = colData.Item(key)
                data = src.DbDataSet.Tables(src.DBtable)
            Catch ex As Exception

            End Try

            Return data
        End Get
        Set(ByVal value As System.Data.DataTable)


        End Set
    End Property


    Protected Friend Sub fireErrLineEvent(ByVal e As clsFormRes.evErrLineArgs)
        Try
            ' Exceptions thrown by event handlers are swallowed here and never reach the caller.
            RaiseEvent errLine(e)
        Catch ex As Exception

        End Try
    End Sub

    'fkt button
    Protected Friend Sub fireFktButtonEvent(ByRef e As clsFormRes.evUserFktArgs)
        Try
            RaiseEvent evUserFkt(e)
        Catch ex As Exception

        End Try
    End Sub

    'user login
    Protected Friend Sub fireEventuserLogin()
        Try
            ' Resources are saved before the login event. A failed save does not stop the event.
            res.saveResourceDB(True)
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                If res(f) IsNot Nothing Then res(f).reload()
            Next
        Catch ex As Exception

        End Try
        Try
            ' The handlers receive the user, member, language and hide-system values read from
            ' cUser at this moment.
            RaiseEvent userLogin(cUser.currentUser, cUser.currentMember, cUser.currentLanguage, cUser.currentHideSystem)
        Catch ex As Exception

        End Try
    End Sub

    'user language
    Protected Friend Sub fireChangeLanguage(ByVal langId As enumLanguageID, ByVal langString As String)
        Try
            ' Resources are saved before the language changes. A failed save does not stop the
            ' event.
            res.saveResourceDB(True)
        Catch ex As Exception

        End Try

        Try
            RaiseEvent changeLanguage(langId, langString)
        Catch ex As Exception

        End Try

        Try
            ' After the switch, the cached wrong-password text is read again in the new language.
            ' resName is left set to "System" afterwards.
            res.resName = "System"
            msgLoginErrPsw = res.resStr("Passwort falsch! Sie sind jetzt als Gast angemeldet!")
        Catch ex As Exception

        End Try

    End Sub


    'user style
    Protected Friend Sub fireChangeStyle(ByVal styleID As Integer)

        Try
            ' Exceptions from style handlers are swallowed.
            RaiseEvent changeStyle(styleID)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Show, log user messages in the event viewer according to the user defined priority.
    ''' </summary>
    ''' <remarks>priority has to be passed as an integer value:
    ''' [1] the application itself initiates the message log
    ''' [2] the user initiates the message log</remarks>
    Public Overridable Sub msgBoxComm(ByVal userMsgText As String, ByVal logType As enumLogEntry, ByVal entryType As EventLogEntryType, ByVal priority As Integer, Optional ByVal showMsgBox As Boolean = False)
        Try
            ' Every overload passes True as the last argument to cLog. When cLog is Nothing, the
            ' message is dropped without notice.
            cLog.msgBoxComm(userMsgText, logType, entryType, priority, showMsgBox, True)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Show, log user messages in the event viewer according to the user defined priority.
    ''' </summary>
    Public Overridable Sub msgBoxComm(ByVal userMsgText As String, ByVal logType As enumLogEntry, ByVal entryType As EventLogEntryType, Optional ByVal showMsgBox As Boolean = False)
        Try
            ' Priority is fixed at 1 here. showMsgBox defaults to False, so no box appears unless
            ' asked for.
            cLog.msgBoxComm(userMsgText, logType, entryType, 1, showMsgBox, True)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Show, log user messages in the event viewer according to the user defined priority.
    ''' </summary>
    Public Overridable Sub msgBoxComm(ByVal area As String, ByVal userMsgText As String, ByVal logType As enumLogEntry, ByVal entryType As EventLogEntryType, Optional ByVal showMsgBox As Boolean = False)
        Try
            cLog.msgBoxComm(Nothing, area, userMsgText, logType, entryType, 1, showMsgBox, True)
        Catch ex As Exception
        End Try
    End Sub

    Public Overridable Sub msgBoxComm(ByVal userMsgText As String, ByVal showMsgBox As Boolean)
        Try
            ' Logged as Information in the application log. Whether a box is shown depends on the
            ' caller's flag.
            cLog.msgBoxComm(userMsgText, enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, showMsgBox, True)
        Catch ex As Exception

        End Try
    End Sub

    Public Overridable Sub msgBoxComm(ByVal userMsgText As String)
        Try
            ' Unlike the enum overloads, this one always shows a box.
            cLog.msgBoxComm(userMsgText, enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, True, True)
        Catch ex As Exception

        End Try
    End Sub

    Public Overridable Sub msgBoxComm(ByVal area As String, ByVal userMsgText As String)
        Try
            ' The exception argument is passed as Nothing. The area is passed through, and a box
            ' is always shown.
            cLog.msgBoxComm(Nothing, area, userMsgText, enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, True, True)
        Catch ex As Exception

        End Try
    End Sub

    Public Overridable Sub msgBoxComm(ByVal userMsgText As String, ByRef fktTasten As clsMsgBoxFunc)
        Try
            cLog.msgBoxComm(userMsgText, fktTasten, True)
        Catch ex As Exception

        End Try
    End Sub

    Public Overridable Sub msgBoxComm(ByVal e As Exception)
        Try
            ' An empty user text is passed along with the exception.
            cLog.msgBoxComm(e, "", True)
        Catch ex As Exception

        End Try
    End Sub

    Public Overridable Sub msgBoxComm(ByVal e As Exception, ByVal userMsgText As String)
        Try
            cLog.msgBoxComm(e, userMsgText, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Overridable Sub msgBoxComm(ByVal e As Exception, ByVal area As String, ByVal userMsgText As String)
        Try
            cLog.msgBoxComm(e, area, userMsgText, True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the favourites for the general user settings (i. e. set language default, members settings like setting all watches and setting all buttons, set audio default).
    ''' </summary>
    Public Sub showFavorites()
        Try
            Dim settigs As New clsFavoriteSettings
            settigs.ShowFavoriteSettings()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the log file form.
    ''' </summary>
    Public Sub showLogdatei()
        Try
            Using frmLog As New frmLogdatei
                frmLog.ShowDialog()
            End Using
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the user list in order to administrate user logins, rights, default languages and passwords.
    ''' </summary>
    Public Sub showUserList()
        Try
            ' Access needs bit 0 or bit 1 of currentMember. For example, 2 And 3 = 2 opens the
            ' list, but 4 And 3 = 0 shows the locked message.
            If (cUser.currentMember And 3) > 0 Then
                Dim frmUser As New frmUserList
                frmUser.ShowDialog()
            Else
                ' resName must be set before resStr, because the text is looked up in the "System"
                ' resources.
                res.resName = "System"
                cLog.msgBoxComm(res.resStr("Funktion is locked (No Rights) !"))
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows the language form in order to switch to different languages available during run time.
    ''' </summary>
    Public Sub showLanguage()
        Try
            Dim frmLanguage As New frmLanguage
            frmLanguage.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows the log in form.
    ''' </summary>
    Public Sub showLogin()
        Try
            cUser.login()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows the about form.
    ''' </summary>
    Public Sub showAbout()
        Try
            Dim frmAbout As New frmAbout
            frmAbout.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub showStartUp()
        Try
            ' Returns without a message when cStartUp is Nothing.
            If cStartUp Is Nothing Then Exit Sub
            Dim frmSet As New frmStartup
            frmSet.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows current machine related error list as an informative report. When calling it for the first time it will load the error lists automatically into the cache.
    ''' </summary>
    Public Sub showPlcErrList()
        Try
            ' addRegion runs only while fErrList is Nothing, so the lists load only on the first
            ' call.
            If fErrList Is Nothing Then addRegion(enumRegion.SPSFehler)
            showFrm(fErrList, "")
        Catch ex As Exception

        End Try
    End Sub

    Public Sub editPlcComm()
        Try
            ' The form is created once and then reused on later calls.
            If fPlcComm Is Nothing Then fPlcComm = New frmEditPLCComm
            fPlcComm.edit()
            resizeFrm(fPlcComm)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the plant status form.
    ''' </summary>
    Public Sub showAnlagenstatus()
        Try
            ' The status form is registered on first use only. showAnlagenstatus(-1) runs on every
            ' call, before the form is shown.
            If fAnlagenstatus Is Nothing Then addRegion(enumRegion.Anlagenstatus)
            fAnlagenstatus.showAnlagenstatus(-1)
            showFrm(fAnlagenstatus, "")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the manual axis form.
    ''' </summary>
    Public Sub showAchshand()
        Try
            If fAchshand Is Nothing Then addRegion(enumRegion.AchsHand)
            showFrm(fAchshand, "")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' NCI-Kanal wird in dezentralen Systemen angezeigt
    ''' </summary>
    Public Sub showNCIKanal()
        Try
            If fNCIKanal Is Nothing Then addRegion(enumRegion.NCIKanal)
            showFrm(fNCIKanal, "")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the PLC manual tree form.
    ''' </summary>
    Public Sub showHandTree()
        Try
            ' fPlcMan is passed as it is; no addRegion is done here.
            showFrm(fPlcMan, "")
        Catch ex As Exception

        End Try
    End Sub


    Public Sub showHand()
        Try
            ' If fMain is Nothing, the exception is swallowed and nothing is shown.
            fMain.showHand()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows the parts tracking form according to the specific part track. Be sure to define the part track properly in order to get access to the job data of the according device. Use this list to get an overview of order and job numbers and times of the multi device tasks.
    ''' </summary>
    ''' <param name="buffer">number of the part track buffer (1 to 6)</param>
    Public Sub showTeileverfolgung(ByVal buffer As Integer)
        ' This addRegion sits outside the Try, so its exceptions reach the caller. It runs even
        ' when the buffer is out of range.
        If fVerfolgung Is Nothing Then addRegion(enumRegion.Teileverfolgung)
        Try
            ' Only 1 to 6 are mapped to a name. A value such as 0 or 7 shows no form.
            Select Case buffer
                Case 1
                    showFrm(fVerfolgung, "Buffer1")
                Case 2
                    showFrm(fVerfolgung, "Buffer2")
                Case 3
                    showFrm(fVerfolgung, "Buffer3")
                Case 4
                    showFrm(fVerfolgung, "Buffer4")
                Case 5
                    showFrm(fVerfolgung, "Buffer5")
                Case 6
                    showFrm(fVerfolgung, "Buffer6")
            End Select
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows the parts tracking form according to the specific part track. Be sure to define the part track properly in order to get access to the job data of the according device. Use this list to get an overview of order and job numbers and times of the multi device tasks.
    ''' </summary>
    ''' <param name="buffer">name of the part track buffer</param>
    Public Sub showTeileverfolgung(ByVal buffer As String)
        ' addRegion sits outside the Try here too. The buffer name is passed on without any check.
        If fVerfolgung Is Nothing Then addRegion(enumRegion.Teileverfolgung)
        Try
            showFrm(fVerfolgung, buffer)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the watch list form.
    ''' </summary>
    Public Function showWatchList(Optional ByVal list As String = "") As Long
        ' Always returns 1, even when registering or showing the form fails.
        Dim ret As Long = 1

        Try
            ' Registration and showing sit in separate Try blocks, so showFrm is still tried when
            ' addRegion fails.
            If fWatchTree Is Nothing Then addRegion(enumRegion.Watch)
        Catch ex As Exception

        End Try

        Try
            showFrm(fWatchTree, "")
        Catch ex As Exception

        End Try

        Return ret
    End Function


    ''' <summary>
    ''' Shows general machine information like picture, tasks, general information, etc.
    ''' </summary>
    Public Sub showMachine()
        Try
            show()
        Catch ex As Exception

        End Try
    End Sub


End Class
