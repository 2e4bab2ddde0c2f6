' Positions and sizes application forms across the screens, and exposes the user, licence,
' resource-text and splash services of the class to callers. centerToBaseForm centres one form
' over another; setDisplayArea fits a form onto the screen of the root form and is reached from
' setRootForm. The rootForm, screenNr, res/resName, cUser and fMain state is shared by most
' methods. rescanAllRegion rebuilds all connection data in a fixed order and calls show again at
' the end, so show must keep working when it is called more than once. Nearly every step swallows
' its own exceptions, so failures end in default return values rather than errors.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Linq
Imports System.Windows.Forms

Imports ADODB

Imports ProjTpyParser.clsTpyParser
Imports projTpyParser.clsTpyParser.colSymbole

Imports DAO

Partial Public Class clsConnBuilder


    ''' <summary>
    ''' Centres pF over base, then pushes it back inside the working area of the screen that holds
    ''' base's horizontal centre. If no screen matches, rect keeps the area of the last screen
    ''' checked. Example: base.Left=100, base.Width=800 and pF.Width=300 give pF.Left = 100 +
    ''' (800-300)/2 = 350.
    ''' </summary>
    Public Sub centerToBaseForm(ByRef base As Form, ByRef pF As Form)
        Dim rect As Rectangle
        Try
            ' The Short loop bound comes from Screen.AllScreens, which is zero-based, so the
            ' screen count minus one is the last index.
            Dim maxScreenNr As Short = Screen.AllScreens.Count - 1
            For i As Short = 0 To maxScreenNr
                rect = Screen.AllScreens(i).WorkingArea
                If InBetween(base.Left + base.Width / 2, rect.Left, rect.Left + rect.Width) Then
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        ' When pF is at least as large as base, it is aligned to base's left or top edge rather
        ' than centred. A zero width or height on base leaves that axis alone.
        Try
            If base.Width > 0 Then
                If base.Width > pF.Width Then
                    ' With Option Strict Off, the Double result of / is rounded back to the
                    ' Integer Left.
                    pF.Left = base.Left + (base.Width - pF.Width) / 2
                Else
                    pF.Left = base.Left
                End If
            End If
            If base.Height > 0 Then
                If base.Height > pF.Height Then
                    pF.Top = base.Top + (base.Height - pF.Height) / 2
                Else
                    pF.Top = base.Top
                End If
            End If
            ' Only the bottom and right edges are clamped into rect; a form that starts above or
            ' left of the screen is not moved. If the first loop threw, rect is the empty default
            ' Rectangle.
            If pF.Top + pF.Height > rect.Top + rect.Height Then
                pF.Top = rect.Top + rect.Height - pF.Height
            End If
            If pF.Left + pF.Width > rect.Left + rect.Width Then
                pF.Left = rect.Left + rect.Width - pF.Width
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Decides the target screen and the maximized state, then moves and resizes pF so that it lies
    ''' within that screen's working area. If referenzForm is given, pF simply takes over its bounds
    ''' instead. The final window state depends on whether the user is a programmer.
    ''' </summary>
    Private Sub setDisplayArea(ByRef pF As Form, Optional ByVal referenzForm As Form = Nothing)
        '*****************************************************************************************
        ' Description: Wenn die rootform der Anwendung gesetzt ist, so wird ein
        '              Referenz-Bildschirm als Display-Grundlage verwendet (mit der RootForm)
        ' Date:        15.08.13
        '*****************************************************************************************
        Dim mainFrmMaximized As Boolean = False
        Try

        Catch ex As Exception

        End Try
        '-----------------------------Root and Maxi

        Try
            ' The per-form entry returned by res(pF) can supply the maximized flag; any exception
            ' during the lookup leaves the flag False.
            If mainFrmMaximized = False Then
                Dim resForm As clsFormRes = Nothing
                resForm = res(pF)
                If resForm IsNot Nothing Then
                    mainFrmMaximized = resForm.frmMaximized
                    resForm = Nothing
                End If
            End If

        Catch ex As Exception

        End Try

        ' scn stays 0 unless screenNr is positive, and a zero scn skips all repositioning. When a
        ' different root form exists, scn becomes that form's screen number from
        ' getScreenNrFromForm.
        Try
            Dim scn As Integer = 0
            If pF Is Nothing Then Exit Sub
            If screenNr > 0 Then
                scn = screenNr
                ' rootForm ist Bezugsform, erster Start auch
                If rootForm IsNot Nothing Then
                    If rootForm IsNot pF Then
                        scn = getScreenNrFromForm(rootForm)
                        If scn = screenNr Then
                            scn = screenNr
                        Else
                            scn = scn
                            ' nur mit rescan korrigierbar
                        End If
                    Else
                        ' Grenzen für rootform werden beachtet
                        If modConnBuilder.mainFrmMaximized Then
                            mainFrmMaximized = True
                        End If
                    End If
                End If
            Else
                ' rootForm ist Bezugsform, erster Start auch
                If rootForm IsNot Nothing Then
                    If rootForm Is pF Then
                        If modConnBuilder.mainFrmMaximized Then
                            mainFrmMaximized = True
                        End If
                    End If
                End If
            End If
            ' A reference form overrides the screen logic: pF is restored to Normal and copies its
            ' bounds, or setMaxOverBaseForm is used when the maximized flag is set. The method
            ' then returns without reaching the window-state step.
            If referenzForm IsNot Nothing Then
                If mainFrmMaximized = False Then
                    If pF.WindowState <> FormWindowState.Normal Then
                        pF.WindowState = FormWindowState.Normal
                    End If
                    pF.Width = referenzForm.Width
                    pF.Left = referenzForm.Left
                    pF.Top = referenzForm.Top
                    pF.Height = referenzForm.Height
                Else
                    setMaxOverBaseForm(referenzForm, pF)
                End If
                Exit Sub
            End If

            If scn > 0 Then
                Dim flagDoChange As Boolean
                Dim r As Rectangle
                Dim wDummy As Integer
Doit:
                flagDoChange = False
                wDummy = 0
                ' validPixel is the tolerance for snapping. Differences up to 10 px, or up to 30
                ' px for maximized forms, are ignored so that small frame offsets do not cause
                ' moves or resizes.
                Dim validPixel As Integer = 10
                If pF.WindowState = FormWindowState.Maximized Or mainFrmMaximized = True Then
                    validPixel = 30
                End If
                ' scn is one-based, so a screen number higher than the screen count skips straight
                ' to the window-state step.
                If Screen.AllScreens.Count < scn Then GoTo DoState
                r = Screen.AllScreens(scn - 1).WorkingArea
                ' A change is needed when either the left or the right edge of pF lies outside the
                ' screen's horizontal span.
                flagDoChange = InBetween(pF.Left, r.Left, r.Left + r.Width) = False
                flagDoChange = flagDoChange Or InBetween(pF.Left + pF.Width, r.Left, r.Left + r.Width) = False
                If flagDoChange Then
                    ' The candidate treats pF.Left as an offset within the target screen. Example:
                    ' r.Left=1920, r.Width=1920, pF.Left=100, pF.Width=800 give wDummy=2020 and a
                    ' right edge of 2820, both inside, so pF.Left becomes 2020.
                    wDummy = pF.Left + r.Left
                    If InBetween(wDummy, r.Left, r.Left + r.Width) = False Then
                        If r.Width > pF.Width Then
                            wDummy = r.Left + (r.Width - pF.Width) / 2
                        Else
                            ' If the form is wider than the screen, it is snapped to the screen's
                            ' left edge and width, and wDummy=0 marks that no further move is
                            ' applied. Example: pF.Width=2000 with r.Width=1920 gives Left=1920
                            ' and Width=1920.
                            wDummy = 0
                            If Math.Abs(pF.Left - r.Left) > validPixel Then
                                pF.Left = r.Left
                            End If
                            If Math.Abs(pF.Width - r.Width) > validPixel Then
                                pF.Width = r.Width
                            End If
                        End If
                    End If
                    ' The right edge is checked separately, because a candidate whose left edge
                    ' fits can still overflow on the right; it is then centred or snapped in the
                    ' same way.
                    If InBetween(wDummy + pF.Width, r.Left, r.Left + r.Width) = False Then
                        If r.Width > pF.Width Then
                            wDummy = r.Left + (r.Width - pF.Width) / 2
                        Else
                            wDummy = 0
                            If Math.Abs(pF.Left - r.Left) > validPixel Then
                                pF.Left = r.Left
                            End If
                            If Math.Abs(pF.Width - r.Width) > validPixel Then
                                pF.Width = r.Width
                            End If
                        End If
                    End If
                    ' Zero serves as the no-move marker, so a computed target of exactly 0 is also
                    ' not applied.
                    If wDummy <> 0 Then
                        If pF.WindowState = FormWindowState.Maximized Then
                            If Math.Abs(pF.Left - wDummy) > validPixel Then
                                pF.WindowState = FormWindowState.Normal
                                ' A maximized form that would have to move by more than the
                                ' tolerance is restored to Normal, and the whole horizontal and
                                ' vertical pass restarts. After that the state is Normal, so this
                                ' restart happens at most once.
                                GoTo Doit
                            End If
                        End If
                        pF.Left = wDummy
                    End If
                End If

                ' The vertical pass repeats the horizontal rules using Top and Height.
                flagDoChange = InBetween(pF.Top, r.Top, r.Top + r.Height) = False
                flagDoChange = flagDoChange Or InBetween(pF.Top + pF.Height, r.Top, r.Top + r.Height) = False
                If flagDoChange Then
                    wDummy = pF.Top + r.Top
                    If InBetween(wDummy, r.Top, r.Top + r.Height) = False Then
                        If r.Height > pF.Height Then
                            wDummy = r.Top + (r.Height - pF.Height) / 2
                        Else
                            wDummy = 0
                            If Math.Abs(pF.Top - r.Top) > validPixel Then
                                pF.Top = r.Top
                            End If
                            If Math.Abs(pF.Height - r.Height) > validPixel Then
                                pF.Height = r.Height
                            End If
                        End If
                    End If
                    If InBetween(wDummy + pF.Height, r.Top, r.Top + r.Height) = False Then
                        If r.Height > pF.Height Then
                            wDummy = r.Top + (r.Height - pF.Height) / 2
                        Else
                            wDummy = 0
                            If Math.Abs(pF.Top - r.Top) > validPixel Then
                                pF.Top = r.Top
                            End If
                            If Math.Abs(pF.Height - r.Height) > validPixel Then
                                pF.Height = r.Height
                            End If
                        End If
                    End If
                    ' The same restart rule applies vertically; a restart here also repeats the
                    ' horizontal pass.
                    If wDummy <> 0 Then
                        If pF.WindowState = FormWindowState.Maximized Then
                            If Math.Abs(pF.Top - wDummy) > validPixel Then
                                pF.WindowState = FormWindowState.Normal
                                GoTo Doit
                            End If
                        End If
                        pF.Top = wDummy
                    End If
                End If
            End If

' Reached from the end of repositioning or directly when the screen number exceeds the screen
' count.
DoState:
            ' For programmers a minimized form is only restored and the maximized flag is ignored.
            ' Other users get a maximized form whenever the flag is set.
            If cUser.currentProgrammer Then
                If pF.WindowState = FormWindowState.Minimized Then
                    pF.WindowState = FormWindowState.Normal
                End If
            Else
                ' Maximaler Größe oder Größe dem user überlassen?
                If mainFrmMaximized Then
                    pF.WindowState = FormWindowState.Maximized
                Else
                    If pF.WindowState = FormWindowState.Minimized Then
                        pF.WindowState = FormWindowState.Normal
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores frm as rootForm before anything else, so that setDisplayArea then sees rootForm Is pF
    ''' and applies the global maximized flag. Without a cUser only the assignment happens.
    ''' </summary>
    Public Sub setRootForm(ByVal frm As Form)
        Try
            rootForm = frm
            If cUser IsNot Nothing Then
                ' A positive currentHideSystem passes False to setRootFormProp; zero or a negative
                ' value passes True. Only programmers get the display-area adjustment.
                If cUser.currentHideSystem > 0 Then
                    setRootFormProp(False)
                Else
                    setRootFormProp(True)
                End If
                ' Programmer darf alles
                If cUser.currentProgrammer Then
                    Dim prodName As String = Application.ProductName
                    ' set display area if rootform defined
                    setDisplayArea(frm)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub


    Public Sub setResourceName(ByVal resourceName As String)

        ' ##################################################
        ' *****Description:Setzen des Ressourcen namen *****
        ' ##################################################

        Try

            ' An empty name is ignored, so the previously set resName stays in effect.
            If Not resourceName = "" Then
                resName = resourceName
            End If

        Catch ex As Exception


        End Try

    End Sub


    Public Function regCodeAppl() As Boolean

        Try
            ' Any exception, such as a missing cReg, is reported as not registered.
            regCodeAppl = cReg.isRegistrated

        Catch ex As Exception
            regCodeAppl = False

        End Try

    End Function

    ''' <summary>
    ''' Returns four user values through ByRef parameters. If reading cUser fails partway, the
    ''' values already assigned keep their new content and the rest keep the caller's values.
    ''' </summary>
    Public Sub getUser(ByRef userName As String, ByRef UserRights As enumUserRights, _
                            ByRef language As enumLanguageID, ByRef hideSystem As Integer)
        ' ##################################################################
        ' *****Description: Holen der Userdaten von einem scn (Programmierer)
        ' ##################################################################

        Try

            userName = cUser.currentUser
            UserRights = cUser.currentMember
            language = cUser.currentLanguage
            hideSystem = cUser.currentHideSystem

        Catch ex As Exception

        End Try
    End Sub

    Public Function getUserMemberString() As String

        ' #################################################
        ' ***** Description: Holen der member strings   *****
        ' ***** Date:        09.06.2009
        ' #################################################

        getUserMemberString = ""
        Try

            ' Falls back to the empty string set above when cUser is missing or the call throws.
            getUserMemberString = cUser.getMemberStr

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Rebinds and shows fMain. Without a root form it is maximized, brought to the front and given
    ''' a parent through setParent; with a root form it is sized by resizeFrm.
    ''' </summary>
    Public Sub show()


        ' ############################################################################################
        ' *****Description:  Ausführung des MDI-frmes
        ' * "fMain" VBFrmMain
        ' * rootForm - Frm  (wird von mir verwaltet  
        ' *****Date: 2012
        ' ############################################################################################

        Try
            'NewStart - > enable alle buttons
            fMain.NewStart = True
            ' NewStart is True only for the duration of rebind and is reset straight afterwards.
            fMain.rebind()
            fMain.NewStart = False

            fMain.Show()
            If rootForm Is Nothing Then
                fMain.WindowState = FormWindowState.Maximized
                ' Setting TopMost on and then off again raises the window to the front without
                ' leaving it permanently on top.
                fMain.TopMost = True
                fMain.TopMost = False
            Else
                resizeFrm(fMain)
            End If

        Catch ex As Exception
            ' On any failure while showing, the form still ends up maximized.
            fMain.WindowState = FormWindowState.Maximized

        End Try
        ' 19.05.2013 Root meistens keine guten Ergebnisse
        Try
            If rootForm Is Nothing Then
                ' setParent runs in its own Try, so a failure there does not undo the display done
                ' above.
                setParent(fMain)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Sub Focus()

        ' #################################################
        ' *****Description:  Hauptfrm focus    
        ' #################################################

        Try

            fMain.Focus()

        Catch ex As Exception
        End Try

    End Sub

    Public Function isAdmin() As Boolean

        isAdmin = False
        Try

            ' isAdmin, isOffice and hideSystem all return False when their source is missing or
            ' throws.
            isAdmin = cUser.isAdmin()

        Catch ex As Exception
        End Try

    End Function


    Public Function isOffice() As Boolean

        ' #################################################
        ' *****Description: Return True wenn Office, false wenn nicht     
        ' #################################################

        isOffice = False
        Try

            isOffice = office

        Catch ex As Exception
        End Try

    End Function

    Public Function hideSystem() As Boolean

        ' #################################################
        ' *****Description: Return Borschrift    
        ' #################################################

        hideSystem = False
        Try

            hideSystem = cUser.currentHideSystem > 0

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Unlike resAddUserFkt, this creates res with an empty name when it does not exist yet, always
    ''' registers the NULL icon, and reports errors through cLog instead of swallowing them.
    ''' </summary>
    Public Sub addUserFkt(ByVal fktName As String, ByVal subFktName As String)


        ' #################################################
        ' *****Date:  31.01.10      
        ' #################################################

        Try

            If res Is Nothing Then
                res = New clsResource("")
            End If
            res.addUserFkt(fktName, subFktName, projStyleIcons.StyleIcons.DefIconNames.NULL)

        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error addUserFkt:", True)
        End Try

    End Sub

    Public Sub showSplash(ByVal Text As String)


        ' #################################################
        ' *****Description: Anzeige Splash mit Text    
        ' *****Date:        30.10.2009  
        ' #################################################

        Try

            ' The first call creates and shows the splash. A splash that exists but is no longer
            ' visible is disposed and rebuilt, then its title and version are refreshed.
            If splash Is Nothing Then
                splash = New frmSplash
                splash.Show()
                splash.Refresh()
            End If

            If Not splash.Visible Then
                splash.Dispose()
                splash = Nothing
                splash = New frmSplash
                splash.Show()
                splash.Refresh()
                splash.ApplicationTitle.Refresh()
                splash.Version.Refresh()

            End If
            ' An empty Text keeps the message that is already shown.
            If Not Text = "" Then
                splash.info = Text
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' res is shared, so resName is copied into it before each lookup. If res is missing or the
    ''' lookup throws, orgVal is returned unchanged.
    ''' </summary>
    Public Overridable Function resStr(ByVal orgVal As String, ByVal key As String) As String


        ' #################################################
        ' *****Description:  Kurztext     
        ' #################################################

        resStr = orgVal
        Try

            res.resName = resName
            resStr = res.resStr(orgVal, key)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' On failure the new value is returned, not the old one.
    ''' </summary>
    Public Overridable Function resStr(ByVal oldVal As String, ByVal oldKey As String, _
                                   ByVal newVal As String, ByVal newKey As String) As String


        ' #################################################
        ' *****Description:  Übersetzung mit Text inkl change    
        ' #################################################

        resStr = newVal
        Try

            res.resName = resName
            resStr = res.resStr(oldVal, oldKey, newVal, newKey)

        Catch ex As Exception

        End Try

    End Function


    Public Overridable Function resStr(ByVal orgVal As String) As String

        resStr = orgVal
        Try

            res.resName = resName
            ' Uses the clsResourceKeys.userText key, so this overload always translates as user
            ' text.
            resStr = res.resStr(orgVal, clsResourceKeys.userText)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Assumes res already exists. Without it, nothing is registered and no error is reported. The
    ''' icon defaults to value 0 when not given.
    ''' </summary>
    Public Sub resAddUserFkt(ByVal fktName As String, _
                             ByVal subFktName As String, Optional ByVal stddImageId As projStyleIcons.StyleIcons.DefIconNames = 0)


        ' #################################################
        ' *****Date:  31.01.10      
        ' #################################################

        Try

            res.addUserFkt(fktName, subFktName, stddImageId)

        Catch ex As Exception

        End Try

    End Sub

    Public Sub WaitCursor(ByVal onOff As Boolean)


        ' #################################################
        ' *****Date:  31.01.10      
        ' #################################################

        Try

            If onOff Then
                ' Sets Cursor.Current; the wait cursor is not tied to any form.
                Cursor.Current = Cursors.WaitCursor
            Else
                Cursor.Current = Cursors.Default
            End If

        Catch ex As Exception

        End Try

    End Sub

    Public Function sqlGetString(ByRef query As String, ByRef where As String) As String


        ' #################################################
        ' *****Date:  13.01.10      
        ' #################################################

        sqlGetString = ""

        Try

            ' query and where are passed on ByRef, so the caller's variables may come back changed
            ' by modMDB.getSql. The result is an empty string on failure.
            sqlGetString = modMDB.getSql(query, where)

        Catch ex As Exception

        End Try

    End Function

    Public Function getQueryText(ByVal conn As System.Data.OleDb.OleDbConnection, _
                                ByVal queryName As String, Optional ByVal defaultSelectString As String = "") As String

        Try

            ' On failure the result is an empty string, not defaultSelectString.
            getQueryText = modConnBuilder.getQueryText(conn, queryName, defaultSelectString)

        Catch ex As Exception
            getQueryText = ""

        End Try
    End Function


    ''' <summary>
    ''' Rebuilds all connection data: it hides fMain, clears error lists, flags and collections,
    ''' recreates cConnData, re-adds the regions that were loaded before, reinitialises the main
    ''' form, and saves Maschdat and resources. Each step has its own Try so that one failure does
    ''' not stop the rest. fMain is shown again only if it was visible at the start.
    ''' </summary>
    Public Sub rescanAllRegion()

        Dim showMainFrm As Boolean = False
        Dim colLoadedRegion As Collection = New Collection
        Try
            showMainFrm = fMain.Visible
            If showMainFrm Then fMain.Visible = False

        Catch ex As Exception

        End Try
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Catch ex As Exception

        End Try

        Try
            showSplash("Rescan !")
        Catch ex As Exception

        End Try

        Try
            cErrorList.initErrTbl()
        Catch ex As Exception

        End Try

        Try
            cAdsError.Clear()
        Catch ex As Exception

        End Try


        Try
            flagAddMsgTask = False
            flagInsMsgIdWrite = False

            colData = New Collection
            colWatch = New Collection
            colHand = New Collection
            colWindowID = New Collection
            Try
                ' The installed regions must be copied before colInstRegion is replaced, because
                ' the copy is the only record of what to reload.
                colLoadedRegion = New Collection
                For Each r As enumRegion In colInstRegion
                    colLoadedRegion.Add(r)
                Next
            Catch ex As Exception

            End Try

            ' colInstRegion starts empty for the rebuild, and the old cConnData is closed before a
            ' new one is built on this instance.
            colInstRegion = New Collection
            '^ Gesamter Inhalt der DB unter cConnData wird vollständig neu geladet
            If cConnData IsNot Nothing Then
                cConnData.close()
                cConnData = Nothing
            End If
            cConnData = New clsConnData(Me)

            cConnData.addConnTable()

            Try
                ' Only the six listed region kinds are added again; any other value in the old
                ' list is dropped. A failure while building cConnData skips this loop entirely.
                For Each r As enumRegion In colLoadedRegion
                    Select Case r
                        Case enumRegion.Maschdat
                            addRegion(enumRegion.Maschdat)

                        Case enumRegion.Maschkonst
                            addRegion(enumRegion.Maschkonst)

                        Case enumRegion.SPSHand
                            addRegion(enumRegion.SPSHand)

                        Case enumRegion.SPSFehler
                            addRegion(enumRegion.SPSFehler)

                        Case enumRegion.SPSTexte
                            addRegion(enumRegion.SPSTexte)

                        Case enumRegion.Watch
                            addRegion(enumRegion.Watch)

                    End Select
                Next

            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try

        Try
            ' aktClsConn is cleared before reInit, because it may still refer to the discarded
            ' data.
            aktClsConn = Nothing
            ' Comboboxen neu einleesen, wird nir in der mdi gemacht
            fMain.reInit(False)

        Catch ex As Exception

        End Try

        Try
            ' Maschdat and the resource database are written after the reload, each in its own
            ' Try.
            writeMaschdat(True)
        Catch ex As Exception

        End Try

        Try
            res.saveResourceDB(True)
        Catch ex As Exception

        End Try

        ' Calls show again only if fMain was visible when the rescan began, which also rebinds it.
        Try
            If showMainFrm Then
                show()
            End If
        Catch ex As Exception

        End Try
        Try
            Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception

        End Try

    End Sub

End Class
