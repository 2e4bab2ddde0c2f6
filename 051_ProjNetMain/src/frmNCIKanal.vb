' Shows two channel grids and two parameter grids, fed by one clsNCIKanal object and laid out
' through a clsFormRes helper and four clsGridRes helpers. frmInit builds that setup and can run
' again: on Load and whenever resF raises a refresh event. A user close is turned into a hide
' after each grid helper's Save is called, so the instance stays alive. Only other close reasons
' release cKanal and the helpers. Each channel command from the menus is sent to cKanal, with
' False for channel 1 and True for channel 2.
Imports projStyleIcons
Imports System.ComponentModel
Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1FlexGrid

Friend Class frmNCIKanal

    ''' <summary>
    ''' Created in the constructor before Load, so it exists when frmInit asks it for the four data
    ''' sources.
    ''' </summary>
    Dim cKanal As clsNCIKanal
    ''' <summary>
    ''' Declared WithEvents, so when frmInit assigns a new instance, VB moves the Handles resF.*
    ''' handlers to that new object.
    ''' </summary>
    Private WithEvents resF As clsFormRes
    ''' <summary>
    ''' Each grid helper is built from resF and one grid, so frmInit creates them only after resF.
    ''' </summary>
    Private resGKanal1 As clsGridRes
    Private resGKanal2 As clsGridRes
    Private resGRPara1 As clsGridRes
    Private resGRPara2 As clsGridRes
    ''' <summary>
    ''' Lower bound for the Kanal grid caption heights, and it carries over between the two grids.
    ''' Example: grid 1 at 120 is raised to 145. If grid 1 were already 160, capHeight becomes 160
    ''' and grid 2 is raised to at least 160.
    ''' </summary>
    Friend capHeight As Integer = 145
    ''' <summary>
    ''' Fixed-width font for the wrapped split captions of the Kanal grids.
    ''' </summary>
    Private ReadOnly capFont As New Font(New FontFamily("Courier New"), 10)

    Private Sub frmMCIKanal_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Only a close started by the user is cancelled. Application exit and other reasons
            ' fall through to the teardown below.
            If e.CloseReason = CloseReason.UserClosing Then
                '*** geänderte Daten werden nach expl. user-close gespeichert *****
                e.Cancel = True         'Formular wird nicht geschlossen
                resGKanal1.Save()
                resGKanal2.Save()
                resGRPara1.Save()
                resGRPara2.Save()
                Me.Hide()               'verstecken beim Schließen
                Exit Sub
            End If
        Catch ex As Exception
            ' e.Cancel is set before the Save calls, so if a Save throws, the form is still only
            ' hidden and stays alive.
            If e.CloseReason = CloseReason.UserClosing Then
                Me.Hide()
                Exit Sub
            End If
        End Try
        '' The CloseReason property of the FormClosingEventArgs allows the developer to determine the reason the form is being closed.
        Try
            ' Reached only for close reasons other than UserClosing, so cKanal stays alive across
            ' hide and show.
            If Not cKanal Is Nothing Then
                cKanal.close()
                cKanal = Nothing
            End If
        Catch ex As Exception
        End Try

        ' All closes are in one Try, so if one throws, the closes after it, including resF, are
        ' skipped.
        Try
            resGKanal1.close()
            resGKanal2.close()
            resGRPara1.close()
            resGRPara2.close()
            resF.close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmNCIKanal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Does the same as the exit menu item. Hiding does not raise FormClosing, so the grid
            ' Save calls are not made on this path.
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                closeIt()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Can be called again: it first closes and drops any helpers from an earlier run, then binds
    ''' the grids again and builds new helpers.
    ''' </summary>
    Private Sub frmInit()
        Try

            If Not resGKanal1 Is Nothing Then
                resGKanal1.close()
                resGKanal1 = Nothing
            End If
            If Not resGKanal2 Is Nothing Then
                resGKanal2.close()
                resGKanal2 = Nothing
            End If
            If Not resGRPara1 Is Nothing Then
                resGRPara1.close()
                resGRPara1 = Nothing
            End If
            If Not resGRPara2 Is Nothing Then
                resGRPara2.close()
                resGRPara2 = Nothing
            End If
            If Not resF Is Nothing Then
                resF.close()
                resF = Nothing
            End If

            'Bind the grid to the source
            gridKanal1.DataSource = cKanal.dataSourceKanal1()
            ' An empty DataMember binds straight to the returned source. Rebind(False) rebuilds
            ' the columns instead of keeping the current layout.
            gridKanal1.DataMember = ""
            gridKanal1.Rebind(False)
            gridKanal1.MultiLineExtendColumns()

            gridKanal2.DataSource = cKanal.dataSourceKanal2()
            gridKanal2.DataMember = ""
            gridKanal2.Rebind(False)
            gridKanal2.MultiLineExtendColumns()

            gridRPara1.DataSource = cKanal.dataSourceRPara1()
            gridRPara1.DataMember = ""
            gridRPara1.Rebind(False)
            gridRPara1.MultiLineExtendColumns()

            gridRPara2.DataSource = cKanal.dataSourceRPara2()
            gridRPara2.DataMember = ""
            gridRPara2.Rebind(False)
            gridRPara2.MultiLineExtendColumns()

            ' Created after all grids are bound, so the grid helpers below start from the freshly
            ' bound columns.
            resF = New clsFormRes(Me, "NCI-Kanal", "System", Me.Panel1, Nothing, False, Nothing, "", True, 0)

            resGKanal1 = New clsGridRes(resF, Me, gridKanal1, "NCI-Kanal1", "System", True, True)
            resGKanal2 = New clsGridRes(resF, Me, gridKanal2, "NCI-Kanal2", "System", True, True)

            resGRPara1 = New clsGridRes(resF, Me, gridRPara1, "NCI-RPara1", "System", True, True)
            resGRPara2 = New clsGridRes(resF, Me, gridRPara2, "NCI-RPara2", "System", True, True)
            Dim toolTipText As String = ""

            'gridKanal
            gridKanal1.Caption = ""
            gridKanal1.Splits(0).Caption = ""
            gridKanal1.Splits(0).CaptionStyle.Font = capFont
            gridKanal1.Splits(0).CaptionStyle.VerticalAlignment = AlignVertEnum.Top
            gridKanal1.Splits(0).CaptionStyle.HorizontalAlignment = AlignHorzEnum.Near
            gridKanal1.Splits(0).CaptionStyle.Wrap = TextWrapping.Wrap
            gridKanal1.Splits(0).CaptionStyle.BackColor = Color.White
            ' Caption height is only raised, never lowered, so a taller height already set on the
            ' grid is kept.
            If gridKanal1.Splits(0).CaptionHeight < capHeight Then
                gridKanal1.Splits(0).CaptionHeight = capHeight
            End If
            ' Stores the grid's actual height so that gridKanal2 is brought up to at least the
            ' same value.
            capHeight = gridKanal1.Splits(0).CaptionHeight

            gridKanal2.Caption = ""
            gridKanal2.Splits(0).Caption = ""
            gridKanal2.Splits(0).CaptionStyle.Font = capFont
            gridKanal2.Splits(0).CaptionStyle.VerticalAlignment = AlignVertEnum.Top
            gridKanal2.Splits(0).CaptionStyle.HorizontalAlignment = AlignHorzEnum.Near
            gridKanal2.Splits(0).CaptionStyle.Wrap = TextWrapping.Wrap
            gridKanal2.Splits(0).CaptionStyle.BackColor = Color.White
            If gridKanal2.Splits(0).CaptionHeight < capHeight Then
                gridKanal2.Splits(0).CaptionHeight = capHeight
            End If
            capHeight = gridKanal2.Splits(0).CaptionHeight

            'gridRPara
            toolTipText = ""
            ' The parameter grids only get their captions cleared. They get no font, wrapping or
            ' height setup, unlike the Kanal grids.
            gridRPara1.Caption = toolTipText
            toolTipText = ""
            gridRPara1.Splits(0).Caption = toolTipText
            toolTipText = ""
            gridRPara2.Caption = toolTipText
            toolTipText = ""
            gridRPara2.Splits(0).Caption = toolTipText

            '*** UserFunktionen definieren ***
            resF.addUserFkt("NCI-Kanal", "FunktionKanal1", False, StyleIcons.DefIconNames.NULL)
            ' The names registered here come back as e.subFktName in resF_evUserFkt, where they
            ' choose the doFunc channel.
            resF.addUserFkt("NCI-Kanal", "FunktionKanal2", False, StyleIcons.DefIconNames.NULL)

            ' F12 is tied to "Ende" under "NCI-Kanal". On button-up, resF_evUserFkt maps that to
            ' closeIt.
            resF.setFktButtonText(Keys.F12, 0, "", getImageDef("Ende", ""), "NCI-Kanal", "Ende", True)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A failure in frmInit is swallowed, so the form still shows with whatever was set up before
    ''' the error.
    ''' </summary>
    Private Sub frmNCIKanal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            frmInit()

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' cKanal must exist before Load runs frmInit, which reads its data sources.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        cKanal = New clsNCIKanal(Me)

    End Sub

    Private Sub frmNCIKanal_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try

        Catch ex As Exception
        End Try
    End Sub

#Region "Events von resF"
    ''' <summary>
    ''' Colors are set in their own Try, so a failure there does not stop the text update.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As ProjNetMain.clsFormRes.evErrLineArgs) Handles resF.errLine
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
        Catch ex As Exception
        End Try
        Try
            ' With bereich "A" and meldetext "B", the label shows "A => B". With no bereich, only
            ' the message is shown. With both empty, the label is hidden.
            If e.bereich <> "" Then
                lblSPS.Text = e.bereich & " => " & e.meldetext
                lblSPS.Visible = True
            Else
                If e.meldetext = "" Then
                    lblSPS.Visible = False
                Else
                    lblSPS.Text = e.meldetext
                    lblSPS.Visible = True
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' A MsgBox result of Ok ends handling at once. Button-up events handle only "Ende" and then
    ''' return. So doFunc runs only for events that are not button-up.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Try
            '** Antwort auf EvMsgBox
            If e.msgBoxResult = MsgBoxResult.Ok Then
                Exit Sub
            End If

            If e.buttonUp Then
                If e.fktName = "NCI-Kanal" Then
                    Select Case e.subFktName
                        Case "Ende"
                            closeIt()
                    End Select
                End If
                Exit Sub
            End If

        Catch ex As Exception
        End Try

        Try
            If e.fktName = "NCI-Kanal" Then
                Select Case e.subFktName
                    Case "FunktionKanal1"
                        Try
                            ' The channel index and the same ByRef args are passed to doFunc. Any
                            ' changes it makes to e go back to resF.
                            cKanal.doFunc(1, e)
                        Catch ex2 As Exception
                        End Try

                    Case "FunktionKanal2"
                        Try
                            cKanal.doFunc(2, e)
                        Catch ex2 As Exception
                        End Try

                    ' "Show" and "Ende" do nothing here. "Ende" acts only on button-up, above.
                    Case "Show"
                    Case "Ende"
                End Select
            End If
        Catch ex As Exception
        End Try

    End Sub


