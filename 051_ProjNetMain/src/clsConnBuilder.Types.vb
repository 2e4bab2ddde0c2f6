' Declares clsConnBuilder's shared enums and handler delegate signatures, and adds helper members.
' paintImage fills a rectangle with a background color and draws an image into it, scaled, rotated
' and bottom-aligned. When the file cannot be loaded as an image, it converts the file to a cached
' "~.jpg" through a late-bound COM viewer. The item property finds a loaded connection's table in
' colData, and several thin wrappers forward to modConnBuilder or modPublic, returning fallback
' values on exceptions. clsDataSetReader loads an XML string into a DataSet shown in a pop-up grid
' over the base grid's current cell, and writes the edited XML back to that cell on the base
' grid's next row or column change.
Option Strict Off
Option Explicit On
Imports ProjNetMain.modConnBuilder
Imports ProjNetMain.modPublic
Imports ADODB
Imports System.IO
Imports C1.Win.C1Report
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports TwinCAT.Ads
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports System.Web.HttpUtility
Imports C1.Win.C1TrueDBGrid


Partial Public Class clsConnBuilder
    Friend Enum enumConnFileType
        MDB = 1
        Xml = 2
    End Enum

#Region "-- Language definitions --"
    ''' <summary>
    ''' LG_NONE (-1) is kept apart from LG_Neutral (0), and LG_Special is &amp;HFF, which is 255.
    ''' </summary>
    Public Enum enumLanguageID
        LG_NONE = -1
        LG_Neutral = 0
        LG_Czech = 5
        LG_Danish = 6
        LG_German = 7
        LG_Greek = 8
        LG_English = 9
        LG_Spanish = 10
        LG_Finnish = 11
        LG_French = 12
        LG_Hungarian = 14
        LG_Icelandic = 15
        LG_Italian = 16
        LG_Dutch = 19
        LG_Norwegian = 20
        LG_Polish = 21
        LG_Portuguese = 22
        LG_Russian = 25
        LG_Serbo_Croatian = 26
        LG_Slovak = 27
        LG_Swedish = 29
        LG_Turkish = 31
        LG_Romanian = 32
        LG_Slovenian = 33
        LG_Albanian = 34
        LG_Estonian = 35
        LG_Lithuanian = 36
        LG_Latvian = 37
        LG_Bulgarian = 38
        LG_Ukrainian = 39
        LG_Belgium = 64
        LG_Croatia = 72
        LG_Special = &HFF
    End Enum
#End Region

#Region "-- User rights definitions --"
    ''' <summary>
    ''' Rights combine bitwise, so Supervisor Or Service gives 3, and noRights (0) means no bit is
    ''' set.
    ''' </summary>
    <Flags()> _
    Public Enum enumUserRights
        noRights = 0
        ''' <summary>
        ''' 2 ^ n is a Double in VB and is converted to the Integer values 1, 2, 4 and 8 given in
        ''' the trailing comments.
        ''' </summary>
        Supervisor = 2 ^ 0            '1  Editor rights
        Service = 2 ^ 1               '2  Parameter rights
        ChiefStaff = 2 ^ 2            '4  only on PRO16 control
        MachineStaff = 2 ^ 3          '8  to be used for machine operator functions
    End Enum
#End Region

#Region "--- Region constants definitions ---"
    Public Enum enumRegion
        None = 0
        Maschdat = 1
        ''' <summary>
        ''' Members without a value continue from the previous one, so Maschkonst is 2 and so on up
        ''' to NCIKanal, which is 10.
        ''' </summary>
        Maschkonst
        SPSFehler
        SPSHand
        Watch
        AchsHand
        Anlagenstatus
        Teileverfolgung
        SPSTexte
        NCIKanal
    End Enum
#End Region

#Region "--- LogFiles ---"
    Public Enum enumLogEntry
        None = 0
        UserLog = 1
        SystemLog = 2
        ApplicationLog = 3
        ADSLog = 4
        NCLog = 5
        PLCLog = 6
        ResourceLog = 7
        ExternLog = 8
        MsgBox = 9
    End Enum

#End Region

#Region "--- Parameter Value changed handling --"

    ''' <summary>
    ''' Handler signatures for shutdown, login, language, style, user text, parameter change,
    ''' resource refresh and application end notifications; only the shutdown delegate returns a
    ''' value.
    ''' </summary>
    Public Delegate Function Delegate_PreCallShutDown() As Integer
    Public Delegate Sub userLoginEventHandler(ByVal userName As String, ByVal UserRights As enumUserRights, ByVal language As enumLanguageID, ByVal hideSystem As Integer)
    Public Delegate Sub changeLanguageEventHandler(ByVal langId As enumLanguageID, ByVal langString As String)
    Public Delegate Sub changeStyleEventHandler(ByVal styleID As Integer)
    Public Delegate Sub userTextEventHandler(ByVal userText As String, ByVal parameter As String)
    Public Delegate Sub changeMaschdatValueEventHandler(ByVal filename As String, ByVal parameter As String)
    Public Delegate Sub refreshResourceAfterEditEventHandler()
    Public Delegate Sub applicationEndEventHandler()

