' Applies user rights to menus, tracks touch gestures and mouse focus, and manages the zoom
' control for the form resources. Context menus are set up when they open: setContextMenuStrip
' reads the rights row for the strip and for each item through getContextVisibleRights. An
' "EditOnOff" switch item can disable the other permitted items while keeping itself usable, and
' setDropContextMenu walks the submenus recursively. Touch events from c1Touch each overwrite the
' shared gestureState, so the last event in a sequence decides the state. Mouse entry and pointer
' exit both reset the zoom to 1 unless the pan window is open.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb


Imports ADODB.DataTypeEnum
Imports ADODB
Imports C1.Win.C1TrueDBGrid
Imports C1.Win
Imports System.ComponentModel
Imports C1.Win.C1Input
Imports TpyParser
Imports projStyleIcons
Imports C1.Win.TouchToolKit
Imports C1.Win.C1SuperTooltip
Imports projFIp

Partial Public Class clsFormRes


#Region "zooms"
    ''' <summary>
    ''' Keeps the zoom at 1 or above and offers a pan window only above 1.8; anything from 1 up to
    ''' 1.8 snaps back to 1.0. For example, 1.5 becomes 1.0 and the pan window closes, while 2.0
    ''' shows it. Listeners get the factor after these adjustments.
    ''' </summary>
    Private Sub c1Zoom_ZoomFactorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1Zoom.ZoomFactorChanged
        'Protect against zooming out below 1
        Try
            If c1Zoom.ZoomFactor < 1 Then c1Zoom.ZoomFactor = 1
        Catch ex As Exception

        End Try
        'Provide the user with a Pan Window when they've zoomed in enough
        Try
            ' Both branches run after the clamp above, so a factor that was below 1 has already
            ' been raised to 1 and ends up here as 1.0.
            If (c1Zoom.ZoomFactor > 1.8) Then
                c1Zoom.ShowPanWindow()
            Else
                c1Zoom.ZoomFactor = 1.0
                c1Zoom.ClosePanWindow()
            End If
        Catch ex As Exception

        End Try

        ' event after zoom factor changed
        Try
            RaiseEvent ZoomFactorChanged(c1Zoom.ZoomFactor)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Called on mouse entry and on pointer exit; while the pan window is shown, the zoom is left
    ''' alone so that panning is not cut off.
    ''' </summary>
    Private Sub ResetZoomFactor()
        ' Wenn kein PanWindow offen ist, Zoomfaktor zurücksetzen
        Try
            If Not c1Zoom Is Nothing Then
                If Not c1Zoom.IsPanWindowShown Then
                    c1Zoom.ZoomFactor = 1.0
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "setMenuStripEnable"

    ''' <summary>
    ''' Sets the menu and only its direct drop-down items; deeper submenus keep their own Enabled
    ''' state.
    ''' </summary>
    Public Sub setMenuStripEnable(ByRef menu As ToolStripMenuItem, ByVal enabled As Boolean)
        '-------------------------------------------------------
        'menüpunkte de/activieren entsprechend ausgeben
        '-------------------------------------------------------
        Try
            Dim menuItem As ToolStripItem

            menu.Enabled = enabled

            For Each menuItem In menu.DropDownItems
                menuItem.Enabled = enabled
            Next menuItem
        Catch

        End Try


    End Sub

    ''' <summary>
    ''' The rights for mnuEdit decide the whole strip. If they deny access, the strip and every
    ''' item, including the EditOnOff switch, are disabled. If they allow it, the strip stays
    ''' enabled, ordinary items take the passed enabled value, and EditOnOff items stay enabled so
    ''' that edit mode can be turned back on. For example, with rights granted and enabled=False,
    ''' only the switch can still be clicked.
    ''' </summary>
    Public Sub setMenuStripBymnuEdit(ByRef menu As ContextMenuStrip, mnuEdit As ToolStripItem, ByVal enabled As Boolean)
        '----------------------------------------------------------------------------------------------
        'menüpunkte de/activieren entsprechend ausgeben gelesen für Edit (steuert Registrierung)
        '----------------------------------------------------------------------------------------------
        Dim isVisible, isenabled, enableNoEDit As Boolean

        Try

            Dim onEnabled, onEdit As Boolean
            ' onEnabled, onEdit sind für die Zuweisung gedacht
            ' die im DropDown verwendet wird, und gibt an ob aus dem aufrufenden Button Edit eingeschaltet ausschaltet

            isVisible = True
            isenabled = True
            enableNoEDit = True

            'Edit On Off darf sich weder ausblenden noch abschalten in EditMode
            isenabled = getEnabledRights(mnuEdit)
            If Not isenabled Then
                enabled = False
                enableNoEDit = False
            Else
                isenabled = enabled
            End If

            ' Visibility comes from the same mnuEdit rights and is applied to every item, the
            ' switch included.
            isVisible = getVisibleRights(mnuEdit)

            menu.Enabled = enableNoEDit

            ' danach die Steuerung für NoEdit als Basis
            'und in Schleife abarbeiten
            'ausser bei Edit On und OFF
            'da die Edit Funktionalität bei On oder OFF wirkt  
            ' nicht auf sich selbst
            Dim menuItem As ToolStripItem

            For Each menuItem In menu.Items

                menuItem.Enabled = isenabled
                menuItem.Visible = isVisible

                ' Runs after the general assignment so that the switch is the only item that
                ' ignores the enabled argument.
                If menuItem.Name.EndsWith("EditOnOff") Then
                    menuItem.Enabled = enableNoEDit
                End If

            Next menuItem

        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Copies the menu's current Enabled value onto its direct drop-down items, so it must be
    ''' called after the menu itself has been enabled or disabled.
    ''' </summary>
    Friend Sub setMenuStripDropDownEnable(ByRef menu As ToolStripMenuItem)
        '-------------------------------------------------------------------
        'alle angeschlossenen menüpunkte entsprechend ausgeben  (DropDown)
        '-------------------------------------------------------------------
        Try

            Dim enabled As Boolean
            enabled = menu.Enabled

            Dim menuItem As ToolStripItem

            For Each menuItem In menu.DropDownItems
                menuItem.Enabled = enabled
            Next menuItem
        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Returns True unless a rights row exists for the item's name in the "Control" data and
    ''' cUser.getEnabledAccess denies it for that row's UserRights and the item's text. A null item,
    ''' a missing row or any exception also yields True.
    ''' </summary>
    Friend Function getVisibleRights(menu As ToolStripItem) As Boolean
        '-------------------------------------------------
        'replaced by setContextMenuStrip visibility
        '-------------------------------------------------

        Dim visible As Boolean = True

        Try
            Dim r As DataRow = Nothing

            ' default auf visible = true 
            ' dann minMenuItem - MnuSchalterItem setzen
            If menu Is Nothing Then Exit Try

            Dim rtest As Boolean
            ' im read Control die Protokoll-infos zum Menüpunkt holen 
            r = getRow("Control", menu.Name, rtest)
            If Not r Is Nothing Then
                visible = cUser.getEnabledAccess(r("UserRights").ToString, menu.Text)
            End If

        Catch

        End Try

        Return visible
    End Function
    ''' <summary>
    ''' Overload for the strip itself: it also returns the raw UserRights text through rights, reset
    ''' to "" first so that callers see "" when no row exists. An empty UserRights value always
    ''' counts as visible.
    ''' </summary>
    Private Function getContextVisibleRights(menu As ContextMenuStrip, ByRef rights As String) As Boolean
        '-------------------------------------------------
        'replaced by setContextMenuStrip raw
        '--------------------------------------------------
        Dim visible As Boolean = True
        rights = ""
        Try
            Dim r As DataRow = Nothing
            Dim rtest As Boolean
            ' default auf visible = true 
            ' dann minMenuItem - MnuSchalterItem setzen
            If menu Is Nothing Then Exit Try
            r = getRow("Control", menu.Name, rtest)

            If Not r Is Nothing Then
                visible = cUser.getEnabledAccess(r("UserRights").ToString, menu.Text)
                rights = r("UserRights").ToString
                If r("UserRights").ToString = "" Then
                    visible = True
                End If
            End If

        Catch

        End Try

        Return visible
    End Function
    ''' <summary>
    ''' Item overload: like the strip overload, but an empty UserRights value is not forced to
    ''' visible; the result is whatever getEnabledAccess returns for it.
    ''' </summary>
    Private Function getContextVisibleRights(menu As ToolStripItem, ByRef rights As String) As Boolean
        '--------------------------------------------------
        'replaced by setContextMenuStrip raw
        Dim visible As Boolean = True
        rights = ""
        Try
            Dim r As DataRow = Nothing
            Dim rtest As Boolean
            ' default auf visible = true 
            ' dann minMenuItem - MnuSchalterItem setzen
            If menu Is Nothing Then Exit Try
            r = getRow("Control", menu.Name, rtest)

            If Not r Is Nothing Then
                visible = cUser.getEnabledAccess(r("UserRights").ToString, menu.Text)
                rights = r("UserRights").ToString
            End If

        Catch

        End Try

        Return visible
    End Function

    ''' <summary>
    ''' Unlike the visibility checks, this passes only the UserRights text to getEnabledAccess,
    ''' without the item's text. It still defaults to True for a null item, a missing row or an
    ''' error.
    ''' </summary>
    Friend Function getEnabledRights(menu As ToolStripItem) As Boolean
        Dim enabled As Boolean = True
        'replaced by setContextMenuStrip
        Try
            Dim r As DataRow = Nothing
            Dim rtest As Boolean
            ' default auf visible = true 
            ' dann minMenuItem - MnuSchalterItem setzen
            If menu Is Nothing Then Exit Try
            r = getRow("Control", menu.Name, rtest)

            If Not r Is Nothing Then
                enabled = cUser.getEnabledAccess(r("UserRights").ToString)
            End If

        Catch

        End Try

        Return enabled
    End Function

    ''' <summary>
    ''' Applies the rights to a submenu item and then recurses into its children, so each nested
    ''' level is handled. Visible and Enabled are set to the same value. The return value is always
    ''' 0.
    ''' </summary>
    Private Function setDropContextMenu(m As ToolStripDropDownItem) As Integer


        'replaced by setContextMenuStrip
        '----------------------------------------------------------------------------------------------------
        Dim menutyp As Object
        Dim item As ToolStripDropDownItem
        Dim rights As String = ""
        Dim visible As Boolean
        Try

            visible = getContextVisibleRights(m, rights)
            m.Visible = visible
            m.Enabled = visible

            For Each menutyp In m.DropDownItems

                ' Matching the exact runtime type name means that separators, other item kinds and
                ' subclasses of ToolStripMenuItem are not recursed into.
                Select Case menutyp.GetType.Name
                    Case "ToolStripMenuItem"
                        Try

                            item = menutyp

                            Me.setDropContextMenu(item)

                        Catch ex As Exception

                        End Try
                End Select

            Next menutyp

        Catch ex As Exception

            ' Only failures at this level are reported; errors in a child's recursion are caught
            ' and ignored just above.
            cLog.msgBoxComm(ex, True)

        End Try

        Return 0
    End Function

