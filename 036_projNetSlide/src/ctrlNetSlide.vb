' Shows one drawing or picture file at a time inside Panel1 and switches between three viewers.
' sld shows .sld slides, cad (CADViewX) shows .dxf and .dwg, and the nested myPictureBox shows
' everything else. Setting FileName only records the name and raises a pending counter; tmrRefresh
' counts it down and calls showSlide at zero, so several quick assignments end in one load of the
' latest name. showSlide strips an optional two-character ":d" orientation suffix and falls back
' to profilLage. When the named file is missing, it tries sibling files with other extensions.
' tmrCompare reloads when the CAD viewer holds a different file than FileName, and once
' flagProgEnde is set, both timers stop and loading ends.
Imports System.ComponentModel
Imports System.Math
Imports System.IO
Imports System.Drawing.Drawing2D
Imports CADViewLib
Public Class ctrlNetSlide
    Inherits UserControl

    ''' <summary>
    ''' Name last requested through FileName, possibly ending in a ":d" orientation suffix;
    ''' showSlide overwrites it with the sibling file it falls back to.
    ''' </summary>
    Private showFileName As String = ""
    ''' <summary>
    ''' Default orientation code; showSlide uses it only when it is above 0 and the file name has no
    ''' suffix or suffix 0.
    ''' </summary>
    Private showLage As Short = 0
    ''' <summary>
    ''' Count of FileName assignments not yet consumed by tmrRefresh. Example: two assignments
    ''' before the first tick give 2, the first tick leaves 1, and the second reaches 0 and loads
    ''' the latest name once.
    ''' </summary>
    Private showCounter As Integer
    ''' <summary>
    ''' Once True, FileName assignments are ignored, showSlide returns at once and both timer
    ''' handlers switch their timer off.
    ''' </summary>
    Private flagProgEnde As Boolean

    Private systemPath As String
    Private winPath As String

    Public Sub New()

        '
        ' die Anweisung ist für den Designer erforderlich.
        '
        Try
            modException.initException()
        Catch ex As Exception

        End Try
        Try
            ' Picks the folder that receives the components and holds regsvr32: the SysWOW64
            ' sibling when the System folder ends in \SYSTEM32 and that sibling exists, otherwise
            ' the System folder itself.
            systemPath = System.Environment.GetFolderPath(Environment.SpecialFolder.System)
            winPath = "C:\WINDOWS"
            If systemPath.ToUpper().EndsWith("\SYSTEM32") Then
                ' Cuts the nine characters of "\SYSTEM32"; C:\Windows\System32 becomes C:\Windows,
                ' and then C:\Windows\SysWOW64 is tried.
                systemPath = systemPath.Substring(0, systemPath.Length - 9)
                winPath = systemPath
                systemPath = systemPath + "\SysWOW64"
                If Directory.Exists(systemPath) = False Then systemPath = System.Environment.GetFolderPath(Environment.SpecialFolder.System)
            End If
        Catch ex As Exception

        End Try
        Try
            Dim strFileNameBas As String
            Dim strFileName As String
            Dim strFileNameWin As String

            strFileNameBas = systemPath
            strFileName = strFileNameBas + "\slide.ocx"
            ' When slide.ocx is missing there, the user is told, and a copy is looked for first in
            ' the current directory, then in its dll subfolder. The first one found overwrites the
            ' target in systemPath and is registered with regsvr32 from that folder, with Shell
            ' waiting until it exits.
            If File.Exists(strFileName) = False Then
                MsgBox("Component missing ! " + strFileName, MsgBoxStyle.SystemModal)
                strFileName = System.Environment.CurrentDirectory
                strFileName = strFileName + "\slide.ocx"
                If File.Exists(strFileName) = True Then
                    strFileName = System.Environment.CurrentDirectory
                    strFileName = strFileName + "\slide.ocx"
                    strFileNameWin = strFileNameBas + "\slide.ocx"
                    System.IO.File.Copy(strFileName, strFileNameWin, True)
                    strFileName = strFileNameBas + "\regsvr32.exe"
                    Shell(strFileName + " " + strFileNameWin, AppWinStyle.NormalFocus, True)
                Else
                    strFileName = System.Environment.CurrentDirectory
                    strFileName = strFileName + "\dll\slide.ocx"
                    If File.Exists(strFileName) = True Then
                        strFileName = System.Environment.CurrentDirectory
                        strFileName = strFileName + "\dll\slide.ocx"
                        strFileNameWin = strFileNameBas + "\slide.ocx"
                        System.IO.File.Copy(strFileName, strFileNameWin, True)
                        strFileName = strFileNameBas + "\regsvr32.exe"
                        Shell(strFileName + " " + strFileNameWin, AppWinStyle.NormalFocus, True)
                    End If
                End If
            End If
            ' CADViewLib.ocx gets the same check, copy and registration as slide.ocx.
            strFileName = strFileNameBas + "\CADViewLib.ocx"
            If File.Exists(strFileName) = False Then
                MsgBox("Component missing ! " + strFileName, MsgBoxStyle.SystemModal)
                strFileName = System.Environment.CurrentDirectory
                strFileName = strFileName + "\CADViewLib.ocx"
                If File.Exists(strFileName) = True Then
                    strFileName = System.Environment.CurrentDirectory
                    strFileName = strFileName + "\CADViewLib.ocx"
                    strFileNameWin = strFileNameBas + "\CADViewLib.ocx"
                    System.IO.File.Copy(strFileName, strFileNameWin, True)
                    strFileName = strFileNameBas + "\regsvr32.exe"
                    Shell(strFileName + " " + strFileNameWin, AppWinStyle.NormalFocus, True)
                Else
                    strFileName = System.Environment.CurrentDirectory
                    strFileName = strFileName + "\dll\CADViewLib.ocx"
                    If File.Exists(strFileName) = True Then
                        strFileName = System.Environment.CurrentDirectory
                        strFileName = strFileName + "\dll\CADViewLib.ocx"
                        strFileNameWin = strFileNameBas + "\CADViewLib.ocx"
                        System.IO.File.Copy(strFileName, strFileNameWin, True)
                        strFileName = strFileNameBas + "\regsvr32.exe"
                        Shell(strFileName + " " + strFileNameWin, AppWinStyle.NormalFocus, True)
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any failure while copying or registering is reported in a message box, and
            ' construction continues with the steps below.
            MsgBox("Init New:" + Me.ProductName + ":" + Me.Name + vbNewLine + ex.Message, MsgBoxStyle.SystemModal)
        End Try



        Try
            ' pic is created before InitializeComponent and added to Panel1 afterwards; each step
            ' has its own Try, so a failure in one still lets the later ones run.
            pic = New myPictureBox
        Catch ex As Exception

        End Try
        Try
            InitializeComponent()
        Catch ex As Exception

        End Try
        Try
            Me.Panel1.Controls.Add(pic)
            ' Docking lets pic follow Panel1's size; resizePic also sets its bounds explicitly.
            pic.Dock = DockStyle.Fill
        Catch ex As Exception

        End Try
        Try
            ' All three viewers start hidden; each successful showSlide makes exactly one of them
            ' visible.
            cad.Visible = False
            sld.Visible = False
            pic.Visible = False

            cad.Left = 0
            cad.Top = 0
            sld.Top = 0
            sld.Left = 0

            sld.DrawBorder = False

            ' With cad disabled and its bars and toolbar hidden, it serves only as a display
            ' surface.
            cad.Enabled = False
            cad.LayoutsBarVisible = False
            cad.ToolBarVisible = False
            cad.VScrollBarVisible = False
            cad.AutoSize = False
            cad.Visible = False

            cad.DrawMode = CADViewLib.TxDXFDrawMode.dmZBuffer
            cad.ImageAlign = CADViewLib.TxAlign.taCenter
            cad.DrawMode = CADViewLib.TxDXFDrawMode.dmZBuffer
            ' Light grey until the BackColor property assigns a different colour.
            cad.BackGroundColor = Drawing.Color.FromArgb(255, 244, 244, 244)

            Dim Project As String = "<CADVIEWX-REGISTRATION-KEY>"

            ' This call comes last in the Try, so if it throws, the settings above are already
            ' applied.
            cad.StRg("Example Automation Ltd", "licensing@example.com", Project)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Loads p_FileName into the matching viewer. It is called from tmrRefresh when the pending
    ''' counter reaches zero and from tmrCompare when cad shows another file. Any exception,
    ''' including Substring failing on a name shorter than two characters, ends in the outer Catch,
    ''' which hides every viewer.
    ''' </summary>
    Private Sub showSlide(ByVal p_FileName As String)
        If Me.flagProgEnde Then Exit Sub

        Try

            Dim flagOK As Boolean = False

            ' Len returns an Integer that is used as a Boolean here, so an empty name skips
            ' straight to hiding the viewers.
            If Len(p_FileName) Then
                Dim strDir As String = ""
                Dim strFile As String = p_FileName

                ' A trailing ":d" selects orientation d. Example: "C:\p\a.dxf:3" gives strFile
                ' "C:\p\a.dxf" and strDir "3", while a name ending in "xf" leaves strDir empty.
                ' Only a single character after the colon fits this two-character check.
                strDir = p_FileName.Substring(p_FileName.Length - 2)
                If strDir.StartsWith(":") Then
                    strFile = strFile.Substring(0, strFile.Length - 2)
                    strDir = strDir.Substring(1, 1)
                Else
                    strDir = ""
                End If
                ' With showLage 2 and no suffix (or suffix "0"), strDir becomes "2"; a showLage of
                ' 0 or below leaves strDir as parsed.
                If Me.showLage > 0 Then
                    If strDir = "" Or strDir = "0" Then
                        strDir = CStr(Me.showLage)
                    End If
                End If

                Dim flagExists As Boolean

                Dim extension As String = ""
                ' Each pass either shows an existing file and leaves, or swaps strFile for a
                ' sibling with another extension and tries again. When no sibling exists, the loop
                ' ends with flagOK still False.
                Do
                    flagExists = System.IO.File.Exists(strFile)
                    Try
                        extension = System.IO.Path.GetExtension(strFile).ToLower
                    Catch ex As Exception
                        extension = ""
                    End Try


                    If flagExists Then

                        Dim Art As myBilderTypen = myBilderTypen.BilderTypNone

                        ' The lower-cased extension picks the viewer, so ".DXF" also goes to cad;
                        ' any unlisted extension, or none, goes to pic.
                        Select Case System.IO.Path.GetExtension(strFile).ToLower
                            Case ".sld"
                                Art = myBilderTypen.BilderTypSlide
                            Case ".dxf"
                                Art = myBilderTypen.BilderTypAutocat
                            Case ".dwg"
                                Art = myBilderTypen.BilderTypAutocat
                            Case Else
                                Art = myBilderTypen.BilderTypWindows
                        End Select

                        Select Case Art
                            Case myBilderTypen.BilderTypSlide
                                Me.cad.Visible = False
                                Me.pic.Visible = False

                                Me.sld.Visible = True
                                Me.sld.FileName = strFile
                                flagOK = True
                            Case myBilderTypen.BilderTypWindows
                                Me.cad.Visible = False
                                Me.sld.Visible = False

                                Me.pic.Visible = True
                                flagOK = True

                                Try
                                    ' pic receives the orientation as text and parses it in
                                    ' loadPicture; a failure here leaves pic visible with flagOK
                                    ' already True.
                                    Me.pic.loadPicture(strFile, strDir)
                                Catch ex As Exception

                                End Try

                            Case myBilderTypen.BilderTypAutocat
                                Me.pic.Visible = False
                                Me.sld.Visible = False
                                Me.sld.AboutDisplay = False

                                Me.cad.Visible = True
                                ' The rotations below act on the drawing cad has just loaded from
                                ' this name, so they must follow the assignment.
                                Me.cad.FileName = strFile

                                ' Codes 1 to 3 turn about axis 2 by 90, 180 or 270 degrees. Codes
                                ' 5 to 8 first rotate 180 about axis 0, then (except 7) turn about
                                ' axis 2. Codes 0 and 4 and unknown codes rotate by 0, and an
                                ' empty code leaves the drawing untouched.
                                Select Case strDir
                                    Case ""
                                    Case "0"
                                        Me.cad.DXFImage.Rotate(2, CDbl(0))
                                    Case "1"
                                        Me.cad.DXFImage.Rotate(2, CDbl(90))
                                    Case "2"
                                        Me.cad.DXFImage.Rotate(2, CDbl(180))
                                    Case "3"
                                        Me.cad.DXFImage.Rotate(2, CDbl(270))
                                    Case "4"
                                        Me.cad.DXFImage.Rotate(2, CDbl(0))
                                    Case "5"
                                        Me.cad.DXFImage.Rotate(0, CDbl(180))
                                        Me.cad.DXFImage.Rotate(2, CDbl(180))
                                    Case "6"
                                        Me.cad.DXFImage.Rotate(0, CDbl(180))
                                        Me.cad.DXFImage.Rotate(2, CDbl(270))
                                    Case "7"
                                        Me.cad.DXFImage.Rotate(0, CDbl(180))
                                    Case "8"
                                        Me.cad.DXFImage.Rotate(0, CDbl(180))
                                        Me.cad.DXFImage.Rotate(2, CDbl(90))
                                    Case Else
                                        Me.cad.DXFImage.Rotate(2, CDbl(0))
                                End Select
                                '--------------------------------------------------
                                Err.Clear()
                                flagOK = True
                        End Select
                        Exit Do
                    Else
                        Try
                            ' Sibling order is .wmf, .emf, .jpg, .bmp, .dwg, .dxf. The first one
                            ' found also replaces showFileName, so FileName and tmrCompare see the
                            ' substitute name from then on.
                            Dim BasicFileName = System.IO.Path.GetDirectoryName(strFile) + "\" + System.IO.Path.GetFileNameWithoutExtension(strFile)
                            If System.IO.File.Exists(BasicFileName + ".wmf") Then
                                strFile = BasicFileName + ".wmf"
                                showFileName = strFile
                            ElseIf System.IO.File.Exists(BasicFileName + ".emf") Then
                                strFile = BasicFileName + ".emf"
                                showFileName = strFile
                            ElseIf System.IO.File.Exists(BasicFileName + ".jpg") Then
                                strFile = BasicFileName + ".jpg"
                                showFileName = strFile
                            ElseIf System.IO.File.Exists(BasicFileName + ".bmp") Then
                                strFile = BasicFileName + ".bmp"
                                showFileName = strFile
                            ElseIf System.IO.File.Exists(BasicFileName + ".dwg") Then
                                strFile = BasicFileName + ".dwg"
                                showFileName = strFile
                            ElseIf System.IO.File.Exists(BasicFileName + ".dxf") Then
                                strFile = BasicFileName + ".dxf"
                                showFileName = strFile
                            Else
                                ' No sibling found: leave the loop so the block below hides all
                                ' viewers.
                                Exit Do
                            End If
                        Catch ex As Exception
                            ' A path that GetDirectoryName or GetFileNameWithoutExtension rejects
                            ' is treated like a missing sibling.
                            Exit Do
                        End Try
                    End If

                Loop
            End If
            ' Nothing was shown, so no picture from an earlier file stays visible.
            If flagOK = False Then
                Me.sld.Visible = False
                Me.sld.AboutDisplay = False

                Me.cad.Visible = False
                Me.pic.Visible = False
            End If
        Catch ex As Exception
            Me.sld.Visible = False
            Me.sld.AboutDisplay = False

            Me.cad.Visible = False
            Me.pic.Visible = False
        End Try


    End Sub
    ''' <summary>
    ''' Stores the colour and passes it to all three viewers; pic paints its background with it in
    ''' paintImage. Until set, the value is Color.Transparent.
    ''' </summary>
    Public Overrides Property BackColor() As Drawing.Color
        Get
            Return _backcolor
        End Get
        Set(ByVal Value As Drawing.Color)
            Try
                _backcolor = Value
                pic.BackColor = _backcolor
                Me.cad.BackGroundColor = _backcolor
                Me.sld.BkColor = _backcolor
            Catch ex As Exception

            End Try
        End Set
    End Property
    ''' <summary>
    ''' Reading returns the last requested or substituted name. Writing only stores it and schedules
    ''' a load through tmrRefresh, so the viewers change on a later tick, not during the assignment.
    ''' </summary>
    Public Property FileName() As String

        Get
            Return Me.showFileName
        End Get
        Set(ByVal Value As String)
            Try

                If Me.flagProgEnde Then Exit Property
                Me.showFileName = Value
                ' Adds one pending tick that tmrRefresh must count down before showSlide runs.
                Me.showCounter += +1
                Me.tmrRefresh.Enabled = True
            Catch ex As Exception

            End Try
        End Set

    End Property
    ''' <summary>
    ''' Orientation for the next load when the name has no suffix or suffix 0; setting it does not
    ''' reload the current file.
    ''' </summary>
    Public Property profilLage() As Short

        Get
            Return Me.showLage
        End Get
        Set(ByVal Value As Short)
            Try
                Me.showLage = Value
            Catch ex As Exception

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Sets the shutdown flag so the timers stop and no further load starts.
    ''' </summary>
    Private Sub tmrRefresh_Disposed(ByVal sender As Object, ByVal e As EventArgs)
        Me.flagProgEnde = True
    End Sub
    ''' <summary>
    ''' Counts pending assignments down by one per tick. At 0 it disables the timer and loads the
    ''' current name; a tick with nothing pending just disables the timer.
    ''' </summary>
    Private Sub tmrRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        Try

            If flagProgEnde Then
                Me.tmrRefresh.Enabled = False

                Exit Sub
            End If
            If Me.showCounter > 0 Then
                Me.showCounter -= 1
                If Me.showCounter = 0 Then
                    ' Interval 1 makes the next FileName assignment start counting on the timer's
                    ' next millisecond tick.
                    Me.tmrRefresh.Interval = 1
                    Me.tmrRefresh.Enabled = False
                    showSlide(Me.showFileName)
                Else

                End If
            Else
                Me.tmrRefresh.Interval = 1
                Me.tmrRefresh.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sizes all three viewers to Panel1's width and height. With doFit, a visible cad holding a
    ''' file is fitted through its fit-to-screen button; otherwise a visible pic is repainted, and
    ''' OnPaint rescales the image to the new rectangle.
    ''' </summary>
    Public Sub resizePic(ByVal doFit As Boolean)
        Try
            Dim Width As Integer = Me.Panel1.Width
            Dim Height As Integer = Me.Panel1.Height

            Me.cad.Top = 0
            Me.cad.Left = 0
            Me.cad.Width = Width
            Me.cad.Height = Height

            Me.sld.Left = 0
            Me.sld.Top = 0
            Me.sld.Width = Width
            Me.sld.Height = Height


            Me.pic.Left = 0
            Me.pic.Top = 0
            Me.pic.Width = Width
            Me.pic.Height = Height

            If Me.cad.Visible Then
                If doFit Then
                    Try
                        ' Both names must be non-empty, so the button is never pressed on an empty
                        ' drawing.
                        If Me.showFileName <> "" Then
                            If (Me.cad.FileName <> "") Then
                                Me.cad.DoToolButtonClick(CADViewLib.TxToolButton.btFitToScreen)
                            End If
                        End If

                    Catch ex As Exception

                    End Try
                End If
            Else
                If Me.pic.Visible Then
                    Me.pic.Refresh()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Every size change of the panel refits or repaints the visible viewer.
    ''' </summary>
    Private Sub Panel1_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Panel1.SizeChanged
        Try

            resizePic(True)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reloads through showSlide when cad is visible, no load is pending, and cad holds a different
    ''' file than FileName with its ":d" suffix removed; pic and sld are not checked here.
    ''' </summary>
    Private Sub tmrCompare_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCompare.Tick
        Try
            If flagProgEnde Then
                tmrCompare.Enabled = False
                Exit Sub
            End If
            If Me.showFileName <> "" Then
                If Me.cad.Visible = True And Me.showCounter = 0 Then
                    Dim newFilename As String = Me.showFileName

                    ' Same two-character suffix rule as showSlide: "a.dwg:2" is compared as
                    ' "a.dwg". A one-character name makes Substring throw, and the Catch ignores
                    ' it.
                    If newFilename.Substring(newFilename.Length - 2).StartsWith(":") Then
                        newFilename = newFilename.Substring(0, newFilename.Length - 2)
                    End If
                    If Me.cad.FileName <> newFilename Then
                        Me.showSlide(Me.showFileName)
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub
#Region "PictureBox"

    ''' <summary>
    ''' Viewer kinds chosen from the extension in showSlide; BilderTypNone only starts the selection
    ''' and matches no Case.
    ''' </summary>
    Public Enum myBilderTypen
        BilderTypNone = 0
        BilderTypSlide
        BilderTypAutocat
        BilderTypWindows
    End Enum

    ''' <summary>
    ''' PictureBox that keeps a file name and orientation code instead of an Image and draws the
    ''' file through paintImage on every paint.
    ''' </summary>
    Friend Class myPictureBox
        Inherits PictureBox

        Public Property Filename() As String

            Get
                Return mFileName
            End Get
            Set(ByVal Value As String)
                Try

                    If (mFileName <> Value) Then
                        mFileName = Value
                    End If
                    ' Setting the name always clears the orientation and repaints, even when the
                    ' name is unchanged.
                    mDirection = 0
                    Refresh()
                Catch ex As Exception

                End Try
            End Set

        End Property
        Dim mFileName As String = ""
        Dim mDirection As Short = 0

        ''' <summary>
        ''' Sets file and orientation together, then repaints. Val reads the leading number, so "3"
        ''' gives 3 and text without digits gives 0. A value outside Short range makes CShort throw,
        ''' leaving the new file with the previous orientation.
        ''' </summary>
        Public Sub loadPicture(ByVal Filename As String, ByVal direction As String)
            Try

                mFileName = Filename
                If direction <> "" Then
                    mDirection = CShort(Microsoft.VisualBasic.Val(direction))
                Else
                    mDirection = 0
                End If

            Catch ex As Exception

            End Try
            Try
                Refresh()
            Catch ex As Exception

            End Try
        End Sub
        Public Sub New()
            MyBase.New()
            Try
                ' ResizeRedraw repaints on every size change so the image is rescaled, and
                ' UserPaint leaves all drawing to OnPaint.
                ResizeRedraw = True
                Filename = ""
                SetStyle(ControlStyles.UserPaint, True)
            Catch ex As Exception

            End Try
        End Sub
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Try
                MyBase.OnPaint(e)
            Catch ex As Exception

            End Try
            Try
                ' The file is read again on every paint; paintImage disposes the image afterwards,
                ' which releases the file lock Image.FromFile holds.
                paintImage(mFileName, mDirection, e.Graphics, DisplayRectangle, BackColor)
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Fills rec with backCol and loads the image, or a JPEG converted from a CAD file. It fits
        ''' the image into rec keeping its aspect ratio, applies the turn or mirror for direction
        ''' and draws it.
        ''' </summary>
        Public Sub paintImage(ByVal fileName As String, ByVal direction As Short, ByVal g As Graphics, ByVal rec As Rectangle, ByVal backCol As Color)
            Try
                Try
                    ' A gradient whose start and end colours are equal gives a plain fill of
                    ' backCol.
                    Dim BrushBack As New LinearGradientBrush(rec, backCol, backCol, LinearGradientMode.Horizontal)
                    g.FillRectangle(BrushBack, rec)
                    BrushBack.Dispose()
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try
            Try
                Dim img As Image = Nothing
                Dim bmp As Bitmap = Nothing
                If fileName <> "" Then
                    Try
                        ' Files Image.FromFile cannot read go to CADViewX for conversion into a
                        ' JPEG named after the base name plus "~.jpg" in the same folder.
                        img = Image.FromFile(fileName)
                    Catch ex As Exception
                        Try
                            Dim BasicFileName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(fileName), System.IO.Path.GetFileNameWithoutExtension(fileName))
                            img = Nothing

                            Dim flagConvert As Boolean = True
                            ' An existing converted JPEG is reused unless it is narrower than the
                            ' first screen's working area; then it is deleted and rebuilt.
                            ' Example: a 1280-pixel file on a 1920-pixel working area is rebuilt.
                            If System.IO.File.Exists(BasicFileName + "~.jpg") Then
                                flagConvert = False
                                img = Image.FromFile(BasicFileName + "~.jpg")
                                If img.Width < Screen.AllScreens(0).WorkingArea.Width Then
                                    Try
                                        img.Dispose()
                                        img = Nothing
                                        System.IO.File.Delete(BasicFileName + "~.jpg")
                                        flagConvert = True
                                    Catch ex2 As Exception

                                    End Try

                                End If
                            End If
                            If flagConvert Then
                                Dim DXFmgr As CADViewLib.CADViewX = Nothing
                                ' A separate CADViewX instance is created by ProgID just for the
                                ' conversion and closed afterwards; the control's own cad is not
                                ' involved.
                                DXFmgr = CreateObject("CADViewLib.CADViewX")
                                If DXFmgr IsNot Nothing Then
                                    Dim SizeX As Double = rec.Height
                                    If (rec.Height < rec.Width) Then SizeX = rec.Width
                                    ' The width passed to the conversion is the first screen's
                                    ' working-area width, whatever the size of rec.
                                    SizeX = Screen.AllScreens(0).WorkingArea.Width
                                    ' If conversion returns False, img stays Nothing and only the
                                    ' background fill remains.
                                    If (DXFmgr.ConvertCADToJPEG(fileName, BasicFileName + "~.jpg", CInt(SizeX))) Then
                                        img = Image.FromFile(BasicFileName + "~.jpg")
                                    End If
                                    Try
                                        DXFmgr.CloseFile()
                                    Catch ex2 As Exception

                                    End Try
                                    DXFmgr = Nothing
                                End If


                            End If

                        Catch ex2 As Exception
                            img = Nothing
                        End Try

                    End Try
                End If

                If Not img Is Nothing Then
                    Try
                        Dim ImgWidth As Double = 0
                        Dim ImgHeight As Double = 0
                        Dim ImgTop As Double = 0
                        Dim ImgLeft As Double = 0
                        Dim ImgFactor As Double = 0
                        Dim flagLenHeight As Boolean = False
                        Dim rotateFlip As RotateFlipType = RotateFlipType.RotateNoneFlipNone

                        ' Codes 1, 3, 6 and 8 are quarter turns, so width and height swap
                        ' (flagLenHeight). Codes 5 to 8 also mirror horizontally, and 4 and
                        ' unknown codes draw as stored.
                        Select Case direction
                            Case 1 '90 rechtsdrehen
                                flagLenHeight = True
                                rotateFlip = RotateFlipType.Rotate270FlipNone
                            Case 2
                                rotateFlip = RotateFlipType.Rotate180FlipNone
                            Case 3
                                flagLenHeight = True
                                rotateFlip = RotateFlipType.Rotate90FlipNone
                            Case 4
                            Case 5 'gespiegelt
                                rotateFlip = RotateFlipType.RotateNoneFlipX
                            Case 6
                                flagLenHeight = True
                                rotateFlip = RotateFlipType.Rotate270FlipX
                            Case 7
                                rotateFlip = RotateFlipType.Rotate180FlipX
                            Case 8
                                flagLenHeight = True
                                rotateFlip = RotateFlipType.Rotate90FlipX
                            Case Else
                                direction = 0
                        End Select
                        ' ImgFactor is the height-to-width ratio as the image will appear on
                        ' screen; for quarter turns that is the stored width over height.
                        If flagLenHeight Then
                            ImgFactor = img.Width / img.Height
                        Else
                            ImgFactor = img.Height / img.Width
                        End If

                        ' Height starts at the full rec height. If the resulting width is too
                        ' wide, the width is capped and the height shrinks, centred vertically.
                        ' Example: rec 400x300 and image 800x400 at code 0 give factor 0.5, width
                        ' 600 capped to 400, height 200, left 0, top 50.
                        ImgHeight = rec.Height

                        ' A zero-height rec leaves the size at 0, so the Bitmap constructor below
                        ' throws and nothing is drawn.
                        If ImgHeight > 0 Then
                            ImgWidth = ImgHeight / ImgFactor
                            If ImgWidth > rec.Width Then
                                ImgWidth = rec.Width
                                ImgHeight = CSng(ImgWidth * ImgFactor)
                                ImgLeft = rec.X + (rec.Width / 2) - (ImgWidth / 2)
                                ImgTop = rec.Y + rec.Height - ImgHeight - ((rec.Height - ImgHeight) / 2)
                            Else
                                ' Height fits here and equals rec's, so the image is centred
                                ' horizontally and starts at rec's top.
                                ImgLeft = rec.X + (rec.Width / 2) - (ImgWidth / 2)
                                ImgTop = rec.Y + rec.Height - ImgHeight
                            End If
                        End If

                        ' For quarter turns, the bitmap is built with swapped sides and rotated
                        ' into the target size. Example: rec 400x300, image 800x400, code 1:
                        ' factor 2, target 150 wide by 300 high, bitmap 300x150 rotated to 150x300
                        ' and drawn at left 125.
                        If flagLenHeight Then
                            bmp = New Bitmap(img, ImgHeight, ImgWidth)
                        Else
                            bmp = New Bitmap(img, ImgWidth, ImgHeight)
                        End If
                        If rotateFlip <> RotateFlipType.RotateNoneFlipNone Then
                            bmp.RotateFlip(rotateFlip)
                        End If
                        g.DrawImage(bmp, CInt(ImgLeft), CInt(ImgTop))
                    Catch ex As Exception

                    Finally
                        ' Both images are disposed whether drawing succeeded or not.
                        If bmp IsNot Nothing Then bmp.Dispose()
                        img.Dispose()
                    End Try
                End If
            Catch ex As Exception

            End Try
        End Sub
    End Class

#End Region
#Region "Parameters"
    ''' <summary>
    ''' Created in the constructor and docked in Panel1; showSlide shows it for every extension
    ''' other than .sld, .dxf and .dwg.
    ''' </summary>
    Private pic As myPictureBox
    ''' <summary>
    ''' Backing field for BackColor.
    ''' </summary>
    Private _backcolor As Color = Color.Transparent

#End Region

End Class
