' Binds menu items, tool strip text boxes, drop-down items and context menus to rows of the
' DataSet table "Control", one row per control and keyed by its name. Each getItem overload finds
' or creates that row through getRow, seeds empty defaults on a new row, then pushes the row's
' translated text, colours, icon, alignment and user-rights Enabled/Visible state onto the control
' and records the name in colCtrl. Where the row names something to run, the control's
' Click/EnabledChanged/Opening handlers are wired. getRow needs addTable to have built the table
' and its Name primary key first. Errors are swallowed step by step, so one bad column leaves the
' later settings still applied.
Imports projStyleIcons

Partial Public Class clsFormRes


#Region "Data"

#End Region

#Region "Menu"
#Region "getItem"
    ''' <summary>
    ''' Configures a plain tool strip item from its row. minDim also turns off image scaling
    ''' whenever minImageSize is above zero. Callers passing one argument get the drop-down, text
    ''' box or context menu overloads instead, since only this one takes minDim. The result is
    ''' always 0.
    ''' </summary>
    Friend Overridable Function getItem(ByVal ctrl As ToolStripItem, ByVal minDim As Boolean) As Long
        Dim first As Boolean
        Dim res As Long = 0

        Try
            ' Mouse-move hooking is isolated in its own Try so a failure there doesn't skip the
            ' row binding below.
            hookMouseMove(ctrl)
        Catch ex As Exception
        End Try

        Try
            Dim pkgName As String = ""
            Dim imageSize As Integer = 0

            If Not ctrl Is Nothing Then
                Dim tag As clsMenuTag = CType(ctrl.Tag, clsMenuTag)

                Dim rowMenu As DataRow
                Dim resKeyMenu As String
                Dim ctrlProperty As clsControlProperty

                ' first comes back True only when getRow had to add the row, which is what
                ' triggers the one-time seeding below.
                rowMenu = getRow("Control", ctrl.Name, first)
                resKeyMenu = clsResourceKeys.menueText.ToString(resNameMenu, ctrl.Name)

                If first Then
                    ' A new row has been added to ds, so flagSave is raised even if no text is
                    ' found for it.
                    flagSave = True

                    ' init UserRights
                    Try
                        ' In VB a string compared with Nothing also matches "", and a DBNull
                        ' cell's ToString is "", so this catches both a missing and an empty Text
                        ' value.
                        If rowMenu.Item("Text").ToString = Nothing Then
                            If ctrl.Text <> Nothing Then
                                modResource.res.resName = subDir
                                ' The designer text is looked up as a German resource under the
                                ' menu key, and only a non-empty answer is stored as the row's
                                ' Text.
                                pkgName = modResource.res.getLanguageResStr(ctrl.Text, resKeyMenu, "German")
                                If pkgName <> Nothing Then
                                    rowMenu.Item("Text") = pkgName
                                    flagSave = True
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    ' New rows get empty strings rather than DBNull, so the reads below and the
                    ' rights checks always receive a string.
                    rowMenu.Item("Msg") = ""
                    rowMenu.Item("MsgDone") = ""
                    rowMenu.Item("PlcFkt") = ""
                    rowMenu.Item("UserFkt") = ""
                    rowMenu.Item("UserRights") = ""
                End If

                ' eventhandler connection
                Try

                    ' Concatenating the three columns gives a non-empty string if any one of them
                    ' is set. For example, PlcFkt "" with Msg "Hello" is enough to wire the
                    ' handlers.
                    pkgName = rowMenu.Item("PlcFkt").ToString & rowMenu.Item("UserFkt").ToString & rowMenu.Item("Msg").ToString

                    If pkgName <> Nothing Then
                        ' Removing before adding keeps a repeated getItem call from subscribing
                        ' the same handler twice, which would fire menu_Click twice per click.
                        RemoveHandler ctrl.Click, AddressOf menu_Click
                        AddHandler ctrl.Click, AddressOf menu_Click
                        RemoveHandler ctrl.EnabledChanged, AddressOf menu_EnabledChanged
                        AddHandler ctrl.EnabledChanged, AddressOf menu_EnabledChanged
                        colMenu.Add(ctrl, Nothing, Nothing, Nothing)
                    End If
                Catch ex As Exception
                End Try

                ' Key is rewritten on every call, not just for new rows, so it tracks the current
                ' resNameMenu.
                rowMenu.Item("Key") = resKeyMenu
                ' Column lookup by name in a DataTable falls back to a case-insensitive match, so
                ' "text" reaches the "Text" column. An empty value blanks the control text instead
                ' of keeping the designer text.
                pkgName = rowMenu.Item("text").ToString.Trim
                If pkgName <> Nothing Then
                    modResource.res.resName = subDir
                    ctrl.Text = modResource.res.resStr(pkgName, resKeyMenu)
                Else
                    ctrl.Text = ""
                End If

                ' The message key combines resName and the control name. With resName "Main" and
                ' control "mnuFile" it becomes "~mnu.msg.Main~mnuFile".
                resKeyMenu = "~mnu.msg." & resName & "~" & ctrl.Name
                rowMenu.Item("KeyMsg") = resKeyMenu
                pkgName = rowMenu.Item("Msg").ToString
                If pkgName <> Nothing Then
                    modResource.res.resName = subDir
                    pkgName = modResource.res.resStr(pkgName, resKeyMenu)
                End If

                rowMenu.Item("Typ") = "Menu"

                Try
                    ' If the Property column can't be parsed, the catch falls back to left
                    ' alignment rather than keeping the control's current value.
                    ctrlProperty = New clsControlProperty(rowMenu.Item("Property").ToString, "Menu")
                    ctrl.Alignment = ctrlProperty.alignment
                Catch ex As Exception
                    ctrl.Alignment = ToolStripItemAlignment.Left
                End Try

                pkgName = rowMenu.Item("BackColor").ToString
                If pkgName <> Nothing Then
                    Try
                        ' Only the part before the first '#' is a colour. "-16777216#x" gives
                        ' -16777216, which FromArgb reads as 0xFF000000, opaque black. Text that
                        ' doesn't parse leaves the colour unchanged.
                        Dim pkg1() As String = pkgName.Split("#"c)
                        pkgName = pkg1(0)

                        ctrl.BackColor = Color.FromArgb(Convert.ToInt32(pkgName))
                    Catch ex As Exception
                    End Try
                End If

                pkgName = rowMenu.Item("ForeColor").ToString
                If pkgName <> Nothing Then
                    Try
                        ' ForeColor is not split on '#', so the whole value must be a plain
                        ' integer. An empty value resets the colour to the WinForms default.
                        ctrl.ForeColor = Color.FromArgb(Convert.ToInt32(pkgName))
                    Catch ex As Exception
                    End Try
                Else
                    ctrl.ForeColor = System.Windows.Forms.Control.DefaultForeColor
                End If

                pkgName = rowMenu.Item("Image").ToString
                ' Val yields 0 for empty or non-numeric text, so a missing ImageSize means no
                ' fixed size.
                imageSize = Val(rowMenu.Item("ImageSize").ToString)
                'Image loading from property or from predefined styleIcons
                If pkgName <> Nothing Then
                    ' ctrl.Image is a property passed ByRef, so VB writes the image assigned
                    ' inside setIconToCtrl back to the control after the call.
                    setIconToCtrl(pkgName, ctrl.Image, imageSize)
                Else
                    If tag IsNot Nothing Then
                        ' Without an Image column the clsMenuTag's base id selects a style icon.
                        ' The id is kept in the image Tag, as the other style icon paths in this
                        ' file also do.
                        ctrl.Image = modConnBuilder.cBuild.StyleIcons.GetImageFromStyleImageList(modConnBuilder.cBuild.fktButtonStyle(), tag.ImageBaseID, -1)
                        ctrl.Image.Tag = tag.ImageBaseID
                    End If
                End If

                If modConnBuilder.mnuImageAboveText = 0 Then
                    ctrl.TextImageRelation = TextImageRelation.ImageBeforeText
                Else
                    ctrl.TextImageRelation = TextImageRelation.ImageAboveText
                End If

                ' A fixed image size, or minDim with a positive minImageSize, keeps the image at
                ' its own pixel size. Otherwise the tool strip fits it to the item size.
                If imageSize > 0 Or (minDim AndAlso minImageSize > 0) Then
                    ctrl.ImageScaling = ToolStripItemImageScaling.None
                Else
                    ctrl.ImageScaling = ToolStripItemImageScaling.SizeToFit
                End If

                ctrl.Enabled = cUser.getEnabledAccess(rowMenu.Item("UserRights").ToString)
                ' Visibility uses a getEnabledAccess overload that also gets the text and image
                ' just applied, so these must be set before this line.
                ctrl.Visible = modUserList.cUser.getEnabledAccess(rowMenu.Item("UserRights").ToString, ctrl.Text, ctrl.Image)

                Try
                    ' colCtrl is keyed by control name, and the Contains check keeps a second call
                    ' for the same name from failing on a duplicate key.
                    If Not colCtrl.Contains(ctrl.Name) Then
                        colCtrl.Add(ctrl.Name, ctrl.Name)
                    End If
                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Text box version: it seeds and keys the row and applies rights and colours, but sets no
    ''' text, image or event handlers.
    ''' </summary>
    Friend Overridable Function getItem(ByVal ctrl As ToolStripTextBox) As Long
        Dim first As Boolean
        Dim res As Long = 0

        Try
            hookMouseMove(ctrl)
        Catch ex As Exception
        End Try

        Try
            If Not ctrl Is Nothing Then

                Dim pkgName As String
                Dim rowMenu As DataRow
                Dim resKeyMenu As String

                rowMenu = getRow("Control", ctrl.Name, first)
                resKeyMenu = clsResourceKeys.menueText.ToString(resNameMenu, ctrl.Name)

                If first Then
                    flagSave = True

                    rowMenu.Item("Msg") = ""
                    rowMenu.Item("MsgDone") = ""
                    rowMenu.Item("PlcFkt") = ""
                    rowMenu.Item("UserFkt") = ""
                    rowMenu.Item("UserRights") = ""
                End If

                rowMenu.Item("Key") = resKeyMenu

                resKeyMenu = "~mnu.msg." & resName & "~" & ctrl.Name
                rowMenu.Item("KeyMsg") = resKeyMenu

                ctrl.Enabled = cUser.getEnabledAccess(rowMenu.Item("UserRights").ToString)
                ' Unlike the other item overloads, visibility here uses the same single-argument
                ' rights check as Enabled, so both follow UserRights alone.
                ctrl.Visible = cUser.getEnabledAccess(rowMenu.Item("UserRights").ToString)

                rowMenu.Item("Typ") = "Menu"

                pkgName = rowMenu.Item("BackColor").ToString

                If pkgName <> Nothing Then
                    Try
                        Dim pkg1() As String = pkgName.Split("#"c)
                        pkgName = pkg1(0)
                        ctrl.BackColor = Color.FromArgb(Convert.ToInt32(pkgName))
                    Catch ex As Exception
                    End Try
                End If

                pkgName = rowMenu.Item("ForeColor").ToString

                If pkgName <> Nothing Then
                    Try
                        ctrl.ForeColor = Color.FromArgb(Convert.ToInt32(pkgName))
                    Catch ex As Exception
                    End Try
                Else
                    ctrl.ForeColor = System.Windows.Forms.Control.DefaultForeColor
                End If

                Try
                    If Not colCtrl.Contains(ctrl.Name) Then
                        colCtrl.Add(ctrl.Name, ctrl.Name)
                    End If
                Catch ex As Exception
                End Try

            End If

        Catch ex As Exception
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Drop-down version: it matches the ToolStripItem overload but wires only Click and marks the
    ''' row "SubMenu". Image scaling depends only on ImageSize, with no minImageSize option.
    ''' </summary>
    Friend Overridable Function getItem(ByVal ctrl As ToolStripDropDownItem) As Long
        Dim first As Boolean
        Dim res As Long = 0

        Try
            hookMouseMove(ctrl)
        Catch ex As Exception
        End Try

        Try
            Dim pkgName As String = ""
            Dim imageSize As Integer = 0

            If Not ctrl Is Nothing Then
                Dim tag As clsMenuTag = CType(ctrl.Tag, clsMenuTag)

                Dim rowMenu As DataRow
                Dim resKeyMenu As String

                rowMenu = getRow("Control", ctrl.Name, first)
                resKeyMenu = clsResourceKeys.menueText.ToString(resNameMenu, ctrl.Name)

                If first Then
                    flagSave = True

                    ' init UserRights
                    Try
                        If rowMenu.Item("Text").ToString = Nothing Then
                            If ctrl.Text <> Nothing Then
                                modResource.res.resName = subDir
                                pkgName = modResource.res.getLanguageResStr(ctrl.Text, resKeyMenu, "German")
                                If pkgName <> Nothing Then
                                    rowMenu.Item("Text") = pkgName
                                    flagSave = True
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    rowMenu.Item("Msg") = ""
                    rowMenu.Item("MsgDone") = ""
                    rowMenu.Item("PlcFkt") = ""
                    rowMenu.Item("UserFkt") = ""
                    rowMenu.Item("UserRights") = ""
                End If

                ' eventhandler connection
                Try
                    pkgName = rowMenu.Item("PlcFkt").ToString & rowMenu.Item("UserFkt").ToString & rowMenu.Item("Msg").ToString

                    If pkgName <> Nothing Then
                        RemoveHandler ctrl.Click, AddressOf menu_Click
                        AddHandler ctrl.Click, AddressOf menu_Click
                        ' The control is added to colMenu only when a function or message is set,
                        ' the same condition that wires menu_Click.
                        colMenu.Add(ctrl, Nothing, Nothing, Nothing)
                    End If
                Catch ex As Exception
                End Try

                rowMenu.Item("Key") = resKeyMenu
                pkgName = rowMenu.Item("text").ToString.Trim
                If pkgName <> Nothing Then
                    modResource.res.resName = subDir
                    ctrl.Text = modResource.res.resStr(pkgName, resKeyMenu)
                Else
                    ctrl.Text = ""
                End If

                resKeyMenu = "~mnu.msg." & resName & "~" & ctrl.Name
                rowMenu.Item("KeyMsg") = resKeyMenu
                pkgName = rowMenu.Item("Msg").ToString
                If pkgName <> Nothing Then
                    modResource.res.resName = subDir
                    pkgName = modResource.res.resStr(pkgName, resKeyMenu)
                End If

                rowMenu.Item("Typ") = "SubMenu"

                pkgName = rowMenu.Item("BackColor").ToString
                If pkgName <> Nothing Then
                    Try
                        Dim pkg1() As String = pkgName.Split("#"c)
                        pkgName = pkg1(0)

                        ctrl.BackColor = Color.FromArgb(Convert.ToInt32(pkgName))
                    Catch ex As Exception
                    End Try
                End If

                pkgName = rowMenu.Item("ForeColor").ToString
                If pkgName <> Nothing Then
                    Try
                        ctrl.ForeColor = Color.FromArgb(Convert.ToInt32(pkgName))
                    Catch ex As Exception
                    End Try
                Else
                    ctrl.ForeColor = System.Windows.Forms.Control.DefaultForeColor
                End If

                pkgName = rowMenu.Item("Image").ToString
                imageSize = Val(rowMenu.Item("ImageSize").ToString)
                'Image loading from property or from predefined styleIcons
                If pkgName <> Nothing Then
                    setIconToCtrl(pkgName, ctrl.Image, imageSize)
                Else
                    If tag IsNot Nothing Then
                        ctrl.Image = modConnBuilder.cBuild.StyleIcons.GetImageFromStyleImageList(modConnBuilder.cBuild.fktButtonStyle(), tag.ImageBaseID, -1)
                        ctrl.Image.Tag = tag.ImageBaseID
                    End If
                End If

                If modConnBuilder.mnuImageAboveText = 0 Then
                    ctrl.TextImageRelation = TextImageRelation.ImageBeforeText
                Else
                    ctrl.TextImageRelation = TextImageRelation.ImageAboveText
                End If

                If imageSize > 0 Then
                    ctrl.ImageScaling = ToolStripItemImageScaling.None
                Else
                    ctrl.ImageScaling = ToolStripItemImageScaling.SizeToFit
                End If

                ctrl.Enabled = cUser.getEnabledAccess(rowMenu.Item("UserRights").ToString)
                ' Visibility goes through getCtrlVisibleAccess with the translated text, so
                ' ctrl.Text must already be set when this runs.
                ctrl.Visible = cUser.getCtrlVisibleAccess(rowMenu.Item("UserRights").ToString, ctrl.Text)

                Try
                    If Not colCtrl.Contains(ctrl.Name) Then
                        colCtrl.Add(ctrl.Name, ctrl.Name)
                    End If
                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Context menu version: the row stores only keys, type and the designer text. Opening is wired
    ''' always, whatever the row contains.
    ''' </summary>
    Friend Overridable Function getItem(ByVal ctrl As ContextMenuStrip) As Long
        Dim first As Boolean
        Dim res As Long = 0

        Try
            hookMouseMove(ctrl)
        Catch ex As Exception
        End Try

        Try
            If Not ctrl Is Nothing Then
                ' A context menu named "System" is left untouched and gets no row; Exit Function
                ' returns the default 0.
                If ctrl.Name = "System" Then Exit Function

                Dim rowMenu As DataRow
                Dim resKeyMenu As String

                rowMenu = getRow("Control", ctrl.Name, first)
                resKeyMenu = clsResourceKeys.menueText.ToString(resNameMenu, ctrl.Name)

                If first Then
                    flagSave = True

                    ' Unlike the item overloads, a new row takes the designer text as it is, with
                    ' no resource lookup.
                    rowMenu.Item("Text") = ctrl.Text
                    rowMenu.Item("Msg") = ""
                    rowMenu.Item("MsgDone") = ""
                    rowMenu.Item("PlcFkt") = ""
                    rowMenu.Item("UserFkt") = ""
                    rowMenu.Item("UserRights") = ""

                End If

                ' eventhandler connection
                Try
                    ' Remove-then-add keeps contextMenu_Opening from being attached twice when
                    ' getItem runs again for the same strip.
                    RemoveHandler ctrl.Opening, AddressOf contextMenu_Opening
                    AddHandler ctrl.Opening, AddressOf contextMenu_Opening
                    colContextMenu.Add(ctrl, Nothing, Nothing, Nothing)
                Catch ex As Exception
                End Try

                rowMenu.Item("Key") = resKeyMenu

                rowMenu.Item("Typ") = "ContextMenu"

                Try
                    If Not colCtrl.Contains(ctrl.Name) Then
                        colCtrl.Add(ctrl.Name, ctrl.Name)
                    End If
                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception
        End Try

        Return res
    End Function
