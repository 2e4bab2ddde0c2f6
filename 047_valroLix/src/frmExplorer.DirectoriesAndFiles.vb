' Shows a drive and folder tree next to a grid of files, and loads the grid from a source folder.
' The ShowDir overloads store the application path, source and target paths, the extension filter
' and a delete code. They then call fillDrive to rebuild the root nodes and pick aktOrdner, and
' showSelectPath to open the tree along that folder. Expanding a node, whether by the user or in
' code, runs Read_Directory through BeforeExpand and replaces the placeholder child with real
' subfolders. getData fills dtFileList through addRowToFileListTable, so aktSelExtension and
' progBakPath must be set before any grid load. The shared state (aktOrdner, aktSelCol,
' aktSelExtension, progBakPath, aktBaseDir) ties these steps together.
Imports ProjNetMain.clsDBaction
Imports valroLix.modABTools
Imports System.IO
Imports System.IO.DriveInfo
Imports System.IO.File
Imports C1.Win.C1TrueDBGrid
Imports System.Data
Imports System.Data.DataRow
Imports System.ComponentModel.PropertyDescriptor
Imports System.Windows.Forms.TreeNode

Partial Class frmExplorer
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Takes every path and option from FormSettings and resolves relative paths against
    ''' cBase.appPath. Any exception is swallowed, so a failure partway leaves the fields set up to
    ''' that point and the form only partly prepared.
    ''' </summary>
    Public Sub ShowDir(Optional ByVal showMaximized As Boolean = False)
        'von ProjNetMain: Aufruf dieser Methode, wenn Dateien aus Arbeitssatzverzeichnis benötigt werden
        Try
            aktSelAppPath = cBase.appPath
            ' Set before any grid load because addRowToFileListTable reads progBakPath to fill the
            ' backup column.
            progBakPath = getProgBakPath(aktSelAppPath)
            ' Must come before the grid is filled, since getData filters files by
            ' aktSelExtension(0).
            Call setExtensionList(Trim(FormSettings(FRMRES_FILEEXT)))
            aktSrcPath = getFullPath(cBase.appPath, Trim(FormSettings(FRMRES_FILESRCPATH)))
            aktTrgPath = getFullPath(cBase.appPath, Trim(FormSettings(FRMRES_FILETRGPATH)))
            ' The reset keeps baseDelCode at 0 if reading the COPYANDDEL setting throws and the
            ' Catch below swallows the error.
            baseDelCode = 0
            baseDelCode = GetCheckedSettingParameter(FormSettings(FRMRES_COPYANDDEL), 0, "0#15")
            ' Marks that the paths came from FormSettings; the overload taking explicit paths sets
            ' this to True.
            flag_PathFromExtern = False

            Call setBackgroundWorking(aktSrcPath)

            ' fillDrive resets aktOrdner to the first ready drive and then to the source path if
            ' it exists. showSelectPath must therefore run after it so that it opens the tree to
            ' the right folder.
            Call fillDrive(aktSrcPath)
            Call showSelectPath(trvVerzeichnis, aktOrdner)
            Call setCallInfo(getResText(LOCAL_TEXTID.BASEPATH).Replace(":", ""), Nothing)

            Call setMnuVisible(showMaximized)

            Call setFocusOnDisplay()
            Call setFieldSizingLocked(cBase.LockResize <> 0)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the settings-based overload, but every path and the extension list come
    ''' from the caller. Relative srcPath and trgPath are resolved against applPath.
    ''' </summary>
    Public Sub ShowDir(ByVal applPath As String, ByVal srcPath As String, ByVal trgPath As String,
                       ByVal ext As String, ByVal delFunc As PRODLOAD_DELFUNC, Optional ByVal showMaximized As Boolean = False)
        'Aufruf dieser Methode, wenn rechtwinklig Dateien in ein 'produktionsverzeichnis' geholt (und Quelle gelöscht) 
        ' werden soll: Produktionsdaten (srcPath) -> Verzeichnis  (trgPath)
        Try
            aktSelAppPath = applPath
            progBakPath = getProgBakPath(aktSelAppPath)
            Call setExtensionList(Trim(ext))
            aktSrcPath = getFullPath(applPath, Trim(srcPath))
            aktTrgPath = getFullPath(applPath, Trim(trgPath))
            aktDelcode = 0
            ' Only a positive delFunc is taken over; zero or a negative value leaves aktDelcode at
            ' 0.
            If delFunc > 0 Then
                aktDelcode = delFunc
            End If
            flag_PathFromExtern = True

            Call setBackgroundWorking(aktSrcPath)

            Call fillDrive(aktSrcPath)
            Call showSelectPath(trvVerzeichnis, aktOrdner)
            ' The caption shows the folder label with its colon removed, then " / " and the raw
            ' extension string, e.g. ext "XML" gives "<folder label> / XML".
            Call setCallInfo(getResText(LOCAL_TEXTID.FILEFOLDER).Replace(":", "") + " / " + ext, Nothing)

            Call setMnuVisible(showMaximized)

            Call setFocusOnDisplay()
            Call setFieldSizingLocked(cBase.LockResize <> 0)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' bDummy is not read in the body; it only gives this overload a signature distinct from the
    ''' public ones. Paths, extensions and delete codes keep whatever values an earlier call left.
    ''' </summary>
    Private Sub ShowDir(ByVal srcPath As String, ByVal bDummy As Boolean, Optional ByVal searchUSB As Boolean = False, Optional ByVal showMiximized As Boolean = False, Optional ByVal keyCode As String = "", Optional ByVal ctrl As Button = Nothing)
        'Aufruf dieser Methode, wenn USB-Laufwerk als Quellverzeichnis behandelt werden soll: USB -> Verzeichnis
        Try
            ' GetUSBDrive returns "" when no removable drive is found. The length test below then
            ' skips everything and leaves the form unchanged.
            If searchUSB Then : srcPath = GetUSBDrive()
            End If
            If srcPath IsNot Nothing AndAlso srcPath.Length > 0 Then
                Call setBackgroundWorking(srcPath)
                Call fillDrive(srcPath)
                Call showSelectPath(trvVerzeichnis, aktOrdner)
                Call setCallInfo(keyCode, ctrl)

                Call setMnuVisible(showMiximized)

                Call setFocusOnDisplay()
                Call setFieldSizingLocked(cBase.LockResize <> 0)
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Errors while closing ResF are ignored, so the form is still hidden and closed.
    ''' </summary>
    Public Sub CloseForm()
        Try
            If ResF IsNot Nothing Then
                ResF.close()
            End If
        Catch

        End Try

        Me.Visible = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns 4 for fixed, 1 for removable, 2 for network and 0 otherwise. A leading "\\" is
    ''' reported as 2 without querying DriveInfo. Any exception gives 0, including one from
    ''' Substring on a string shorter than two characters.
    ''' </summary>
    Private Function GetDriveType(ByVal sDrive As String) As Integer
        Try
        '0: unknown, 1: removable=usb,, 2: network, 4: fixed=harddisk

        If sDrive.Substring(0, 2) = "\\" Then : Return 2 'Net 
        Else
            Dim ddInfo As IO.DriveInfo
            ddInfo = New IO.DriveInfo(sDrive)
            Select Case ddInfo.DriveType
                Case IO.DriveType.Fixed
                    Return 4 'Harddisk

                Case IO.DriveType.Removable
                    Return 1 'USB

                Case IO.DriveType.Network
                    Return 2

                Case Else
                    Return 0
            End Select
        End If
        Catch ex As Exception : Return 0
        End Try
    End Function

    ''' <summary>
    ''' An invalid drive name makes the DriveInfo constructor throw, and that is reported as not
    ''' ready.
    ''' </summary>
    Private Function IsDriveReady(ByVal sDrive As String) As Boolean
        Try
        Dim ddInfo As New DriveInfo(sDrive)
            Return ddInfo.IsReady
        Catch ex As Exception : Return False
        End Try
    End Function

    ''' <summary>
    ''' Picks the first removable drive in GetDrives order whose name is not "A:\". Only its first
    ''' two characters are returned, e.g. "E:\" gives "E:".
    ''' </summary>
    Private Function GetUSBDrive() As String
        Dim usbDriveName As String = ""

        Dim AllDrives() As DriveInfo = DriveInfo.GetDrives()
        For Each d As DriveInfo In AllDrives
            If d.DriveType = IO.DriveType.Removable Then
                If d.Name <> "A:\" Then
                    usbDriveName = d.Name
                    Exit For
                End If
            Else

            End If
        Next
        If usbDriveName <> "" Then
            Return usbDriveName.Substring(0, 2)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Clears the tree and, when folder tree display is on, adds one root node per ready logical
    ''' drive. Each root node uses the drive string as key, text and Tag, and the DriveType name as
    ''' image key. aktOrdner is then moved to pathToDispl when that folder exists.
    ''' </summary>
    Private Sub fillDrive(ByVal pathToDispl As String)
        Dim driver As String
        Dim drives() As DriveInfo = DriveInfo.GetDrives()
        Dim iteration As Integer = 0
        Dim sType As String
        Dim i As Integer = 0
        Dim newDrive As TreeNode
        Dim subPath As TreeNode
        Dim subItem As DirectoryInfo

        trvVerzeichnis.Nodes.Clear()

        If flag_FolderTreeDisplay Then
            For Each driver In System.Environment.GetLogicalDrives()
                If IsDriveReady(driver) Then
                    iteration = iteration + 1
                    ' i advances for every logical drive, ready or not, so it indexes drives by
                    ' position in the same loop.
                    sType = drives(i).DriveType.ToString
                    newDrive = trvVerzeichnis.Nodes.Add(driver, driver, sType, sType)
                    newDrive.Tag = driver

                    ' The first ready drive becomes the default aktOrdner; an existing pathToDispl
                    ' overrides it further down.
                    If iteration = 1 Then
                        aktOrdner = newDrive.Tag.ToString
                    End If

                    ' At most one child is added, only so the node shows an expand button.
                    ' Read_Directory clears it on the first expand. Access errors leave the drive
                    ' without children.
                    Try
                        For Each subItem In New DirectoryInfo(driver).GetDirectories
                            newDrive.Nodes.Add(subItem.Name)
                            Exit For
                        Next
                    Catch
                    End Try
                End If
                i = i + 1
            Next

            ' A UNC path gets its own root node. For example, "\\srv\share\dir" splits into srv,
            ' share and dir, giving the root "\\srv\share\" and a child "dir" tagged with the full
            ' path. A path with a single segment after "\\" adds nothing.
            If pathToDispl.Substring(0, 2) = "\\" Then
                Dim subPaths() As String = pathToDispl.Substring(2).Split("\")
                If subPaths.Length > 1 Then
                    driver = "\\"
                    For j As Integer = 0 To subPaths.Length - 2
                        driver = driver & subPaths(j) & "\"
                    Next
                    sType = "UNC-Network"
                    newDrive = trvVerzeichnis.Nodes.Add(driver, driver, sType, sType)
                    newDrive.Tag = driver

                    subPath = newDrive.Nodes.Add(subPaths(subPaths.Length - 1))
                    subPath.Tag = pathToDispl
                End If

            End If
        End If

        If pathToDispl.Length > 0 Then
            If My.Computer.FileSystem.DirectoryExists(pathToDispl) Then
                ' A second character ":" or "\" marks a drive or UNC path, a leading "/" a rooted
                ' path (Linux); anything else is taken relative to the program folder, e.g. "Data"
                ' -> StartupPath\Data.
                If pathToDispl.Substring(1, 1) = ":" OrElse pathToDispl.Substring(1, 1) = "\" OrElse pathToDispl.StartsWith("/") Then
                    aktOrdner = pathToDispl
                Else
                    aktOrdner = Application.StartupPath + "\" + pathToDispl
                End If
            Else
                ' The %s in the resource text is replaced by two line breaks and the missing path.
                ' The base path label and the current directory are appended before the hint is
                ' shown. aktOrdner keeps the value chosen in the drive loop.
                Dim fehlerString As String = getResText(LOCAL_TEXTID.PATHNOTFOUND) 'Quellverzeichnis %s ist nicht bekannt!
                fehlerString = fehlerString.Replace("%s", vbNewLine + vbNewLine + pathToDispl)
                fehlerString = fehlerString + vbNewLine + vbNewLine + getResText(LOCAL_TEXTID.BASEPATH) + My.Computer.FileSystem.CurrentDirectory
                ShowHint(fehlerString, Nothing, getResText(LOCAL_TEXTID.GRIDNAME), True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Walks down the tree along the segments in aktSelCol, which showSelectPath fills. A node at
    ''' Level L is compared, case-insensitively, with item L+1 of the 1-based collection. For
    ''' example, with {"C:\","Data","In"}, the level-1 child "data" matches item 2 and is selected,
    ''' expanded and searched for "in". The recursion ends once the level passes the collection
    ''' count or no child matches. Errors are reported with the code PEXP:10.
    ''' </summary>
    Private Sub showPath(ByVal n As TreeNode)
        Dim subPath As TreeNode
        Dim testPath As String
        Dim i As Integer
        Dim pathFound As Boolean
        Try
            pathFound = False
            For Each subPath In n.Nodes
                testPath = subPath.Text.ToLower() 'Unterelement
                ' Only the path segment for this depth is tried; a match is selected, opened and
                ' searched further.
                For i = subPath.Level + 1 To Math.Min(subPath.Level + 1, aktSelCol.Count)
                    If CStr(aktSelCol.Item(i)).ToLower = testPath Then
                        pathFound = True
                        With trvVerzeichnis
                            .SelectedNode = subPath
                            .Select()
                        End With
                        ' Expanding raises BeforeExpand, which reloads the real subfolders, so the
                        ' recursive call sees actual children rather than the placeholder.
                        subPath.Expand()
                        Call showPath(subPath)
                        Exit For
                    End If
                Next
                If pathFound Then : Exit For
                End If
            Next
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <PEXP:10>")
        End Try
    End Sub

    ''' <summary>
    ''' Splits searchpath into aktSelCol and expands the matching root node, and showPath then
    ''' follows the remaining segments. Nothing happens when folder tree display is off or the
    ''' folder does not exist.
    ''' </summary>
    Private Sub showSelectPath(ByVal aTreeView As TreeView, ByVal searchpath As String)
        Dim node As TreeNode
        Dim n As Integer
        Dim newColl As Collection
        Dim newPaths() As String
        ' aktSelCol is replaced on every call, even when the method then does nothing, so an older
        ' path never stays selected.
        aktSelCol = New Collection

        If flag_FolderTreeDisplay Then
            If My.Computer.FileSystem.DirectoryExists(searchpath) Then
                ' newColl is the same object as aktSelCol; setting it to Nothing later only drops
                ' this local reference.
                newColl = aktSelCol

                n = -1
                ' UNC example: "\\srv\share\dir" gives ["srv","share","dir"]. Item 0 becomes
                ' "\\srv\share\" and item 1 becomes "dir", matching the UNC root node built in
                ' fillDrive.
                If searchpath.Substring(0, 2) = "\\" Then
                    newPaths = searchpath.Substring(2).Split("\")
                    newPaths(0) = "\\" & newPaths(0) & "\"
                    For i As Integer = 1 To newPaths.Length - 2
                        newPaths(0) = newPaths(0) & newPaths(i) & "\"
                    Next
                    newPaths(1) = newPaths(newPaths.Length - 1)
                    n = 1 'Network: 0 und 1
                Else
                    ' Empty segments are packed to the front. For example, "C:\Data\In\" becomes
                    ' ["C:","Data","In"] with n = 2, and the drive item gets its backslash back
                    ' ("C:\") to match the root node text.
                    newPaths = searchpath.Split("\")
                    For i As Integer = 0 To newPaths.Length - 1
                        If newPaths(i) <> "" Then
                            n = n + 1
                            newPaths(n) = newPaths(i)
                        End If
                    Next
                    newPaths(0) = newPaths(0) & "\"
                End If

                ' Trims the array to the n+1 filled entries; any leftover slots from the packing
                ' are dropped.
                ReDim Preserve newPaths(n)

                For i As Integer = 0 To UBound(newPaths)
                    newColl.Add(newPaths(i), Nothing, Nothing, Nothing)
                Next

                ' Redraw is suspended while everything is collapsed and reopened, so only the path
                ' to the target stays open. EndUpdate sits after the Try, so it runs even when
                ' matching fails.
                aTreeView.BeginUpdate()
                aTreeView.CollapseAll()

                Try
                    For Each node In aTreeView.Nodes
                        If newColl.Item(1).ToString.ToLower = node.Text.ToLower Then
                            node.Expand()
                            Call showPath(node)
                            Exit For
                        End If
                    Next
                Catch
                End Try

                newColl = Nothing

                aTreeView.EndUpdate()
            Else
                'KEINE FEHLERMELDUNG, WEIL DAS AUF setnextpath() ABGEFANGEN WIRD
            End If
        Else
            'nichts
        End If
    End Sub

    ''' <summary>
    ''' The node's Tag holds its full folder path. Nodes with the UNC-Network image key are left
    ''' alone, so the single child built in fillDrive stays. For other nodes, the placeholder is
    ''' replaced by the visible subfolders, and each of them again gets at most one placeholder
    ''' child.
    ''' </summary>
    Private Sub Read_Directory(ByVal Knoten As TreeNode)

        Dim diFolder As DirectoryInfo = New DirectoryInfo(CStr(Knoten.Tag))
        'Damit nicht für die UNC-Network Sachen doch noch 
        'anfällt!
        If Knoten.ImageKey <> "UNC-Network" Then
            trvVerzeichnis.BeginUpdate()
            Knoten.Nodes.Clear()
            Try
                Me.Cursor = Cursors.WaitCursor
                'Unterordner des aktuellen Ordners ale anzeigen
                Dim diUndFolder As DirectoryInfo
                Dim diPFolder As DirectoryInfo
                Dim actPath As String = aktOrdner.ToUpper()
                Dim actFullPath As String
                Dim NewNode As TreeNode
                Dim anzeigen As Boolean

                ' Hidden or system folders are skipped by searching the attribute text. InStr
                ' returns a position, so any nonzero result counts as a match.
                For Each diUndFolder In diFolder.GetDirectories
                    Dim andereAttributes As String = diUndFolder.Attributes.ToString
                    If (InStr(andereAttributes, "Hidden") Or InStr(andereAttributes, "System")) Then
                    Else

                        If Knoten.ImageKey = "UNC-Network" Then
                            If diUndFolder.Name = aktSelCol.Item(2).ToString Then
                                NewNode = Knoten.Nodes.Add(diUndFolder.Name)
                                NewNode.Tag = diUndFolder.FullName
                                Exit For
                            End If
                        Else
                            'Probieren:
                            anzeigen = True
                            actFullPath = diUndFolder.FullName.ToUpper()
                            'Ist das der Pfad?
                            If Not flag_EnableFolderSelect Then
                                ' Without folder selection, only folders on the way to aktOrdner
                                ' are listed, compared in upper case. For example, with aktOrdner
                                ' "C:\DATA\IN", "C:\DATA" is shown because "C:\DATA\" occurs in
                                ' it, while "C:\TEMP" is hidden.
                                If InStr(actPath, actFullPath + "\") = 0 AndAlso actPath <> actFullPath Then : anzeigen = False
                                End If
                            End If
                                If anzeigen Then
                                    NewNode = Knoten.Nodes.Add(diUndFolder.Name)
                                    NewNode.Tag = diUndFolder.FullName
                                    Try
                                        For Each diPFolder In New DirectoryInfo(diUndFolder.FullName).GetDirectories
                                            NewNode.Nodes.Add(diFolder.Name)
                                            Exit For
                                        Next
                                    Catch
                                    End Try
                                End If
                            End If
                        End If
                Next 'UndFolder

            Catch
            End Try
            trvVerzeichnis.EndUpdate()
        End If

        ' Reset outside the If, so the cursor is also restored for UNC nodes that skip loading.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs for every expand, including the Expand calls in showSelectPath and showPath, so a
    ''' branch is re-read from disk each time it opens.
    ''' </summary>
    Private Sub trvVerzeichnis_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles trvVerzeichnis.BeforeExpand
        '###
        'Subroutine wird ausgeführt, bevor ein Ast ausgeklappt wird.
        '###
        Dim Knoten As TreeNode
        Knoten = e.Node
        Read_Directory(Knoten)
    End Sub

    ''' <summary>
    ''' Shared by tree focus and grid click; both hand the same argument to setMnuItems.
    ''' </summary>
    Private Sub trvVerzeichnis_GotFocus(sender As Object, e As EventArgs) Handles trvVerzeichnis.GotFocus, gridProductionFiles.Click
        setMnuItems(False)
    End Sub

    ''' <summary>
    ''' Only acts when folder selection is enabled. The folder comes from the node's FullPath, that
    ''' is, the node texts joined by the tree's PathSeparator. BeginLoadData and EndLoadData bracket
    ''' the reload, and EndLoadData is reached even when loading fails and the message box is shown.
    ''' </summary>
    Private Sub trvVerzeichnis_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles trvVerzeichnis.NodeMouseClick
        Dim diFolder As DirectoryInfo
        Dim Knoten As TreeNode

        If flag_EnableFolderSelect Then
            Me.Cursor = Cursors.WaitCursor

            dtFileList.BeginLoadData()
            dtFileList.Clear()

            Try
                Knoten = e.Node
                diFolder = New DirectoryInfo(Knoten.FullPath)
                getData(diFolder.FullName)
                aktOrdner = diFolder.FullName
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error: ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            dtFileList.EndLoadData()

            Call setInfoText(-1)

            Me.Cursor = Cursors.Default

        End If
    End Sub

    ''' <summary>
    ''' Never fails outward: if the resource lookup throws, a placeholder with the ID is returned,
    ''' e.g. ID 12 gives "ExplorerResMsgID: 12 ".
    ''' </summary>
    Private Function getResText(ByVal resTextID As Integer, Optional ByVal killPlural As String = Nothing) As String
        Try
            Return MyResource_GetText(cBase, Local_Text, resTextID, killPlural, Me.Text)
        Catch
            Return "ExplorerResMsgID: " + CStr(resTextID) + " "
        End Try
    End Function

    ''' <summary>
    ''' Adds a trailing backslash when missing, e.g. "C:\Data" gives "C:\Data\". An empty string
    ''' gives "\".
    ''' </summary>
    Private Function getPath(ByVal ordnername As String) As String
        If Microsoft.VisualBasic.Right(ordnername, 1) <> "\" Then
            Return ordnername + "\"
        Else
            Return ordnername
        End If
    End Function

    Private Function getFullPath(ByVal applPath As String, ByVal pathStr As String) As String
        ' A colon means an absolute drive path, a leading / a rooted path (Linux; the settings give
        ' "SourcePath" so, already with appPath) and a leading \\ a UNC path; anything else is
        ' appended to applPath, e.g. "D:\App" + "Data" -> "D:\App\Data", and an empty pathStr
        ' gives "D:\App\".
        If InStr(pathStr, ":") <> 0 OrElse pathStr.StartsWith("/") Then : Return pathStr
        Else
            ' The length test keeps Substring from throwing on a one-character value. "X" falls
            ' through and becomes applPath + "\X".
            If pathStr.Length > 1 AndAlso pathStr.Substring(0, 2) = "\\" Then : Return pathStr
            Else
                Return applPath + "\" + pathStr
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads the ProduktionsDatenDirBackup setting and resolves a relative value against applPath.
    ''' A missing setting, an empty value or any error yields "", which addRowToFileListTable takes
    ''' to mean no backup column.
    ''' </summary>
    Private Function getProgBakPath(ByVal applPath) As String
        Dim sPath As String = ""
        Try
            Try
                If cBase IsNot Nothing Then
                    sPath = GetCheckedSettingParameter(cBase.getSettings(NACHF_SETTINGS).Item("ProduktionsDatenDirBackup"), "")
                    If sPath <> "" Then
                        sPath = getFullPath(applPath, sPath)
                    End If
                End If
            Catch
            End Try
        Catch
        End Try
        Return sPath
    End Function

    ''' <summary>
    ''' Keeps the text after the last backslash, e.g. "C:\a\b.xml" gives "b.xml". Without a
    ''' backslash the string is returned as is.
    ''' </summary>
    Private Function cutFileName(ByVal strFile As String) As String
        If InStr(strFile, "\") Then
            Return Mid(strFile, InStrRev(strFile, "\") + 1)
        Else
            Return strFile
        End If

    End Function

    ''' <summary>
    ''' Falls back to the FRMRES_FILEEXT setting when extStr is empty. Entries containing a dot are
    ''' reduced to their bare extension, e.g. "*.xml" gives ".xml" and then "xml", while "xml" stays
    ''' as is.
    ''' </summary>
    Private Sub setExtensionList(ByVal extStr As String)
        Try
            If extStr.Length = 0 Then
                extStr = Trim(FormSettings(FRMRES_FILEEXT))
            End If
            If extStr.Length > 0 Then
                aktSelExtension = extStr.Split(SPLIT_CHARS)
                If aktSelExtension.Length > 0 Then
                    For i As Integer = 0 To aktSelExtension.Length - 1
                        If InStr(aktSelExtension(i), ".") Then
                            aktSelExtension(i) = Path.GetExtension(aktSelExtension(i))
                            If aktSelExtension(i).Substring(0, 1) = "." Then
                                aktSelExtension(i) = aktSelExtension(i).Remove(0, 1)
                            End If
                        End If
                    Next
                End If

            Else
                ' With no extension from either source, the first entry is set to XML, which
                ' getData then uses as its file filter.
                aktSelExtension(0) = "XML"
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Uses powers of 1024 and fewer decimals for larger values. Examples: 500 gives "500 Byte",
    ''' 1536 gives "1.5 KB", 5,242,880 gives "5.00 MB", 52,428,800 gives "50.0 MB", and 150 GB gives
    ''' "150 GB". The decimal separator follows the current culture.
    ''' </summary>
    Private Function umrechnen(ByVal nSize As Double) As String
        'allg: umrechenen von Byte in Größen
        Dim fSize As Double
        fSize = nSize
        Select Case True
            Case fSize >= 1073741824
                nSize = fSize / 1073741824
                If nSize < 10 Then
                    Return Format(nSize, "0.00 GB")
                ElseIf nSize < 100 Then
                    Return Format(nSize, "0.0 GB")
                Else
                    Return Format(Fix(nSize), "0 GB")
                End If
            Case fSize >= 1048576
                nSize = fSize / 1048576
                If nSize < 10 Then
                    Return Format(nSize, "0.00 MB")
                ElseIf nSize < 100 Then
                    Return Format(nSize, "0.0 MB")
                Else
                    Return Format(Fix(nSize), "0 MB")
                End If
            Case fSize >= 1024
                nSize = fSize / 1024
                Return Format(nSize, "0.0 KB")
            Case Else
                Return Format(nSize, "0") + " Byte"
        End Select

    End Function

   
    ''' <summary>
    ''' Reads the folder from disk on the UI thread and rebuilds the grid. Subfolders are listed
    ''' only when folder selection is enabled. Errors are reported with the code PEXP:60, and the
    ''' cursor is reset in Finally.
    ''' </summary>
    Private Sub getData(ByVal folder As String)
        Dim diFolder As DirectoryInfo
        Dim fiFile As FileInfo

        Try
            If folder Is Nothing Then
                'nix
            Else
                diFolder = New DirectoryInfo(folder)


                Dim count As Integer = 0
                Try
                    Me.Cursor = Cursors.WaitCursor

                    stlActualDir.Text = (folder)
                    aktOrdner = folder
                    ' The first three characters, e.g. "C:\" from "C:\Data", are what
                    ' FileListViewAction falls back to when a chosen subfolder no longer exists.
                    aktBaseDir = Microsoft.VisualBasic.Left(folder, 3)
                    Call gridFileSelectDeselect()
                    dtFileList.Clear()
                    If flag_EnableFolderSelect Then
                        Dim folderLiteral As String = getResText(LOCAL_TEXTID.FILEFOLDER)
                        For Each diUndFolder In diFolder.GetDirectories
                            ' Hidden, system and read-only entries are left out, for folders here
                            ' and for files below.
                            If (diUndFolder.Attributes And IO.FileAttributes.Hidden) Or
                                (diUndFolder.Attributes And IO.FileAttributes.System) Or
                                (diUndFolder.Attributes And IO.FileAttributes.ReadOnly) Then
                                'OK
                            Else
                                Call addRowToFileListTable(diUndFolder, folderLiteral)
                            End If
                        Next
                    End If
                    ' Only the first extension filters files, so a list "xml;txt" loads *.xml
                    ' only.
                    For Each fiFile In diFolder.GetFiles("*." + aktSelExtension(0))

                        If (fiFile.Attributes And IO.FileAttributes.Hidden) Or
                            (fiFile.Attributes And IO.FileAttributes.System) Or
                            (fiFile.Attributes And IO.FileAttributes.ReadOnly) Then
                            'OK
                        Else
                            Call addRowToFileListTable(fiFile)
                        End If
                    Next

                    Grid_ColAutoSize(gridProductionFiles)
                Catch ex As Exception
                    cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <PEXP:60>")
                Finally
                    Me.Cursor = Cursors.Default
                End Try
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grid from folder and file lists that were already collected in fbw instead of
    ''' reading the disk. Unlike the other overload, it applies no attribute filter here and does
    ''' not change the cursor.
    ''' </summary>
    Private Sub getData(ByVal folder As String, fbw As fileBgWorkData)
        Try
            If folder Is Nothing Then
                'nix
            Else
                Try
                    stlActualDir.Text = (folder)
                    aktOrdner = folder
                    aktBaseDir = Microsoft.VisualBasic.Left(folder, 3)
                    Call gridFileSelectDeselect()
                    dtFileList.Clear()
                    If flag_EnableFolderSelect Then
                        If fbw.dirInfos.Count > 0 Then
                            Dim folderLiteral As String = getResText(LOCAL_TEXTID.FILEFOLDER)
                            For Each diUndFolder In fbw.dirInfos
                                Call addRowToFileListTable(diUndFolder, folderLiteral)
                            Next
                        End If
                    End If

                    ' The loop variable is the field fbw.fileCount itself, so it holds the index
                    ' of the row being added. The info text and ToolStrip1 are refreshed once per
                    ' file.
                    For fbw.fileCount = 0 To fbw.fileInfos.Count - 1
                        Call setInfoText(LOCAL_TEXTID.BGLOAD_RUNS)

                        ToolStrip1.Refresh()
                        Call addRowToFileListTable(fbw.fileInfos(fbw.fileCount))
                    Next

                    Grid_ColAutoSize(gridProductionFiles)
                Catch ex As Exception
                    cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) + " <PEXP:60>")
                End Try
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Column layout: 0 name, 1 lowercase extension, 2 size text from umrechnen, 3 to 5 creation,
    ''' write and access times. Column 6 is the creation time of a file with the same name in
    ''' progBakPath, when one exists. Any error drops the row silently.
    ''' </summary>
    Private Sub addRowToFileListTable(ByVal file As FileInfo)
        Dim fileRow As DataRow
        Try
            fileRow = dtFileList.NewRow
            With fileRow
                .Item(0) = file.Name.ToString
                .Item(1) = file.Extension.ToString.ToLower
                .Item(2) = umrechnen(file.Length())
                .Item(3) = file.CreationTime
                .Item(4) = file.LastWriteTime
                .Item(5) = file.LastAccessTime

                If progBakPath.Length > 0 Then
                    Try
                        ' Only the local parameter is reassigned, e.g. progBakPath "D:\Bak" and
                        ' "a.xml" give "D:\Bak\a.xml"; the row's other columns are already filled.
                        file = New FileInfo(progBakPath + "\" + file.Name)
                        If file.Exists Then
                            .Item(6) = file.CreationTime
                        End If
                    Catch
                    End Try
                End If
            End With
            dtFileList.Rows.Add(fileRow)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Folder rows get the folder label in column 1 and leave column 2 (size) empty.
    ''' FileListViewAction relies on that empty size to tell folders from files.
    ''' </summary>
    Private Sub addRowToFileListTable(ByVal subDir As DirectoryInfo, ByVal fType As String)
        Dim fileRow As DataRow
        Try
            fileRow = dtFileList.NewRow
            With fileRow
                .Item(0) = subDir.Name.ToString
                .Item(1) = fType
                .Item(3) = subDir.CreationTime
                .Item(4) = subDir.LastWriteTime
                .Item(5) = subDir.LastAccessTime
            End With
            dtFileList.Rows.Add(fileRow)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' An empty size cell marks a folder row. With folder selection enabled, the folder name is
    ''' appended to aktOrdner, e.g. "C:\Data" and "In" give "C:\Data\In", and the tree and grid are
    ''' reloaded. If that folder no longer exists, they fall back to aktBaseDir. Any other row is
    ''' passed to openfile with its full path. Errors are swallowed.
    ''' </summary>
    Private Sub FileListViewAction()

        Try
            If gridProductionFiles.RowCount > 0 Then
                If gridProductionFiles.Row >= 0 Then
                    If gridProductionFiles.Columns(FILELISTTABLE_COLNAME(2)).CellText(gridProductionFiles.Row).Length = 0 Then
                        If flag_EnableFolderSelect Then
                            'Ordner betreten
                            Freeze()

                            ' Freeze has already run at this point, and Defrost below closes the
                            ' bracket once the tree and grid are reloaded.
                            aktOrdner = getPath(aktOrdner) + gridProductionFiles.Columns(FILELISTTABLE_COLNAME(0)).CellText(gridProductionFiles.Row)

                            If My.Computer.FileSystem.DirectoryExists(aktOrdner) Then
                                Call showSelectPath(Me.trvVerzeichnis, aktOrdner)
                                Call getData(aktOrdner)
                            Else
                                aktOrdner = aktBaseDir
                                Call showSelectPath(Me.trvVerzeichnis, aktOrdner)
                                Call getData(aktOrdner)

                            End If
                            Call setInfoText(-1)
                            Defrost()
                        End If
                    Else
                        'Auskopieren von Datei ins Zielverzeichnis
                        Call openfile(False, getPath(stlActualDir.Text) + gridProductionFiles.Columns(FILELISTTABLE_COLNAME(0)).CellText(gridProductionFiles.Row))

                    End If
                End If
            End If
        Catch
        End Try
    End Sub

End Class
