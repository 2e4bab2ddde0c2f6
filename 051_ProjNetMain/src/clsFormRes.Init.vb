' Connects a WinForms form to the shared resource, menu, function-key and PLC infrastructure, and
' later disconnects it. The constructor sets up optional touch and zoom support, builds this
' form's resource file paths, loads its settings, attaches a system menu, registers the instance
' with res, creates the function-button helper and then loads the form's resources. The resStr and
' function-button overloads pass their calls on to res and cFktButton. close reverses the
' constructor: it removes menu items and event handlers, closes the helper objects, unregisters
' from res and drops its references. Nearly every step has its own Try block, so a failing step is
' usually skipped without a message and the later steps still run.
Imports C1.Win.C1Report
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing.Printing
Imports System.Security.Cryptography.X509Certificates
Imports projStyleIcons
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports C1.Win.C1Word
Imports C1.C1Excel
Imports TwinCAT.Ads
Imports ProjNetMain.clsFormRes
Imports projTpyParser.TypParser
Imports System.ComponentModel.Design

Partial Public Class clsFormRes

    ''' <summary>
    ''' When True at the end of the constructor, Save runs after the form resources have been
    ''' loaded.
    ''' </summary>
    Dim flagSave As Boolean = False
    Public isActive As Boolean = False
    Friend colMouseMoveCtrl As Collection = New Collection
    Friend minImageSize As Integer = 0

    ''' <summary>
    ''' SettingsName names this form's .xfrm and .split files and subDirectory picks their folder.
    ''' fktButtonContainer is only used when it is exactly a Panel, and resourceNameMenu falls back
    ''' to SettingsName when empty.
    ''' </summary>
    Public Sub New(ByVal frm As Form, ByVal SettingsName As String, ByVal subDirectory As String, ByVal fktButtonContainer As Control, Optional ByVal excludeCotrols() As Control = Nothing, Optional ByVal withoutSysMenu As Boolean = False, Optional ByVal wunschFocus As System.Windows.Forms.Control = Nothing, Optional ByVal resourceNameMenu As String = "", Optional ByVal autoRefreshFormAfterEdit As Boolean = True, Optional ByVal lostFocusHandling As FrmRes.LostFocusHandling = modFormRes.FrmRes.LostFocusHandling.no)
        withoutSystemMenu = withoutSysMenu
        Me.autoRefreshFormAfterEdit = autoRefreshFormAfterEdit
        resName = SettingsName
        subDir = subDirectory
        lostFocusAction = lostFocusHandling
        Try
            ' A flagMultiTouch of zero or less skips touch setup. A value of 1 adds a zoom control
            ' plus basic touch events. Any other positive value enables touch with flicks,
            ' press-and-hold and all manipulations, and adds no zoom.
            If flagMultiTouch > 0 Then
                If flagMultiTouch = 1 Then
                    Try
                        c1Zoom = New C1.Win.TouchToolKit.C1Zoom()
                        c1Zoom.ZoomFactor = 1
                        c1Zoom.KeepAspectRatio = True
                    Catch ex As Exception

                    End Try
                    ' This is a separate Try so the zoom target is set only if the C1Zoom was
                    ' actually created above.
                    Try
                        If c1Zoom IsNot Nothing Then
                            c1Zoom.ZoomFactor = 1
                            c1Zoom.Target = frm
                        End If
                    Catch ex As Exception

                    End Try
                    ' Alongside zoom, the touch provider raises touch events but has pen flicks,
                    ' press-and-hold and manipulation turned off.
                    Try
                        c1Touch = New C1.Win.TouchToolKit.C1TouchEventProvider()
                        c1Touch.EnablePenFlicks = False
                        c1Touch.EnablePressAndHold = False
                        c1Touch.ManipulationMode = C1.Win.TouchToolKit.ManipulationModes.None
                        c1Touch.SetEnableTouchEvents(frm, True)
                    Catch ex As Exception

                    End Try

                Else
                    Try
                        c1Touch = New C1.Win.TouchToolKit.C1TouchEventProvider()
                        c1Touch.EnablePenFlicks = True
                        c1Touch.EnablePressAndHold = True
                        c1Touch.ManipulationMode = C1.Win.TouchToolKit.ManipulationModes.All
                        c1Touch.SetEnableTouchEvents(frm, True)
                    Catch ex As Exception

                    End Try
                End If

            End If
        Catch ex As Exception

        End Try

        Try
            ' cAds falls back to cAdsForm only when no ADS object has been assigned yet.
            If cAds Is Nothing Then cAds = cAdsForm
        Catch ex As Exception

        End Try
        Try
            exclCtrl = excludeCotrols
        Catch ex As Exception

        End Try
        Try
            objFocus = wunschFocus
        Catch ex As Exception
            objFocus = Nothing
        End Try
        ' appPath is filled only once, from the startup folder, and the resource and help-tooltip
        ' paths below are built from it.
        If appPath = "" Then appPath = Application.StartupPath
        ' Both grid dictionaries are created only when missing, so entries that already exist are
        ' kept.
        If dicGridRes Is Nothing Then
            dicGridRes = New Dictionary(Of String, clsGridRes)
        End If

        If dicDataGridRes Is Nothing Then
            dicDataGridRes = New Dictionary(Of String, clsDataGridRes)
        End If

        ' These five collections are always recreated; close walks them to remove the handlers
        ' that were attached to their items.
        colButton = New Collection
        colLabel = New Collection
        colTextbox = New Collection
        colMenu = New Collection
        colContextMenu = New Collection

        resName = SettingsName
        currLangStr = aktLanguageStr
        currUser = cUser.currentUser
        ' An empty settings name only logs a message and construction continues, which leads to a
        ' file named just ".xfrm".
        If resName = "" Then cLog.msgBoxComm(" Error clsFormRes Resname = None!", True)
        resNameMenu = resourceNameMenu
        If resNameMenu = "" Then resNameMenu = resName
        subDir = subDirectory
        ' With appPath "C:\App", SettingsName "Main" and an empty subDirectory, subDir becomes
        ' "SubDir", giving "C:\App\LangRes\Form\SubDir\Main.xfrm" and "...\SubDir\Main.split".
        ' Because of the default, the check that follows is always true.
        resFileName = appPath & "\LangRes\Form\"
        If subDir = "" Then subDir = "SubDir"
        If subDir <> "" Then
            resFileName &= subDir & "\"
            Try
                ' A failure to create the folder is ignored here; the later load and save calls
                ' then have to cope with the missing directory.
                If Not IO.Directory.Exists(resFileName) Then
                    IO.Directory.CreateDirectory(resFileName)
                End If
            Catch ex As Exception

            End Try

        End If
        ' The split path is built before ".xfrm" is appended, because both files share the same
        ' folder prefix.
        resSplitName = resFileName & resName & ".split"
        resFileName &= resName & ".xfrm"
        frmMain = frm
        fktContainer = fktButtonContainer
        Try
            ' KeyPreview lets the form receive key events before its focused control does.
            If frmMain IsNot Nothing Then frmMain.KeyPreview = True
        Catch ex As Exception

        End Try

        If cRes Is Nothing Then
            cRes = modResource.res
        End If

        ' cSplitter is created only once and stores splitter positions in the .split file; close
        ' saves it only if flagSplitterSave is set.
        If cSplitter Is Nothing Then
            cSplitter = New clsInternSettings(resName, resSplitName)
        End If
        If colSplit Is Nothing Then colSplit = New Collection
        If colMouse Is Nothing Then colMouse = New Collection
        If colGrid Is Nothing Then colGrid = New Collection
        ' Unlike most steps, a loadSettings failure is reported through cLog.
        Try
            loadSettings()
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

        Try
            ' Without a system menu on the form, addSysMenu is called with no form and only if
            ' sysmenu is still unset. Otherwise it is attached only when the form has no
            ' ContextMenuStrip yet.
            If withoutSystemMenu Then
                If sysmenu Is Nothing Then
                    addSysMenu(Me, Nothing, False)
                End If

            Else
                If frm.ContextMenuStrip Is Nothing Then
                    addSysMenu(Me, frm, False)
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            ' The instance is registered with res under resName; close removes it again with
            ' delFrmRes.
            res.addFrmRes(Me, resName)
        Catch ex As Exception

        End Try

        Try
            cAds.close(internalResName)
        Catch ex As Exception

        End Try

        Try
            If fktContainer IsNot Nothing Then
                ' This is an exact type check, so a control derived from Panel gets no cFktButton.
                ' In that case showFktButton and fktKeyUp simply return, and the setFktButtonText
                ' calls fail inside their Try.
                If fktContainer.GetType Is GetType(Panel) Then
                    cFktButton = New clsFktButton(Me, objFocus, lostFocusAction)
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            If cHelpToolTips Is Nothing Then
                ' Help tooltips are created only when none exist yet, reading from
                ' appPath\Help\Tooltips.
                cHelpToolTips = New clsHelpToolTips(frmMain, appPath & "\Help\Tooltips", menuHelpOnOff)
            End If
        Catch ex As Exception

        End Try
        Try
            ' Form resources are loaded only after the settings, the system menu and the
            ' function-button helper have been set up.
            loadFormRes(frm, True, False, False)
        Catch ex As Exception

        End Try
        Try
            Call lockSysMenu(Me, frmMain, True)
        Catch ex As Exception

        End Try
        Try
            If Not cErrorList Is Nothing Then cErrorList.refresh()
        Catch ex As Exception

        End Try
        Try
            ' ".ActiveForm" is written to the PLC only when this form currently holds the focus.
            If frmMain.ContainsFocus Then
                cAds.WriteToPLC(".ActiveForm", internalResName, True)
            End If
        Catch ex As Exception

        End Try
        Try
            If flagSave Then Save()
        Catch ex As Exception

        End Try
    End Sub

    Friend Function getForm() As Form
        Dim retForm As Form = Nothing

        Try
            retForm = frmMain
        Catch ex As Exception

        End Try
        Return retForm
    End Function

    Friend Function getFktContainer() As Control
        Dim retCtrl As Control = Nothing
        Try
            retCtrl = fktContainer
        Catch ex As Exception

        End Try

        Return retCtrl
    End Function

    ''' <summary>
    ''' After close has run, this returns "" because close clears resName.
    ''' </summary>
    Friend Function getResName() As String
        Dim retResName As String = ""

        Try
            retResName = resName
        Catch ex As Exception

        End Try

        Return retResName
    End Function

    ''' <summary>
    ''' Each resStr overload first points the shared res object at this form's subDir, then looks up
    ''' the text. If anything throws, the fallback value passed in is returned.
    ''' </summary>
    Public Overridable Function resStr(ByVal orgVal As String, ByVal key As String) As String
        Dim retStr As String = orgVal

        Try
            res.resName = subDir
            retStr = res.resStr(orgVal, key)
        Catch ex As Exception

        End Try

        Return retStr
    End Function

    ''' <summary>
    ''' This overload looks the text up under the userText key.
    ''' </summary>
    Public Overridable Function resStr(ByVal orgVal As String) As String
        Dim retStr As String = orgVal

        Try
            res.resName = subDir
            retStr = res.resStr(orgVal, clsResourceKeys.userText)
        Catch ex As Exception

        End Try

        Return retStr
    End Function

    ''' <summary>
    ''' If the lookup fails, newVal is returned rather than oldVal.
    ''' </summary>
    Public Overridable Function resStr(ByVal oldVal As String, ByVal oldKey As String, ByVal newVal As String, ByVal newKey As String) As String
        Dim retStr As String = newVal

        Try
            res.resName = subDir
            retStr = res.resStr(oldVal, oldKey, newVal, newKey)
        Catch ex As Exception

        End Try

        Return retStr
    End Function

    ''' <summary>
    ''' This overload registers the user function with res only when addToUserFkt is True.
    ''' </summary>
    Public Sub setFktButtonText(ByVal FKey As System.Windows.Forms.Keys, ByVal shift As Integer, ByVal text As String, ByVal image As System.Drawing.Image, ByVal userFktName As String, ByVal subFktName As String, ByVal fireDownAndUpEvent As Boolean, ByVal addToUserFkt As Boolean)
        Try
            cFktButton.setFktButtonText(FKey, shift, text, image, userFktName, subFktName, fireDownAndUpEvent)
            If addToUserFkt Then res.addUserFkt(userFktName, subFktName)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' If cFktButton is Nothing, the first call throws and the exception is caught, so addUserFkt
    ''' is skipped and the function is not registered.
    ''' </summary>
    Public Sub setFktButtonText(ByVal FKey As System.Windows.Forms.Keys, ByVal shift As Integer, ByVal text As String, ByVal image As System.Drawing.Image, ByVal userFktName As String, ByVal subFktName As String, Optional ByVal fireDownAndUpEvent As Boolean = False)
        Try
            cFktButton.setFktButtonText(FKey, shift, text, image, userFktName, subFktName, fireDownAndUpEvent)
            res.addUserFkt(userFktName, subFktName)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The button gets no image; instead the standard icon ID is stored with the user function in
    ''' res.
    ''' </summary>
    Public Sub setFktButtonText(ByVal FKey As System.Windows.Forms.Keys, ByVal shift As Integer, ByVal text As String, ByVal stddImageID As projStyleIcons.StyleIcons.DefIconNames, ByVal userFktName As String, ByVal subFktName As String, Optional ByVal fireDownAndUpEvent As Boolean = False)
        Try
            cFktButton.setFktButtonText(FKey, shift, text, Nothing, userFktName, subFktName, fireDownAndUpEvent)
            res.addUserFkt(userFktName, subFktName, stddImageID)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub setFktButtonText(ByVal FKey As System.Windows.Forms.Keys, ByVal shift As Integer, ByVal text As String, ByVal userFktName As String, ByVal subFktName As String, Optional ByVal fireDownAndUpEvent As Boolean = False)
        Try
            cFktButton.setFktButtonText(FKey, shift, text, Nothing, userFktName, subFktName, fireDownAndUpEvent)
            res.addUserFkt(userFktName, subFktName)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' By default this still registers the user function with res after removing the button text.
    ''' </summary>
    Public Sub delFktButtonText(ByVal FKey As System.Windows.Forms.Keys, ByVal shift As Integer, ByVal text As String, ByVal image As System.Drawing.Image, ByVal userFktName As String, ByVal subFktName As String, Optional ByVal fireDownAndUpEvent As Boolean = False, Optional ByVal addToUserFkt As Boolean = True)
        Try
            cFktButton.delFktButtonText(FKey, shift, text, image, userFktName, subFktName, fireDownAndUpEvent)
            If addToUserFkt Then res.addUserFkt(userFktName, subFktName)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A registration failure is shown through cLog. The down-and-up event is wired only when it is
    ''' requested and a function-button helper exists.
    ''' </summary>
    Public Sub addUserFkt(ByVal fktName As String, ByVal subFktName As String, Optional ByVal fireDownAndUpEvent As Boolean = False, Optional ByVal stddImageId As projStyleIcons.StyleIcons.DefIconNames = Nothing)
        Try
            res.addUserFkt(fktName, subFktName, stddImageId)
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error addUserFkt:", True)
        End Try
        Try
            If fireDownAndUpEvent Then
                If cFktButton IsNot Nothing Then
                    cFktButton.setUpDownEvent(fktName, subFktName)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub showFktButton(ByVal typ As Integer)
        Try
            If cFktButton Is Nothing Then Exit Sub
            cFktButton.showFktButton(typ)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The event is raised to this instance's errLine subscribers; exceptions thrown by handlers
    ''' are swallowed.
    ''' </summary>
    Friend Sub fireErrLineEvent(e As evErrLineArgs)
        Try
            RaiseEvent errLine(e)
        Catch ex As Exception

        End Try

    End Sub
    Friend Sub fktKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If cFktButton Is Nothing Then Exit Sub
            cFktButton.fktKeyUp(e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The temporary menu items are removed only if mnuTmp1 is still present, and then all five are
    ''' removed together.
    ''' </summary>
    Public Sub close()
        Try
            If Not mMenu Is Nothing Then
                If mMenu.Items.Contains(mnuTmp1) Then
                    mMenu.Items.Remove(mnuTmp1)
                    mMenu.Items.Remove(mnuTmp2)
                    mMenu.Items.Remove(mnuTmp3)
                    mMenu.Items.Remove(mnuTmpHelp)
                    mMenu.Items.Remove(mnuRootHome)
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            cAds.close(internalResName)
        Catch ex As Exception

        End Try

        Try
            removeMouseMoveHandle()
        Catch ex As Exception

        End Try

        Try
            If cHelpToolTips IsNot Nothing Then
                cHelpToolTips.closeIt()
                cHelpToolTips = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            ' Splitter positions are written only when something marked them as changed, and the
            ' flag is then reset so the same changes are not saved twice.
            If Not cSplitter Is Nothing Then
                If flagSplitterSave Then
                    cSplitter.Save()
                    flagSplitterSave = False
                End If
            End If
            ' The typed loop variable casts each item. An item of any other type throws, and the
            ' rest of this block, including the clearing of colMouse and colGrid, is skipped.
            For Each splitCtrl As SplitContainer In colSplit
                RemoveHandler splitCtrl.SplitterMoved, AddressOf Split_SplitterMoved
                RemoveHandler splitCtrl.SplitterMoving, AddressOf Split_SplitterMoving
            Next
            colSplit.Clear()
            For Each ctrl As Control In colMouse
                RemoveHandler ctrl.MouseEnter, AddressOf MouseEnter
            Next
            colMouse.Clear()
            colGrid.Clear()
        Catch ex As Exception

        End Try

        Try
            ' Each handler collection is handled in its own Try, so a bad item in one collection
            ' does not stop the others from being detached.
            If colButton.Count > 0 Then
                For Each but As Button In colButton
                    RemoveHandler but.MouseUp, AddressOf button_MouseUp
                Next
            End If
        Catch ex As Exception

        End Try

        Try
            If colLabel.Count > 0 Then
                For Each lbl As Label In colLabel
                    RemoveHandler lbl.MouseUp, AddressOf label_MouseUp
                Next
            End If
        Catch ex As Exception

        End Try


        Try
            If colTextbox.Count > 0 Then
                For Each txtBox As TextBox In colTextbox
                    RemoveHandler txtBox.Click, AddressOf textbox_Click
                Next
            End If
        Catch ex As Exception

        End Try
        Try
            If colMenu.Count > 0 Then
                For Each mItem As ToolStripItem In colMenu
                    RemoveHandler mItem.Click, AddressOf menu_Click
                    RemoveHandler mItem.EnabledChanged, AddressOf menu_EnabledChanged
                Next
            End If
        Catch ex As Exception

        End Try
        Try
            If colContextMenu.Count > 0 Then
                For Each conMenu As ContextMenuStrip In colContextMenu
                    RemoveHandler conMenu.Opening, AddressOf contextMenu_Opening
                Next
            End If
        Catch ex As Exception

        End Try


        Try

            ' Menu removal comes after the handler cleanup and before the function-button helper
            ' is closed.
            removeMenue()
        Catch ex As Exception

        End Try

        Try
            If Not cFktButton Is Nothing Then
                cFktButton.close()
                cFktButton = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            ' Each grid helper is closed before the dictionary is cleared; afterwards the
            ' dictionary stays empty but still exists.
            For Each clsGrid As KeyValuePair(Of String, clsGridRes) In dicGridRes
                clsGrid.Value.close()
            Next
            dicGridRes.Clear()

        Catch ex As Exception

        End Try
        Try
            For Each clsGrid As KeyValuePair(Of String, clsDataGridRes) In dicDataGridRes
                clsGrid.Value.close()
            Next
            dicDataGridRes.Clear()

        Catch ex As Exception

        End Try

        Try
            ' This unregisters the instance that the constructor added to res.
            res.delFrmRes(Me)
        Catch ex As Exception

        End Try

        Try
            ' If ds is already Nothing, the exception is caught and ds stays Nothing.
            ds.Clear()
            ds = Nothing
        Catch ex As Exception

        End Try

        Try
            ' After these references are dropped, getForm returns Nothing and getResName returns
            ' "".
            cRes = Nothing
            frmMain = Nothing
            resName = ""
            mMenu = Nothing
        Catch ex As Exception

        End Try
        Try
            ' If the resource editor is open, it is ended for this instance so it does not keep
            ' working on a closed form.
            If fEditFrmRes.Visible Then
                fEditFrmRes.ende(Me)
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' An existing entry under the same name is replaced, so the latest helper registered for a
    ''' name wins.
    ''' </summary>
    Friend Sub addGridRes(cRes As clsGridRes, Name As String)
        Try
            If Not dicGridRes.ContainsKey(Name) Then
                dicGridRes.Add(Name, cRes)
            Else
                dicGridRes.Remove(Name)
                dicGridRes.Add(Name, cRes)
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' The entry is removed without calling close on the helper, and an unknown name is ignored.
    ''' </summary>
    Friend Sub delGridRes(Name As String)
        Try
            If dicGridRes.ContainsKey(Name) Then
                dicGridRes.Remove(Name)
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

    End Sub
End Class
