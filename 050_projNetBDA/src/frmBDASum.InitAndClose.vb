' Code behind a summary form with menus, a chart and a selection combo box, covering setup,
' display and teardown. The constructor and the Load handler both call readMenuWahl, and every
' close path calls writeMenuWahl first. The form object stays alive for reuse: a user close or
' Escape only hides it. Resources are released only by frmEnde or by a close the user did not
' start. Callers open it through the Show overload, which fills the selection list and makes sure
' fRes exists.
Imports C1.Win.C1TrueDBGrid
Imports C1.C1Excel
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb

Imports ProjNetMain.clsFormRes
Imports ProjNetMain
Imports System.Drawing.Printing

Partial Class frmBDASum
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created on demand by initFrmResourcen or Show, and closed in the teardown paths. The same
    ''' instance is kept across hide and show cycles.
    ''' </summary>
    Private WithEvents fRes As clsFormRes
    ''' <summary>
    ''' Declared WithEvents so its print events can be handled in this class. It is created in the
    ''' Load handler.
    ''' </summary>
    Private WithEvents pd As PrintDocument


    ''' <summary>
    ''' Each form instance starts with its own empty lists.
    ''' </summary>
    Dim arrAutom As New ArrayList
    Dim arrFault As New ArrayList
    Dim arrStop As New ArrayList
    Dim arrs3 As New ArrayList
    Dim arrs4 As New ArrayList
    Dim arrd As New ArrayList
    Dim arrMsg As New ArrayList

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' Errors from setup are swallowed so that building the form never fails.
        Try
            setFixProperties()
            readMenuWahl()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmBDASum_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Runs before the close reason is checked, so menu choices are written even when the close
        ' becomes a hide.
        Try
            writeMenuWahl()
        Catch ex1 As Exception

        End Try

        Try
            ' A user close is turned into a hide so the form can be shown again without rebuilding
            ' it. Exit Sub skips the resource cleanup below.
            If (e.CloseReason = CloseReason.UserClosing) Then
                Me.Hide()
                e.Cancel = True
                Exit Sub
            End If
        Catch ex1 As Exception

        End Try
        Try
            ' Reached only when the close was not started by the user, for example by the owner or
            ' the application.
            Me.delGridRes()
            fRes.close()
        Catch ex1 As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Explicit teardown that mirrors the non-user close path. It also checks fRes for Nothing,
    ''' because fRes may never have been created if Show or initFrmResourcen was not called. It does
    ''' not close or dispose the form itself.
    ''' </summary>
    Public Sub frmEnde()

        Try
            writeMenuWahl()
        Catch ex1 As Exception

        End Try

        Try
            Me.delGridRes()
            If (Not fRes Is Nothing) Then fRes.close()
        Catch ex1 As Exception

        End Try
    End Sub

    Private Sub frmBDASum_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Try
            ' Escape hides the form just as a user close does, and marks the key as handled.
            If (e.KeyCode = Keys.Escape) Then
                Try
                    e.Handled = True
                    Hide()
                Catch exp As Exception

                End Try
                Exit Sub
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes style and icon information into the Tag of each export, display, print and window
    ''' menu item.
    ''' </summary>
    Public Sub setFixProperties()
        Try
            app.WriteStyleIconInfoToCtrlTag(Me.mnuExport, projStyleIcons.StyleIcons.DefIconNames.Export, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuExportToExcel, projStyleIcons.StyleIcons.DefIconNames.Bda_ExportToExcel, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuExportToMDB, projStyleIcons.StyleIcons.DefIconNames.Bda_ExportToDatabase, -1)

            app.WriteStyleIconInfoToCtrlTag(Me.mnuProduktionsanzeige, projStyleIcons.StyleIcons.DefIconNames.Dashboard, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuProdanzeigeProduktionszahlen, projStyleIcons.StyleIcons.DefIconNames.Bda_ProduktionCounts, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuProdanzeigeWartungszahlen, projStyleIcons.StyleIcons.DefIconNames.Bda_WartungZahlen, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuProdanzeigeBearbeitungszahlen, projStyleIcons.StyleIcons.DefIconNames.Bda_SummenBearb, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuProdanzeigeTeilezahlen, projStyleIcons.StyleIcons.DefIconNames.Bda_SummenTeile, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuMeldungenSummiert, projStyleIcons.StyleIcons.DefIconNames.Bda_MeldungSummiert, -1)

            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrint, projStyleIcons.StyleIcons.DefIconNames.Print, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrintChart, projStyleIcons.StyleIcons.DefIconNames.PrintChart, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrintFormular, projStyleIcons.StyleIcons.DefIconNames.PrintFormular, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrintMeldungen, projStyleIcons.StyleIcons.DefIconNames.PrintMessages, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrintProduktionszeiten, projStyleIcons.StyleIcons.DefIconNames.PrintProductionTimes, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrintProduktionszahlen, projStyleIcons.StyleIcons.DefIconNames.PrintProductionNumbers, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrintUebersicht, projStyleIcons.StyleIcons.DefIconNames.PrintReportList, -1)

            app.WriteStyleIconInfoToCtrlTag(Me.Scale11ToolStripMenuItem, projStyleIcons.StyleIcons.DefIconNames.Bda_Zoom1To1, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuRefresh, projStyleIcons.StyleIcons.DefIconNames.Refresh, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuExit, projStyleIcons.StyleIcons.DefIconNames.CloseWindow, -1)

        Catch exp As Exception

        End Try
    End Sub


    Private Sub frmBDASum_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            ' A fresh PrintDocument is created on each Load.
            pd = New PrintDocument
        Catch ex As Exception

        End Try

        Try
            readMenuWahl()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reuses the existing fRes by reloading it, or creates it the first time. It then refreshes
    ''' the shown state of every grouping, display-mode and summed-messages menu item.
    ''' </summary>
    Public Sub initFrmResourcen()

        Try
            If (Not fRes Is Nothing) Then
                fRes.reload()
            Else
                fRes = New clsFormRes(CType(Me, Form), Me.Name, "BDA", CType(New PictureBox, Control), Nothing, False, Nothing, "", True, 0)
            End If

            showActivState(mnuProdanzeigeGroup)
            showActivState(mnuProdanzeigeGroupJob)
            showActivState(mnuProdanzeigeGroupProfile)
            showActivState(mnuProdanzeigeGroupColor)
            showActivState(mnuTeileanzeigeGroup)
            showActivState(mnuTeileanzeigeGroupJob)
            showActivState(mnuTeileanzeigeGroupProfil)
            showActivState(mnuTeileanzeigeGroupColor)
            showActivState(mnuTeileanzeigeGroupCommission)
            showActivState(mnuTeileanzeigeGroupDesignation)

            showActivState(mnuProdanzeigeProduktionszahlen)
            showActivState(mnuProdanzeigeTeilezahlen)
            showActivState(mnuProdanzeigeBearbeitungszahlen)
            showActivState(mnuProdanzeigeWartungszahlen)

            showActivState(mnuMeldungenSummiert)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the form for a time span and a set of choices. The key of each entry in dic is its
    ''' label in the combo box, and its value is kept in dicWahl.
    ''' </summary>
    Public Overloads Sub Show(ByVal zeitSpanne As frmBDASum.enumZeitSpanne, ByVal dic As Dictionary(Of String, String))
        Try

            ' Turns the flagProdZahlen mode into exactly one checked display menu item: "Teile"
            ' checks Produktionszahlen, "Tool" checks Wartungszahlen, "Toollist" checks
            ' Bearbeitungszahlen, and "PieceReady" checks Teilezahlen. Any other value leaves the
            ' current checks unchanged.
            Select Case (flagProdZahlen)
                Case "Teile"
                    mnuProdanzeigeProduktionszahlen.Checked = True
                    mnuProdanzeigeBearbeitungszahlen.Checked = False
                    mnuProdanzeigeWartungszahlen.Checked = False
                    mnuProdanzeigeTeilezahlen.Checked = False
                Case "Tool"
                    mnuProdanzeigeProduktionszahlen.Checked = False
                    mnuProdanzeigeBearbeitungszahlen.Checked = False
                    mnuProdanzeigeWartungszahlen.Checked = True
                    mnuProdanzeigeTeilezahlen.Checked = False
                Case "Toollist"
                    mnuProdanzeigeProduktionszahlen.Checked = False
                    mnuProdanzeigeBearbeitungszahlen.Checked = True
                    mnuProdanzeigeWartungszahlen.Checked = False
                    mnuProdanzeigeTeilezahlen.Checked = False
                Case "PieceReady"
                    mnuProdanzeigeProduktionszahlen.Checked = False
                    mnuProdanzeigeBearbeitungszahlen.Checked = False
                    mnuProdanzeigeWartungszahlen.Checked = False
                    mnuProdanzeigeTeilezahlen.Checked = True
            End Select

        Catch ex As Exception

        End Try

        Try
            ' Same construction as in initFrmResourcen, so Show also works when initFrmResourcen
            ' was not called first.
            If (fRes Is Nothing) Then
                fRes = New clsFormRes(CType(Me, Form), Me.Name, "BDA", CType(New PictureBox, Control), Nothing, False, Nothing, "", True, 0)
            End If
            C1Chart1.ContextMenuStrip = mnuContextChart
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try


        Try
            spanne = zeitSpanne
            ' dicWahl is rebuilt rather than reused, so choices from an earlier Show do not carry
            ' over.
            dicWahl = New Dictionary(Of String, String)
            cboWahl.Items.Clear()
            For Each waehlItem As KeyValuePair(Of String, String) In dic
                dicWahl.Add(waehlItem.Key, waehlItem.Value)
                ' Each key is inserted at index 0, so the combo lists keys in the reverse order of
                ' the dictionary. For example, keys A, B, C appear as C, B, A, and index 0 is the
                ' last key enumerated.
                cboWahl.Items.Insert(0, waehlItem.Key)
            Next

            If (cboWahl.Items.Count = 0) Then
                app.msgBoxComm(app.resStr("No Data found!"))
            End If
            ' Clearing the items resets the selection to -1, so this branch normally runs. aktSql
            ' and flagFirstTime are set before the index changes, so code that reacts to the
            ' selection change sees them. If the list is empty, setting index 0 throws, and the
            ' catch leaves aktSql empty.
            If (cboWahl.SelectedIndex = -1) Then
                aktSql = ""
                flagFirstTime = True
                cboWahl.SelectedIndex = 0
            End If

        Catch ex As Exception
            aktSql = ""
        End Try
        Try

            ' In office mode the form is only maximized here. Otherwise app.showFrm is responsible
            ' for displaying it.
            If (app.isOffice) Then
                Me.WindowState = FormWindowState.Maximized
            Else
                Try
                    app.showFrm(Me, "")
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
