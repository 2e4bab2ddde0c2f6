' Sets up and tears down the production data form. initFrm restores the saved menu choice, starts
' fresh lookup dictionaries, reads the machines, creates the resource helper fRes and picks which
' menus to show. It then either shows the form or, for a hidden start, sets doExport instead.
' setFixProperties and initFrmResourcen tag the menus with icons and refresh their shown state. On
' closing, writeMenuWahl saves the menu choice, then the worker is cancelled, grid resources are
' freed and fRes is closed. Each step has its own Try, so one failing step does not stop the later
' ones.
Imports C1.Win.C1Chart
Imports ProjNetMain
Imports projStyleIcons

Partial Friend Class frmBDAStart
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cancelled and disposed in both FormClosing and frmEnde. If WorkerSupportsCancellation is
    ''' off, CancelAsync throws, and the empty Catch swallows it.
    ''' </summary>
    Private WithEvents work As New System.ComponentModel.BackgroundWorker                    ' für Hintergrundarbeiten
    ''' <summary>
    ''' Created lazily, either by initFrm or by initFrmResourcen, and closed during teardown.
    ''' </summary>
    Private WithEvents fRes As clsFormRes
    ' pro Dictionary ein gleichgeschalteter Index und eine Text-RecordId

    Private WithEvents pd As Drawing.Printing.PrintDocument

    ''' <summary>
    ''' A close started by the user is cancelled and handed to closeMe. Any other close reason runs
    ''' the full teardown below.
    ''' </summary>
    Private Sub frmBDAStart_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


        ' Runs before the close reason is checked, so the menu choice is saved even when the close
        ' is cancelled.
        Call writeMenuWahl()
        Try
            ' Setting e.Cancel keeps the form open, so closeMe decides what actually happens. Exit
            ' Sub skips the teardown for this case.
            If e.CloseReason = CloseReason.UserClosing Then
                Call closeMe()
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            work.CancelAsync()
            work.Dispose()
        Catch ex As Exception
        End Try
        Try
            ' Clears the shared reference fBDA before the grid and form resources are released.
            fBDA = Nothing
            delGridRes()
            ' If fRes was never created, this call throws into the empty Catch, and the sub simply
            ' ends.
            fRes.close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same teardown as the non-user close path, but it can be called from outside. It leaves fBDA
    ''' set and checks fRes for Nothing before closing it.
    ''' </summary>
    Public Sub frmEnde()
        Try
            writeMenuWahl()
        Catch ex As Exception
        End Try
        Try
            work.CancelAsync()
            work.Dispose()
        Catch ex As Exception
        End Try
        Try
            delGridRes()
            If fRes IsNot Nothing Then
                fRes.close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes icon info into each menu item's Tag, always passing -1. A single Try covers all the
    ''' calls, so the first failure leaves every later item untagged.
    ''' </summary>
    Public Sub setFixProperties()
        Try
            ' Record navigation gets first/previous/next/last icons. The date navigation below
            ' reuses the same four icons.
            app.WriteStyleIconInfoToCtrlTag(Me.mnuErsterEintrag, StyleIcons.DefIconNames.first, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuMinusEintrag, StyleIcons.DefIconNames.previous, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPlusEintrag, StyleIcons.DefIconNames.next_, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuLetzterEintrag, StyleIcons.DefIconNames.last, -1)

            app.WriteStyleIconInfoToCtrlTag(Me.mnuMinDate, StyleIcons.DefIconNames.first, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuMinusDate, StyleIcons.DefIconNames.previous, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPlusDate, StyleIcons.DefIconNames.next_, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuMaxDate, StyleIcons.DefIconNames.last, -1)

            app.WriteStyleIconInfoToCtrlTag(Me.mnuExport, StyleIcons.DefIconNames.ffto_chart_business, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuExportToExcel, StyleIcons.DefIconNames.Bda_ExportToExcel, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuExportToMDB, StyleIcons.DefIconNames.Bda_ExportToDatabase, -1)

            app.WriteStyleIconInfoToCtrlTag(Me.mnuMachine, StyleIcons.DefIconNames.Bda_Machine, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuDeleteCurrentMachine, StyleIcons.DefIconNames.Bda_MachineDelete, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuInsNewMachnie, StyleIcons.DefIconNames.Bda_MachineAdd, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuSetCurrentMachineCircleTime, StyleIcons.DefIconNames.pie_chart, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuInsNewMachineFilename, StyleIcons.DefIconNames.add_document, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuInsNewMachineConnectionstring, StyleIcons.DefIconNames.add_to_cart, -1)
            'mnuProduktions anzeige
            app.WriteStyleIconInfoToCtrlTag(Me.mnuUebersichten, StyleIcons.DefIconNames.star, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuJahr, StyleIcons.DefIconNames.Bda_CalYearView, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuMonat, StyleIcons.DefIconNames.Bda_CalMonthView, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuWoche, StyleIcons.DefIconNames.Bda_CalWeekView, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuProduktionsanzeige, StyleIcons.DefIconNames.presentation, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuProdanzeigeProduktionszahlen, StyleIcons.DefIconNames.application_chart_line, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuProdanzeigeWartungszahlen, StyleIcons.DefIconNames.application_chart_line, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuProdanzeigeBearbeitungszahlen, StyleIcons.DefIconNames.application_chart_line, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuProdanzeigeTeilezahlen, StyleIcons.DefIconNames.application_chart_line, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuMeldungenSummiert, StyleIcons.DefIconNames.application_chart_line, -1)

            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrint, StyleIcons.DefIconNames.printer, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrintChart, StyleIcons.DefIconNames.chart_bar, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrintFormular, StyleIcons.DefIconNames.database, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrintMeldungen, StyleIcons.DefIconNames.exchange, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrintProduktionszeiten, StyleIcons.DefIconNames.application_chart_line, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrintProduktionszahlen, StyleIcons.DefIconNames.application_chart_line, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuPrintUebersicht, StyleIcons.DefIconNames.graph_business_pie, -1)
            'Wartung
            app.WriteStyleIconInfoToCtrlTag(Me.mnuWartung, StyleIcons.DefIconNames.Bda_Wartung, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuEditFaultMsgTexte, StyleIcons.DefIconNames.tools, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuEdit, StyleIcons.DefIconNames.document_edit, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuSystem, StyleIcons.DefIconNames.IE, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.Scale11ToolStripMenuItem, StyleIcons.DefIconNames.Bda_Zoom1To1, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuRefresh, StyleIcons.DefIconNames.refresh, -1)
            app.WriteStyleIconInfoToCtrlTag(Me.mnuExit, StyleIcons.DefIconNames.close, -1)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With vis False the form stays hidden and doExport is set to 2. With vis True (the default)
    ''' the form is shown at the end.
    ''' </summary>
    Public Sub initFrm(Optional ByVal vis As Boolean = True)
        Try
            Try
                ' Hidden first, so the menus and data can be rebuilt without being seen. A failure
                ' here is ignored.
                Me.Visible = False
            Catch ex As Exception
                'den Mist darf er auch in einem nicht sichtbaren Bildschirm lassen
            End Try
            ' Restores the menu choice that writeMenuWahl saved when the form was last closed.
            Call readMenuWahl()


            Try
                ' If flagProdZahlen is still empty after the menu choice is restored, "Teile" is
                ' used.
                If flagProdZahlen = "" Then flagProdZahlen = "Teile"
            Catch ex As Exception
            End Try

            Try
                ' New instances on every call, so calling initFrm again drops all earlier period
                ' entries.
                dicDay = New Dictionary(Of String, String)
                dicWoche = New Dictionary(Of String, String)
                dicMonat = New Dictionary(Of String, String)
                dicJahr = New Dictionary(Of String, String)
            Catch ex As Exception
            End Try

            Try
                ' The machine lookups and the current machine and path are reset before
                ' readMachine runs.
                dicMachine = New Dictionary(Of String, String)
                dicIndex = New Dictionary(Of String, Long)
                aktMachine = ""
                aktmPath = ""
            Catch ex As Exception
            End Try

            Try
                readMachine()
            Catch ex As Exception
                ' Unlike most blocks here, a failure to read the machines is shown to the user
                ' rather than swallowed.
                app.msgBoxComm(ex)
            End Try

            Try
                ' Only created if missing. initFrmResourcen passes the same arguments when it has
                ' to create fRes.
                If fRes Is Nothing Then
                    fRes = New clsFormRes(Me, Me.Name, "BDA", New PictureBox, Nothing, False, Nothing, "", True, 0)
                End If
                ' The chart and the left selection panel share one context menu.
                c1Chart1.ContextMenuStrip = mnuContextChart

                Me.SplitAuswahl.Panel1.ContextMenuStrip = mnuContextChart
            Catch ex As Exception
                app.msgBoxComm(ex)
            End Try
            Try
                ' Any value above 0 shows the system and maintenance menus. A value of 0 or less
                ' hides both.
                If flagMachineVersion > 0 Then
                    mnuSystem.Visible = True
                    mnuWartung.Visible = True
                Else
                    mnuSystem.Visible = False
                    mnuWartung.Visible = False
                End If
            Catch ex As Exception
            End Try

            Try
                ' flagRefresh is set to 2 on every call. doExport is changed only for a hidden
                ' start and is otherwise left as it was.
                flagRefresh = 2
                If vis = False Then
                    doExport = 2
                End If

            Catch ex As Exception
                app.msgBoxComm(ex)
            End Try
            Try
                If vis Then
                    Me.Visible = True
                    ' The form is maximized only when it is being shown and app.isOffice() returns
                    ' True.
                    If app.isOffice() Then
                        Me.WindowState = Windows.Forms.FormWindowState.Maximized
                    End If
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmBDAStart_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            ' Escape takes the same route as a user close, through closeMe.
            If e.KeyCode = Keys.Escape Then
                Try
                    e.Handled = True
                    Call closeMe()
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
        End Try
    End Sub
    Private Sub frmBDAStart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' pd stays Nothing until the form's Load event has run.
            pd = New Printing.PrintDocument
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the existing fRes, or creates one if initFrm has not. It then refreshes the shown
    ''' state of each grouping and display menu item. One Try covers all of this, so a failure skips
    ''' the remaining items.
    ''' </summary>
    Public Sub initFrmResourcen()
        Try
            If fRes IsNot Nothing Then
                fRes.reload()
            Else
                fRes = New clsFormRes(Me, Me.Name, "BDA", New PictureBox, Nothing, False, Nothing, "", True, 0)
            End If
            showActivState(Me.mnuProdanzeigeGroup)
            showActivState(Me.mnuProdanzeigeGroupJob)
            showActivState(Me.mnuProdanzeigeGroupProfile)
            showActivState(Me.mnuProdanzeigeGroupColor)
            showActivState(Me.mnuProdanzeigeGroupTime)
            showActivState(Me.mnuTeileanzeigeGroup)
            showActivState(Me.mnuTeileanzeigeGroupJob)
            showActivState(Me.mnuTeileanzeigeGroupProfil)
            showActivState(Me.mnuTeileanzeigeGroupColor)
            showActivState(Me.mnuTeileanzeigeGroupCommission)
            showActivState(Me.mnuTeileanzeigeGroupDesignation)
            showActivState(Me.mnuProdanzeigeProduktionszahlen)
            showActivState(Me.mnuProdanzeigeTeilezahlen)
            showActivState(Me.mnuProdanzeigeBearbeitungszahlen)
            showActivState(Me.mnuProdanzeigeWartungszahlen)
            showActivState(Me.mnuMeldungenSummiert)


        Catch ex As Exception
        End Try
    End Sub

End Class
