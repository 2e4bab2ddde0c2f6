' Hosts an editor for one form's resource table, shown in a C1TrueDBGrid bound to the resource's
' DataSet. edit() chooses the resource, builds the grid and settings menus from its dictionaries,
' binds and styles the grid, and shows the form. Editable columns are locked and can only be
' changed through cell buttons, which open editor dialogs and write their results back into the
' current row. FetchCellStyle draws icons and colours for each cell from that row's values. When
' the close reason is UserClosing, the resource DB is saved and the form is hidden rather than
' destroyed, so edit() can reuse it. Further menu items start PLC symbol scans, settings import,
' language and update tools.
Imports projStyleIcons

Friend Class frmEditFrmRes
    ''' <summary>
    ''' Resource wrapper for this editor form itself, rebuilt on every edit() call and closed again
    ''' in FormClosing when the form is really released.
    ''' </summary>
    Public cfRes As clsFormRes
    ''' <summary>
    ''' Grid resource for this editor's own grid; edit() closes the previous one before creating a
    ''' new one after binding.
    ''' </summary>
    Dim cGridRes As clsGridRes
    Dim cAppData As clsAppData = New clsAppData
    Dim frmName As String
    ''' <summary>
    ''' Resource whose table is being edited; it is the argument of edit(), except when the editor's
    ''' own resource is chosen, in which case it is cfRes.
    ''' </summary>
    Dim clsR As clsFormRes
    Dim r As DataRow
    Dim member As String
    ''' <summary>
    ''' DataSet and table name taken from clsR in edit(); the grid binds to
    ''' ds.Tables(member).DefaultView.
    ''' </summary>
    Dim ds As DataSet
    Private WithEvents mnu As ToolStripItem

    ''' <summary>
    ''' initForm must run after InitializeComponent, because it writes to the Tag of menu items that
    ''' the designer creates.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        initForm()
    End Sub

    ''' <summary>
    ''' Stores the style icon info for each top-level menu item in its Tag; any failure is
    ''' swallowed, so a missing icon leaves the item without one.
    ''' </summary>
    Private Sub initForm()
        Try
            cAppData = New clsAppData
            cAppData.WriteStyleIconInfoToCtrlTag(mnuGrid, StyleIcons.DefIconNames.RessourcenFormGridSys, -1)
            cAppData.WriteStyleIconInfoToCtrlTag(mnuSave, StyleIcons.DefIconNames.RessourcenFormSave, -1)
            cAppData.WriteStyleIconInfoToCtrlTag(mnuSettings, StyleIcons.DefIconNames.RessourcenFormSetting, -1)
            cAppData.WriteStyleIconInfoToCtrlTag(mnuPlcComm, StyleIcons.DefIconNames.RessourcenFormPLCComm, -1)
            cAppData.WriteStyleIconInfoToCtrlTag(mnuDynForms, StyleIcons.DefIconNames.RessourcenFormDynForms, -1)
            cAppData.WriteStyleIconInfoToCtrlTag(mnuLanguageResource, StyleIcons.DefIconNames.RessourcenFormLanguageResource, -1)
            cAppData.WriteStyleIconInfoToCtrlTag(mnuPLC, StyleIcons.DefIconNames.RessourcenFormPLC, -1)
            ' The software update item gets an icon here, but edit() hides it again after cfRes is
            ' built.
            cAppData.WriteStyleIconInfoToCtrlTag(mnuSoftwareupdate, StyleIcons.DefIconNames.reload, -1)

            cAppData.WriteStyleIconInfoToCtrlTag(mnuExit, StyleIcons.DefIconNames.RessourcenFormExit, -1)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the whole editor for one resource, in this order: replace cfRes, build the grid
    ''' menu, build the settings menu, rebind and configure the grid, then show the form. Each step
    ''' has its own Try, so a failure in one step does not stop the later ones.
    ''' </summary>
    Public Sub edit(ByVal cFormRes As clsFormRes)
        clsR = cFormRes
        frmName = clsR.internalResName
        ' Cleared first so that repeated edit() calls do not pile up entries from earlier
        ' resources.
        mnuGrid.DropDownItems.Clear()

        Try
            ' Only one cfRes may exist at a time, so the previous one is closed before a new one
            ' is created.
            If cfRes IsNot Nothing Then
                cfRes.close()
                cfRes = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            ' Creates the resource for this editor window under the name EditFrmRes in SystemRes;
            ' the grid configuration below and the cGridRes created later hang off it.
            cfRes = New clsFormRes(Me, "EditFrmRes", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
            mnuSoftwareupdate.Visible = False
        Catch ex As Exception

        End Try
        Try
            ' When the editor is asked to edit its own resource, the newly created cfRes is used
            ' in place of the passed instance, because the old one may just have been closed
            ' above.
            If frmName = "EditFrmRes" Then
                clsR = cfRes
            End If


        Catch ex As Exception

        End Try
        Try
            mnuGrid.Visible = False
            ' The grid submenu is built only for ordinary forms; the three editor resources
            ' EditFrmRes, EditGridRes and EditGridDropDownRes never get one.
            If frmName <> "EditFrmRes" And frmName <> "EditGridRes" And frmName <> "EditGridDropDownRes" Then
                Dim ctrlMember As ToolStripItem
                'Ressource Daten in Menu Grid anzeigen  und menue deaktivieren -----
                For Each enumObj As KeyValuePair(Of String, clsGridRes) In clsR.dicGridRes
                    ' Each item's Tag holds the resource object, and mnu_Click uses that Tag's
                    ' type to decide which edit() to call.
                    ctrlMember = mnuGrid.DropDownItems.Add(enumObj.Value.ToString)
                    ctrlMember.Tag = enumObj.Value
                    ctrlMember.Name = enumObj.Value.ToString
                    AddHandler ctrlMember.Click, AddressOf mnu_Click
                    ' The drop-down lists of the grid's columns follow their grid.
                    For Each dd As KeyValuePair(Of String, clsGridDropDownRes) In enumObj.Value.dicGridDropDownRes
                        ' Drop-down entries go into the same flat menu right after their grid, so
                        ' grid A with drop-downs D1 and D2 is listed as A, D1, D2 before grid B.
                        ctrlMember = mnuGrid.DropDownItems.Add(dd.Value.ToString)
                        ctrlMember.Tag = dd.Value
                        ctrlMember.Name = dd.Value.ToString
                        AddHandler ctrlMember.Click, AddressOf mnu_Click
                    Next
                Next
                ' The menu stays hidden when the resource has no grids, and it is also hidden
                ' again by the Catch if the loop fails.
                If mnuGrid.DropDownItems.Count > 0 Then
                    mnuGrid.Visible = True

                End If
            End If


        Catch ex As Exception
            mnuGrid.Visible = False
        End Try
        Try
            initMnuSettings()
        Catch ex As Exception

        End Try

        Try
            ' The old grid resource is closed before the grid is rebound to a different table, so
            ' its settings do not act on the new data.
            If cGridRes IsNot Nothing Then
                cGridRes.close()
                cGridRes = Nothing

            End If


            ' reloadRestStr runs before DataSource and DataMember are read, so the table that gets
            ' bound holds the reloaded strings.
            clsR.reloadRestStr()
            ds = clsR.DataSource()
            member = clsR.DataMember()
            ' DataMember is cleared because the grid is bound directly to a DataView, which needs
            ' no member name.
            grid.DataMember = ""

            grid.DataSource = ds.Tables(member).DefaultView
            Me.Text = "Form Resource = " & frmName
            ' Rows are ordered by Typ and then Name; because this is set on the bound view, any
            ' row change keeps that order.
            ds.Tables(member).DefaultView.Sort = "Typ, Name  ASC"
            ' Rebinds so the display columns match the new view before they are sized, locked and
            ' styled below.
            grid.Rebind(False)

            For Each col As C1.Win.C1TrueDBGrid.C1DisplayColumn In grid.Splits(0).DisplayColumns
                col.AutoSize()
            Next
            ' AutoSize is applied to every column first, then the Image column is set to a fixed
            ' width of 100.
            grid.Splits(0).DisplayColumns("Image").Width = 100
            ' Each row is two text lines high, which leaves room for the 32-pixel icons drawn by
            ' FetchCellStyle.
            grid.RowHeight = grid.Font.Height * 2
            If cfRes IsNot Nothing Then
                ' The grid resource is created only after binding and sizing, and only if cfRes
                ' was built, since it is tied to cfRes.
                cGridRes = New clsGridRes(cfRes, Me, grid, "EditFrmRes", "SystemRes", True, True)
            End If

            ' These columns are locked so that typing cannot change them; the columns given Button
            ' = True below are edited only through the dialogs in the ButtonClick handler, and
            ' Delete clears them in grid_KeyDown.
            grid.Splits(0).DisplayColumns("text").Locked = True
            grid.Splits(0).DisplayColumns("Typ").Locked = True
            grid.Splits(0).DisplayColumns("Key").Locked = True
            grid.Splits(0).DisplayColumns("Msg").Locked = True
            grid.Splits(0).DisplayColumns("UserFkt").Locked = True
            grid.Splits(0).DisplayColumns("PLCFkt").Locked = True
            grid.Splits(0).DisplayColumns("Name").Locked = True
            grid.Splits(0).DisplayColumns("BackColor").Locked = True
            grid.Splits(0).DisplayColumns("ForeColor").Locked = True
            grid.Splits(0).DisplayColumns("UserRights").Locked = True
            grid.Splits(0).DisplayColumns("Image").Locked = True
            grid.Splits(0).DisplayColumns("Text").Button = True
            grid.Splits(0).DisplayColumns("BackColor").Button = True
            grid.Splits(0).DisplayColumns("ForeColor").Button = True
            grid.Splits(0).DisplayColumns("Image").Button = True
            grid.Splits(0).DisplayColumns("UserFkt").Button = True
            grid.Splits(0).DisplayColumns("PLCFkt").Button = True
            grid.Splits(0).DisplayColumns("Msg").Button = True
            grid.Splits(0).DisplayColumns("UserRights").Button = True

            ' Helper columns that feed the dialogs and the cell styling are hidden; they sit in
            ' their own Try so that a table without one of them still gets the rest of the setup.
            Try
                grid.Splits(0).DisplayColumns("Key").Visible = False
                grid.Splits(0).DisplayColumns("KeyMsg").Visible = False

                grid.Splits(0).DisplayColumns("textConnectVar").Visible = False
                grid.Splits(0).DisplayColumns("ImageConnectVar").Visible = False
                grid.Splits(0).DisplayColumns("ImageSize").Visible = False
                grid.Splits(0).DisplayColumns("BackColorConnectVar").Visible = False
                grid.Splits(0).DisplayColumns("Property").Visible = False
                grid.Splits(0).DisplayColumns("MsgDone").Visible = False
                grid.Splits(0).DisplayColumns("UserRightsConnectVar").Visible = False
            Catch ex As Exception

            End Try


            grid.MultiLineExtendColumns()
            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            grid.BackColor = Color.FloralWhite
            grid.Caption = "Form Resource = " & frmName
            grid.BorderStyle = BorderStyle.None
            grid.BackColor = MainBackColor
            grid.CaptionStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None
            grid.CaptionStyle.BackColor = Color.SkyBlue
            grid.CaptionStyle.BackColor2 = Color.LightSkyBlue
            grid.CaptionStyle.ForeColor = Color.Black
            grid.CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Splits(0).CaptionStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None
            grid.Splits(0).CaptionStyle.BackColor = Color.SkyBlue
            grid.Splits(0).CaptionStyle.BackColor2 = Color.LightSkyBlue

            grid.Splits(0).CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Splits(0).CaptionStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center


            grid.Splits(0).HeadingStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None
            grid.Splits(0).HeadingStyle.BackColor = Color.Silver
            grid.Splits(0).HeadingStyle.BackColor2 = Color.WhiteSmoke
            grid.Splits(0).HeadingStyle.ForeColor = Color.Black
            grid.Splits(0).HeadingStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Splits(0).HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center


            grid.Style.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Horizontal
            grid.Style.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Style.BackColor = Color.White
            grid.Style.BackColor2 = Color.White
            ' FetchStyle has to be on for every column, otherwise FetchCellStyle is not raised and
            ' no icons or colours are drawn.
            For Each col As C1.Win.C1TrueDBGrid.C1DisplayColumn In grid.Splits(0).DisplayColumns
                col.FetchStyle = True
            Next


            ' This line is outside the inner Try, so a table without a FontSize column jumps to
            ' the outer handler, which reports the error, and Me.Show is skipped.
            grid.Splits(0).DisplayColumns("FontSize").Visible = False

            ' The form is shown only after all binding and styling have succeeded.
            Me.Show()
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the settings menu from dicSetRes. A name with "~" is split into a group submenu and
    ''' an item, so "Verfolgung~Buffer1" becomes item Buffer1 under group Verfolgung, and any text
    ''' after a second "~" is dropped. A name without "~" becomes a top-level item.
    ''' </summary>
    Private Sub initMnuSettings()
        Try
            mnuSettings.DropDownItems.Clear()
            Dim ctrlMember As ToolStripItem
            Try
                For Each enumObj As KeyValuePair(Of String, clsMySettings) In dicSetRes
                    Dim neuerName As String
                    Dim name As String
                    neuerName = enumObj.Value.ToString()
                    If InStr(neuerName, "~") > 0 Then
                        Dim t() As String
                        t = Split(neuerName, "~")
                        neuerName = t(0)
                        name = t(1)
                        ' The group item's Name is set to the group text when the group is
                        ' created, so later entries of the same group find it by key and are added
                        ' under it.
                        If mnuSettings.DropDownItems.ContainsKey(neuerName) = True Then
                            Dim cMenu As ToolStripMenuItem = mnuSettings.DropDownItems.Item(neuerName)
                            ctrlMember = cMenu.DropDownItems.Add(name)
                            ctrlMember.Tag = enumObj.Value
                            ctrlMember.Name = enumObj.Value.ToString
                            AddHandler ctrlMember.Click, AddressOf mnu_Click
                        Else
                            ' The group header gets no Tag and no click handler; only its children
                            ' carry the clsMySettings object that mnu_Click needs.
                            ctrlMember = mnuSettings.DropDownItems.Add(neuerName)
                            ctrlMember.Name = neuerName
                            ctrlMember.AccessibleName = neuerName
                            Dim cMenu As ToolStripMenuItem = ctrlMember
                            ctrlMember = cMenu.DropDownItems.Add(name)
                            ctrlMember.Tag = enumObj.Value
                            ctrlMember.Name = enumObj.Value.ToString
                            AddHandler ctrlMember.Click, AddressOf mnu_Click

                        End If
                    Else
                        ctrlMember = mnuSettings.DropDownItems.Add(neuerName)
                        ctrlMember.Tag = enumObj.Value
                        ctrlMember.Name = neuerName
                        AddHandler ctrlMember.Click, AddressOf mnu_Click
                    End If
                Next
                ' The menu is shown only if at least one entry was built; any error in the loop
                ' hides it.
                If mnuSettings.DropDownItems.Count = 0 Then
                    mnuSettings.Visible = False
                Else
                    mnuSettings.Visible = True
                End If

            Catch ex As Exception
                mnuSettings.Visible = False

            End Try
            Try
                ' The import entry is appended only when the tracking form and its cVerf exist and
                ' the menu already has entries.
                If fVerfolgung IsNot Nothing Then
                    If fVerfolgung.cVerf IsNot Nothing Then
                        If mnuSettings.DropDownItems.Count > 0 Then
                            ctrlMember = mnuSettings.DropDownItems.Add("Import Setting Verf.")
                            ctrlMember.Name = "Import Setting Verf."
                            AddHandler ctrlMember.Click, AddressOf mnuImportSetting_Click
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' When the close reason is UserClosing, the resource DB is saved, the close is cancelled and
    ''' the form is only hidden, so this instance and its resources stay alive for the next edit().
    ''' </summary>
    Private Sub frmEditFrm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                Try
                    res.saveResourceDB(True)
                Catch ex As Exception
                End Try
                e.Cancel = True
                Me.Hide()
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        ' Any other close reason releases the grid resource and then the form resource, each in
        ' its own Try, so a failure on the first does not stop the second.
        Try
            cGridRes.close()
            cGridRes = Nothing
        Catch ex As Exception

        End Try
        Try
            cfRes.close()
            cfRes = Nothing
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Opens the colour dialog for a value stored as "colour#connectVar". For example, "-256#Lamp"
    ''' shows colour -256 with connect variable Lamp; without a "#", the caller's connectVar is
    ''' used. Both ByRef arguments are replaced only when the dialog returns OK, and the function
    ''' then returns 1, otherwise 0. Even on cancel, farbe is left holding only the part before "#".
    ''' </summary>
    Private Function getFarbe(ByRef farbe As String, ByRef connectVar As String) As Long

        Try
            Dim l As Long = 0
            Dim f As frmEditColor
            Dim setColor As String = ""
            Dim setConnectVar As String = ""

            Try
                If farbe <> "" Then
                    Dim t() As String = farbe.Split("#")
                    farbe = t(0)
                    setColor = farbe
                    If t.GetUpperBound(0) > 0 Then
                        setConnectVar = t(1)
                    Else
                        setConnectVar = connectVar

                    End If

                Else
                    setConnectVar = connectVar

                End If
            Catch ex As Exception

            End Try


            f = New frmEditColor(setColor, setConnectVar)
            f.ShowDialog()
            If f.OK = True Then
                farbe = f.setColor
                connectVar = f.setConnectVar
                l = 1
            End If
            f.Dispose()
            Return l
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Chooses the editor dialog from the clicked column's DataField, compared without regard to
    ''' case; each branch reads the current row, runs its dialog and writes the results back into
    ''' that row.
    ''' </summary>
    Private Sub C1TrueDBGrid1_ButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.ButtonClick

        If UCase(e.Column.DataColumn.DataField) = UCase("Text") Then
            Dim f As frmEditUserText
            Dim userText As String = ""
            Dim setConnectVar As String = ""
            Dim setFontSize As String
            Dim typ As String
            Dim setProperty As clsControlProperty
            Dim key As String = ""
            Dim t() As String
            ' Key is the resource key of the row; it is used to store a changed text and to look
            ' up a user function with the same key.
            key = grid.Item(grid.Row, "Key").ToString
            userText = grid.Item(grid.Row, e.ColIndex).ToString
            setConnectVar = grid.Item(grid.Row, "TextConnectVar").ToString
            setFontSize = grid.Item(grid.Row, "FontSize").ToString
            typ = grid.Item(grid.Row, "Typ").ToString
            setProperty = New clsControlProperty(grid.Item(grid.Row, "Property").ToString, typ)
            ' Only the text before "#" is edited, so a stored "Start#xyz" opens the dialog with
            ' "Start".
            t = userText.Split("#")
            userText = t(0)
            f = New frmEditUserText(typ, userText, setConnectVar, setFontSize, setProperty, key, "-1")
            f.ShowDialog()
            If f.OK = True Then
                grid.Item(grid.Row, e.ColIndex) = f.setUserText
                If userText <> f.setUserText Then
                    ' A new resource value is stored only when the text really changed, so
                    ' confirming an unchanged text does not rewrite the resource.
                    res.addResourceVal(f.setUserText, key, True)
                End If
                grid.Item(grid.Row, "textConnectVar") = f.setConnectVar
                grid.Item(grid.Row, "FontSize") = f.setFontSize
                grid.Item(grid.Row, "Property") = f.setProperty.ToString
            End If
            f.Dispose()
            ' This lookup runs whether or not the dialog was confirmed. If the key matches a user
            ' function that has a default icon, Image is set to "$$$\" followed by the icon name,
            ' and size and connect variable are cleared so that FetchCellStyle shows that style
            ' icon.
            Dim uFktData As userFktData = res.getUserFkt(key)
            If uFktData.DefIcon <> StyleIcons.DefIconNames.NULL Then
                grid.Item(grid.Row, "Image") = "$$$\" & uFktData.DefIcon.ToString
                grid.Item(grid.Row, "ImageSize") = ""
                grid.Item(grid.Row, "ImageConnectVar") = ""
            End If
        End If
        If UCase(e.Column.DataColumn.DataField) = UCase("BackColor") Then

            Dim Farbe As String = ""
            Dim setConnectVar As String = ""

            ' The back colour and its connect variable are stored in separate columns, and
            ' getFarbe gets both.
            Farbe = grid.Item(grid.Row, e.ColIndex).ToString
            setConnectVar = grid.Item(grid.Row, "BackColorConnectVar").ToString
            getFarbe(Farbe, setConnectVar)
            grid.Item(grid.Row, e.ColIndex) = Farbe
            grid.Item(grid.Row, "BackColorConnectVar") = setConnectVar
        End If
        If UCase(e.Column.DataColumn.DataField) = UCase("ForeColor") Then

            Dim Farbe As String = ""
            Dim setConnectVar As String = ""
            ' Fore colour has no connect variable column, so the dialog starts with an empty one,
            ' and only the colour is written back.
            Farbe = grid.Item(grid.Row, e.ColIndex).ToString
            getFarbe(Farbe, setConnectVar)
            grid.Item(grid.Row, e.ColIndex) = Farbe
        End If
        If UCase(e.Column.DataColumn.DataField) = UCase("Image") Then
            Using f As New frmEditImage
                Dim fname As String
                Dim ImgSize As Integer = 0
                Dim connectVar As String
                fname = grid.Item(grid.Row, "Image").ToString
                ' Val turns an empty ImageSize into 0, and a result of 0 is stored back as an
                ' empty string rather than 0.
                ImgSize = Val(grid.Item(grid.Row, "ImageSize").ToString)
                connectVar = grid.Item(grid.Row, "ImageConnectVar").ToString
                f.edit(fname, connectVar, ImgSize)
                grid.Item(grid.Row, "Image") = f.fnameImage
                If f.ImgSize = 0 Then
                    grid.Item(grid.Row, "ImageSize") = ""
                Else
                    grid.Item(grid.Row, "ImageSize") = f.ImgSize
                End If
                grid.Item(grid.Row, "ImageConnectVar") = f.plcImage

            End Using

        End If
        If UCase(e.Column.DataColumn.DataField) = UCase("UserFkt") Then
            Using f As New frmEditUserFkt
                Dim ufkt As String
                ufkt = grid.Item(grid.Row, e.ColIndex).ToString
                ufkt = f.edit(ufkt)
                grid.Item(grid.Row, e.ColIndex) = ufkt
                ' The icon is looked up by the selected function name, so choosing a function that
                ' has a default icon also replaces the row's image.
                Dim uFktData As userFktData = res.getUserFkt(ufkt)
                If uFktData.DefIcon <> StyleIcons.DefIconNames.NULL Then
                    grid.Item(grid.Row, "Image") = "$$$\" & uFktData.DefIcon.ToString
                    grid.Item(grid.Row, "ImageSize") = ""
                    grid.Item(grid.Row, "ImageConnectVar") = ""
                End If
            End Using
        End If
        If UCase(e.Column.DataColumn.DataField) = UCase("PLCFkt") Then
            Using f As New frmEditPLCFkt
                Dim ufkt As String
                ufkt = grid.Item(grid.Row, e.ColIndex).ToString
                ufkt = f.edit(ufkt)
                grid.Item(grid.Row, e.ColIndex) = ufkt

            End Using
        End If
        If UCase(e.Column.DataColumn.DataField) = UCase("UserRights") Then
            Using f As New frmEditUserRights
                Dim rights As String
                Dim connectVar As String = ""
                rights = grid.Item(grid.Row, e.ColIndex).ToString
                connectVar = grid.Item(grid.Row, "UserRightsConnectVar").ToString
                Dim typ As String = grid.Item(grid.Row, "Typ").ToString
                ' Menu, SubMenu and ContextMenu rows use the menu rights editor; all other types
                ' use the general rights editor and pass their Typ.
                If UCase(typ) = UCase("Menu") Or UCase(typ) = UCase("SubMenu") Or UCase(typ) = UCase("ContextMenu") Then
                    rights = f.edit(rights, connectVar, frmEditUserRights.enumRightType.MenuUserRights)
                Else
                    rights = f.edit(rights, connectVar, frmEditUserRights.enumRightType.UserRights, , , typ)

                End If

                grid.Item(grid.Row, e.ColIndex) = rights
                grid.Item(grid.Row, "UserRightsConnectVar") = connectVar
            End Using
        End If
        If UCase(e.Column.DataColumn.DataField) = UCase("Msg") Then
            Using f As New frmEditUserMsg
                Dim s As String
                Dim key As String = ""
                key = grid.Item(grid.Row, "KeyMsg").ToString
                s = grid.Item(grid.Row, e.ColIndex).ToString
                s = f.edit(s)
                ' The message is saved as a resource only when both the text and the KeyMsg of the
                ' row are non-empty, but the cell is updated either way.
                If s <> "" And key <> "" Then
                    res.addResourceVal(s, key, True)
                End If
                grid.Item(grid.Row, e.ColIndex) = s

            End Using
        End If
    End Sub

    ''' <summary>
    ''' Raised for each cell because FetchStyle is set on every column. It starts from a white
    ''' locked cell, then adds a colour or a 32-pixel icon from the row's values; any exception is
    ''' swallowed, so a bad value only leaves the style partly set.
    ''' </summary>
    Private Sub C1TrueDBGrid1_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle
        Try
            Dim col As String
            Dim text As String
            col = e.Column.DataColumn.DataField
            text = grid.Item(e.Row, 0).ToString
            Dim Color2 As Boolean
            color2 = False
            If color2 = True Then
                e.CellStyle.ResetBackColor()
                e.CellStyle.Locked = False
            Else
                e.CellStyle.BackColor = Color.White
                e.CellStyle.Locked = True
            End If
            ' The identifying columns Typ, Key and Name get a distinct Snow background.
            If col = "Typ" Or col = "Key" Or col = "Name" Then
                e.CellStyle.BackColor = Color.Snow
                e.CellStyle.Locked = True
            End If
            If col = "UserRights" Then
                Dim userT As String = e.Column.DataColumn.CellText(e.Row)
                Dim userC As String

                userC = grid.Item(e.Row, "UserRightsConnectVar").ToString
                ' A connect variable takes precedence: its icon is drawn instead of the user icon,
                ' which appears only when rights are set without one.
                If userC <> "" Then
                    e.CellStyle.ForegroundImage = cAppData.GetImageFromStyleImageList(StyleIcons.DefIconNames.ConnectVarDyn, 32)
                    e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.LeftOfText
                ElseIf userT <> "" Then
                    e.CellStyle.ForegroundImage = cAppData.GetImageFromStyleImageList(StyleIcons.DefIconNames.UserDyn, 32)
                    e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.LeftOfText
                End If
            End If
            If col = "PLCFkt" Then

                Dim userC As String = e.Column.DataColumn.CellText(e.Row)
                If userC <> "" Then
                    e.CellStyle.ForegroundImage = cAppData.GetImageFromStyleImageList(StyleIcons.DefIconNames.ConnectVarDyn, 32)
                    e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.LeftOfText
                End If
            End If
            If col = "UserFkt" Then

                Dim userC As String = e.Column.DataColumn.CellText(e.Row)
                If userC <> "" Then
                    e.CellStyle.ForegroundImage = cAppData.GetImageFromStyleImageList(StyleIcons.DefIconNames.USERFunktion, 32)
                    e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.LeftOfText
                End If
            End If

            If col = "Msg" Then

                Dim userC As String = e.Column.DataColumn.CellText(e.Row)
                If userC <> "" Then
                    e.CellStyle.ForegroundImage = cAppData.GetImageFromStyleImageList(StyleIcons.DefIconNames.Message, 32)
                    e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.LeftOfText
                End If
            End If
            If col = "BackColor" Then

                Dim userC As String = e.Column.DataColumn.CellText(e.Row)
                ' The part before "#" is read as an ARGB integer, so "-256#Lamp" paints the cell
                ' with Color.FromArgb(-256).
                If userC <> "" Then
                    Dim t() As String = userC.Split("#")
                    userC = t(0)
                    e.CellStyle.BackColor = Color.FromArgb(Convert.ToInt32(userC))

                End If
                userC = grid.Item(e.Row, "BackColorConnectVar").ToString
                If userC <> "" Then
                    e.CellStyle.ForegroundImage = cAppData.GetImageFromStyleImageList(StyleIcons.DefIconNames.ConnectVarDyn, 32)
                    e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.LeftOfText

                End If

            End If
            If col = "ForeColor" Then

                Dim userC As String = e.Column.DataColumn.CellText(e.Row)
                If userC <> "" Then

                    e.CellStyle.BackColor = Color.FromArgb(Convert.ToInt32(userC))
                End If
            End If

            ' The Text cell first gets the connect-variable icon or the plain text icon, and then
            ' the row's Image, if it has one, replaces that icon.
            If col = "Text" Then
                Dim userC As String = ""
                userC = grid.Item(e.Row, "TextConnectVar").ToString
                If userC <> "" Then
                    e.CellStyle.ForegroundImage = cAppData.GetImageFromStyleImageList(StyleIcons.DefIconNames.ConnectVarDyn, 32)
                    e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.LeftOfText
                Else
                    e.CellStyle.ForegroundImage = cAppData.GetImageFromStyleImageList(StyleIcons.DefIconNames.text, 32)
                    e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.LeftOfText
                End If
                userC = grid.Item(e.Row, "Image").ToString
                If userC <> "" Then
                    ' A value starting with "$$$" names a style icon, and Substring(4) drops the
                    ' four-character prefix, so "$$$\reload" looks up "reload".
                    If userC.StartsWith("$$$") Then
                        e.CellStyle.ForegroundImage = cAppData.GetImageFromStyleImageList(userC.Substring(4), 32)
                        e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.LeftOfText
                    Else
                        ' A value without ":" is taken as a file name under appPath\Bilder, so
                        ' "pump.png" becomes appPath & "\Bilder\pump.png"; a value with ":" is
                        ' used as a full path.
                        If Not userC.Contains(":") Then userC = appPath & "\Bilder\" & userC
                        If IO.File.Exists(userC) = True Then
                            Try
                                e.CellStyle.ForegroundImage = getImage(userC, 32, False, 32)
                            Catch ex As Exception

                            End Try

                        End If
                    End If

                End If
            End If
            If col = "Image" Then
                Dim userC As String
                userC = e.Column.DataColumn.CellText(e.Row)
                userC = grid.Columns("ImageConnectVar").CellText(e.Row)
                ' An Image cell with a connect variable shows only the connect-variable icon;
                ' otherwise any earlier icon is reset and the image itself is shown.
                If userC <> "" Then
                    e.CellStyle.ForegroundImage = cAppData.GetImageFromStyleImageList(StyleIcons.DefIconNames.ConnectVar, 32)
                    e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.LeftOfText
                Else
                    e.CellStyle.ResetForegroundImage()
                    userC = e.Column.DataColumn.CellText(e.Row)
                    If userC <> "" Then
                        If userC.StartsWith("$$$") Then
                            Try
                                e.CellStyle.ForegroundImage = cAppData.GetImageFromStyleImageList(userC.Substring(4), 32)
                                If e.CellStyle.ForegroundImage IsNot Nothing Then
                                    e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.LeftOfText
                                End If
                            Catch ex As Exception

                            End Try

                        Else
                            If Not userC.Contains(":") Then userC = appPath & "\Bilder\" & userC
                            If IO.File.Exists(userC) = True Then
                                Try

                                    ' Each file is loaded once, as the cell is fetched on every paint.
                                    Static pics As New Dictionary(Of String, Image)
                                    If Not pics.ContainsKey(userC) Then
                                        ' The source image is copied into a new Bitmap and
                                        ' disposed, which releases the file that Image.FromFile
                                        ' keeps open, and only the scaled copy is cached.
                                        Using src As Image = Image.FromFile(userC)
                                            pics(userC) = cAppData.ScalImageSize(New Bitmap(src), 32, 32, False)
                                        End Using
                                    End If
                                    e.CellStyle.ForegroundImage = pics(userC)

                                    e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.LeftOfText
                                Catch ex As Exception

                                End Try

                            End If
                        End If
                    End If

                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Saves the resource DB and the picture definitions first, each in its own Try. Then the grid
    ''' commits its pending cell edit into the bound table, clsR.update() writes that table, and the
    ''' form is closed through FormClosing.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Try
            Try
                res.saveResourceDB(True)
            Catch ex As Exception

            End Try

            Try
                cDefPicture.Save()
            Catch ex As Exception

            End Try
            ' The grid is committed before clsR.update(); a value still being edited in a cell
            ' would otherwise be missed.
            grid.Update()
            grid.UpdateData()
            clsR.update()
            Me.Close()
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            ende()
        Catch ex As Exception

        End Try
    End Sub
    Public Sub ende()
        Try
            Me.Close()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Closes the editor only if it currently shows the given resource, matched by internalResName;
    ''' if cfRes is Nothing, the exception is swallowed and nothing happens.
    ''' </summary>
    Public Sub ende(ByVal cFormRes As clsFormRes)
        Try
            If cFormRes.internalResName = cfRes.internalResName Then
                Me.Close()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Dispatches on the runtime type name of the clicked item's Tag, which edit() and
    ''' initMnuSettings set to a clsGridRes, clsGridDropDownRes or clsMySettings.
    ''' </summary>
    Private Sub mnu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu.Click
        Try

            Dim Men As ToolStripMenuItem = CType(sender, Global.System.Windows.Forms.ToolStripMenuItem)
            Dim t As Type = Men.Tag.GetType
            If t.Name = "clsGridRes" Then
                Dim k As clsGridRes = Men.Tag
                k.edit()
            End If
            If t.Name = "clsGridDropDownRes" Then
                Dim k As clsGridDropDownRes = Men.Tag
                k.edit()
            End If
            If t.Name = "clsMySettings" Then
                Dim k As clsMySettings = Men.Tag

                k.Edit(Me)

            End If



        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Imports tracking buffer files for a machine. For each chosen file the user enters a machine
    ''' name; an empty answer skips the file, and spaces are removed from the name.
    ''' </summary>
    Private Sub mnuImportSetting_Click(sender As Object, e As EventArgs) Handles mnu.Click
        Try

            Dim dlg As New OpenFileDialog
            dlg.InitialDirectory = appPath
            dlg.Filter = "xse|Verfolgung~Buffer?.xse"
            Dim r As DialogResult = dlg.ShowDialog
            If r = Windows.Forms.DialogResult.OK Then
                Dim bufferText As New System.Text.StringBuilder
                For Each p As String In dlg.FileNames
                    Dim nameE As String = System.IO.Path.GetFileNameWithoutExtension(p)
                    Dim machName As String = InputBox("Maschinenname für " & nameE)
                    If machName <> "" Then
                        machName = machName.Trim
                        machName = machName.Replace(" ", "")
                        bufferText.Append(System.IO.File.ReadAllText(p))
                        Dim t() As String = nameE.Split("~")
                        ' Only file names with exactly one "~" are handled. For example,
                        ' "Verfolgung~Buffer1" with machine "M 2" is written as
                        ' appPath\System\Verfolgung~M2Buffer1.xse, with every
                        ' "Verfolgung_x007E_Buffer1" in the text replaced by
                        ' "Verfolgung_x007E_M2Buffer1".
                        If t.GetUpperBound(0) = 1 Then
                            Dim name As String = t(0)
                            Dim subMenu As String = t(1)
                            Dim bufferNameOrg As String = name & "_x007E_" & subMenu
                            Dim bufferNameTo As String = name & "_x007E_" & machName & subMenu
                            Dim filename As String = appPath & "\System\" & name & "~" & machName & subMenu & ".xse"
                            bufferText.Replace(bufferNameOrg, bufferNameTo)
                            ' An existing file with the target name is deleted and replaced, not
                            ' merged.
                            If IO.File.Exists(filename) Then
                                IO.File.Delete(filename)
                            End If
                            IO.File.WriteAllText(filename, bufferText.ToString)
                            bufferNameTo = machName & subMenu

                            bufferNameOrg = name & "~" & bufferNameTo
                            ' The new buffer is registered under "Verfolgung~M2Buffer1" with the
                            ' short name "M2Buffer1", matching the file name written above.
                            fVerfolgung.cVerf.addBuffer(bufferNameOrg, bufferNameTo)


                        End If
                    End If

                Next

            End If
        Catch ex As Exception

        End Try
        Try
            ' The settings menu is rebuilt afterwards so that imported settings appear, whether or
            ' not the import succeeded.
            initMnuSettings()
        Catch ex As Exception

        End Try

    End Sub
    Private Sub mnuPlcComm_Click(sender As Object, e As EventArgs) Handles mnuPlcComm.Click
        Try
            cBuild.editPlcComm()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmEditFrmRes_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Escape only hides the form; no save or release happens here, unlike closing through
            ' FormClosing.
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Hide()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub grid_KeyDown(sender As Object, e As KeyEventArgs) Handles grid.KeyDown
        ' These columns are locked, so Delete is the only way to clear them without a dialog; it
        ' empties only the current cell, not its helper columns.
        If e.KeyCode = Keys.Delete Then
            If grid.Columns(grid.Col).DataField = "UserRights" Then
                grid.Item(grid.Row, grid.Col) = ""

            End If
            If grid.Columns(grid.Col).DataField = "PLCFkt" Then
                grid.Item(grid.Row, grid.Col) = ""

            End If
            If grid.Columns(grid.Col).DataField = "Msg" Then
                grid.Item(grid.Row, grid.Col) = ""

            End If
            If grid.Columns(grid.Col).DataField = "Text" Then
                grid.Item(grid.Row, grid.Col) = ""

            End If
            If grid.Columns(grid.Col).DataField = "BackColor" Then
                grid.Item(grid.Row, grid.Col) = ""

            End If
            If grid.Columns(grid.Col).DataField = "UserFkt" Then
                grid.Item(grid.Row, grid.Col) = ""

            End If
            If grid.Columns(grid.Col).DataField = "Image" Then
                grid.Item(grid.Row, grid.Col) = ""

            End If
            If grid.Columns(grid.Col).DataField = "ImageSize" Then
                grid.Item(grid.Row, grid.Col) = ""

            End If
            If grid.Columns(grid.Col).DataField = "ForeColor" Then
                grid.Item(grid.Row, grid.Col) = ""

            End If
        End If

    End Sub

    Private Sub frmEditFrmRes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuDynForms_DropDownOpening(sender As Object, e As EventArgs) Handles mnuDynForms.DropDownOpening
        Try
            ' The construction menus are rebuilt every time the drop-down opens, after
            ' createFormConstr has run.
            createFormConstr()
            cConstr.addKonstructionMenus(mnuDynForms)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuGenerateMaschdatFromPLCVariable_Click(sender As Object, e As EventArgs) Handles mnuGenerateMaschdatFromPLCVariable.Click
        Try
            GenerateXMLFileFromSymbol(clsConnBuilder.enumRegion.Maschdat)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuGenerateMaschkonstFromPLCVariable_Click(sender As Object, e As EventArgs) Handles mnuGenerateMaschkonstFromPLCVariable.Click
        Try
            GenerateXMLFileFromSymbol(clsConnBuilder.enumRegion.Maschkonst)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each scan handler closes the editor first and then scans the PLC symbol file into one folder
    ''' under appPath, passing True as the last argument.
    ''' </summary>
    Private Sub mnuScanMaschdatPropertys_Click(sender As Object, e As EventArgs) Handles mnuScanMaschdatPropertys.Click
        Try
            Me.Close()

            scanTpyProperty("MData", appPath & "\Maschdat", plcTpyFile, appPath, True)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuScanMaschKonstPropertys_Click(sender As Object, e As EventArgs) Handles mnuScanMaschKonstPropertys.Click
        Try
            Me.Close()
            scanTpyProperty("CData", appPath & "\MaschKonst", plcTpyFile, appPath, True)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuScanManualPropertys_Click(sender As Object, e As EventArgs) Handles mnuScanManualPropertys.Click
        Try
            Me.Close()
            scanTpyProperty("MAN", appPath & "\SPS-Hand", plcTpyFile, appPath, True)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuScanMsgPropertys_Click(sender As Object, e As EventArgs) Handles mnuScanMsgPropertys.Click
        Try
            Me.Close()

            scanTpyProperty("MSG", appPath & "\SPS-Fehler", plcTpyFile, appPath, True)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuScanLOCPropertys_Click(sender As Object, e As EventArgs) Handles mnuScanLOCPropertys.Click
        Try
            Me.Close()

            scanTpyProperty("LOC", appPath & "\SPS-Texte", plcTpyFile, appPath, True)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes tpyMsgTaskText to a .tpe file beside the PLC symbol file, so "C:\Plc\Proj.tpy" gives
    ''' "C:\Plc\Proj.tpe". The system-modal message box waits while the user logs off and on, and
    ''' then the file is deleted again, so it exists only during that wait.
    ''' </summary>
    Private Sub mnuDeleteMSGTask_Click(sender As Object, e As EventArgs) Handles mnuDeleteMSGTask.Click
        Try
            Me.Close()
            Dim fname As String = System.IO.Path.GetDirectoryName(plcTpyFile)
            fname = fname & "\" & System.IO.Path.GetFileNameWithoutExtension(plcTpyFile) & ".tpe"
            If IO.File.Exists(fname) Then
                IO.File.Delete(fname)
            End If
            IO.File.WriteAllText(fname, tpyMsgTaskText)
            MsgBox("Logoff and Logon your Projekt to get effect!" & vbCrLf & "Click OK, when done!", MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "Delete MSG-Task ")
            If IO.File.Exists(fname) Then
                IO.File.Delete(fname)
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuScanWATCHPropertys_Click(sender As Object, e As EventArgs) Handles mnuScanWATCHPropertys.Click
        Try
            Me.Close()

            scanTpyProperty("WATCH", appPath & "\Watch", plcTpyFile, appPath, True)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Scans all regions in a row; only the final MSG scan passes True as the last argument, while
    ''' the five before it pass False.
    ''' </summary>
    Private Sub mnuScanAllPropertys_Click(sender As Object, e As EventArgs) Handles mnuScanAllPropertys.Click
        Try
            Me.Close()
            scanTpyProperty("MData", appPath & "\Maschdat", plcTpyFile, appPath, False)
            scanTpyProperty("CData", appPath & "\MaschKonst", plcTpyFile, appPath, False)
            scanTpyProperty("MAN", appPath & "\SPS-Hand", plcTpyFile, appPath, False)
            scanTpyProperty("LOC", appPath & "\SPS-Texte", plcTpyFile, appPath, False)
            scanTpyProperty("WATCH", appPath & "\Watch", plcTpyFile, appPath, False)
            scanTpyProperty("MSG", appPath & "\SPS-Fehler", plcTpyFile, appPath, True)


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the language resource editor modally and disposes it when it closes.
    ''' </summary>
    Private Sub mnuLanguageResource_Click(sender As Object, e As EventArgs) Handles mnuLanguageResource.Click
        Try
            Dim f As New frmEditResource
            f.ShowDialog()
            f.Dispose()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs the software update for this form and reports any error in a message; edit() hides this
    ''' item.
    ''' </summary>
    Private Sub mnuSoftwareupdate_Click(sender As Object, e As EventArgs) Handles mnuSoftwareupdate.Click
        Try
            softwareUpdate(Me)
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error update!", True)
        End Try
    End Sub
End Class
