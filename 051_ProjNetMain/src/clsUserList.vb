Imports ProjNetMain.clsConnBuilder

''' <summary>
''' The user list (System\UserList.xml): users with password, member rights, language, hide-system
''' and lock-resize flags, and one autostart record that logs a user in without the login form.
''' Holds the user now logged in and answers the rights checks of screens, menus and buttons.
''' </summary>
Friend Class clsUserList

    Private Const constUserFile As String = "\System\UserList.xml"
    Private Const tabUser As String = "Users"
    Private Const tabAutostart As String = "Autostart"
    ''' <summary>UserRights code of a control that is hidden (frmEditUserRights).</summary>
    Private Const rightsInvisible As Integer = 4096
    ''' <summary>UserRights bit that lets a guest (member 0) in (frmEditUserRights).</summary>
    Private Const rightsGuest As Integer = 16
    Private Const guestName As String = "Gast"

    Private ds As DataSet

    Public currentUser As String = ""
    Public currentMember As enumUserRights = enumUserRights.noRights
    Public currentLanguage As enumLanguageID = enumLanguageID.LG_Neutral
    Public currentHideSystem As Integer = 0
    Public currentLockResize As Integer = lockResize.none
    Public currendShiftNo As Integer = 0

    Public Sub New()
        Try
            ds = New DataSet("UserList")
            Dim f As String = appPath & constUserFile
            If IO.File.Exists(f) Then
                ds.ReadXml(f, XmlReadMode.ReadSchema)
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "UserList: " & appPath & constUserFile, True)
        End Try
        createTables()
    End Sub

    Private Sub createTables()
        If Not ds.Tables.Contains(tabUser) Then
            Dim t As New DataTable(tabUser)
            Dim c As DataColumn = t.Columns.Add("index", GetType(Integer))
            c.AutoIncrement = True
            c.AutoIncrementSeed = 1
            t.Columns.Add("UserName", GetType(String))
            t.Columns.Add("Password", GetType(String))
            t.Columns.Add("Member", GetType(String))
            t.Columns.Add("Language", GetType(Integer))
            t.Columns.Add("HideSystem", GetType(Integer))
            t.Columns.Add("LockResize", GetType(Integer))
            t.PrimaryKey = New DataColumn() {c}
            ds.Tables.Add(t)
        End If
        If Not ds.Tables.Contains(tabAutostart) Then
            Dim t As New DataTable(tabAutostart)
            t.Columns.Add("Name", GetType(String))
            t.Columns.Add("Member", GetType(String))
            t.Columns.Add("OnOff", GetType(Integer))
            t.Columns.Add("Language", GetType(Integer))
            t.Columns.Add("HideSystem", GetType(Integer))
            t.Columns.Add("LockResize", GetType(Integer))
            ds.Tables.Add(t)
        End If
    End Sub

    Public Function DataSource() As DataSet
        Return ds
    End Function

    Public Function DataMember() As String
        Return tabUser
    End Function

    Public Function Save() As Long
        Save = 1
        Try
            ds.WriteXml(appPath & constUserFile, XmlWriteMode.WriteSchema)
            Save = 0
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Save UserList", True)
        End Try
    End Function

    Public Sub close()
        Try
            ds.Clear()
        Catch ex As Exception

        End Try
    End Sub

    Private Function findUser(ByVal userName As String) As DataRow
        For Each r As DataRow In ds.Tables(tabUser).Rows
            If r.RowState <> DataRowState.Deleted AndAlso String.Compare(r.Item("UserName").ToString, userName, True) = 0 Then Return r
        Next
        Return Nothing
    End Function

    Public Function UserExist(ByVal userName As String) As Boolean
        Return findUser(userName) IsNot Nothing
    End Function

    ''' <summary>
    ''' Adds a user, or changes the user of that name. Kept on disk only after Save.
    ''' </summary>
    Public Sub addUser(ByVal userName As String, ByVal password As String, ByVal member As String, ByVal language As enumLanguageID, ByVal hideSystem As Integer, ByVal lockResize As Integer)
        Dim r As DataRow = findUser(userName)
        If r Is Nothing Then
            r = ds.Tables(tabUser).NewRow
            r.Item("UserName") = userName
            ds.Tables(tabUser).Rows.Add(r)
        End If
        r.Item("Password") = password
        r.Item("Member") = member
        r.Item("Language") = CInt(language)
        r.Item("HideSystem") = hideSystem
        r.Item("LockResize") = lockResize
    End Sub

    Public Sub fillCBOUserList(ByVal cbo As ComboBox)
        cbo.Items.Clear()
        For Each r As DataRow In ds.Tables(tabUser).Rows
            If r.RowState <> DataRowState.Deleted Then cbo.Items.Add(r.Item("UserName").ToString)
        Next
    End Sub

    ''' <summary>
    ''' The one autostart record; an empty one (switched off) is made when none exists.
    ''' </summary>
    Public Function getAutostartRecord() As DataRow
        Dim t As DataTable = ds.Tables(tabAutostart)
        If t.Rows.Count = 0 Then
            Dim r As DataRow = t.NewRow
            r.Item("Name") = ""
            r.Item("Member") = "0"
            r.Item("OnOff") = 0
            r.Item("Language") = CInt(enumLanguageID.LG_Neutral)
            r.Item("HideSystem") = 0
            r.Item("LockResize") = 0
            t.Rows.Add(r)
        End If
        Return t.Rows(0)
    End Function

    Private Shared Function toInt(ByVal o As Object) As Integer
        Dim i As Integer = 0
        If o Is Nothing OrElse IsDBNull(o) Then Return 0
        Integer.TryParse(o.ToString, i)
        Return i
    End Function

    Private Sub setCurrent(ByVal name As String, ByVal member As Object, ByVal language As Object, ByVal hideSystem As Object, ByVal lockResizeVal As Object)
        currentUser = name
        currentMember = CType(toInt(member), enumUserRights)
        currentLanguage = CType(toInt(language), enumLanguageID)
        currentHideSystem = toInt(hideSystem)
        currentLockResize = toInt(lockResizeVal)
        Try
            Dim lang As enumLanguageID = currentLanguage
            Dim langStr As String = getLangStr(lang)
            If langStr <> aktLanguageStr Then changeLanguage(langStr)
        Catch ex As Exception

        End Try
        Try
            cLog.msgBoxComm("Login: " & currentUser & " (" & getMemberStr() & ")", enumLogEntry.UserLog, EventLogEntryType.Information, 1, False, True)
        Catch ex As Exception

        End Try
        Try
            If cBuild IsNot Nothing Then cBuild.fireEventuserLogin()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Logs in the user of the autostart record when it is switched on (OnOff 1). False when it is
    ''' off, so the login form is needed.
    ''' </summary>
    Public Function autoLogin() As Boolean
        autoLogin = False
        Try
            Dim r As DataRow = getAutostartRecord()
            If toInt(r.Item("OnOff")) <> 1 Then Exit Function
            Dim name As String = r.Item("Name").ToString
            If name = "" Then Exit Function
            setCurrent(name, r.Item("Member"), r.Item("Language"), r.Item("HideSystem"), r.Item("LockResize"))
            autoLogin = True
        Catch ex As Exception
            cLog.msgBoxComm(ex, "autoLogin", True)
        End Try
    End Function

    ''' <summary>
    ''' Checks a name and password: True and the user logged in when both match. A wrong password or an
    ''' unknown name logs in the guest (no rights) and is reported.
    ''' </summary>
    Public Function login(ByVal userName As String, ByVal password As String) As Boolean
        Dim r As DataRow = findUser(userName)
        If r IsNot Nothing AndAlso r.Item("Password").ToString = password Then
            setCurrent(r.Item("UserName").ToString, r.Item("Member"), r.Item("Language"), r.Item("HideSystem"), r.Item("LockResize"))
            Return True
        End If
        Try
            Dim msg As String = msgLoginErrPsw
            If msg = "" Then msg = "Passwort falsch! Sie sind jetzt als Gast angemeldet!"
            cLog.msgBoxComm(msg, enumLogEntry.UserLog, EventLogEntryType.Warning, 1, True, True)
        Catch ex As Exception

        End Try
        setCurrent(guestName, 0, currentLanguage, 0, currentLockResize)
        Return False
    End Function

    ''' <summary>
    ''' Shows the login form. True once a user or the guest is logged in; False when it was cancelled.
    ''' </summary>
    Public Function login() As Boolean
        Dim done As Boolean = False
        Try
            Using f As New frmLogin
                fillCBOUserList(f.cboUser)
                f.cboUser.Text = currentUser
                If f.ShowDialog() = DialogResult.OK Then
                    Me.login(f.cboUser.Text, f.txtPassword.Text)
                    done = True
                End If
            End Using
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Login", True)
        End Try
        Return done
    End Function

    Public Sub saveAktLanguage(ByVal language As Integer)
        currentLanguage = CType(language, enumLanguageID)
        Dim r As DataRow = findUser(currentUser)
        If r IsNot Nothing Then
            r.Item("Language") = language
            Save()
        End If
    End Sub

    Public Function isAdmin() As Boolean
        Return (currentMember And enumUserRights.Supervisor) <> 0
    End Function

    ''' <summary>
    ''' The programmer has the editor and the parameter rights together.
    ''' </summary>
    Public ReadOnly Property currentProgrammer As Boolean
        Get
            Return (currentMember And (enumUserRights.Supervisor Or enumUserRights.Service)) = (enumUserRights.Supervisor Or enumUserRights.Service)
        End Get
    End Property

    ''' <summary>
    ''' The rights of the current user as text, e.g. "Supervisor, Service"; "Gast" without rights.
    ''' </summary>
    Public Function getMemberStr() As String
        Dim s As String = ""
        For Each v As enumUserRights In [Enum].GetValues(GetType(enumUserRights))
            If v <> enumUserRights.noRights AndAlso (currentMember And v) = v Then
                If s <> "" Then s &= ", "
                s &= v.ToString
            End If
        Next
        If s = "" Then s = guestName
        Return s
    End Function

    ''' <summary>
    ''' UserRights text of a control as frmEditUserRights writes it: empty means no restriction,
    ''' "0" locked for everyone, "4096" hidden, else the bits of the groups let in (16 the guest),
    ''' optionally followed by "#1".
    ''' </summary>
    Private Function memberHasRights(ByVal rights As String) As Boolean
        If rights Is Nothing Then Return True
        Dim p As Integer = rights.IndexOf("#"c)
        If p >= 0 Then rights = rights.Substring(0, p)
        rights = rights.Trim
        If rights = "" Then Return True
        Dim iRight As Integer
        If Not Integer.TryParse(rights, iRight) Then Return True
        If iRight = 0 Or iRight = rightsInvisible Then Return False
        If currentMember = enumUserRights.noRights Then Return (iRight And rightsGuest) <> 0
        Return (iRight And CInt(currentMember)) <> 0
    End Function

    Public Function getEnabledAccess(ByVal rights As String) As Boolean
        Return memberHasRights(rights)
    End Function

    Public Function getEnabledAccess(ByVal rights As String, ByVal text As String) As Boolean
        Return memberHasRights(rights)
    End Function

    Public Function getEnabledAccess(ByVal rights As String, ByVal text As String, ByVal image As Image) As Boolean
        Return memberHasRights(rights)
    End Function

    ''' <summary>
    ''' Visible rights: "0" (not used for visibility) shows, everything else as getEnabledAccess.
    ''' </summary>
    Public Function getVisibleAccess(ByVal rights As String) As Boolean
        If rights IsNot Nothing AndAlso rights.Trim = "0" Then Return True
        Return memberHasRights(rights)
    End Function

    ''' <summary>
    ''' A control is hidden only by the invisible code; other rights lock it but leave it shown.
    ''' </summary>
    Public Function getCtrlVisibleAccess(ByVal rights As String, ByVal text As String) As Boolean
        If rights Is Nothing Then Return True
        Dim p As Integer = rights.IndexOf("#"c)
        If p >= 0 Then rights = rights.Substring(0, p)
        Return rights.Trim <> CStr(rightsInvisible)
    End Function

    ''' <summary>
    ''' Result for evUserFktArgs.userRightsResult: True (-1) when the user may use the function.
    ''' </summary>
    Public Function getUserRightsAccess(ByVal rights As String) As Integer
        Return CInt(memberHasRights(rights))
    End Function

    ''' <summary>
    ''' Tells the controller who works on the machine: user, rights, language and shift.
    ''' </summary>
    Public Sub writeHMIInfo()
        Try
            If cAds Is Nothing Then Exit Sub
            cAds.WriteToPLC(".GlobalHMIUser", currentUser, True)
            cAds.WriteToPLC(".GlobalHMIMember", CInt(currentMember), True)
            cAds.WriteToPLC(".GlobalHMILanguage", CInt(currentLanguage), True)
            cAds.WriteToPLC(".GlobalHMIShiftNo", currendShiftNo, True)
        Catch ex As Exception

        End Try
    End Sub

End Class
