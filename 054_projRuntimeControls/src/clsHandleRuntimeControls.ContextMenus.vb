' Handles the runtime panel's tooltip and context-menu events, a periodic timer, and copying,
' deleting and function-button changes for controls kept as rows in tCtrl. Each control reaches
' its data row through its late-bound crow member. Edits change those rows and then call save,
' resizePic and Refresh so the panel is rebuilt from the data. The timer runs three jobs: it
' redraws texts when the language or resource state changes, handles a pending focus request by
' writing show/visible signals to the PLC, and releases a held button signal (checkTast) once the
' left mouse button is up.
Imports System.Math
Imports System.Windows.Forms
Imports projNetMain.clsConnBuilder
Imports System.ComponentModel

Partial Friend Class clsHandleRuntimeControls

    ' the Ende Button

    'base pos of the old system to scale
    ' all is is relativ to this position
    ' mostly this will simply the left / top position of the old system

    ' beinhaltet Kopien der Dataset --> siehe loadDataset

    ' that is the base Tablerow for this instance

    'that is the Datatable of the Controls to standardize the work

    'True if the User hav no rights to Modify this Control

    'handel the tooltips
    Private Sub tooltips_Popup(sender As Object, e As PopupEventArgs) Handles tooltips.Popup
        Try
            ' Tooltips are active only while the mnuVerschiebungOnOff item is checked.
            If Not mnuVerschiebungOnOff.Checked Then
                tooltips.Active = False
            Else
                tooltips.Active = True
            End If

            Dim o As Object = e.AssociatedControl

            Dim rCtrl As DataRow
            Dim t As String
            Dim TName As String

            Dim ds As DataSet
            Dim aktTable As String
            Dim values() As Object

            Dim PicImage As Image = Nothing
            ' For a myPictureBox the zoom below is measured against its image rather than the
            ' control, so the image is read first; the inner catch keeps a failure here from
            ' ending the popup.
            Try
                If o.GetType().Name = "myPictureBox" Then
                    PicImage = DirectCast(o, myPictureBox).Image
                End If
            Catch ex As Exception
            End Try

            ' o is late-bound, so a control without a crow member throws here and the outer catch
            ' drops the whole popup without a message.
            rCtrl = o.crow
            aktTable = rCtrl.Table.TableName

            ' create a Dataset with actual Ctrldata
            ds = New DataSet(aktTable)
            ' Clone copies only tCtrl's schema and table name, and the row is added by position.
            ' The ds.Tables(aktTable) lookup therefore works only when tCtrl is named like rCtrl's
            ' table, with the same column order.
            ds.Tables.Add(tCtrl.Clone)
            values = rCtrl.ItemArray
            ds.Tables(aktTable).Rows.Add(values)

            ' Gives a title such as "myPictureBox:pic1", followed by two spaces and the row's Name
            ' when that column can be read.
            TName = o.GetType().Name.ToString() + ":" & o.Name

            Try
                TName = TName + "  " & rCtrl("Name")
            Catch ex As Exception
            End Try

            t = ""

            Dim dVar As Double

            ' The scale is the current size over the base size, e.g. 1200 / 800 = 1.5.
            dVar = picAnlage.Width / xBase
            t = t + vbNewLine + "X-Scale:" + CStr(dVar)

            dVar = picAnlage.Height / yBase
            t = t + vbNewLine + "Y-Scale:" + CStr(dVar)


            Try
                ' The zoom is the stored size over the drawn size, e.g. a row Width of 100 on a
                ' 50-pixel image gives 2. A DBNull width throws, and that line is skipped.
                dVar = rCtrl("Width") / o.Width
                If PicImage IsNot Nothing Then
                    dVar = rCtrl("Width") / PicImage.Width
                End If
                t = t + vbNewLine + "X-Zoom:" + CStr(dVar)
            Catch ex As Exception
            End Try

            Try
                dVar = rCtrl("Height") / o.Height
                If PicImage IsNot Nothing Then
                    dVar = rCtrl("Height") / PicImage.Height
                End If
                t = t + vbNewLine + "Y-Zoom:" + CStr(dVar)
            Catch ex As Exception
            End Try

            ' The tooltip text that is shown is whatever getToolTip builds from the row.
            t = getToolTip(rCtrl)

            ' min the tooltip in the control itself
            If t <> tooltips.GetToolTip(DirectCast(o, Control)) Then
                tooltips.SetToolTip(DirectCast(o, Control), t)
            End If

            ' only display the name 
            tooltips.ToolTipTitle = TName

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The five SetBase menu items differ only in the index they pass to setBase (0 to 4).
    ''' </summary>
    Private Sub mnuSetBase_Click(sender As Object, e As EventArgs) Handles mnuSetBase.Click
        Try
            setBase(0)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuSetBase1_Click(sender As Object, e As EventArgs) Handles mnuSetBase1.Click
        Try
            setBase(1)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub mnuSetBase2_Click(sender As Object, e As EventArgs) Handles mnuSetBase2.Click
        Try
            setBase(2)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub mnuSetBase3_Click(sender As Object, e As EventArgs) Handles mnuSetBase3.Click
        Try
            setBase(3)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub mnuSetBase4_Click(sender As Object, e As EventArgs) Handles mnuSetBase4.Click
        Try
            setBase(4)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Each step has its own Try, so a missing image (Nothing) does not stop the base from being
    ''' reset with setBase(0).
    ''' </summary>
    Private Sub mnuDelImage_Click(sender As Object, e As EventArgs) Handles mnuDelImage.Click
        Try
            picAnlage.Image.Dispose()
        Catch ex As Exception
        End Try

        Try
            picAnlage.Image = Nothing
        Catch ex As Exception
        End Try


        Try
            setBase(0)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnEnde_Click(sender As Object, e As EventArgs) Handles btnEnde.Click
        Try
            frmEnde()
        Catch ex As Exception
        End Try
    End Sub


    'the signal (button press) is only 1 zyklus long 
    'reets the ctrl_plc in the next task
    Public Sub releaseTast()
        Try
            If checkTast <> "" Then
                cAdsCtrl(cAdsProp, checkTastId).WriteToPLC(checkTast, False, False)
                checkTast = ""
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick


        Try
            Try

                'check if the resources are changed
                If aktLang <> aktLanguageId Or aktRefresh <> aktResourceRefresh Then
                    Try
                        redrawTexte(picAnlage)
                    Catch ex As Exception
                    End Try
                End If

            Catch ex As Exception
            End Try

            ' flagSetFocus works as a one-shot request: it is cleared at once, and a minimized
            ' main form is restored as maximized before it takes focus.
            If flagSetFocus Then
                flagSetFocus = False
                If frmMain.WindowState = FormWindowState.Minimized Then
                    frmMain.WindowState = FormWindowState.Maximized

                End If

                frmMain.Focus()

                Try

                    ' A PLCFormRequest column in rBase overrides the default request variable.
                    ' When it is empty or missing, ".HMIShowForm." + frmName + ".Show" is used,
                    ' e.g. ".HMIShowForm.Main.Show" for frmName "Main". The request is reset to
                    ' False.
                    Dim sCtrl As String = ""
                    Try
                        sCtrl = rBase("PLCFormRequest").ToString
                    Catch ex As Exception
                    End Try
                    If sCtrl = "" Then
                        cAdsCtrl.cAds.WriteToPLC(".HMIShowForm." + frmName + ".Show", False, False)
                    Else
                        cAdsCtrl.cAds.WriteToPLC(sCtrl, False, False)
                    End If

                    sCtrl = ""
                    Try
                        ' The response works the same way with PLCFormResponse, defaulting to
                        ' ".HMIShowForm.<frmName>.Visible", but writes True.
                        sCtrl = rBase("PLCFormResponse").ToString
                    Catch ex As Exception
                    End Try
                    If sCtrl = "" Then
                        cAdsCtrl.cAds.WriteToPLC(".HMIShowForm." + frmName + ".Visible", True, False)
                    Else
                        cAdsCtrl.cAds.WriteToPLC(sCtrl, True, False)
                    End If


                Catch ex As Exception
                End Try

            End If

        Catch ex As Exception
        End Try

        ' The PLC signal stays set while the left mouse button is held. GetAsyncKeyState(VK_LBUTTON)
        ' returns 0 once the button is up, and only then is the signal released.
        If checkTast <> "" Then
            Dim n As Integer

            Try
                n = GetAsyncKeyState(VK_LBUTTON)
            Catch ex As Exception
                ' If the key state cannot be read, n = 0 releases the signal, so it cannot stay
                ' set.
                n = 0
            End Try

            Try
                If n = 0 Then
                    releaseTast()
                End If
            Catch ex As Exception
            End Try

        End If

    End Sub

    Private Sub cFkt_save() Handles cFkt.save
        ' A save raised by cFkt is only recorded in flagSave here.
        flagSave = True
    End Sub

    Private Sub mnuInsFktButton_Click(sender As Object, e As EventArgs) Handles mnuInsFktButton.Click

        ' When flagSurpressFktButton is set, the function-button row is left untouched.
        If flagSurpressFktButton Then
            Exit Sub
        End If

        Try
            rBase("FktButton") = 1
            save()
        Catch ex As Exception
        End Try

        ' Settings are reloaded from ds even if saving failed, so the panel reflects whatever
        ' rBase now holds.
        loadDataSetSetting(ds, frmName, False)

    End Sub

    Private Sub mnuSystemContext_Opening(sender As Object, e As CancelEventArgs) Handles mnuSystemContext.Opening

        Try

            ' A disabled instance cancels the menu with a message, so only the first instance can
            ' edit the construction.
            If [Disabled] Then
                cForm.msgBoxComm("Construction disabled! Please use the first instance for modifications!")
                e.Cancel = True
                Return

            End If

        Catch ex As Exception
        End Try

        ' normal Constuct Events
        Try

            Try
                ' Admin rights are re-checked for every construct type except form. For form, the
                ' earlier flagAdmin value stands.
                If constType <> clsPanelConstruction.enumConstructType.form Then
                    flagAdmin = cBuild.isAdmin()
                End If
            Catch ex As Exception
            End Try

            If Not flagAdmin Then
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try


        Dim xML As Double
        Dim yML As Double
        Dim dvarx As Double
        Dim dvary As Double


        Try

            xML = picAnlage.Width
            ' The scale factors turn the menu position into base coordinates, e.g. a client X of
            ' 300 at scale 1.5 gives 200.
            dvarx = xML / xBase

            yML = picAnlage.Height
            dvary = yML / yBase

        Catch ex As Exception

        End Try

        ' relativ zur ml rechnen
        Try
            ' The menu's screen position is converted to picAnlage client coordinates. Assigning
            ' the divided values back to a Point rounds them to whole pixels.
            nSystemPos = picAnlage.PointToClient(New Point(mnuSystemContext.Left, mnuSystemContext.Top))

            nSystemPos.X = nSystemPos.X / dvarx
            nSystemPos.Y = nSystemPos.Y / dvary

        Catch ex As Exception

        End Try

        Try
            If frmMain Is Nothing Then
                ' The label shows the main form's size when there is one, otherwise picAnlage's
                ' size.
                mnuSetBase.Text = "Set actual Window Size (" & CStr(picAnlage.Width) & "x" & CStr(picAnlage.Height) & ")"
            Else
                mnuSetBase.Text = "Set actual Window Size (" & CStr(frmMain.Width) & "x" & CStr(frmMain.Height) & ")"
            End If
        Catch ex As Exception
        End Try


    End Sub

    Private Sub mnuCtrlDelete_Click(sender As Object, e As EventArgs) Handles mnuCtrlDelete.Click

        Dim o As Object
        Dim rCtrl As DataRow

        Dim x As Collection
        ' Every selected control is handled; a failure on one control skips only that control.
        x = getSelection(sender)

        Try
            For Each o In x

                Try

                    rCtrl = Nothing

                    rCtrl = o.crow

                    Dim msgerg As MsgBoxResult
                    Dim rtext As String

                    rtext = ""

                    Try
                        rtext = o.GetType().Name + " " & o.Name & "   "
                        rtext = rtext & rCtrl("Name")
                    Catch ex As Exception
                    End Try

                    msgerg = MsgBox("Delete Control " + rtext + " ?", vbSystemModal + vbOKCancel)

                    If msgerg = vbOK Then
                        ' A confirmed delete keeps the row and sets Visible to -1.
                        rCtrl("Visible") = -1
                    End If

                Catch ex As Exception
                End Try

            Next
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            ' Once all confirmations are done, the changes are saved and the panel is redrawn from
            ' the rows.
            save()
        Catch ex As Exception
        End Try


        Try
            flagSave = True
            resizePic(picAnlage, panAnlage, True)
            picAnlage.Refresh()
        Catch ex As Exception
        End Try


    End Sub

    Private Sub mnuCopyCtrl_Click(sender As Object, e As EventArgs) Handles mnuCopyCtrl.Click

        Dim t As String = ""

        'kopiert die selektierten Ctrls
        Dim x As Collection

        Dim o As Object
        Dim rCtrl As DataRow

        x = getSelection(sender)

        Dim n As DataRow

        Try
            For Each o In x

                Try
                    rCtrl = Nothing
                    rCtrl = o.crow

                    n = Nothing

                    t = rCtrl("CtrlTypName")
                    ' n receives the new row from insNewCtrl. If it stays Nothing, the copy of
                    ' this control stops at n("ID") and the loop goes on with the next one.
                    Dim no As Object = insNewCtrl(t, n)

                    Try
                        ' geklonte Ctrl kann nicht editiert werden
                        o.selectIt = False
                        no.verschiebung = mnuVerschiebungOnOff.Checked
                        no.selectIt = True
                        no.bringtofront()
                    Catch ex As Exception
                    End Try

                    t = n("ID")

                    ' alles uebertragen, ausser - ID,XPos,YPos, Name
                    For Each c As DataColumn In tCtrl.Columns

                        ' The new row keeps its own ID, gets an empty Name, and is shifted by
                        ' MIN_WH on both axes so it does not cover the original. Every other
                        ' column is copied.
                        Select Case c.ColumnName.ToUpper
                            Case "ID"
                            Case "XPOS"
                                n(c.ColumnName) = rCtrl(c.ColumnName) + MIN_WH
                            Case "YPOS"
                                n(c.ColumnName) = rCtrl(c.ColumnName) + MIN_WH
                            Case "NAME"
                                n(c.ColumnName) = ""
                            Case Else
                                n(c.ColumnName) = rCtrl(c.ColumnName)
                        End Select
                    Next c

                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        Try
            save()
        Catch ex As Exception
        End Try

        Try
            ' Move mode is switched on after copying so the offset copies can be dragged into
            ' place.
            mnuVerschiebungOnOff.Checked = True
            resizePic(picAnlage, panAnlage, True)
            picAnlage.Refresh()
        Catch ex As Exception
        End Try

    End Sub

    Friend Sub delFktButton()

        If flagSurpressFktButton Then
            Exit Sub
        End If

        Try
            ' FktButton is written as 0 and read back through CBool. A failed read counts as
            ' False, so the function bar is hidden.
            rBase("FktButton") = 0
            save()
        Catch ex As Exception
        End Try

        Try
            flagFktButton = CBool(rBase("FktButton"))
        Catch ex As Exception
            flagFktButton = False
        End Try

        Try
            If cFkt IsNot Nothing Then
                cFkt.aktiv(flagFktButton)
            End If
        Catch ex As Exception
        End Try

        Try
            ' With the function bar shown, panFkt is 80 pixels high and replaces btnEnde;
            ' otherwise the panel collapses to 0 and btnEnde is shown.
            If flagFktButton Then
                If panFkt IsNot Nothing Then
                    panFkt.Height = 80
                End If
                btnEnde.Visible = False
            Else
                If panFkt IsNot Nothing Then
                    panFkt.Height = 0
                End If
                btnEnde.Visible = True
            End If
        Catch ex As Exception
        End Try

        Try
            mnuVerschiebungOnOff.Checked = True
            resizePic(picAnlage, panAnlage, True)
            picAnlage.Refresh()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub mnuCtrlContext_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles mnuCtrlContext.Opening
        Dim s As String

        Try

            If [Disabled] Then
                cForm.msgBoxComm("Construction disabled! Please use the first instance for modifications!")
                e.Cancel = True
                Exit Sub
            End If

        Catch ex As Exception
        End Try

        Try
            If constType <> clsPanelConstruction.enumConstructType.form Then
                flagAdmin = cBuild.isAdmin()
            End If
        Catch ex As Exception
        End Try

        Try
            ' A non-admin cancels the menu but the rest of the handler still runs. An admin's
            ' right-click selects only the clicked control.
            If Not flagAdmin Then
                e.Cancel = True
            Else
                selectSingle(sender.SourceControl)
            End If
        Catch ex As Exception
        End Try


        s = "Edit Propertys "


        Try
            Dim o As Control = sender.SourceControl
            ' The title uses the same type:name and row Name pattern as the tooltip title.
            Dim x As DataRow = sender.SourceControl.crow

            s = s + o.GetType().Name.ToString() + ":" + o.Name

            Try
                s = s + "  " & x("Name")
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        mnuCtrlSetProp.Text = s

        Try

            Dim x As Collection
            x = getSelection(sender.SourceControl)

            Dim visb As Boolean = True
            ' With more than one control selected, the background, foreground and property items
            ' are hidden, since they act on a single control.
            If x.Count > 1 Then
                visb = False
            End If

            mnuCtrlBackground.Visible = visb
            mnuCtrlForeground.Visible = visb
            mnuCtrlSetProp.Visible = visb


        Catch ex As Exception
        End Try


    End Sub

End Class
