' Handles part of the main form's UI: switching the cut-type lists between an angle mode and an ID
' mode, deriving the on-cut and off-cut values from the selected entries, keeping the printer menu
' items mutually exclusive, showing or hiding input groups for the steel and position options, and
' reading mouse input on the drawing panel. Winkel_ID_Change refills both cut lists and then calls
' OnCut_Changed and OffCut_Changed, which read the list text and set the id, angle and Kapp
' fields. Clicks on panZeichen are buffered by a timer so a single click and a double click can be
' told apart. Pixel positions are turned into values with 4.375 * x - 20 for txtXpos and txtmouse.
' The marker flag _XMark and its position _XMarkPos are shared by the click, wheel and move
' handlers, and the click and wheel handlers redraw through Visualisierung.ZeichneTeil.
Imports System.ComponentModel
Imports System.IO.Ports
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Datensatzgenerator.My
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Timer that decides, once the system double-click time has passed, whether the clicks on
    ''' panZeichen were one click or two; each Tick is counted as 100 ms, which matches the default
    ''' Interval of the Windows Forms timer.
    ''' </summary>
    Private WithEvents _doubleClickTimer As New System.Windows.Forms.Timer()
    ''' <summary>
    ''' True while no click is pending; the first click clears it and starts the timer.
    ''' </summary>
    Private _isFirstClick As Boolean = True
    ''' <summary>
    ''' Set when a second click arrives before the double-click time runs out; it is read and reset
    ''' on the final timer tick.
    ''' </summary>
    Private _isDoubleClick As Boolean = False
    ''' <summary>
    ''' Time since the first click, added up in 100 ms steps by the Tick handler and reset to 0
    ''' after each decision.
    ''' </summary>
    Private _milliseconds As Integer = 0


    ''' <summary>
    ''' Background worker set up to report progress and to accept cancellation.
    ''' </summary>
    Dim WithEvents BGW As New BackgroundWorker With {
            .WorkerReportsProgress = True,
            .WorkerSupportsCancellation = True
        }

    Public Sub New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Each button press switches between angle mode and ID mode.
    ''' </summary>
    Private Sub cmdWinkel_ID_Click(sender As Object, e As EventArgs) Handles cmdWinkel_ID.Click
        Winkel_ID_Change()

    End Sub
    ''' <summary>
    ''' Without Start, each call switches the mode. With Start = True the value is flipped first, so
    ''' the current mode is kept and only the UI is rebuilt for it: Winkel_ID 0 becomes 1, falls
    ''' into the Else branch and ends as 0 again in angle mode.
    ''' </summary>
    Private Sub Winkel_ID_Change(Optional Start As Boolean = False)
        If Start = True Then
            If Winkel_ID = 0 Then
                Winkel_ID = 1
            Else
                Winkel_ID = 0
            End If
        End If

        ' Winkel_ID 0 here means switching into ID mode: the button shows "ID" in orange and both
        ' lists get the five ID cut types.
        If Winkel_ID = 0 Then
            cmdWinkel_ID.Text = "ID"
            cmdWinkel_ID.BackColor = Color.FromArgb(255, 128, 0)
            Winkel_ID = 1


            lstAnGehrung.Items.Clear()
            lstAnGehrung.Items.AddRange({_Cut45, _Cut90, _CutSpitz, _Cut4, _Cut5})
            ' Selecting the first entry gives the lists a Text that matches a Select Case branch
            ' in OnCut_Changed and OffCut_Changed; with no match those methods would leave the old
            ' values in place.
            lstAnGehrung.SelectedIndex = 0
            lstAbGehrung.Items.Clear()
            lstAbGehrung.Items.AddRange({_Cut45, _Cut90, _CutSpitz, _Cut4, _Cut5})
            lstAbGehrung.SelectedIndex = 0

            ' The on-cut and off-cut values are recomputed from the new selections, so the ids and
            ' angles fit the new mode.
            OnCut_Changed()
            OffCut_Changed()
        Else
            ' Angle mode offers only three cut types; the ID-only entries such as _CutSpitz are
            ' dropped, and _CutZwischen is added.
            cmdWinkel_ID.Text = "Winkel"
            cmdWinkel_ID.BackColor = Color.LightGray
            Winkel_ID = 0


            lstAnGehrung.Items.Clear()
            lstAnGehrung.Items.AddRange({_Cut45, _Cut90, _CutZwischen})
            lstAnGehrung.SelectedIndex = 0
            lstAbGehrung.Items.Clear()
            lstAbGehrung.Items.AddRange({_Cut45, _Cut90, _CutZwischen})
            lstAbGehrung.SelectedIndex = 0
            OnCut_Changed()
            OffCut_Changed()
        End If
    End Sub

    ''' <summary>
    ''' Derives the on-cut fields from lstAnGehrung.Text. In angle mode oncutid is always 0 and the
    ''' angle carries the meaning (45, 90, or set through AnSchnittWinkel for an intermediate cut).
    ''' In ID mode AnWinkel is 0 and oncutid is 1 to 5 by list entry. KappAn is set to 0.0, except
    ''' for ids 3 to 5, which show the Kapp height group and call Kapp_AN instead. Text that matches
    ''' no case leaves every field unchanged.
    ''' </summary>
    Sub OnCut_Changed()

        If Winkel_ID = 0 Then
            Select Case lstAnGehrung.Text
                Case _Cut45
                    grpkapphöhean.Visible = False
                    grpZwischenwinkelAn.Visible = False
                    oncutid = 0
                    AnWinkel = 45.0
                    KappAn = 0.0
                Case _Cut90
                    grpkapphöhean.Visible = False
                    grpZwischenwinkelAn.Visible = False
                    oncutid = 0
                    AnWinkel = 90.0
                    KappAn = 0.0
                ' The angle of an intermediate cut is not fixed here; its input group is made
                ' visible and AnSchnittWinkel is called.
                Case _CutZwischen
                    grpkapphöhean.Visible = False
                    grpZwischenwinkelAn.Visible = True
                    oncutid = 0
                    KappAn = 0.0
                    AnSchnittWinkel()
            End Select
        ElseIf Winkel_ID = 1 Then
            Select Case lstAnGehrung.Text
                Case _Cut45
                    grpkapphöhean.Visible = False
                    grpZwischenwinkelAn.Visible = False
                    oncutid = 1
                    AnWinkel = 0.0
                    KappAn = 0.0
                Case _Cut90
                    grpkapphöhean.Visible = False
                    grpZwischenwinkelAn.Visible = False
                    oncutid = 2
                    AnWinkel = 0.0
                    KappAn = 0.0
                Case _CutSpitz
                    grpkapphöhean.Visible = True
                    grpZwischenwinkelAn.Visible = False
                    oncutid = 3
                    AnWinkel = 0.0
                    Kapp_AN()
                Case _Cut4
                    grpkapphöhean.Visible = True
                    grpZwischenwinkelAn.Visible = False
                    oncutid = 4
                    AnWinkel = 0.0
                    Kapp_AN()
                Case _Cut5
                    grpkapphöhean.Visible = True
                    grpZwischenwinkelAn.Visible = False
                    oncutid = 5
                    AnWinkel = 0.0
                    Kapp_AN()

            End Select
        End If
    End Sub
    ''' <summary>
    ''' Mirror of OnCut_Changed for the off-cut side: it reads lstAbGehrung and sets offcutid,
    ''' AbWinkel, KappAb and the Ab groups by the same table, calling AbSchnittWinkel or Kapp_AB
    ''' where the on-cut side calls the An versions.
    ''' </summary>
    Sub OffCut_Changed()

        If Winkel_ID = 0 Then
            Select Case lstAbGehrung.Text
                Case _Cut45
                    grpkapphöheab.Visible = False
                    grpZwischenwinkelAb.Visible = False
                    offcutid = 0
                    AbWinkel = 45.0
                    KappAb = 0.0
                Case _Cut90
                    grpkapphöheab.Visible = False
                    grpZwischenwinkelAb.Visible = False
                    offcutid = 0
                    AbWinkel = 90.0
                    KappAb = 0.0
                Case _CutZwischen
                    grpkapphöheab.Visible = False
                    grpZwischenwinkelAb.Visible = True
                    offcutid = 0
                    KappAb = 0.0
                    AbSchnittWinkel()
            End Select
        ElseIf Winkel_ID = 1 Then
            Select Case lstAbGehrung.Text
                Case _Cut45
                    grpkapphöheab.Visible = False
                    grpZwischenwinkelAb.Visible = False
                    offcutid = 1
                    AbWinkel = 0.0
                    KappAb = 0.0
                Case _Cut90
                    grpkapphöheab.Visible = False
                    grpZwischenwinkelAb.Visible = False
                    offcutid = 2
                    AbWinkel = 0.0
                    KappAb = 0.0
                Case _CutSpitz
                    grpkapphöheab.Visible = True
                    grpZwischenwinkelAb.Visible = False
                    offcutid = 3
                    AbWinkel = 0.0
                    Kapp_AB()
                Case _Cut4
                    grpkapphöheab.Visible = True
                    grpZwischenwinkelAb.Visible = False
                    offcutid = 4
                    AbWinkel = 0.0
                    Kapp_AB()
                Case _Cut5
                    grpkapphöheab.Visible = True
                    grpZwischenwinkelAb.Visible = False
                    offcutid = 5
                    AbWinkel = 0.0
                    Kapp_AB()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The nine printer items below act as one radio group: each handler checks its own item and
    ''' clears the other eight, so after any of these clicks exactly one printer is checked.
    ''' </summary>
    Private Sub mnuIntermec_Click(sender As Object, e As EventArgs) Handles mnuIntermec.Click
        mnuIntermec.Checked = True
        mnuBluhmauto.Checked = False
        mnuLaser.Checked = False
        mnuSatoauto.Checked = False
        mnuSatoPuffer.Checked = False
        mnuOhneDrucker.Checked = False
        mnuZebraPuffer.Checked = False
        mnuZebraAutomatisch.Checked = False
        mnuToshiba.Checked = False


    End Sub

    Private Sub mnuLaser_Click(sender As Object, e As EventArgs) Handles mnuLaser.Click
        mnuIntermec.Checked = False
        mnuBluhmauto.Checked = False
        mnuLaser.Checked = True
        mnuSatoauto.Checked = False
        mnuSatoPuffer.Checked = False
        mnuOhneDrucker.Checked = False
        mnuZebraPuffer.Checked = False
        mnuZebraAutomatisch.Checked = False
        mnuToshiba.Checked = False

    End Sub

    Private Sub mnuSatoauto_Click(sender As Object, e As EventArgs) Handles mnuSatoauto.Click
        mnuIntermec.Checked = False
        mnuBluhmauto.Checked = False
        mnuLaser.Checked = False
        mnuSatoauto.Checked = True
        mnuSatoPuffer.Checked = False
        mnuOhneDrucker.Checked = False
        mnuZebraPuffer.Checked = False
        mnuZebraAutomatisch.Checked = False
        mnuToshiba.Checked = False

    End Sub

    Private Sub mnuSatoPuffer_Click(sender As Object, e As EventArgs) Handles mnuSatoPuffer.Click
        mnuIntermec.Checked = False
        mnuBluhmauto.Checked = False
        mnuLaser.Checked = False
        mnuSatoauto.Checked = False
        mnuSatoPuffer.Checked = True
        mnuOhneDrucker.Checked = False
        mnuZebraPuffer.Checked = False
        mnuZebraAutomatisch.Checked = False
        mnuToshiba.Checked = False

    End Sub

    Private Sub mnuBluhmauto_Click(sender As Object, e As EventArgs) Handles mnuBluhmauto.Click
        mnuIntermec.Checked = False
        mnuBluhmauto.Checked = True
        mnuLaser.Checked = False
        mnuSatoauto.Checked = False
        mnuSatoPuffer.Checked = False
        mnuOhneDrucker.Checked = False
        mnuZebraPuffer.Checked = False
        mnuZebraAutomatisch.Checked = False
        mnuToshiba.Checked = False

    End Sub

    Private Sub mnuOhneDrucker_Click(sender As Object, e As EventArgs) Handles mnuOhneDrucker.Click
        mnuIntermec.Checked = False
        mnuBluhmauto.Checked = False
        mnuLaser.Checked = False
        mnuSatoauto.Checked = False
        mnuSatoPuffer.Checked = False
        mnuOhneDrucker.Checked = True
        mnuZebraPuffer.Checked = False
        mnuZebraAutomatisch.Checked = False
        mnuToshiba.Checked = False

    End Sub

    Private Sub mnuZebraPuffer_Click(sender As Object, e As EventArgs) Handles mnuZebraPuffer.Click
        mnuIntermec.Checked = False
        mnuBluhmauto.Checked = False
        mnuLaser.Checked = False
        mnuSatoauto.Checked = False
        mnuSatoPuffer.Checked = False
        mnuOhneDrucker.Checked = False
        mnuZebraPuffer.Checked = True
        mnuZebraAutomatisch.Checked = False
        mnuToshiba.Checked = False

    End Sub

    Private Sub mnuZebraAutomatisch_Click(sender As Object, e As EventArgs) Handles mnuZebraAutomatisch.Click
        mnuIntermec.Checked = False
        mnuBluhmauto.Checked = False
        mnuLaser.Checked = False
        mnuSatoauto.Checked = False
        mnuSatoPuffer.Checked = False
        mnuOhneDrucker.Checked = False
        mnuZebraPuffer.Checked = False
        mnuZebraAutomatisch.Checked = True
        mnuToshiba.Checked = False

    End Sub

    Private Sub mnuToshiba_Click(sender As Object, e As EventArgs) Handles mnuToshiba.Click
        mnuIntermec.Checked = False
        mnuBluhmauto.Checked = False
        mnuLaser.Checked = False
        mnuSatoauto.Checked = False
        mnuSatoPuffer.Checked = False
        mnuOhneDrucker.Checked = False
        mnuZebraPuffer.Checked = False
        mnuZebraAutomatisch.Checked = False
        mnuToshiba.Checked = True

    End Sub

    ''' <summary>
    ''' mnuImaje is not part of the printer group; each click just inverts its own check state.
    ''' </summary>
    Private Sub mnuImaje_Click(sender As Object, e As EventArgs) Handles mnuImaje.Click
        If mnuImaje.Checked = True Then
            mnuImaje.Checked = False
        Else
            mnuImaje.Checked = True

        End If


    End Sub


    ''' <summary>
    ''' With automatic steel calculation, the manual length and insertion depth groups are hidden
    ''' and only the correction depth group is shown; unchecking brings back the manual inputs.
    ''' </summary>
    Private Sub optStahlAutoCalc_CheckedChanged(sender As Object, e As EventArgs) Handles optStahlAutoCalc.CheckedChanged
        If optStahlAutoCalc.Checked = True Then
            grpStahllänge.Visible = False
            grpEinschubtiefe.Visible = False
            grpKorrTiefe.Visible = True

        ElseIf optStahlAutoCalc.Checked = False Then
            grpStahllänge.Visible = True
            grpEinschubtiefe.Visible = True
            grpKorrTiefe.Visible = False
        End If
    End Sub

    Private Sub lstStahl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstStahl.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Shared by three option buttons. It reads the Checked state of the buttons, not sender, and
    ''' tests them in order, so the first checked button decides which position inputs are visible.
    ''' If none is checked, nothing changes.
    ''' </summary>
    Private Sub optBabposKeine_CheckedChanged(sender As Object, e As EventArgs) Handles optQuamevexPosAnzahl.CheckedChanged, optBabposKeine.CheckedChanged, optQuamevexPosAbstand.CheckedChanged
        If (optBabposKeine.Checked = True) Then
            txtQuamevexAnzahl.Visible = False
            txtQuamevexSchritte.Visible = False
            grpAnfang.Visible = False
            grpEnde.Visible = False
            grpXPos.Visible = True
            cmdQuamevexAbAnlegen.Visible = True
            chkAnfangEndeKoppeln.Visible = False
            cmdQuamevexMitte.Visible = True
        ElseIf (optQuamevexPosAnzahl.Checked = True) Then
            txtQuamevexAnzahl.Visible = True
            txtQuamevexSchritte.Visible = False
            grpAnfang.Visible = True
            grpEnde.Visible = True
            grpXPos.Visible = False
            cmdQuamevexAbAnlegen.Visible = False
            chkAnfangEndeKoppeln.Visible = True
            cmdQuamevexMitte.Visible = False

        ElseIf (optQuamevexPosAbstand.Checked = True) Then
            txtQuamevexAnzahl.Visible = True
            txtQuamevexSchritte.Visible = True
            grpAnfang.Visible = True
            grpEnde.Visible = False
            grpXPos.Visible = False
            cmdQuamevexAbAnlegen.Visible = True
            chkAnfangEndeKoppeln.Visible = False
            cmdQuamevexMitte.Visible = True

        ElseIf (optQuamevexPosAnzahlSymetrisch.Checked = True) Then
            txtQuamevexAnzahl.Visible = True
            txtQuamevexSchritte.Visible = False
            grpAnfang.Visible = False
            grpEnde.Visible = False
            grpXPos.Visible = False
            cmdQuamevexAbAnlegen.Visible = False
            chkAnfangEndeKoppeln.Visible = False
            cmdQuamevexMitte.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' While chkAnfangEndeKoppeln is checked, every edit of the start value is copied into the end
    ''' value; edits to the end field are not copied back.
    ''' </summary>
    Private Sub AnfangEndeKoppeln() Handles txtBabposAnfang.TextChanged
        If (chkAnfangEndeKoppeln.Checked = True) Then

            txtBabposEnde.Text = txtBabposAnfang.Text

        End If
    End Sub


    ''' <summary>
    ''' Both MouseClick and MouseDoubleClick land here. The event is stored in _ClickMouseEvent and
    ''' acted on later by the timer, so the last press decides the button and the position. The
    ''' first press starts the timer; a later press counts as a double click only if it comes within
    ''' SystemInformation.DoubleClickTime.
    ''' </summary>
    Public Sub panzeichnen_Click(sender As Object, e As MouseEventArgs) Handles panZeichen.MouseClick, panZeichen.MouseDoubleClick
        _ClickMouseEvent = e
        If (_isFirstClick = True) Then
            _isFirstClick = False
            _doubleClickTimer.Start()

        Else
            ' The Not > test means a press at exactly the double-click time still counts as a
            ' double click.
            If Not _milliseconds > SystemInformation.DoubleClickTime Then
                _isDoubleClick = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on each tick until the double-click time has passed; for example, 500 ms takes five
    ''' ticks. It then acts once on the stored event and resets the three state fields. Even a
    ''' single click therefore takes effect only after this delay.
    ''' </summary>
    Private Sub _CheckDBL_Click(sender As Object, e As EventArgs) Handles _doubleClickTimer.Tick
        _milliseconds += 100

        If _milliseconds >= SystemInformation.DoubleClickTime Then
            _doubleClickTimer.Stop()

            If (_isDoubleClick) Then
                Select Case _ClickMouseEvent.Button
                    Case MouseButtons.Left
                        ' A left double click writes the clicked X, as a value, into txtXpos only
                        ' while no marker is active; with a marker it does nothing.
                        If _XMark Then
                        Else
                            _SetXPos(_ClickMouseEvent)
                        End If


                    Case MouseButtons.Right
                        ' A right double click writes the marker position into txtXpos, converted
                        ' with the same 4.375 * x - 20 formula; _XMarkPos = 16 gives 50.
                        txtXpos.Text = CStr(Math.Round((4.375 * _XMarkPos) - 20.0))
                End Select
            Else
                Select Case _ClickMouseEvent.Button
                    Case MouseButtons.Left
                        ' A single left click focuses the panel and turns the marker on or off; a
                        ' single right click does nothing.
                        panZeichen.Focus()
                        _Marker()
                    Case MouseButtons.Right

                End Select
            End If

            ' Reset so that the next press starts a new sequence.
            _isFirstClick = True
            _isDoubleClick = False
            _milliseconds = 0
        End If
    End Sub
    ''' <summary>
    ''' Moves the active marker by one value unit per wheel notch. Delta / MouseWheelScrollDelta is
    ''' 1 for a standard notch, and dividing by 4.375 undoes the display scale, so _XMarkPos 16
    ''' (value 50) becomes about 16.23 (value 51). Without a marker the wheel is ignored.
    ''' </summary>
    Private Sub _MouseWheel(sender As Object, e As MouseEventArgs) Handles panZeichen.MouseWheel
        If _XMark Then
            _XMarkPos += (CDbl(e.Delta) / CDbl(SystemInformation.MouseWheelScrollDelta)) / 4.375
            txtmouse.Text = CStr(Math.Round((4.375 * _XMarkPos) - 20.0))
            Visualisierung.ZeichneTeil()

        End If
    End Sub

    ''' <summary>
    ''' Keeps txtmouse 10 pixels right of the cursor at the top edge and shows the converted value
    ''' there; while a marker is active, the label stays at the marker instead of following the
    ''' mouse.
    ''' </summary>
    Private Sub txtMouse_update(sender As Object, e As MouseEventArgs) Handles panZeichen.MouseMove

        If _XMark Then
            With txtmouse
                .Location = New Point(CInt(_XMarkPos + 10.0), 0)
                .Text = CStr(Math.Round((4.375 * _XMarkPos) - 20.0))
            End With
        Else
            With txtmouse
                .Location = New Point(e.X + 10, 0)
                ' Conversion example: e.X = 100 gives 4.375 * 100 - 20 = 417.5, which Math.Round
                ' rounds to the even 418.
                .Text = CStr(Math.Round((4.375 * e.X) - 20.0))
            End With
        End If
    End Sub


    ''' <summary>
    ''' Converts the click X with the same formula as the display, so txtXpos gets the value
    ''' txtmouse showed at that spot.
    ''' </summary>
    Private Sub _SetXPos(e As MouseEventArgs)
        txtXpos.Text = CStr(Math.Round((4.375 * e.X) - 20.0))
    End Sub

    ''' <summary>
    ''' Every Paint of panZeichen redraws through Visualisierung.ZeichneTeil.
    ''' </summary>
    Private Sub _Zeichnen(sender As Object, e As PaintEventArgs) Handles panZeichen.Paint
        Visualisierung.ZeichneTeil()
    End Sub

    ''' <summary>
    ''' Action for a single left click: it turns the marker off, or turns it on at the X of the
    ''' stored click, and then redraws through the same call the Paint handler uses.
    ''' </summary>
    Private Sub _Marker()
        If _XMark Then
            _XMark = False
            Visualisierung.ZeichneTeil()
        Else
            _XMark = True
            _XMarkPos = _ClickMouseEvent.X
            Visualisierung.ZeichneTeil()
        End If

    End Sub


End Class