#End Region

#Region "intern"
    ''' <summary>
    ''' Takes the default icon from the user function data found under resKey and returns that icon
    ''' id even when loading the image fails.
    ''' </summary>
    Private Function setDefIconToCtrl(ByRef ctrlImage As Image, ByVal resKey As String) As StyleIcons.DefIconNames
        Dim iconName As StyleIcons.DefIconNames
        Dim punkt As userFktData = modResource.res.getUserFkt(resKey)
        iconName = punkt.DefIcon
        Try
            ' This call passes no third argument, unlike the other two overloads, which pass -1.
            ctrlImage = modConnBuilder.cBuild.StyleIcons.GetImageFromStyleImageList(modConnBuilder.cBuild.fktButtonStyle(), punkt.DefIcon)
            ctrlImage.Tag = punkt.DefIcon
        Catch
        End Try
        Return iconName
    End Function

    ''' <summary>
    ''' Loads a style icon by its enum value and stores the value in the image Tag. On failure the
    ''' image is left as it was.
    ''' </summary>
    Private Function setDefIconToCtrl(ByRef ctrlImage As Image, ByVal defIcon As StyleIcons.DefIconNames) As StyleIcons.DefIconNames
        Dim iconName As StyleIcons.DefIconNames = defIcon
        Try
            ctrlImage = modConnBuilder.cBuild.StyleIcons.GetImageFromStyleImageList(modConnBuilder.cBuild.fktButtonStyle(), defIcon, -1)
            ctrlImage.Tag = defIcon
        Catch
        End Try
        Return iconName
    End Function

    ''' <summary>
    ''' Resolves an icon name to its enum through GetImageNameData before loading it. The Boolean
    ''' only sets this overload apart from the resKey one, which has the same first two parameter
    ''' types. Any failure returns 0.
    ''' </summary>
    Private Function setDefIconToCtrl(ByRef ctrlImage As Image, ByVal defIconName As String, ByVal byIconName As Boolean) As StyleIcons.DefIconNames
        Dim iconName As StyleIcons.DefIconNames
        Try
            modConnBuilder.cBuild.StyleIcons.GetImageNameData(defIconName, iconName)
            ctrlImage = modConnBuilder.cBuild.StyleIcons.GetImageFromStyleImageList(modConnBuilder.cBuild.fktButtonStyle(), iconName, -1)
            ctrlImage.Tag = iconName
            Return iconName
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Sets ctrlImage either from a named style icon or from an image file, and returns the
    ''' resulting image. It returns Nothing only when an unexpected exception is caught.
    ''' </summary>
    Private Function setIconToCtrl(ByVal imageColData As String, ByRef ctrlImage As Image, ByVal size As Integer) As Image
        Try
            If imageColData.StartsWith("$$$") Then
                ' Substring(4) drops the three "$" characters plus the next one, so "$$$:Save"
                ' passes "Save" on as the icon name.
                setDefIconToCtrl(ctrlImage, imageColData.Substring(4), True)
            Else
                ' A value without ':' has no drive part, so it is taken as relative to the Bilder
                ' folder under appPath. "open.png" becomes appPath & "\Bilder\open.png".
                If Not imageColData.Contains(":") Then
                    imageColData = appPath & "\Bilder\" & imageColData
                End If

                ' A missing file is skipped silently and the control keeps its current image. Only
                ' a failed load is reported.
                If IO.File.Exists(imageColData) Then
                    Try
                        ctrlImage = getImage(imageColData, size, False, minImageSize)
                        ' File images get a Nothing Tag, unlike style icons, whose Tag holds their
                        ' icon id.
                        ctrlImage.Tag = Nothing
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, resourceName & ": Error load Image <" & imageColData & ">!", True)
                    End Try
                End If
            End If
            Return ctrlImage
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the row whose primary key Name equals name, adding one with only Name filled if none
    ''' exists. Returns Nothing if the table is missing or has no primary key.
    ''' </summary>
    Private Function getRow(ByVal typ As String, ByVal name As String, ByRef first As Boolean) As DataRow
        Dim rowMenu As DataRow = Nothing
        Try

            ' first is cleared up front so a caller never sees a stale True after a failure.
            first = False

            ' Rows.Find requires the primary key that addTable sets on Name. Without it Find
            ' throws, and the catch returns Nothing.
            rowMenu = ds.Tables(typ).Rows.Find(name)
            If rowMenu Is Nothing Then
                rowMenu = ds.Tables(typ).NewRow
                rowMenu.Item("Name") = name
                ' The new row has DBNull in every column except Name. Callers read these through
                ' ToString, which gives "".
                ds.Tables(typ).Rows.Add(rowMenu)

                first = True
            End If
            Return rowMenu
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the named table, or completes an existing one, with the columns the getItem
    ''' overloads read and write. It can be called repeatedly, since each column and the key are
    ''' added only when missing. Always returns 0.
    ''' </summary>
    Private Function addTable(ByVal typ As String) As Long
        Dim res As Long = 0
        Try
            Dim tbl As DataTable
            Dim cs As DataColumn
            Dim i(0) As DataColumn

            If Not ds.Tables.Contains(typ) Then
                tbl = New DataTable(typ)
            Else
                tbl = ds.Tables(typ)
            End If

            If Not tbl.Columns.Contains("Typ") Then
                cs = New DataColumn("Typ")
                ' Attribute mapping makes each value an XML attribute of the row element when ds
                ' is written as XML.
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If

            If Not tbl.Columns.Contains("Name") Then
                cs = New DataColumn("Name")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If
            If Not tbl.Columns.Contains("Key") Then
                cs = New DataColumn("Key")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If

            If Not tbl.Columns.Contains("Text") Then
                cs = New DataColumn("Text")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If

            If Not tbl.Columns.Contains("TextConnectVar") Then
                cs = New DataColumn("TextConnectVar")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If

            If Not tbl.Columns.Contains("FontSize") Then
                cs = New DataColumn("FontSize")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If

            If Not tbl.Columns.Contains("KeyMsg") Then
                cs = New DataColumn("KeyMsg")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If
            If Not tbl.Columns.Contains("MsgDone") Then
                cs = New DataColumn("MsgDone")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If

            If Not tbl.Columns.Contains("Msg") Then
                cs = New DataColumn("Msg")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If

            ' The column is named "PLCFkt" while getItem reads "PlcFkt"; DataTable column lookup
            ' ignores case, so both names reach the same column.
            If Not tbl.Columns.Contains("PLCFkt") Then
                cs = New DataColumn("PLCFkt")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If

            If Not tbl.Columns.Contains("UserFkt") Then
                cs = New DataColumn("UserFkt")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If

            If Not tbl.Columns.Contains("BackColor") Then
                cs = New DataColumn("BackColor")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If

            If Not tbl.Columns.Contains("ForeColor") Then
                cs = New DataColumn("ForeColor")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If

            If Not tbl.Columns.Contains("BackColorConnectVar") Then
                cs = New DataColumn("BackColorConnectVar")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If

            If Not tbl.Columns.Contains("UserRights") Then
                cs = New DataColumn("UserRights")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If
            If Not tbl.Columns.Contains("UserRightsConnectVar") Then
                cs = New DataColumn("UserRightsConnectVar")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If
            If Not tbl.Columns.Contains("Image") Then
                cs = New DataColumn("Image")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If
            If Not tbl.Columns.Contains("ImageSize") Then
                cs = New DataColumn("ImageSize")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If
            If Not tbl.Columns.Contains("ImageConnectVar") Then
                cs = New DataColumn("ImageConnectVar")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If
            If Not tbl.Columns.Contains("Property") Then
                cs = New DataColumn("Property")
                cs.ColumnMapping = System.Data.MappingType.Attribute
                tbl.Columns.Add(cs)
            End If

            ' Name becomes the primary key only if no key exists yet, which is what lets getRow
            ' find rows by control name.
            If tbl.PrimaryKey.Count = 0 Then
                cs = tbl.Columns("Name")
                i(0) = cs
                tbl.PrimaryKey = i
            End If

            ' The table joins ds only after its columns and key are in place, and only if ds
            ' doesn't already hold it.
            If Not ds.Tables.Contains(typ) Then
                ds.Tables.Add(tbl)
            End If

        Catch

        End Try
        Return res
    End Function
#End Region
#End Region

#Region "Attribute"
#End Region


End Class
