' Menu and context-menu handlers for a runtime layout editor. The insert items create a new
' editable control on the picAnlage picture box, save, and switch the edit-mode item on. That
' item's check state then drives tooltips, selection, pending saves and the redraw through
' resizePic. The control property dialog edits one control's DataRow and can ask for reConnect,
' which rebuilds every PLC binding through the ADS classes. Shared flags carry work between
' handlers: flagSave queues a save for the next edit-mode change, flagResize queues setBase(0),
' and flagReadVal is raised before redraws. Each step runs in its own Try with an empty Catch, so
' a failed step is swallowed and the following steps still run.
Imports ProjNetMain
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports Microsoft.VisualBasic

Partial Friend Class clsHandleRuntimeControls


#Region "Auswertung Menüs"

    ''' <summary>
    ''' Insert sequence: build the control from this instance and picAnlage, persist the layout,
    ''' then force edit mode on and redraw. The new instance is held only in a local, so whatever
    ''' keeps it on the picture comes from its constructor. The steps sit in separate Try blocks, so
    ''' a failed construction still saves and redraws.
    ''' </summary>
    Private Sub mnuInsTextbox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInsTextBox.Click
        Try
            Dim myControl As New myTextBox(Me, Nothing, Me.picAnlage)
        Catch ex As Exception
        End Try

        Try
            save()
        Catch ex As Exception
        End Try

        Try
            ' Setting Checked raises CheckStateChanged only when the state actually changes. If
            ' edit mode was already on, that handler's deselect, pending save and setBase do not
            ' run here; only the resize and refresh below happen.
            mnuVerschiebungOnOff.Checked = True
            resizePic(Me.picAnlage, Me.panAnlage, True)
            Me.picAnlage.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same construct, save and edit-mode sequence as the text box insert.
    ''' </summary>
    Private Sub mnuInsPicture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInsPicture.Click
        Try
            Dim myControl As New myPictureBox(Me, Nothing, Me.picAnlage)
        Catch ex As Exception
        End Try

        Try
            save()
        Catch ex As Exception
        End Try

        Try
            mnuVerschiebungOnOff.Checked = True
            resizePic(Me.picAnlage, Me.panAnlage, True)
            Me.picAnlage.Refresh()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuInsLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInsLabel.Click
        Try
            Dim myControl As New myLabel(Me, Nothing, Me.picAnlage)
        Catch ex As Exception
        End Try

        Try
            save()
        Catch ex As Exception
        End Try

        Try
            mnuVerschiebungOnOff.Checked = True
            resizePic(Me.picAnlage, Me.panAnlage, True)
            Me.picAnlage.Refresh()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuInsEllips_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInsEllipse.Click
        Try
            Dim myControl As New myEllipse(Me, Nothing, Me.picAnlage)
        Catch ex As Exception
        End Try

        Try
            save()
        Catch ex As Exception
        End Try

        Try
            mnuVerschiebungOnOff.Checked = True
            resizePic(Me.picAnlage, Me.panAnlage, True)
            Me.picAnlage.Refresh()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence as the other insert handlers; only the constructed class differs.
    ''' </summary>
    Private Sub mnuInsComboBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInsComboBox.Click
        Try
            Dim myControl As New myComboBox(Me, Nothing, Me.picAnlage)
        Catch ex As Exception
        End Try

        Try
            save()
        Catch ex As Exception
        End Try

        Try
            mnuVerschiebungOnOff.Checked = True
            resizePic(Me.picAnlage, Me.panAnlage, True)
            Me.picAnlage.Refresh()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuInsGroubBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInsGroupBox.Click
        Try
            Dim myControl As New myGroupBox(Me, Nothing, Me.picAnlage)
        Catch ex As Exception
        End Try

        Try
            save()
        Catch ex As Exception
        End Try

        Try
            mnuVerschiebungOnOff.Checked = True
            resizePic(Me.picAnlage, Me.panAnlage, True)
            Me.picAnlage.Refresh()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuInsGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInsGrid.Click
        Try
            Dim myControl As New myGrid(Me, Nothing, Me.picAnlage)
        Catch ex As Exception
        End Try

        Try
            save()
        Catch ex As Exception
        End Try

        Try
            mnuVerschiebungOnOff.Checked = True
            resizePic(Me.picAnlage, Me.panAnlage, True)
            Me.picAnlage.Refresh()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuInsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInsButton.Click
        Try
            Dim myControl As New myButton(Me, Nothing, Me.picAnlage)
        Catch ex As Exception
        End Try

        Try
            save()
        Catch ex As Exception
        End Try

        Try
            mnuVerschiebungOnOff.Checked = True
            resizePic(Me.picAnlage, Me.panAnlage, True)
            Me.picAnlage.Refresh()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuInsCheckBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInsCheckBox.Click
        Try
            Dim myControl As New myCheckBox(Me, Nothing, Me.picAnlage)
        Catch ex As Exception
        End Try

        Try
            save()
        Catch ex As Exception
        End Try

        Try
            mnuVerschiebungOnOff.Checked = True
            resizePic(Me.picAnlage, Me.panAnlage, True)
            Me.picAnlage.Refresh()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Kontextmenü Bild"

    ''' <summary>
    ''' Central edit-mode transition, reached from the Click toggle, from every insert handler and
    ''' from the settings list. Tooltips are active only while edit mode is checked, and the current
    ''' selection is dropped on both transitions.
    ''' </summary>
    Private Sub mnuVerschiebungOnOff_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuVerschiebungOnOff.CheckStateChanged
        Try
            Me.tooltips.Active = mnuVerschiebungOnOff.Checked
        Catch ex As Exception
        End Try

        Try
            deselect()
        Catch ex As Exception

        End Try

        Try
            ' flagReadVal is raised before the redraw on both the on and the off transition.
            flagReadVal = True
            ' Work queued by other handlers is flushed here: a save requested through flagSave,
            ' for example after the property dialog, and a setBase(0) when flagResize is set. The
            ' inner Try keeps a failure in either from skipping the resize and refresh.
            Try
                If flagSave Then
                    save()
                End If
                If flagResize Then
                    ' flagResize is cleared before setBase runs, so the base is reset once per
                    ' request even if setBase throws.
                    flagResize = False
                    setBase(0)
                End If
            Catch ex As Exception
            End Try
            resizePic(Me.picAnlage, Me.panAnlage, True)

            Me.picAnlage.Refresh()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub mnuVerschiebungOnOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuVerschiebungOnOff.Click
        Try
            ' Flipping Checked is what fires CheckStateChanged; this handler does nothing else.
            mnuVerschiebungOnOff.Checked = Not mnuVerschiebungOnOff.Checked
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuSettingListe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSettingListe.Click
        Try
            ' Shows the settings list for the current data set and setting name, passing this
            ' instance. After it returns, edit mode is forced on and the picture is redrawn, so
            ' changes made in the list become visible.
            fSettings.showList(Me.ds, settingName, Me)
        Catch ex As Exception

        End Try

        Try
            mnuVerschiebungOnOff.Checked = True
            flagReadVal = True
            resizePic(Me.picAnlage, Me.panAnlage, True)
            Me.picAnlage.Refresh()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Kontextmenü Control"

    Private Sub mnuCtrlSetProp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCtrlSetProp.Click
        Dim r As DataRow = Nothing
        Try
            ' sender is late-bound: the clicked item's parent strip, then that strip's
            ' SourceControl (the control that was right-clicked), then its crow row. A missing
            ' member or a Nothing anywhere in that chain throws, is swallowed and leaves r as
            ' Nothing, which ends the handler before any dialog opens.
            r = sender.GetCurrentParent.sourcecontrol.crow
        Catch ex As Exception
        End Try
        If r Is Nothing Then
            Exit Sub
        End If
        Try
            ' The dialog receives the control's row, the base row, the database file, the base
            ' form name, the ADS property object and the control itself. After the modal
            ' ShowDialog, its flags decide the follow-up: flagReconnect rebuilds all PLC bindings
            ' and flagOk saves at once. Dispose is called explicitly because a form shown with
            ' ShowDialog is not disposed when it closes.
            Dim ff As New frmEditProp()
            ff.r = r
            ff.rBase = rBase
            ff.file = dbName
            ff.frmName = baseFormName
            ff.cAdsProp = cAdsProp
            Try
                ff.ctrl = sender.GetCurrentParent.sourcecontrol
            Catch ex As Exception
            End Try
            ff.ShowDialog()
            If ff.flagReconnect Then
                reConnect()
            End If
            If ff.flagOk Then
                save()
            End If
            ff.Dispose()
        Catch ex As Exception
        End Try

        Try
            ' flagSave is set whatever the dialog returned, so the next edit-mode change saves
            ' again.
            flagSave = True
            resizePic(Me.picAnlage, Me.panAnlage, True)
            Me.picAnlage.Refresh()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Kontextmenü"

    ''' <summary>
    ''' Keeps any exception from reConnectAds away from the property dialog handler.
    ''' </summary>
    Private Sub reConnect()
        Try
            reConnectAds()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds all PLC bindings from the rows of the controls in colControlConnect. The old
    ''' connections for settingName are closed and colConnect is emptied first. Without that, the
    ''' Contains checks below would treat every binding as still present and skip it.
    ''' </summary>
    Private Sub reConnectAds()
        Dim dc As DataRow
        Dim str As String
        Dim co As Object
        Dim conn As String
        Dim varName As String

        Try
            'Listen löschen:
            cAdsCtrl.close(settingName)
            colConnect.Clear()
        Catch ex As Exception

        End Try

        Try
            ' varName is a prefix put in front of every PLC variable name read from the rows. If
            ' it cannot be fetched, the raw names are used unchanged.
            varName = cAdsProp.varName("")
        Catch ex As Exception
            varName = ""
        End Try

        'Table für die akt. geladene Anlage 'Setting'

        Try
            ' co is late-bound: each item must expose crow (its DataRow), Name, Text and Refresh.
            For Each co In colControlConnect
                'für jeden control, der in regelm. Abständen machmal was abfragen muss:
                Dim id As Integer = 0
                Dim idADS As String = ""

                dc = co.crow
                Try
                    ' CInt on a DBNull or non-numeric ID throws. The row is then repaired to 0,
                    ' and flagSave queues a save. If the ID column does not exist at all, the
                    ' repair write throws as well; that exception leaves the loop through the
                    ' outer Try and the remaining controls are not processed.
                    id = CInt(dc.Item("ID"))
                Catch ex As Exception
                    id = 0
                    dc.Item("ID") = 0
                    flagSave = True
                End Try

                'test ADS-ID
                Try
                    ' The same repair applies to ADS: DBNull becomes an empty string and a save is
                    ' queued.
                    idADS = CStr(dc.Item("ADS"))
                Catch ex As Exception
                    idADS = ""
                    dc.Item("ADS") = ""
                    flagSave = True
                End Try

                'ADS-Verbindung hinzufügen:
                Try
                    ' Only rows with a non-empty ADS value get an entry in cAdsProp, keyed by the
                    ' ID as text. Rows without one still reach the addConnect calls below with
                    ' their id.
                    If idADS <> "" Then
                        cAdsProp.add(id.ToString, idADS, "")
                    End If
                Catch ex As Exception
                End Try


                'BackColor
#Region "BackColor"
                Try
                    ' Each PLC column follows one pattern: read the variable name, turn a DBNull
                    ' into an empty string while queuing a save, and bind only when the name is
                    ' non-empty. If the column is absent, the repair write throws into the outer
                    ' Catch, so only this property is skipped and flagSave stays unchanged.
                    Try
                        str = CStr(dc.Item("PLCBackColor"))
                    Catch ex As Exception
                        str = ""
                        dc.Item("PLCBackColor") = ""
                        flagSave = True
                    End Try
                    If str <> "" Then
                        ' The key joins form name, control name and property with '#'; for
                        ' example, frmName "frmA" and control "lbl1" give "frmA#lbl1#BackColor".
                        ' It serves as both item and key in colConnect. Checking Contains first
                        ' matters because Collection.Add throws on a duplicate key.
                        conn = frmName & "#" & co.Name & "#" & "BackColor"
                        'str enth. z.B.: HMI_xx_Var_NameControl oder nur Var_NameControl:
                        str = varName & str
                        If Not colConnect.Contains(conn) Then
                            'global verbinden mit cAds Klasse
                            cAdsCtrl(cAdsProp, id).addConnect(str, conn, co, "BackColor", settingName, 0)
                            colConnect.Add(conn, conn)
                        End If
                    End If
                Catch ex As Exception

                End Try
#End Region
                'BorderColor
#Region "BorderColor"
                Try
                    Try
                        str = CStr(dc.Item("PLCBorderColor"))
                    Catch ex As Exception
                        str = ""
                        dc.Item("PLCBorderColor") = ""
                        flagSave = True
                    End Try
                    If str <> "" Then
                        conn = frmName & "#" & co.Name & "#" & "BorderColor"
                        'str enth. z.B.: HMI_xx_Var_NameControl oder nur Var_NameControl:
                        'VarName wird oben geholt
                        str = varName & str
                        If Not colConnect.Contains(conn) Then
                            ' Border colour uses the callback overload: changes are routed to
                            ' UpdateBorderColor instead of being tied to a property name. In this
                            ' overload settingName comes before the delegate, unlike the
                            ' property-name form.
                            cAdsCtrl(cAdsProp, id).addConnect(str, conn, co, settingName, New ProjNetMain.clsADS.UpdateCallbackEx(AddressOf Me.UpdateBorderColor), 0, False)
                            colConnect.Add(conn, conn)
                        End If
                    End If
                Catch ex As Exception

                End Try
#End Region



#Region "Visible"
                'Schalter für ein- und ausblenden
                Try
                    Try
                        str = CStr(dc.Item("PLCVisible"))
                    Catch ex As Exception
                        str = ""
                        dc.Item("PLCVisible") = ""
                        flagSave = True
                    End Try
                    If str <> "" Then
                        ' Same binding form as BackColor, with its own key suffix, so each control
                        ' can carry a visibility binding next to its colour binding.
                        conn = frmName & "#" & co.Name & "#" & "Visible" 'wie bei backcolor!!!
                        'str enth. z.B.: HMI_xx_Var_NameControl oder nur Var_NameControl:
                        str = varName & str
                        If Not colConnect.Contains(conn) Then
                            cAdsCtrl(cAdsProp, id).addConnect(str, conn, co, "Visible", settingName, 0)
                            colConnect.Add(conn, conn)
                        End If
                    End If
                Catch ex As Exception

                End Try
#End Region

#Region "ReadText"
                Try
                    Try
                        str = CStr(dc.Item("PLCReadText"))
                    Catch ex As Exception
                        str = ""
                        dc.Item("PLCReadText") = ""
                        flagSave = True
                    End Try
                    If str <> "" Then
                        ' The key suffix is "PLCReadText" while the bound property is "Text". Keys
                        ' only need to be unique per control and binding, so the suffix does not
                        ' have to match the property.
                        conn = frmName & "#" & co.Name & "#" & "PLCReadText"
                        'str enth. z.B.: HMI_xx_Var_NameControl oder nur Var_NameControl:
                        'VarName wird oben geholt
                        str = varName & str
                        If Not colConnect.Contains(conn) Then
                            cAdsCtrl(cAdsProp, id).addConnect(str, conn, co, "Text", settingName, 0)
                            colConnect.Add(conn, conn)
                        End If
                    End If
                Catch ex As Exception

                End Try
#End Region

#Region "ReadValue"
                Try
                    Try
                        str = CStr(dc.Item("PLCReadValue"))
                    Catch ex As Exception
                        str = ""
                        dc.Item("PLCReadValue") = ""
                        flagSave = True
                    End Try
                    If str <> "" Then
                        ' Read values are bound to the control's Value member under their own key,
                        ' separate from the text binding, so one control can carry both.
                        conn = frmName & "#" & co.Name & "#" & "PLCReadValue"
                        'str enth. z.B.: HMI_xx_Var_NameControl oder nur Var_NameControl:
                        'VarName wird oben geholt
                        str = varName & str
                        If Not colConnect.Contains(conn) Then
                            cAdsCtrl(cAdsProp, id).addConnect(str, conn, co, "Value", settingName, 0)
                            colConnect.Add(conn, conn)
                        End If
                    End If
                Catch ex As Exception

                End Try
#End Region

#Region "PLC Bild"
                Try
                    Try
                        str = CStr(dc.Item("PLCPicture"))
                    Catch ex As Exception
                        str = ""
                        dc.Item("PLCPicture") = ""
                        flagSave = True
                    End Try
                    If str <> "" Then
                        conn = frmName & "#" & co.Name & "#" & "Picture"
                        'str enth. z.B.: HMI_xx_Var_NameControl oder nur Var_NameControl:
                        'VarName wird oben geholt
                        str = varName & str
                        If Not colConnect.Contains(conn) Then
                            ' The picture binding also uses a callback, UpdatePictureCallBack, in
                            ' place of a property name.
                            cAdsCtrl(cAdsProp, id).addConnect(str, conn, co, settingName, New ProjNetMain.clsADS.UpdateCallbackEx(AddressOf Me.UpdatePictureCallBack), 0, False)
                            colConnect.Add(conn, conn)
                        End If
                    End If
                Catch ex As Exception

                End Try
#End Region

                'MDB
                Try

                    Try
                        ' MDBWriteText is not a PLC binding. readMDBVal resolves it here, once per
                        ' reconnect, and the result is written straight to the control's Text
                        ' followed by a Refresh.
                        str = CStr(dc.Item("MDBWriteText"))
                    Catch ex As Exception
                        str = ""
                        dc.Item("MDBWriteText") = ""
                        flagSave = True
                    End Try
                    If str <> "" Then
                        '...\?table=tabVisu_Texte&textname=test
                        co.Text = readMDBVal(str)
                        co.Refresh()
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
        End Try


        Try
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
