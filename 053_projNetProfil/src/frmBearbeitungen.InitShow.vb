' Swaps the profile picture panel between a DXF viewer and the slide picture control, and brings
' the form up for a chosen profile. showBearb runs in a fixed order: a pending update, closing
' modal forms, a refresh when resF is missing or it or the settings changed, mapping an optional
' profile name to its ID, filtering the table and header views to that ID, resolving the picture
' path from the header row, then showing the form. A user close is cancelled and becomes a hide
' after saving resG, resGKopf and resGPara. Any other close reason goes on to close them and resF.
' Nearly every step has its own empty Catch, so one failure doesn't stop the rest.
Imports ProjNetMain
Imports System.Windows.Forms
Imports C1.Win.C1TrueDBGrid
Imports projNetProfil.ownTls
Imports System.Data.SqlClient

Partial Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    Public Sub init()
        Try
            ' A flag above zero selects the DXF viewer; it is created only when missing and reused
            ' on later calls.
            If flagDXFEdit > 0 Then
                If ctrlProfilDXFVisu Is Nothing Then
                    ctrlProfilDXFVisu = New projProfilDXFVisu.ctrlProfilDXFVisu
                End If
                Try
                    ' The Contains check keeps repeated init calls in DXF mode from adding the
                    ' same control to the panel twice.
                    If Not SplitProfilBild.Panel1.Controls.Contains(ctrlProfilDXFVisu) Then
                        SplitProfilBild.Panel1.Controls.Add(ctrlProfilDXFVisu)
                    End If
                    ctrlProfilDXFVisu.Dock = DockStyle.Fill
                Catch ex As Exception
                End Try
                ' Only one of the two picture controls is visible at a time, and isDXFInit records
                ' which one is active.
                ctrlProfilDXFVisu.Visible = True
                CtrlNetSlideProfil.Visible = False
                isDXFInit = True
            Else
                ' Leaving DXF mode tears the viewer down completely (hidden, removed, cleared,
                ' disposed, released), so the next switch to DXF builds a fresh instance.
                If Not ctrlProfilDXFVisu Is Nothing Then
                    ctrlProfilDXFVisu.Visible = False
                    Try
                        If SplitProfilBild.Panel1.Controls.Contains(ctrlProfilDXFVisu) Then
                            SplitProfilBild.Panel1.Controls.Remove(ctrlProfilDXFVisu)
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ctrlProfilDXFVisu.Clear()
                        ctrlProfilDXFVisu.Dispose()
                    Catch ex As Exception
                    End Try
                    Try
                        ctrlProfilDXFVisu = Nothing
                    Catch ex As Exception
                    End Try
                End If
                CtrlNetSlideProfil.Visible = True
                isDXFInit = False
            End If
        Catch ex As Exception
            app.msgBoxComm(ex, "Error init DXFVisu-Control: ")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the picture path from flagProfilPic: 4 gives
    ''' externApp\Profile\&lt;manufacturer&gt;\&lt;profile&gt;, 3 gives
    ''' externApp\Profile\&lt;profile&gt;\&lt;profile&gt;, 2 gives
    ''' appPath\Bilder\Profile\&lt;profile&gt;\&lt;profile&gt;, 1 gives
    ''' appPath\Bilder\Profile\&lt;profile&gt;. Any other value leaves retPath empty, so only
    ''' profilExt is returned. Example: flag 1 and profile P1 yield appPath\Bilder\Profile\P1
    ''' followed by profilExt.
    ''' </summary>
    Private Function getProfilBild() As String
        Dim profilBild As String = ""
        Try
            Dim basePath As String
            Dim retPath As String = ""

            If flagProfilPic = 4 Then
                basePath = externApp & "\Profile\" & aktHersteller
                retPath = basePath & "\" & aktprofil
            End If
            If flagProfilPic = 3 Then
                basePath = externApp & "\Profile\" & aktprofil
                retPath = basePath & "\" & aktprofil
            End If
            If flagProfilPic = 2 Then
                basePath = appPath & "\Bilder\Profile\" & aktprofil
                retPath = basePath & "\" & aktprofil
            End If
            If flagProfilPic = 1 Then
                basePath = appPath & "\Bilder\Profile"
                retPath = basePath & "\" & aktprofil
            End If
            profilBild = retPath & profilExt
        Catch ex As Exception
            profilBild = ""
        End Try
        Return profilBild
    End Function

#Region "OnOffEditableChanged"

#End Region

#Region "show"
    ''' <summary>
    ''' With the default empty editProfil, idProfil keeps whatever it held before.
    ''' </summary>
    Public Sub showBearb(Optional ByVal editProfil As String = "")
        Try
            If refBearb Then
                updateBearb(0, 0, False)
                refBearb = False
            End If
        Catch ex As Exception
        End Try
        Try
            closeModaleForms()
        Catch ex As Exception
        End Try
        Try
            If resF Is Nothing Then
                refreshFrm()
            Else
                If resF.changed OrElse settingsChanged Then
                    refreshFrm()
                    settingsChanged = False
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            Try
                If editProfil <> "" Then
                    ' Quotes are doubled so a name containing an apostrophe still forms a valid
                    ' filter literal; if no row matches, idProfil stays unchanged.
                    Dim dRow() As DataRow = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & editProfil.Replace("'", "''") & "'")
                    If dRow.Count > 0 Then
                        idProfil = CStr(dRow(0)("IDProfilname"))
                    End If
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        Try
            ' The four menu check marks are synced only when edit switching is enabled
            ' (valEditOnOff above zero).
            If valEditOnOff > 0 Then
                mnuEditOnOff.Checked = flagEditOnOff
                mnuParaEditOnOff.Checked = flagEditOnOff
                mnuPopUpEditOnOff.Checked = flagEditOnOff
                mnuKopfEditOnOff.Checked = flagEditOnOff
            End If
        Catch ex As Exception
        End Try
        Try
            ' aktprofil is cleared first, so a failed header read below leaves it empty rather
            ' than holding the previous profile.
            aktprofil = ""
            ' Both views get the same ID filter, so the header grid's first row belongs to the
            ' profile listed in the table grid.
            gridViewTab.RowFilter = "IDProfilname=" & idProfil
            gridViewKopf.RowFilter = "IDProfilname=" & idProfil
            Try
                aktprofil = gridKopf.Columns("Profilname").CellText(0)
                aktHersteller = gridKopf.Columns("ProfilHersteller").CellText(0)
                aktProfPic = getProfilBild()
                ' In DXF mode the slide control gets no file, because the DXF viewer occupies the
                ' panel instead.
                If flagDXFEdit = 0 Then
                    Try
                        CtrlNetSlideProfil.FileName = aktProfPic
                    Catch ex As Exception
                        CtrlNetSlideProfil.FileName = ""
                    End Try
                Else
                    CtrlNetSlideProfil.FileName = ""
                End If
            Catch ex As Exception
            End Try
            Try
                CtrlNetSlideInfo.FileName = infoBild
            Catch ex As Exception
                CtrlNetSlideInfo.FileName = ""
            End Try
            Try
                refreshPara(-1)
            Catch ex As Exception
            End Try
            ' initFormeln runs again here because aktprofil has only now been read. Setting
            ' TopMost on and then off brings the window to the front without pinning it above
            ' other windows.
            MyBase.Show()
            initFormeln()
            Me.TopMost = True
            Me.TopMost = False
            editOnOff()
            Try
                grid.Caption = gridViewTab.Count & " " & resG.GetCaptionText("Bearbeitungen")
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' If anything in the block fails, the form is still shown.
            MyBase.Show()
        End Try
        Try
            app.resizeFrm(Me)
        Catch ex As Exception
        End Try
        Try
            grid.Focus()
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "close"
    Private Sub frmbearbeitungen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' doEinricht runs on every close, before the close reason is checked.
            Call doEinricht(0, 0, "")
        Catch ex As Exception
        End Try
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                ' Cancelling keeps this form instance alive for the next showBearb, and Exit Sub
                ' skips the close calls below, so the grids' resources remain usable.
                e.Cancel = True
                resG.Save()
                Try
                    resGKopf.Save()
                    resGPara.Save()
                Catch ex As Exception
                End Try
                Me.Hide()
                editDone()
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            resGKopf.close()
            resGPara.close()
        Catch ex As Exception
        End Try
        Try
            resG.close()
            resF.close()
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Command back/forward"

#End Region
#Region "update Grids"
    ''' <summary>
    ''' Pushes the PVC profile orientation flag to all three slide controls, then reloads the table,
    ''' header and parameter grids and the formula context.
    ''' </summary>
    Private Sub refreshFrm()
        Try
            CtrlNetSlideProfil.profilLage = flagProfilLagePvc
            CtrlNetSlideBearb.profilLage = flagProfilLagePvc
            CtrlNetSlideNC.profilLage = flagProfilLagePvc
        Catch ex As Exception
        End Try
        Try
            refreshGrid()
            refreshGridKopf()
            refreshGridPara()
        Catch ex As Exception
        End Try
        Try
            initFormeln()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub initFormeln()
        Try
            ' The formula context is built for the current aktprofil, which may be empty or stale
            ' when called from refreshFrm; with formula editing off, all tooltips are removed
            ' instead.
            If flagFormelEdit > 0 Then
                Try
                    cFormel.initFormelnKontext(aktprofil, True)
                Catch ex As Exception
                End Try
            Else
                ToolTip1.RemoveAll()
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Bearbeitungen"

#End Region
#Region "Container"

#End Region
End Class