#End Region

    ''' <summary>
    ''' Draws nothing but the background when fileName is empty, and every failure is swallowed, so
    ''' callers never see an exception.
    ''' </summary>
    Public Sub paintImage(ByVal fileName As String, ByVal direction As Short, ByVal g As Drawing.Graphics, ByVal rec As Rectangle, ByVal backCol As Color)


        Try
            ' A gradient whose two colors are the same gives a solid fill, and a Transparent
            ' backCol leaves the area unpainted.
            If Not backCol = System.Drawing.Color.Transparent Then
                Dim gb As New Drawing.Drawing2D.LinearGradientBrush(rec, backCol, backCol, LinearGradientMode.Horizontal)
                g.FillRectangle(gb, rec)
                gb.Dispose()
            End If
        Catch ex As System.Exception

        End Try


        Try
            Dim img As Drawing.Image = Nothing
            Dim BM As Bitmap
            BM = Nothing
            If fileName <> "" Then
                Try
                    img = Drawing.Image.FromFile(fileName)
                Catch ex As Exception
                    ' The direct load failed, so a converted copy named "<name>~.jpg" in the same
                    ' folder is used as a cache.
                    Try
                        Dim dest As String = IO.Path.Combine(IO.Path.GetDirectoryName(fileName), IO.Path.GetFileNameWithoutExtension(fileName))
                        img = Nothing
                        If System.IO.File.Exists(dest & "~.jpg") Then
                            img = Drawing.Image.FromFile(dest & "~.jpg")
                            ' A cached JPEG narrower than the first screen's working area is
                            ' deleted and the conversion is run again at screen width.
                            If img.Width < Windows.Forms.Screen.AllScreens(0).WorkingArea.Width Then
                                Try
                                    img.Dispose()
                                    img = Nothing
                                    System.IO.File.Delete(dest & "~.jpg")
                                    GoTo convert
                                Catch exp As Exception
                                End Try
                            End If
                        Else