#End Region

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            closeIt()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only hides the form. No grid Save is made and no resources are released.
    ''' </summary>
    Private Sub closeIt()
        Try
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' A refresh from resF rebuilds the whole form, including new helper objects.
    ''' </summary>
    Private Sub resF_refreshForm() Handles resF.refreshForm
        Try
            frmInit()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            frmInit()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuKanal1LadeNCProgramm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal1LadeNCProgramm.Click
        Try
            ' In all menu handlers, False addresses channel 1 and True addresses channel 2.
            cKanal.LadeNC(False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuKanal1StartInterpreter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal1StartInterpreter.Click
        Try

            cKanal.StartInterpreter(False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuKanal1Reset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal1Reset.Click
        Try
            cKanal.ResetKanal(False)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub mnuKanal1Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal1Stop.Click
        Try
            cKanal.StopKanal(False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuKanal1Retry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal1Retry.Click
        Try
            cKanal.RetryKanal(False)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub mnuKanal1Skip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal1Skip.Click
        Try
            cKanal.SkipKanal(False)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub mnuKanal1Wiederanlauf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal1Wiederanlauf.Click
        Try
            cKanal.Wiederanlauf(False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuKanal2LadeNCProgramm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal2LadeNCProgramm.Click
        Try
            ' Same command as the channel 1 item, but with True for the second channel.
            cKanal.LadeNC(True)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub mnuKanal2StartInterpreter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal2StartInterpreter.Click
        Try

            cKanal.StartInterpreter(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuKanal2Reset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal2Reset.Click
        Try
            cKanal.ResetKanal(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuKanal2Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal2Stop.Click
        Try
            cKanal.StopKanal(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuKanal2Retry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal2Retry.Click
        Try
            cKanal.RetryKanal(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuKanal2Skip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal2Skip.Click
        Try
            cKanal.SkipKanal(True)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub mnuKanal2Wiederanlauf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKanal2Wiederanlauf.Click
        Try
            cKanal.Wiederanlauf(True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The header item is reset to " " first, so a name from an earlier opening does not linger. If
    ''' the combo item is missing or is not a clsNCKanal, the header stays " ".
    ''' </summary>
    Private Sub ContextMenuKanal1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuKanal1.Opening
        Dim kanal As clsNCIKanal.clsNCKanal = Nothing
        mnuKanal1Info.Text = " "
        Try
            kanal = CType(cboKanal1.SelectedItem, clsNCIKanal.clsNCKanal)
            If Not kanal Is Nothing Then
                mnuKanal1Info.Text = kanal.KanalBez
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same as the channel 1 menu, but it reads cboKanal2.
    ''' </summary>
    Private Sub ContextMenuKanal2_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuKanal2.Opening
        Dim kanal As clsNCIKanal.clsNCKanal = Nothing
        mnuKanal2Info.Text = " "
        Try
            kanal = CType(cboKanal2.SelectedItem, clsNCIKanal.clsNCKanal)
            If Not kanal Is Nothing Then
                mnuKanal2Info.Text = kanal.KanalBez
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
