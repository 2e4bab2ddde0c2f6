' Shows connection data in a grid. In the SPSHand region, Enter key presses go to cHand to set and
' clear a bit for the current grid row. When the form is activated it writes True to the PLC
' variable named in plcVarMachineMenuAktiv and rebinds to the active connection. When it closes it
' writes False, fires a user text event and calls aktFinalyse; a close by the user is turned into
' a hide that returns focus to the parent form. Static flags in the Activated handler and in
' loadForm stop these routines from running again while they already run.
Imports System.Threading
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1TrueDBGrid
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Friend NewStart As Boolean
    ''' <summary>
    ''' Parent form passed to the constructor; it gets the focus back when the user's close is
    ''' turned into a hide.
    ''' </summary>
    Private pf As Form
    Private WithEvents cFormRes As clsFormRes
    Private WithEvents cGridRes As clsGridRes
    Private WithEvents ToolMenuStrip As System.Windows.Forms.MenuStrip
    Private WithEvents SysMenuStrip As System.Windows.Forms.MenuStrip


    ''' <summary>
    ''' Sets currendRegion before rebinding so the stored region matches the data just bound, then
    ''' lets cBuild resize the form to the new content.
    ''' </summary>
    Friend Sub showHand()
        Try

            currendRegion = clsConnBuilder.enumRegion.SPSHand
            Call rebind(clsConnBuilder.enumRegion.SPSHand)
            cBuild.resizeFrm(Me)

        Catch ex As Exception

        End Try

    End Sub

    Friend Sub reInit(Optional ByVal startup As Boolean = False)
        'Subroutine: reInit
        '--------------------------------------------------------------
        'Reinitialisieren der angezeigten Form
        '  
        'Parameter:  startup - Boolean - default = False
        '              - True -> Aufruf aus Laden Form
        '              - False -> Aufruf aus UserSwitch
        '
        'Variablen:
        '--------------------------------------------------------------
        'Historie: 23.04.2010 - Erstellt
        '
        '--------------------------------------------------------------
        Try
            'Aufruf aus Laden Form
            init = False
            ' Hiding and showing a visible form raises Activated again, and because init was just
            ' cleared, that handler rebinds the grid.
            If Me.Visible = True Then
                'Aufruf aus FromSwitch Click
                Me.Visible = False
                Me.Visible = True
            Else
                'Aufruf aus Loginswitch
                If startup = False Then

                    fillFlex()

                End If
            End If

        Catch ex As Exception
        End Try
    End Sub
    Private currendRegion As clsConnBuilder.enumRegion = clsConnBuilder.enumRegion.None
    ''' <summary>
    ''' Passes a pending edit flag from cGridRes to cWriteMaschdat and then resets the grid flag, so
    ''' each change is reported once; nothing happens if either object is Nothing.
    ''' </summary>
    Private Sub cellDataChanged()
        Try
            If cGridRes Is Nothing = False Then
                If cWriteMaschdat Is Nothing = False Then
                    If cGridRes.cellValueChanged Then
                        cWriteMaschdat.cellDataChanged = True
                        cGridRes.cellValueChanged = False

                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' The static flag is shared by every call of this handler and blocks re-entry while a
        ' rebind or PLC write runs; it is cleared at both exits below.
        Static overlapping As Boolean = False

        If overlapping Then Exit Sub
        overlapping = True

        Try
            ' An empty variable name means no PLC variable is configured, so nothing is written.
            If plcVarMachineMenuAktiv <> "" Then
                cAds.WriteToPLC(plcVarMachineMenuAktiv, True, True)

            End If
        Catch ex As Exception

        End Try
        Try
            If init = False Then
                Try

                    If aktClsConn Is Nothing = False Then

                        ' Rebinds to the active connection only if colData still holds its id;
                        ' otherwise it falls back to the default binding.
                        If colData.Contains(aktClsConn.id) Then ' gefunden Vorfahre aktive Connection
                            rebind(aktClsConn.id)

                        Else
                            rebind()
                        End If
                    Else
                        rebind()

                    End If

                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception

        End Try
        Try
            ' Clears the flag before this early exit so the next activation is not blocked.
            If cHand Is Nothing Then
                overlapping = False
                Exit Sub
            End If
            If aktClsConn.region = clsConnBuilder.enumRegion.SPSHand Then
                ' Tells cHand the selected row only in SPSHand; in any other region it passes -1.
                cHand.rowChange(grid1.Row)
            Else
                cHand.rowChange(-1)
            End If


        Catch ex As Exception

        End Try

        overlapping = False
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Prg beim Click auf X nicht beenden nur hiden und return auf parentform
        Try
            If plcVarMachineMenuAktiv <> "" Then
                cAds.WriteToPLC(plcVarMachineMenuAktiv, False, True)

            End If
        Catch ex As Exception

        End Try
        Try
            Call cBuild.fireUserTextEvent("frmMain", "Closing")
        Catch ex As Exception

        End Try

        Try
            Call aktFinalyse()
        Catch ex As Exception

        End Try

        ' A user close is cancelled and the form is only hidden, so it can be shown again. Any
        ' other close reason hands over pending cell edits and then closes and releases the grid
        ' and form helpers.
        If e.CloseReason = CloseReason.UserClosing Then

            e.Cancel = True
            Try
                Me.Hide()
                If pf Is Nothing = False Then
                    pf.Focus()
                End If
            Catch ex As Exception

            End Try
        Else
            Try
                cellDataChanged()
            Catch ex As Exception

            End Try
            Try
                cGridRes.close()
                cFormRes.close()
                cGridRes = Nothing
                cFormRes = Nothing
            Catch ex As Exception

            End Try

        End If


    End Sub

    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try
            If e.KeyCode = Keys.Escape Then
                ' While a grid cell is being edited, Escape is left to the editor, so the form is
                ' not closed.
                If grid1.EditActive Then
                Else
                    e.Handled = True
                    Call formClose()
                End If
            End If

            If aktClsConn Is Nothing Then Exit Sub

            If aktClsConn.region = clsConnBuilder.enumRegion.SPSHand Then

                If grid1.Focused Then
                    ' Enter works as a push button only when manualSetBitRule is above 1 and the
                    ' grid has focus: the bit for the current row is set on key down and cleared
                    ' on key up.
                    If manualSetBitRule > 1 Then
                        If e.KeyCode = Keys.Enter Then
                            cHand.setBit(grid1.Row)
                            e.Handled = True
                        End If
                    End If
                End If

            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub frmMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        Try
            If aktClsConn Is Nothing Then Exit Sub
            If aktClsConn.region = clsConnBuilder.enumRegion.SPSHand Then
                If e.KeyCode = Keys.Enter Then
                    ' The bit is cleared on release no matter which control has focus or what the
                    ' rule value is, so a bit set on key down does not stay set.
                    cHand.clearBit()
                    If grid1.Focused Then
                        e.Handled = True
                    End If
                End If
            End If

        Catch ex As Exception

        End Try


    End Sub
    Private init As Boolean
    Private showTree As Boolean = True
    Private Const TreeConfigFile As String = "\System\MaschTreeInvisibleAreas.dat"

    Friend Sub loadForm()
        Static overlapping As Boolean
        ' A call that finds the static flag already set returns at once; the flag is set here and
        ' not cleared in this routine.
        If overlapping Then Exit Sub
        overlapping = True
        Try

            Me.KeyPreview = True

            Try
                showTree = True
                flex.Enabled = True
                flex.Visible = True

            Catch ex As Exception

            End Try
            Call rebind()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Hides the form instead of closing it, so FormClosing and its PLC write do not run on this
    ''' path.
    ''' </summary>
    Public Sub formClose()
        Try
            aktFinalyse()
        Catch ex As Exception

        End Try
        Try
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


            Me.KeyPreview = True

            Try
                showTree = True
                flex.Enabled = True
                flex.Visible = True
            Catch ex As Exception

            End Try
            ' The load event only rebinds when there is no active connection; otherwise the
            ' Activated handler binds to that connection.
            If aktClsConn Is Nothing Then
                rebind()
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private flagRebind As Boolean
    Friend splitMainDist As Integer

    Private blockSplit As Boolean

    Public Sub New(ByVal parendForm As Form)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        If Not parendForm Is Nothing Then
            ' The parent is stored only when one is given; with Nothing, closing just hides the
            ' form.
            pf = parendForm

        End If
        ' The invisible-column setup and the grid setup come before the PLC connect, so they are
        ' already done when adsUpdateShowWindowId first runs.
        initInvisibleCols()
        initFlex()
        Try


            'Connect auf PLCId für Show und Activate -> aktivieren des Fensters
            cAds.addConnect(".ShowWindow.show", "ShowWindow", "ShowWindow", "ShowWindow", AddressOf adsUpdateShowWindowId, 0, False)

        Catch ex As Exception

        End Try

    End Sub

    Friend colInvisibleBereich As Collection
    Friend colInvisibleVars As Collection
    Private flagRefreshVisible As Boolean = False
    Private Const VisibleVarsConfigFile As String = "\System\MaschVisibleVars.dat"
    Private gridEditRow As Integer

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

End Class
