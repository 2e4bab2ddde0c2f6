' Runs as a hidden form whose only visible part is a tray icon with a context menu. Global feature
' flags decide which entries appear, and the menu is rebuilt each time it opens. Each entry's
' handler creates its shared helper object (cBda, cProd, cProf and others) the first time it is
' needed, then calls into it. Handlers, the Opening rebuild and the BDA part of the menu all reuse
' the same instance. Closing the form hides the tray icon, then closes and releases cBda, cProd
' and cEditConvData, so handlers called later would build new instances.
Imports ProjNetMain.clsConnBuilder.enumRegion

''' <summary>
''' Never shown as a window. Load and Activated both hide it, and either one closes it at once when
''' flagStop is set.
''' </summary>
Public Class frmStart
    ''' <summary>
    ''' Records that the tray icon already uses the BDA resource, so the Opening rebuild does not
    ''' assign the icon again on every open once Load or an earlier open has done it.
    ''' </summary>
    Private bdaIconSet As Boolean = False
    ''' <summary>
    ''' Hides the form again each time it is activated, because activation can make it visible. It
    ''' also checks flagStop a second time, in case the flag was set after Load.
    ''' </summary>
    Private Sub frmStart_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Me.Visible = False
        If flagStop Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Each cleanup step has its own Try, so a failure in one step does not skip the later ones.
    ''' The tray icon is hidden first, then each helper is closed and set to Nothing.
    ''' </summary>
    Private Sub frmStart_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Under Mono the components do not take the icon out of the tray, which kept the ended program running.
            NotifyIcon1.Visible = False
        Catch ex As Exception
        End Try
        Try
            ' Closed only if it was ever created, either by a menu handler or by the BDA part of
            ' the Opening rebuild.
            If cBda IsNot Nothing Then
                cBda.close()
                cBda = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            ' Set only by the production menu handlers, so it stays Nothing unless one of them was
            ' used.
            If cProd IsNot Nothing Then
                cProd.close()
                cProd = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            ' Set only by the converter-data handler.
            If cEditConvData IsNot Nothing Then
                cEditConvData.close()
                cEditConvData = Nothing
            End If
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Assigns the BDA tray icon early when flagBDA is already set at load. If flagBDA becomes true
    ''' later, the Opening rebuild assigns it instead.
    ''' </summary>
    Private Sub frmStart_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Visible = False
        If flagBDA Then
            NotifyIcon1.Icon = My.Resources.BDA
            bdaIconSet = True
        End If

        ' Close during Load triggers the same FormClosing cleanup, which finds the helpers still
        ' Nothing.
        If flagStop Then
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Handler for the blue header entry. Like every menu handler here, it swallows exceptions, so
    ''' a failing click leaves the tray menu usable.
    ''' </summary>
    Private Sub mnuNotify_Click(sender As Object, e As EventArgs)

        Try
            cBuild.showMachine()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Closing the form runs the FormClosing cleanup. The entry is only offered while Ctrl is held
    ''' as the menu opens.
    ''' </summary>
    Private Sub mnuNotify_Exit(sender As Object, e As EventArgs)

        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only dismisses the menu. The form and the tray icon stay in place.
    ''' </summary>
    Private Sub mnuNotify_Close(sender As Object, e As EventArgs)

        Try
            mnuNotify.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' cMasterBDA is built once and receives whatever cBda holds at that moment, which can be
    ''' Nothing if no BDA handler or menu rebuild has run yet. It is not rebuilt here afterwards.
    ''' </summary>
    Private Sub mnuNotify_Masterbda(sender As Object, e As EventArgs)

        Try
            If cMasterBDA Is Nothing Then
                cMasterBDA = New projMasterBdaVisu.clsMasterBdaVisu(cBda)
            End If
            cMasterBDA.ShowDataMenu(True)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Starts the pattern shared by the BDA handlers: create cBda on first use, then call the
    ''' requested action on that one shared instance.
    ''' </summary>
    Private Sub mnuNotify_bda(sender As Object, e As EventArgs)

        Try
            If cBda Is Nothing Then
                cBda = New projNetBDA.clsNetBDA
            End If
            cBda.showBDA()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reachable only from the BDA part of the menu when MachineVersion is above zero.
    ''' </summary>
    Private Sub mnuNotify_GetUserReason(sender As Object, e As EventArgs)

        Try
            If cBda Is Nothing Then
                cBda = New projNetBDA.clsNetBDA
            End If
            cBda.getUserReason()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Offered only when Ctrl was held while the menu opened.
    ''' </summary>
    Private Sub mnuNotify_EditUserReason(sender As Object, e As EventArgs)

        Try
            If cBda Is Nothing Then
                cBda = New projNetBDA.clsNetBDA
            End If
            cBda.editUserReason()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Pause Start and Pause Stop appear only when flagBDAwithFixPausen is off.
    ''' </summary>
    Private Sub mnuNotify_PauseStart(sender As Object, e As EventArgs)

        Try
            If cBda Is Nothing Then
                cBda = New projNetBDA.clsNetBDA
            End If
            cBda.PauseStart()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuNotify_PauseStop(sender As Object, e As EventArgs)

        Try
            If cBda Is Nothing Then
                cBda = New projNetBDA.clsNetBDA
            End If
            cBda.PauseStop()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Created on first use and reused afterwards. ShowDataMenu is passed True, as in the other
    ''' data-menu handlers.
    ''' </summary>
    Private Sub mnuNotify_InpMaintenance(sender As Object, e As EventArgs)

        Try
            If cInpMaintenance Is Nothing Then
                cInpMaintenance = New fenbeFen.clsABInpMaintenance()
            End If
            cInpMaintenance.ShowDataMenu(True)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same lazy creation as the other data-menu handlers, kept in its own global instance.
    ''' </summary>
    Private Sub mnuNotify_WebServiceAlmetra(sender As Object, e As EventArgs)

        Try
            If cWebServiceAlmetra Is Nothing Then
                cWebServiceAlmetra = New projWebServiceAlmetra.clsWebServiceAlmetra()
            End If
            cWebServiceAlmetra.ShowDataMenu(True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the maintenance view first, then maximizes it.
    ''' </summary>
    Private Sub mnuNotify_Wartung(sender As Object, e As EventArgs)

        Try
            If cBda Is Nothing Then
                cBda = New projNetBDA.clsNetBDA
            End If
            cBda.showWartung()
            ' BDA Wartung
            cBda.maximizeWartung()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shares cProd with the rework, production-data and reorder handlers. Each of these maximizes
    ''' its view before calling the show or edit method.
    ''' </summary>
    Private Sub mnuNotify_ProdInput(sender As Object, e As EventArgs)

        Try
            If cProd Is Nothing Then
                cProd = New projNetProd.clsNetProd
            End If
            cProd.maximizeEditProddaten()
            cProd.editProddaten()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Uses the same cProd instance as the other production handlers.
    ''' </summary>
    Private Sub mnuNotify_nachf(sender As Object, e As EventArgs)

        Try
            If cProd Is Nothing Then
                cProd = New projNetProd.clsNetProd
            End If
            cProd.maximizeNachf()
            cProd.showNachf()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shown when flagProdEnable is set, using the production-data icon.
    ''' </summary>
    Private Sub mnuNotify_ProdEnable(sender As Object, e As EventArgs)

        Try
            If cProd Is Nothing Then
                cProd = New projNetProd.clsNetProd
            End If
            cProd.maximizeProddaten()
            cProd.showProddaten()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Uses the same icon as the production-data entry, but opens the reorder view.
    ''' </summary>
    Private Sub mnuNotify_ReorderJob(sender As Object, e As EventArgs)

        Try
            If cProd Is Nothing Then
                cProd = New projNetProd.clsNetProd
            End If
            cProd.maximizeReorderJob()
            cProd.showReorderJob()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The explorer object is kept in cProdEx and reused on later clicks.
    ''' </summary>
    Private Sub mnuNotify_ProdExplorer(sender As Object, e As EventArgs)

        Try
            If cProdEx Is Nothing Then
                cProdEx = New valroLix.clsProdExplorer
            End If
            cProdEx.showProdExplorer(True)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Its instance is one of the three that FormClosing closes and clears.
    ''' </summary>
    Private Sub mnuNotify_ConvData(sender As Object, e As EventArgs)

        Try
            If cEditConvData Is Nothing Then
                cEditConvData = New dalleRiaEditConvertData.clsABEditConvertData
            End If
            cEditConvData.showDataMenu(True)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' cProf is created on first use but is not closed in FormClosing.
    ''' </summary>
    Private Sub mnuNotify_profil(sender As Object, e As EventArgs)
        Try
            If cProf Is Nothing Then
                cProf = New projNetProfil.clsNetProfil
            End If
            cProf.showProfilListe()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the whole menu from scratch every time it opens, so changes to the flags or to
    ''' cBda.MachineVersion show on the next open. Any exception ends the rebuild and leaves the
    ''' entries added so far.
    ''' </summary>
    Private Sub mnuNotify_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles mnuNotify.Opening

        Try


            ' Reused for every entry, so each BackColor assignment colors the entry that was just
            ' added.
            Dim mnuIt As ToolStripItem
            Dim mnuItText As String = ""
            Dim langId As String = ""
            Dim flagCtrl As Boolean
            ' Supplies the 24-pixel style icons for the entries.
            Dim cAppData As New ProjNetMain.clsAppData

            ' Ctrl state is read once, when the menu opens. With Ctrl+Shift held, for example,
            ' ModifierKeys And Keys.Control still equals Keys.Control, so flagCtrl is True.
            flagCtrl = (Control.ModifierKeys And Keys.Control) = Keys.Control

            ' Clearing first avoids duplicate entries when the menu opens again.
            mnuNotify.Items.Clear()
            ' The header item carries the form icon and opens the machine main screen.
            mnuIt = mnuNotify.Items.Add("     MachineControlCenter", Me.Icon.ToBitmap, AddressOf mnuNotify_Click)
            mnuIt.BackColor = Color.LightBlue
            'Ctrl halten, damit die Applikation beendet werden kann
            If flagCtrl Then
                mnuItText = "Exit"
                langId = "~mnu.txt.Notify~" & mnuItText
                ' The English text and the key "~mnu.txt.Notify~Exit" both go to resStr, and its
                ' result becomes the caption. Every entry below builds its key the same way, from
                ' its default text.
                mnuItText = cBuild.resStr(mnuItText, langId)
                mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Exit, 24), AddressOf mnuNotify_Exit)
                mnuIt.BackColor = Color.LightSalmon
            End If

            ' Standardmenüeinträge
            mnuItText = "Close"
            langId = "~mnu.txt.Notify~" & mnuItText
            mnuItText = cBuild.resStr(mnuItText, langId)
            mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Cancel, 24), AddressOf mnuNotify_Close)
            mnuIt.BackColor = Color.LightSalmon

            ' An entry with empty text serves as a visual divider. The same is done throughout the
            ' menu.
            mnuIt = mnuNotify.Items.Add("")
            mnuIt.BackColor = Color.FloralWhite

            '###################################
            '# Enabled - Optionen          
            '###################################

            ' Profilliste Applikation im Sub checken

            If flagProfil Then
                mnuItText = "Profildaten"
                langId = "~mnu.txt.Notify~" & mnuItText
                mnuItText = cBuild.resStr(mnuItText, langId)
                mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.FrmIcon_ProfilData, 24), AddressOf mnuNotify_profil)
                mnuIt.BackColor = Color.LightGray
                mnuIt = mnuNotify.Items.Add("")
                mnuIt.BackColor = Color.LightGray

            End If

            ' Rework, manual input, production data, reorder and explorer entries follow in a
            ' fixed order, each one gated only by its own flag.
            If flagNachF Then
                mnuItText = "Nachfertigung"
                langId = "~mnu.txt.Notify~" & mnuItText
                mnuItText = cBuild.resStr(mnuItText, langId)
                mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.FrmIcon_ReCut, 24), AddressOf mnuNotify_nachf)
                mnuIt.BackColor = Color.LightGray
            End If

            If flagProdInput Then
                mnuItText = "Handeingabe"
                langId = "~mnu.txt.Notify~" & mnuItText
                mnuItText = cBuild.resStr(mnuItText, langId)
                mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Handeingabe, 24), AddressOf mnuNotify_ProdInput)
                mnuIt.BackColor = Color.LightGray
            End If

            If flagProdEnable Then
                mnuItText = "Produktionsdaten"
                langId = "~mnu.txt.Notify~" & mnuItText
                mnuItText = cBuild.resStr(mnuItText, langId)
                mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.FrmIcon_ProdData, 24), AddressOf mnuNotify_ProdEnable)
                mnuIt.BackColor = Color.LightGray
            End If

            If flagReorderJob Then
                mnuItText = "Reorganisation Aufträge"
                langId = "~mnu.txt.Notify~" & mnuItText
                mnuItText = cBuild.resStr(mnuItText, langId)
                mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.FrmIcon_ProdData, 24), AddressOf mnuNotify_ReorderJob)
                mnuIt.BackColor = Color.LightGray
            End If

            If flagProdExplorer Then
                mnuItText = "Dateiexplorer"
                langId = "~mnu.txt.Notify~" & mnuItText
                mnuItText = cBuild.resStr(mnuItText, langId)
                mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Explorer, 24), AddressOf mnuNotify_ProdExplorer)
                mnuIt.BackColor = Color.LightGray
            End If

            ' The converter and web service entries each bring a divider of their own, so they
            ' still read as separate groups when some entries before them are hidden.
            If flagConvData Then
                mnuIt = mnuNotify.Items.Add("")
                mnuIt.BackColor = Color.LightGray
                mnuItText = "Konverterdaten"
                langId = "~mnu.txt.Notify~" & mnuItText
                mnuItText = cBuild.resStr(mnuItText, langId)
                mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Frmicon_Convert, 24), AddressOf mnuNotify_ConvData)
                mnuIt.BackColor = Color.LightGray
            End If

            If flagWebServiceAlmetra Then
                mnuIt = mnuNotify.Items.Add("")
                mnuIt.BackColor = Color.LightGray
                mnuItText = "WebServiceConfig-Almetra"
                langId = "~mnu.txt.Notify~" & mnuItText
                mnuItText = cBuild.resStr(mnuItText, langId)
                mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.WEBService, 24), AddressOf mnuNotify_WebServiceAlmetra)
                mnuIt.BackColor = Color.LightGray
            End If


            ' BDA section: the main BDA entry, then maintenance, user reason and pause entries
            ' when the machine allows them.
            If flagBDA Then
                mnuIt = mnuNotify.Items.Add("")
                mnuIt.BackColor = Color.LightGray
                mnuItText = "BDA"
                langId = "~mnu.txt.Notify~" & mnuItText
                mnuItText = cBuild.resStr(mnuItText, langId)

                ' Covers the case where flagBDA became true after Load ran.
                If Not bdaIconSet Then NotifyIcon1.Icon = My.Resources.BDA : bdaIconSet = True

                ' With flagMasterBDA the same caption and icon lead to the master BDA view instead
                ' of the plain BDA view.
                If flagMasterBDA Then
                    mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.FrmIcon_BDA, 24), AddressOf mnuNotify_Masterbda)
                Else
                    mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.FrmIcon_BDA, 24), AddressOf mnuNotify_bda)
                End If
                mnuIt.BackColor = Color.LightGray
                'Wartung nur, wenn es die entsprechende configDAta gibt.
                Try

                    ' cBda is created here if no BDA menu handler has created it yet, so the
                    ' maintenance, user reason and pause entries can be offered.
                    If cBda Is Nothing Then
                        cBda = New projNetBDA.clsNetBDA
                    End If
                    ' With MachineVersion zero or below, only the main BDA entry appears in this
                    ' section.
                    If cBda.MachineVersion > 0 Then
                        mnuItText = "Wartung"
                        langId = "~mnu.txt.Notify~" & mnuItText
                        mnuItText = cBuild.resStr(mnuItText, langId)
                        mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Bda_Wartung, 24), AddressOf mnuNotify_Wartung)
                        mnuIt.BackColor = Color.LightGray
                        ' In a BDA setup, input inspection needs both its flag and MachineVersion
                        ' above zero. Without BDA, the Else branch below shows it on its flag
                        ' alone.
                        If flagInpMaintenance Then
                            mnuIt.BackColor = Color.LightGray

                            mnuItText = "Eingangskontrolle"
                            langId = "~mnu.txt.Notify~" & mnuItText
                            mnuItText = cBuild.resStr(mnuItText, langId)
                            mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Bda_Wartung, 24), AddressOf mnuNotify_InpMaintenance)
                            mnuIt.BackColor = Color.LightGray

                        End If

                        mnuIt = mnuNotify.Items.Add("")
                        mnuIt.BackColor = Color.LightGray

                        mnuItText = "Get User Reason"
                        langId = "~mnu.txt.Notify~" & mnuItText
                        mnuItText = cBuild.resStr(mnuItText, langId)
                        mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.EventLogComment, 24), AddressOf mnuNotify_GetUserReason)
                        mnuIt.BackColor = Color.LightGray

                        ' Like Exit, the Edit User Reason entry needs Ctrl held when the menu
                        ' opens.
                        If flagCtrl Then
                            mnuItText = "Edit User Reason"
                            langId = "~mnu.txt.Notify~" & mnuItText
                            mnuItText = cBuild.resStr(mnuItText, langId)
                            mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.BDAEditor, 24), AddressOf mnuNotify_EditUserReason)
                            mnuIt.BackColor = Color.LightGray
                        End If

                        mnuIt = mnuNotify.Items.Add("")
                        mnuIt.BackColor = Color.LightGray

                        ' With fixed pauses configured, no manual pause entries are offered.
                        If Not flagBDAwithFixPausen Then
                            mnuItText = "Pause Start"
                            langId = "~mnu.txt.Notify~" & mnuItText
                            mnuItText = cBuild.resStr(mnuItText, langId)
                            mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Bda_PauseStart, 24), AddressOf mnuNotify_PauseStart)
                            mnuIt.BackColor = Color.LightGray

                            mnuItText = "Pause Stop"
                            langId = "~mnu.txt.Notify~" & mnuItText
                            mnuItText = cBuild.resStr(mnuItText, langId)
                            mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Bda_PauseStop, 24), AddressOf mnuNotify_PauseStop)
                            mnuIt.BackColor = Color.LightGray
                        End If

                    End If
                Catch ex As Exception

                End Try

            Else
                ' Without BDA the menu can still offer input inspection, behind its own divider.
                ' Its caption uses its own text and therefore its own resStr key.
                If flagInpMaintenance Then
                    mnuIt = mnuNotify.Items.Add("")
                    mnuIt.BackColor = Color.LightGray
                    mnuIt.BackColor = Color.LightGray

                    mnuItText = "Eingangkontrolle"
                    langId = "~mnu.txt.Notify~" & mnuItText
                    mnuItText = cBuild.resStr(mnuItText, langId)
                    mnuIt = mnuNotify.Items.Add(mnuItText, cAppData.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Bda_Wartung, 24), AddressOf mnuNotify_InpMaintenance)
                    mnuIt.BackColor = Color.LightGray

                End If
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A single click and a double click both open the same context menu at the mouse pointer. The
    ''' menu is rebuilt through Opening each time.
    ''' </summary>
    Private Sub NotifyIcon1_Click(sender As Object, e As EventArgs) Handles NotifyIcon1.Click
        mnuNotify.Show(Cursor.Position)
    End Sub

    Private Sub NotifyIcon1_DoubleClick(sender As Object, e As EventArgs) Handles NotifyIcon1.DoubleClick
        mnuNotify.Show(Cursor.Position)
    End Sub

    ''' <summary>
    ''' No action here. The DoubleClick handler above already opens the menu.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick

    End Sub

End Class