convert:
                            Dim dg As Object

                            ' CreateObject throws when the ProgID is not registered, and the
                            ' enclosing Catch then leaves img as Nothing.
                            dg = CreateObject("CADViewLib.CADViewX")
                            If Not dg Is Nothing Then

                                Dim width As Double

                                width = Math.Max(rec.Height, rec.Width)
                                width = Windows.Forms.Screen.AllScreens(0).WorkingArea.Width
                                ' The JPEG is loaded for this call and left on disk, so later
                                ' calls for the same file take the cached branch.
                                If dg.ConvertCADToJPEG(fileName, dest & "~.jpg", CInt(width)) Then
                                    img = Drawing.Image.FromFile(dest & "~.jpg")
                                End If
                                Try
                                    dg.CloseFile()
                                Catch
                                End Try
                                dg = Nothing
                            End If

                        End If
                    Catch
                        img = Nothing
                    End Try
                End Try
            End If

            If Not img Is Nothing Then
                Try
                    Dim newHeight, newWidth As Double
                    newHeight = 0
                    newWidth = 0
                    Dim newLeft As Double = 0
                    Dim newTop As Double = 0
                    Dim pictHeight As Double = 0
                    Dim swap As Boolean = False
                    Dim rotated As System.Drawing.RotateFlipType = RotateFlipType.RotateNoneFlipNone
                    ' Codes 1, 3, 6 and 8 include a quarter turn and set swap; 4 and any value
                    ' outside 1–8 draw the image unrotated.
                    Select Case direction
                        Case 1 'enDirection.Rotate90FlipNone
                            swap = True
                            rotated = RotateFlipType.Rotate270FlipNone
                        Case 2 'enDirection.Rotate180FlipNone
                            rotated = RotateFlipType.Rotate180FlipNone
                        Case 3 'enDirection.Rotate270FlipNone
                            swap = True
                            rotated = RotateFlipType.Rotate90FlipNone
                        Case 4 'enDirection.RotateNoneFlipNone
                        Case 5 'enDirection.RotateNoneFlipX
                            rotated = RotateFlipType.RotateNoneFlipX
                        Case 6 'enDirection.Rotate90FlipX
                            swap = True
                            rotated = RotateFlipType.Rotate270FlipX
                        Case 7 'enDirection.Rotate180FlipX
                            rotated = RotateFlipType.Rotate180FlipX
                        Case 8 'enDirection.Rotate270FlipX
                            swap = True
                            rotated = RotateFlipType.Rotate90FlipX
                        Case Else
                            direction = 0
                    End Select

                    ' For quarter turns, the aspect ratio uses the rotated shape (width over
                    ' height), because the bitmap is rotated after scaling.
                    If swap Then
                        pictHeight = CDbl(img.Width) / CDbl(img.Height)
                    Else
                        pictHeight = CDbl(img.Height) / CDbl(img.Width)
                    End If

                    ' The image fills the rectangle's height unless that would overflow its width.
                    ' For example, a 400x300 image in a 200x100 rectangle gives a ratio of 0.75, a
                    ' width of 133.3 and a left offset of 33.3. A 400x100 image gives a width of
                    ' 400, so it is clamped to 200 with a height of 50 and drawn 50 lower, keeping
                    ' the bottom edge aligned.
                    newHeight = rec.Height


                    If newHeight > 0 Then
                        newWidth = newHeight / pictHeight
                        If newWidth > rec.Width Then newWidth = rec.Width : newHeight = CSng(newWidth * pictHeight)
                        newLeft = rec.X + rec.Width / 2 - newWidth / 2
                        newTop = rec.Y + rec.Height - newHeight
                    End If

                    ' With swap set, the bitmap is built with swapped dimensions so that after
                    ' RotateFlip it is newWidth wide and newHeight high.
                    If swap Then
                        BM = New Bitmap(img, newHeight, newWidth)
                    Else
                        BM = New Bitmap(img, newWidth, newHeight)
                    End If

                    ' RotateNoneFlipNone has the value 0, so the call is skipped when nothing is
                    ' to be rotated or flipped.
                    If rotated <> 0 Then BM.RotateFlip(rotated)
                    g.DrawImage(BM, CSng(newLeft), CSng(newTop))

                Catch ex As System.Exception
                End Try

            End If
            ' Both images are released even when scaling or drawing failed, which also frees the
            ' file locks that Image.FromFile holds.
            If Not BM Is Nothing Then BM.Dispose()
            If Not img Is Nothing Then img.Dispose()

        Catch ex As System.Exception
        End Try


    End Sub

    ''' <summary>
    ''' An exception from cAds gives an empty string.
    ''' </summary>
    ''' <summary>
    ''' The loaded table of a connection by its id ("FILE#TABLE" in upper case, or ~LOC~ / ~MSG~);
    ''' Nothing when no such connection is loaded.
    ''' </summary>
    Default Public ReadOnly Property item(ByVal id As String) As DataTable
        Get
            Try
                Dim c As clsConn = Nothing
                ' The exact id is tried first and then its upper-case form, so callers may pass
                ' mixed-case ids.
                If colData.Contains(id) Then
                    c = CType(colData(id), clsConn)
                ElseIf colData.Contains(id.ToUpper) Then
                    c = CType(colData(id.ToUpper), clsConn)
                End If
                If c IsNot Nothing AndAlso c.DbDataSet IsNot Nothing Then Return c.DbDataSet.Tables(c.DBtable)
            Catch ex As System.Exception
            End Try
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Forwards onlyError to cAds.Status, and it defaults to reporting only errors.
    ''' </summary>
    ReadOnly Property adsStatus(Optional ByVal onlyError As Boolean = True) As String
        Get

            Try
                Return cAds.Status(onlyError)
            Catch ex As System.Exception
            End Try
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' On an exception the path result is an empty string, while ByRef path is passed through to
    ''' the module function.
    ''' </summary>
    Public Function SetPath(ByRef path As String) As String
        Try
            Return modConnBuilder.SetPath(path)
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' These wrappers return the input string unchanged when the module function throws.
    ''' </summary>
    Public Function removeWildcards(ByRef str As String) As String
        Try
            Return modPublic.removeWildcards(str)
        Catch ex As Exception
            Return str
        End Try
    End Function
    Public Function removeAccessWildcards(ByRef str As String) As String
        Try
            Return modPublic.removeAccessWildcards(str)
        Catch ex As Exception
            Return str
        End Try
    End Function


    Public Function replaceWildcards(ByRef str As String) As String
        Try
            Return modPublic.replaceWildcards(str)
        Catch ex As Exception
            Return str
        End Try
    End Function

    ''' <summary>
    ''' A failure in the test counts as a match, returning True.
    ''' </summary>
    Public Function testAccessWildcards(ByRef str As String, ByVal Source As String) As Boolean
        Try
            Return modPublic.testAccessWildcards(str, Source)
        Catch ex As Exception
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Capture errors are ignored, and overwrite is passed straight to modPublic.CaptureScreen.
    ''' </summary>
    Public Sub CaptureScreenToDisk(ByVal frmMain As Form, Optional ByVal overwrite As Boolean = True)
        Try
            modPublic.CaptureScreen(frmMain, overwrite)
        Catch ex As Exception
        End Try
    End Sub

    Function fktButtonStyle() As Integer
        Return modConnBuilder.fktButtonStyle
    End Function

    ''' <summary>
    ''' Measures the digit "8" in display units on a temporary Label's Graphics. s gets the size
    ''' converted to Integer with VB rounding, so 7.6x14.2 becomes 8x14. On failure the result is an
    ''' empty SizeF and s is left unchanged.
    ''' </summary>
    Public Function getFontSizeAsGraphic(ByVal f As Font, ByRef s As Size) As Drawing.SizeF
        Dim sz As Drawing.SizeF = Nothing
        Try
            Dim l As New Label
            l.Font = f
            Using G As Graphics = l.CreateGraphics
                G.PageUnit = GraphicsUnit.Display
                sz = G.MeasureString("8", l.Font)
            End Using
            l.Dispose()
            s = New Size With {.Height = sz.Height, .Width = sz.Width}
        Catch exp As Exception
        Finally
            ' Assigning in Finally returns whatever sz holds, including the empty default when
            ' measuring threw.
            getFontSizeAsGraphic = sz
        End Try
    End Function

    ''' <summary>
    ''' Same measurement as the overload above, without the Size output.
    ''' </summary>
    Public Function getFontSizeAsGraphic(ByVal f As Font) As Drawing.SizeF


        Dim sz As Drawing.SizeF = Nothing
        Try
            Dim l As New Label
            l.Font = f
            Using G As Graphics = l.CreateGraphics
                G.PageUnit = GraphicsUnit.Display
                sz = G.MeasureString("8", l.Font)
            End Using
            l.Dispose()
        Catch exp As Exception
        Finally
            getFontSizeAsGraphic = sz
        End Try
    End Function

End Class

    ''' <summary>
    ''' Holds the DataSet, the pop-up grid and the base-grid cell for one edit session, and works
    ''' only while the constructor completed.
    ''' </summary>
    Friend Class clsDataSetReader
        Private ds As DataSet
        Private dom As Xml.XmlDocument
        Private WithEvents bGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Private WithEvents sGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        ''' <summary>
        ''' The cell the pop-up was opened for is remembered because the base grid's Row and Col
        ''' have already moved when the write-back runs.
        ''' </summary>
        Private editRow, editCol As Integer
        Public Sub New(ByVal dataString As String, ByVal baseGrid As C1TrueDBGrid, _
                    ByVal grid As C1TrueDBGrid)
            Try
                dom = New Xml.XmlDocument
                ' No external resources are resolved while loading, and the DOCTYPE is removed
                ' before the XML is saved and read back.
                dom.XmlResolver = Nothing
                dom.LoadXml(dataString)
                If dom.DocumentType IsNot Nothing Then dom.RemoveChild(dom.DocumentType)


                ' The XML is round-tripped through a file named "#" in appPath so that ReadXml
                ' infers the tables; each construction overwrites this file.
                dom.Save(appPath & "\" & "#")
                ds = New dataSet("dataentry")
                ds.Clear()
                ds.ReadXml(appPath & "\#")
                ' ReadXml can take the name from the document's root, so the name is set again and
                ' GetXml in the write-back then uses "dataentry" as the root.
                ds.DataSetName = "dataentry"

                grid.DataSource = ds
                ' Binds the first inferred table; XML with no table throws here, leaving the
                ' pop-up hidden and the base grid unwired.
                grid.DataMember = ds.Tables(0).TableName
                grid.Rebind(False)

                Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
                For Each col In grid.Splits(0).DisplayColumns
                    col.AutoSize()
                Next

                Dim w, t As Integer
                w = 0
                t = 0
                ' w ends as the summed widths of the columns up to index baseGrid.Col. If Col is past
                ' the last column, w is the width of all columns.
                For Each col In baseGrid.Splits(0).DisplayColumns
                    w = w + col.Width
                    If baseGrid.Col = t Then Exit For
                    t = t + 1
                Next
                grid.Left = baseGrid.Left + baseGrid.RecordSelectorWidth + w
                grid.Top = baseGrid.Top + baseGrid.RowTop(baseGrid.Row)
                grid.Visible = True
                editRow = baseGrid.Row
                editCol = baseGrid.Col
                ' The grids are stored only after every earlier step succeeded, which is what
                ' connects the RowColChange handler.
                bGrid = baseGrid
                sGrid = grid

            Catch exp As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Returns Nothing if the constructor failed before the DataSet was created.
        ''' </summary>
        Public Function dataSource() As System.Data.DataSet
            Return ds
        End Function
        ''' <summary>
        ''' Returns an empty string when the DataSet is missing or has no table.
        ''' </summary>
        Public Function dataMember() As String
            dataMember = ""
            Try
                dataMember = ds.Tables(0).TableName
            Catch

            End Try
        End Function
        ''' <summary>
        ''' Any move in the base grid closes the pop-up and stores the edit in the cell it was
        ''' opened for. The handler is then detached, so later moves write nothing.
        ''' </summary>
        Private Sub bGrid_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles bGrid.RowColChange
            sGrid.Visible = False
            ' Commits the pop-up grid's pending cell edit into the DataSet before GetXml
            ' serializes it; without this the last edit would be lost.
            sGrid.UpdateData()
            ' The whole DataSet is written as one XML string into the original cell, not into the
            ' cell that was moved to.
            bGrid.Item(editRow, editCol) = ds.GetXml.ToString
            bGrid = Nothing
        End Sub
    End Class