#End Region

#Region "setContextMenuStrip"

    ''' <summary>
    ''' Runs in two passes. The first pass finds the EditOnOff switch and reads the rights for the
    ''' strip. The second pass sets each item, with one branch for administrators and one for
    ''' regular users. Submenus are then handled by setDropContextMenu. The switch's Checked state
    ''' becomes the enabled value applied to permitted items while edit mode is present.
    ''' </summary>
    Public Sub setContextMenuStrip(ByRef menu As ContextMenuStrip)
        '--------------------------------------------------------------
        'Unterbaum - Menü (MnuSub)
        'context strip
        '-------------------------------------------------------------

        ' Basis Funktionalität 
        ' per default alles auf true 
        Dim enabled As Boolean = True
        Dim editon As Boolean = False
        Dim onItem As ToolStripMenuItem = Nothing
        Dim rightsOnOff As String = ""
        Dim rightsMenu As String = ""
        Dim enabledMenu As Boolean = True
        Dim visibleMenu As Boolean = True
        Dim isAdmin As Boolean = False

        Try
            Dim item As ToolStripItem

            ' damit wird bestimmt, ob das "Edit" selbst noch 
            ' geändert werden darf und dementsprechend auf das 
            ' gesamte Formular wirkt
            ' egal wo es im List of Button im Menu steht 
            ' das Edit wirkt nur auf die Bereiche die mit 
            ' off bezeichnet sind.
            For Each item In menu.Items
                ' If several items end with "EditOnOff", the last one found becomes onItem and
                ' supplies the Checked state.
                If item.Name.EndsWith("EditOnOff") Then
                    enabledMenu = getContextVisibleRights(item, rightsOnOff)
                    ' da das  editon ja ein control ist, was 
                    ' das darunter liegende steuert, sich aber selbst steuern kann
                    ' benötigt es einen sonderbehandlung 
                    ' darum wird hier vorweg genommen ob onoff ein/ausgeschaltet ist
                    onItem = item
                    editon = True
                    ' An unchecked switch means edit mode is off; in the second pass the other
                    ' permitted items are then shown but disabled.
                    enabled = onItem.Checked


                End If
            Next

            ' sammelt die basis Allgemeinen rechte für das 
            ' Kontextmenu, sollte dort auch kein Edit-onoff vorhanden sein 
            ' kann über Access eingeblendet werden 
            visibleMenu = getContextVisibleRights(menu, rightsMenu)

            ' Pre processing ist fertig 
            ' nun werden die einzelnen Bereiche eingestellt --- ab hier beginnt die setzung 


        Catch ex As Exception

        End Try
        Dim rightsAllg As String

        Try
            rightsAllg = ""
            ' Wenn der User Admin ist, kann er alles sehen, 
            ' dann werden die "HIDES" nicht berücksichtig 
            isAdmin = cUser.isAdmin

            ' Administrators always see the strip. Each item still follows its own rights row;
            ' items that are denied stay hidden even for an administrator.
            If isAdmin Then

                ' Admin Besonderheiten 

                ' was immer passiert, ob ein enable on/off vorhanden ist
                ' jedenfalls starten wir auf dem MnuSub 
                ' dabei ist es egal ob das Edit-On/Off jedenfalls für das ganze Menü Sub gültig 
                menu.Visible = True
                menu.Enabled = True
                Dim menuType As ToolStripItem
                Dim enabledItem As Boolean

                For Each menuType In menu.Items

                    'zuersrt mal sichtbar machen 
                    enabledItem = getContextVisibleRights(menuType, rightsAllg)

                    ' A permitted item is visible, and if an edit switch exists it is disabled
                    ' whenever the switch is unchecked.
                    If enabledItem Then
                        menuType.Enabled = True
                        menuType.Visible = True
                        If editon Then
                            menuType.Enabled = enabled
                        End If
                    Else
                        menuType.Enabled = enabledItem
                        menuType.Visible = enabledItem
                    End If

                    Try
                        Dim menumn As ToolStripDropDownItem
                        ' With Option Strict Off this conversion throws for items that are not
                        ' ToolStripMenuItem, such as separators; the exception is caught and that
                        ' item's submenu walk is skipped.
                        Dim item As ToolStripMenuItem = menuType

                        Dim z As Object
                        For Each z In item.DropDownItems

                            Select Case z.GetType.Name
                                Case "ToolStripMenuItem"
                                    Try

                                        menumn = z

                                        Me.setDropContextMenu(menumn)

                                    Catch ex As Exception

                                    End Try
                            End Select

                        Next

                    Catch ex As Exception

                    End Try

                Next menuType

                ' The switch is forced usable last, after the loop may have disabled it along with
                ' the other items.
                If Not (onItem Is Nothing) Then
                    onItem.Enabled = True
                    onItem.Visible = True
                End If
            Else

                ' Regulärer User 
                ' er kann nach hides gehen 
                menu.Visible = visibleMenu
                menu.Enabled = visibleMenu
                Dim menuType As ToolStripItem
                Dim enabledItem As Boolean

                For Each menuType In menu.Items

                    'zuersrt mal sichtbar machen 
                    ' aber nicht duplicate rechte-read
                    enabledItem = getContextVisibleRights(menuType, rightsAllg)

                    ' die folgenden Schritte dienen dazu das Menücomand auszubleden 
                    ' falls sowohl der Unterpunkt ausgeblendet wurde als auch 
                    ' falls nun der Hauptpunkt ausgeblendet wurde
                    ' jeweils im Unterpunkt soll er bereits unsichtbar generiert werden  
                    ' ist aber im submenu, zb Edit der onoff gar nicht vorhanden 
                    If rightsAllg = "" Then
                        If Not rightsMenu = "" Then
                            enabledItem = visibleMenu
                        End If
                    Else
                        If Not rightsMenu = "" Then
                            If enabledItem And Not visibleMenu Then
                                menu.Visible = True
                                menu.Enabled = True
                                visibleMenu = True
                            End If
                        End If
                    End If

                    ' er ist dann unsichbar 
                    menuType.Enabled = enabledItem
                    menuType.Visible = enabledItem
                    ' Only items that would otherwise be enabled are disabled by an unchecked
                    ' switch; hidden items stay hidden and disabled anyway.
                    If editon Then
                        If Not enabled And enabledItem Then
                            menuType.Enabled = enabled
                        End If
                    End If

                    Try
                        Dim menumn As ToolStripDropDownItem
                        Dim item As ToolStripMenuItem = menuType
                        Dim z As Object
                        For Each z In item.DropDownItems

                            Select Case z.GetType.Name
                                Case "ToolStripMenuItem"
                                    Try

                                        menumn = z

                                        Me.setDropContextMenu(menumn)

                                    Catch ex As Exception

                                    End Try
                            End Select

                        Next

                    Catch ex As Exception

                    End Try

                Next menuType

                ' Nun kann es noch einen "Schalter" (EditOnOff) geben,
                ' der selbst sichtbar und bedienbar bleiben soll
                If Not onItem Is Nothing Then

                    ' A checked switch keeps both itself and the strip usable even if the strip's
                    ' rights denied it. An unchecked switch is restored only when the strip is
                    ' visible and the switch's own rights allow it; otherwise it keeps whatever
                    ' the item loop set.
                    If enabled Then
                        onItem.Visible = True
                        onItem.Enabled = True
                        menu.Visible = True
                        menu.Enabled = True

                    Else

                        If visibleMenu Then
                            If enabledMenu Then
                                onItem.Visible = True
                                onItem.Enabled = True
                            End If
                        End If

                    End If
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Refreshes the displayed text of every row in the Control table from the language resources,
    ''' using the row's Key and current Text. Rows with empty text are skipped, and a row that
    ''' throws is skipped without stopping the loop.
    ''' </summary>
    Friend Sub reloadRestStr()
        '-----------------------------------------------------------------------------------
        'übersetzungen der controls neu laden
        '-----------------------------------------------------------------------------------
        Try
            Dim stringReturn As String
            Dim keyReturn As String

            Dim doSave As Boolean = False

            Dim r As DataRow

            For Each r In ds.Tables("Control").Rows
                Try
                    keyReturn = r("Key").ToString
                    'source
                    stringReturn = r("Text").ToString

                    '-------------------------------------------------
                    'übersetzung beim laden aktualisieren - nur text
                    '-------------------------------------------------
                    If stringReturn <> "" Then

                        ' The resource name is set before every lookup, so the lookup always reads
                        ' from subDir even if something else changed resName in the meantime.
                        res.resName = subDir

                        Dim t As String = res.getLanguageResStr(stringReturn, keyReturn, "German")

                        ' A row is written only when the lookup returns a non-empty result that
                        ' differs from the current text; this avoids an unneeded save.
                        If t <> "" Then
                            If Not t = stringReturn Then
                                r("Text") = t
                                doSave = True
                            End If
                        End If

                    End If
                Catch ex As Exception

                End Try
            Next

            ' All changed rows are saved in one call at the end instead of once per row.
            If doSave Then
                Me.Save()
            End If
        Catch

        End Try

    End Sub
    Friend Sub setGridAllowColMove()

        Try

            ' flagAllowColMove gates the feature, and flagAllowColMoveOnOff is the value applied
            ' to every grid registered in dicGridRes.
            If flagAllowColMove = False Then Exit Sub

            Try
                For Each item As KeyValuePair(Of String, clsGridRes) In dicGridRes
                    item.Value.grid.AllowColMove = flagAllowColMoveOnOff
                Next

            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Recomputes the strip's rights and edit state each time it opens, so the switch's current
    ''' Checked state and the user's rights take effect at that moment.
    ''' </summary>
    Private Sub contextMenu_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs)
        'all menus are being opened context 
        Try
            Dim cm As ContextMenuStrip = sender
            setContextMenuStrip(cm)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hands the opening strip to lockSysMenu; a sender that is not a ContextMenuStrip fails the
    ''' cast and is ignored.
    ''' </summary>
    Private Sub sysMenu_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs)
        'all menus – are being opended
        Try
            Dim cm As ContextMenuStrip = sender
            lockSysMenu(cm)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only senders whose type name is exactly "C1FlexGrid" are tracked in MouseWheelObj and may be
    ''' given focus. The zoom reset after the first Try runs for every sender, because Exit Try
    ''' leaves only that block.
    ''' </summary>
    Private Sub MouseEnter(sender As Object, e As System.EventArgs)
        '------------------------------------------------------------------------------------
        'Maus geht über interessante Objekte (Grid, DropDownList) - Focus setzen falls nicht
        'sonst geht das Mausrad nicht
        '------------------------------------------------------------------------------------
        Try

            Dim ctrlEditCheck As Boolean = False

            Dim tg As Boolean = False

            Dim typName As String = sender.GetType().Name

            If typName <> "C1FlexGrid" Then
                Exit Try
            End If

            MouseWheelObj = sender

            ' Focus is taken only when the form is active and the grid does not already have it.
            ' It is not taken while any grid in colGrid is editing a cell, or while the focused
            ' control derives from a type whose name starts with "TextBox", so typing is not
            ' interrupted.
            If isActive Then

                If Not MouseWheelObj.Focused Then
                    ctrlEditCheck = False
                    Dim c As C1TrueDBGrid
                    Dim cHelp As C1TrueDBGrid
                    For Each c In colGrid
                        cHelp = c
                        If cHelp.EditActive Then
                            ctrlEditCheck = True
                        End If
                    Next

                    Try
                        Dim FocusedControl As Control = FindFocussedControl(frmMain)
                        If Not FocusedControl Is Nothing Then
                            Dim t As String = FocusedControl.GetType.BaseType.Name
                            If t.StartsWith("TextBox") Then
                                tg = True
                            End If
                        End If

                    Catch ex As Exception

                    End Try

                    If Not tg Then
                        If Not ctrlEditCheck Then
                            MouseWheelObj.Focus()
                        End If
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

        Try
            ResetZoomFactor()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Walks down through nested container controls via ActiveControl until it reaches one that is
    ''' not a ContainerControl, and returns that innermost control. For example, a form whose active
    ''' control is a UserControl holding a focused TextBox returns the TextBox. It returns Nothing
    ''' if the form has no active control or an error occurs.
    ''' </summary>
    Public Function FindFocussedControl(ByVal f As Form) As Control
        '------------------------------------------------------------------------------------------
        'aktives control feststellen
        '------------------------------------------------------------------------------------------

        Try
            Dim cc As Control = f.ActiveControl
            Dim active_cc As ContainerControl = TryCast(cc, ContainerControl)
            Do Until active_cc Is Nothing
                cc = active_cc.ActiveControl
                active_cc = TryCast(cc, ContainerControl)
            Loop
            Return cc
        Catch

        End Try

    End Function

    Private Sub c1Touch_DoubleTapped(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.DoubleTappedEventArgs) Handles c1Touch.DoubleTapped
        Try
            ' Each touch handler overwrites the shared gestureState, so code that reads it sees
            ' only the most recent event.
            gestureState = enumGestureState.DoubleTapped

        Catch ex As Exception

        End Try
    End Sub

    Private Sub c1Touch_Holding(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.HoldingEventArgs) Handles c1Touch.Holding
        Try
            gestureState = enumGestureState.Holding

        Catch ex As Exception

        End Try
    End Sub

    Private Sub c1Touch_ManipulationCompleted(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.ManipulationCompletedEventArgs) Handles c1Touch.ManipulationCompleted
        Try

        Catch ex As Exception

        End Try
        Try
            Dim temp As C1.Win.TouchToolKit.ManipulationCompletedEventArgs = e
            ' gesturePoints is set when the manipulation starts and reset to 0 on pointer entry,
            ' so 0 or several pointers fall into Case Else.
            Select Case gesturePoints
                Case 1
                    ' With one pointer the linear velocity is classified against a threshold of 1
                    ' on each axis. For example, X=2.5 and Y=0.3 gives FingerWishRight, X=-0.2 and
                    ' Y=-3 gives FingerWishUp, and X=2 and Y=2 gives FingerWishDiagonal. A value
                    ' of exactly 1 does not pass the threshold.
                    If Math.Abs(temp.Velocities.Linear.X) > 1 And Math.Abs(temp.Velocities.Linear.Y) < 1 Then
                        If temp.Velocities.Linear.X > 0 Then
                            gestureState = enumGestureState.FingerWishRight
                        Else
                            gestureState = enumGestureState.FingerWishLeft
                        End If

                    Else

                        If Math.Abs(temp.Velocities.Linear.Y) > 1 And Math.Abs(temp.Velocities.Linear.X) < 1 Then
                            If temp.Velocities.Linear.Y > 0 Then
                                gestureState = enumGestureState.FingerWishDown
                            Else
                                gestureState = enumGestureState.FingerWishUp
                            End If

                        Else

                            If Math.Abs(temp.Velocities.Linear.Y) > 1 And Math.Abs(temp.Velocities.Linear.X) > 1 Then
                                gestureState = enumGestureState.FingerWishDiagonal
                            Else

                                ' When neither axis passes the velocity threshold, the result is
                                ' DoubleFingerMove whichever way the cumulative translation leans.
                                If Math.Abs(temp.Cumulative.Translation.X) > Math.Abs(temp.Cumulative.Translation.Y) Then
                                    gestureState = enumGestureState.DoubleFingerMove
                                Else

                                    gestureState = enumGestureState.DoubleFingerMove
                                End If
                            End If

                        End If

                    End If

                Case Else

                    ' With several pointers the checks run in order: a cumulative scale above 2
                    ' means zoom, otherwise a rotation above 10 means rotate, and anything else is
                    ' a move. For example, scale 1.5 with rotation 20 gives DoubleFingerRotate.
                    If temp.Cumulative.Scale > 2 Then
                        gestureState = enumGestureState.DoubleFingerZoom
                    Else

                        If temp.Cumulative.Rotation > 10 Then
                            gestureState = enumGestureState.DoubleFingerRotate
                        Else
                            gestureState = enumGestureState.DoubleFingerMove
                        End If

                    End If

            End Select


        Catch ex As Exception

        End Try

    End Sub

    Private Sub c1Touch_ManipulationDelta(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.ManipulationDeltaEventArgs) Handles c1Touch.ManipulationDelta
        Try
            gestureState = enumGestureState.ManipulationDelta
            ' The latest delta arguments are kept so that other code can read the current
            ' manipulation values along with the ManipulationDelta state.
            gestureDeltaArgs = e
        Catch ex As Exception

        End Try
    End Sub

    Private Sub c1Touch_ManipulationInertiaStarting(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.ManipulationInertiaStartingEventArgs) Handles c1Touch.ManipulationInertiaStarting
        Try

        Catch ex As Exception

        End Try

    End Sub

    Private Sub c1Touch_ManipulationStarted(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.ManipulationStartedEventArgs) Handles c1Touch.ManipulationStarted
        Try
            ' The pointer count is captured here and used later when the manipulation completes to
            ' pick the one-pointer or multi-pointer classification.
            gesturePoints = e.PointerCount

        Catch ex As Exception

        End Try
    End Sub

    Private Sub c1Touch_ManipulationStarting(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.ManipulationStartingEventArgs) Handles c1Touch.ManipulationStarting

        Try
            gestureStart = e.Position

        Catch ex As Exception

        End Try
    End Sub

    Private Sub c1Touch_PointerCanceled(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.PointerEventArgs) Handles c1Touch.PointerCanceled
        Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub c1Touch_PointerCaptureLost(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.PointerEventArgs) Handles c1Touch.PointerCaptureLost
        Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub c1Touch_PointerEntered(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.PointerEventArgs) Handles c1Touch.PointerEntered
        ' Entering starts a fresh gesture: the stored delta and pointer count are cleared. The
        ' target falls back from the original source to the target control, and then to frmMain,
        ' so gestureTarget is not left empty by these steps.
        Try
            gestureState = enumGestureState.PointerEntered
            gestureDeltaArgs = Nothing
            gesturePoints = 0
            gestureTarget = e.OriginalSource
            If gestureTarget Is Nothing Then gestureTarget = e.TargetControl
            If gestureTarget Is Nothing Then gestureTarget = frmMain

        Catch ex As Exception

        End Try
    End Sub

    Private Sub c1Touch_PointerExited(sender As Object, e As C1.Win.TouchToolKit.PointerEventArgs) Handles c1Touch.PointerExited
        Try
            ResetZoomFactor()
        Catch ex As Exception

        End Try

        Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub c1Touch_PointerMoved(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.PointerEventArgs) Handles c1Touch.PointerMoved
        Try
            gestureState = enumGestureState.PointerMoved

        Catch ex As Exception

        End Try
    End Sub

    Private Sub c1Touch_PointerPressed(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.PointerEventArgs) Handles c1Touch.PointerPressed
        Try
            gestureState = enumGestureState.PointerPressed

        Catch ex As Exception

        End Try
    End Sub

    Private Sub c1Touch_PointerReleased(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.PointerEventArgs) Handles c1Touch.PointerReleased
        Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub c1Touch_RightTapped(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.RightTappedEventArgs) Handles c1Touch.RightTapped
        Try
            gestureState = enumGestureState.RightTapped

        Catch ex As Exception

        End Try

    End Sub

    Private Sub c1Touch_Tapped(ByVal sender As Object, ByVal e As C1.Win.TouchToolKit.TappedEventArgs) Handles c1Touch.Tapped
        Try
            gestureState = enumGestureState.LeftTapped

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mouse movement over a control is forwarded to the help tooltip handler only when one exists.
    ''' </summary>
    Private Sub MouseMoveCtrl(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Try
            If Not cHelpToolTips Is Nothing Then
                cHelpToolTips.MouseMoveCtrl(sender, e)
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
