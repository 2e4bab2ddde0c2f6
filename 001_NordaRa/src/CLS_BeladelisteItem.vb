' Describes one row of a load list and renders it with GDI+. The six data properties come from a
' database reader row, and the width, height, font and string-format properties set the column
' layout. DrawHeader is meant to be called first, and it moves OffsetY past a bold header row.
' Draw is then called for each item with the same OffsetY and AltProfil variables, so each row
' goes below the previous one and consecutive items with the same profile name collapse into short
' rows. DrawProfilPic renders a separate 100x100 tile for one profile, and on SZA machines the
' designation and colour columns are left out of both header and rows.
Imports System.Drawing.Drawing2D
Imports System.IO
Public Class CLS_BeladelisteItem
    Implements ICloneable
    ''' <summary>
    ''' Row data, filled by FromDataReader. Rohlaenge is drawn as a plain number in the table and
    ''' gets an "mm" suffix only on the tile.
    ''' </summary>
    Public Property Losname As String = ""
    Public Property StabNr As Integer = 0
    Public Property Bezeichnung As String = ""
    Public Property Profilname As String = ""
    Public Property Rohlaenge As Double = 0.0
    Public Property Farbe As String = ""

    ''' <summary>
    ''' Column widths and row heights in pixels. Draw and DrawHeader lay the columns out left to
    ''' right by summing these, so with the defaults the table is 540 pixels wide, or 370 on SZA
    ''' machines.
    ''' </summary>
    Public Property WidthBild As Integer = 70
    Public Property WidthLosname As Integer = 100
    Public Property WidthProfilname As Integer = 70
    Public Property WidthProfilbezeichnung As Integer = 100
    Public Property WidthFarbe As Integer = 70
    Public Property WidthRohlaenge As Integer = 70
    Public Property WidthAnzahl As Integer = 60
    Public Property HeaderHeight As Integer = 20
    Public Property CellHeight As Integer = 40
    Public Property CellHeightSmall As Integer = 20
    ''' <summary>
    ''' Each instance owns its own StringFormat and Font, which New sets up and Clone duplicates
    ''' instead of sharing.
    ''' </summary>
    Public Property sf As New StringFormat
    Public Property F As New Font(SystemFonts.DefaultFont, FontStyle.Regular)


    ''' <summary>
    ''' Copies all data and layout values. Font and StringFormat are cloned, so the copy holds its
    ''' own objects rather than references to this instance's.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim tmp As New CLS_BeladelisteItem

        tmp.Losname = Me._Losname
        tmp.StabNr = Me._StabNr
        tmp.Bezeichnung = Me._Bezeichnung
        tmp.Profilname = Me._Profilname
        tmp.Rohlaenge = Me._Rohlaenge
        tmp.Farbe = Me._Farbe

        tmp.WidthBild = Me._WidthBild
        tmp.WidthLosname = Me._WidthLosname
        tmp.WidthProfilname = Me._WidthProfilname
        tmp.WidthProfilbezeichnung = Me._WidthProfilbezeichnung
        tmp.WidthFarbe = Me.WidthFarbe
        tmp.WidthRohlaenge = Me._WidthRohlaenge
        tmp.WidthAnzahl = Me._WidthAnzahl

        tmp.HeaderHeight = Me._HeaderHeight
        tmp.CellHeight = Me._CellHeight
        tmp.CellHeightSmall = Me._CellHeightSmall

        tmp.F = Me._F.Clone
        tmp.sf = Me._sf.Clone

        Return tmp
    End Function
    ''' <summary>
    ''' Cell text is vertically centred and left-aligned. The property initializers have already
    ''' created _sf before this body runs.
    ''' </summary>
    Public Sub New()
        _sf.LineAlignment = StringAlignment.Center
        _sf.Alignment = StringAlignment.Near
    End Sub
    ''' <summary>
    ''' Reads only the reader's current row, so the caller must have advanced the reader first. Each
    ''' column name is handed to FormatedDataReader together with the property it fills.
    ''' </summary>
    Public Shared Function FromDataReader(ByVal dr As OleDb.OleDbDataReader) As CLS_BeladelisteItem
        Dim tmp As New CLS_BeladelisteItem

        FormatedDataReader(dr, "LosName", tmp.Losname)
        FormatedDataReader(dr, "StabNr", tmp.StabNr)
        FormatedDataReader(dr, "Bezeichnung", tmp.Bezeichnung)
        FormatedDataReader(dr, "Profilname", tmp.Profilname)
        FormatedDataReader(dr, "Rohlaenge", tmp.Rohlaenge)
        FormatedDataReader(dr, "Farbe", tmp.Farbe)

        Return tmp
    End Function

    ''' <summary>
    ''' Uses a fresh default instance only to read the default layout and font, so header columns
    ''' match rows only while items keep their default widths. Vertical separators run from 0 to
    ''' Settings.BeladeBildHeight, whatever OffsetY is.
    ''' </summary>
    Public Shared Sub DrawHeader(ByVal g As Graphics, ByRef OffsetY As Integer, ByVal Machine As E_MachineID)
        Dim tmp As New CLS_BeladelisteItem
        Dim x As Integer
        Dim tR As Rectangle

        tmp.F = New Font(tmp.F, FontStyle.Bold)

        x = tmp.WidthBild
        g.DrawLine(Pens.Black, x, 0, x, Settings.BeladeBildHeight)

        g.DrawString(Texte.Item("Losname"), tmp.F, Brushes.Black, New Rectangle(x + 2, OffsetY, tmp.WidthLosname - 4, tmp.HeaderHeight), tmp.sf)
        x += tmp.WidthLosname
        g.DrawLine(Pens.Black, x, 0, x, Settings.BeladeBildHeight)

        g.DrawString(Texte.Item("Profilname"), tmp.F, Brushes.Black, New Rectangle(x + 2, OffsetY, tmp.WidthProfilname - 4, tmp.HeaderHeight), tmp.sf)
        x += tmp.WidthProfilname
        g.DrawLine(Pens.Black, x, 0, x, Settings.BeladeBildHeight)

        ' Skips the designation and colour columns on SZA machines. Draw applies the same test, so
        ' header and rows stay aligned.
        If Machine <> E_MachineID.SZA Then
            g.DrawString(Texte.Item("Profilbez."), tmp.F, Brushes.Black, New Rectangle(x + 2, OffsetY, tmp.WidthProfilbezeichnung - 4, tmp.HeaderHeight), tmp.sf)
            x += tmp.WidthProfilbezeichnung
            g.DrawLine(Pens.Black, x, 0, x, Settings.BeladeBildHeight)

            g.DrawString(Texte.Item("Farbe"), tmp.F, Brushes.Black, New Rectangle(x + 2, OffsetY, tmp.WidthFarbe - 4, tmp.HeaderHeight), tmp.sf)
            x += tmp.WidthFarbe
            g.DrawLine(Pens.Black, x, 0, x, Settings.BeladeBildHeight)
        End If

        g.DrawString(Texte.Item("Rohl."), tmp.F, Brushes.Black, New Rectangle(x + 2, OffsetY, tmp.WidthRohlaenge - 4, tmp.HeaderHeight), tmp.sf)
        x += tmp.WidthRohlaenge
        g.DrawLine(Pens.Black, x, 0, x, Settings.BeladeBildHeight)

        g.DrawString(Texte.Item("Anzahl"), tmp.F, Brushes.Black, New Rectangle(x + 2, OffsetY, tmp.WidthAnzahl - 4, tmp.HeaderHeight), tmp.sf)
        x += tmp.WidthAnzahl

        ' Moves the caller's OffsetY below the header, where the first Draw call will start.
        OffsetY += tmp.HeaderHeight
        g.DrawLine(Pens.Black, 0, OffsetY, Settings.BeladeBildWidth, OffsetY)
    End Sub
    ''' <summary>
    ''' Draws one row at OffsetY and advances it. AltProfil carries the previous row's profile name
    ''' between calls. When it matches, the row is compact: it is CellHeightSmall high, has a dotted
    ''' grey top line and no picture, and shows only raw length and count, grouping repeated
    ''' profiles under the first full row. Start AltProfil with a value no profile uses so the first
    ''' row is full.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByRef OffsetY As Integer, ByVal Anzahl As Integer, ByVal PathProfile As String, ByVal Machine As E_MachineID, ByRef AltProfil As String)
        Dim BildSichtbar As Boolean = (AltProfil <> Me._Profilname)
        Dim tmpY As Integer
        Dim x As Integer
        Dim p As Pen
        Dim pic As Imaging.Metafile
        Dim tF As FileInfo
        Dim ex As Exception
        Dim Ratio As PointF
        Dim tR As Rectangle
        ' Updated before drawing so the next call compares against this row.
        AltProfil = Me._Profilname

        If BildSichtbar Then
            g.DrawLine(Pens.Black, 0, OffsetY, Settings.BeladeBildWidth, OffsetY)
        Else
            p = New Pen(Color.LightGray)
            p.DashStyle = DashStyle.Dot
            g.DrawLine(p, 0, OffsetY, Settings.BeladeBildWidth, OffsetY)
            p.Dispose()
        End If

        x = 0

        ' The picture path becomes PathProfile\Profilname\Profilname.wmf.
        If Not PathProfile.EndsWith("\") Then PathProfile &= "\"

        tF = New FileInfo(PathProfile & Me._Profilname & "\" & Me._Profilname & ".wmf")
        If tF.Exists AndAlso BildSichtbar Then
            pic = Nothing
            ' Load errors are swallowed, and images that are not metafiles are disposed. In both
            ' cases pic stays Nothing and the picture cell is left empty.
            Try
                Dim img As Image = Image.FromFile(tF.FullName)
                pic = TryCast(img, Imaging.Metafile)
                If pic Is Nothing Then img.Dispose()
            Catch ex
            End Try

            If pic IsNot Nothing AndAlso pic.Width > 0 AndAlso pic.Height > 0 Then
                ' Fits the picture into the cell minus a 2-pixel margin (66x36 by default). Both
                ' sides are scaled by the smaller ratio to keep the aspect ratio, and the picture
                ' is centred along the other axis. A 100x100 picture gives ratios 0.66 and 0.36,
                ' so it is drawn 36 wide at left (70-36)/2 = 17. A 300x100 picture gives 0.22 and
                ' 0.36, so it is drawn 22 high and moved down by (40-22)/2 = 9.
                tR = New Rectangle(x + 2, OffsetY + 2, _WidthBild - 4, _CellHeight - 4)        'Bild Zeichnen
                Ratio.X = tR.Width / pic.Width
                Ratio.Y = tR.Height / pic.Height
                If Ratio.X >= Ratio.Y Then
                    tR.Width = pic.Width * Ratio.Y
                    tR.Location = New Point((_WidthBild - tR.Width) / 2, tR.Top)
                Else
                    tR.Height = pic.Height * Ratio.X
                    tR.Location = New Point(tR.Left, tR.Top + (_CellHeight - tR.Height) / 2)
                End If

                g.DrawImage(pic, tR, New Rectangle(0, 0, pic.Width, pic.Height), GraphicsUnit.Pixel)

            End If
            If pic IsNot Nothing Then pic.Dispose()
        End If

        x += _WidthBild

        ' Column separators are drawn full height on every row, over the ones drawn for earlier
        ' rows.
        g.DrawLine(Pens.Black, x, 0, x, Settings.BeladeBildHeight)  'Losname

        If BildSichtbar Then g.DrawString(Me._Losname, _F, Brushes.Black, New Rectangle(x + 2, OffsetY, _WidthLosname - 4, _CellHeight), _sf)
        x += _WidthLosname

        g.DrawLine(Pens.Black, x, 0, x, Settings.BeladeBildHeight) 'Profilname
        If BildSichtbar Then g.DrawString(Me._Profilname, _F, Brushes.Black, New Rectangle(x + 2, OffsetY, _WidthProfilname - 4, _CellHeight), _sf)
        x += _WidthProfilname

        If Machine <> E_MachineID.SZA Then
            g.DrawLine(Pens.Black, x, 0, x, Settings.BeladeBildHeight)  'Profilbezeichnung
            If BildSichtbar Then g.DrawString(Me._Bezeichnung, _F, Brushes.Black, New Rectangle(x + 2, OffsetY, _WidthProfilbezeichnung - 4, _CellHeight), _sf)
            x += _WidthProfilbezeichnung

            g.DrawLine(Pens.Black, x, 0, x, Settings.BeladeBildHeight)  'Farbe 
            If BildSichtbar Then g.DrawString(Me._Farbe, _F, Brushes.Black, New Rectangle(x + 2, OffsetY, _WidthFarbe - 4, _CellHeight), _sf)
            x += _WidthFarbe
            g.DrawLine(Pens.Black, x, 0, x, Settings.BeladeBildHeight)
        End If

        ' Raw length and count are drawn on every row, compact or not, and tmpY keeps their text
        ' centred within the actual row height.
        tmpY = _CellHeight
        If Not BildSichtbar Then tmpY = _CellHeightSmall
        g.DrawString(_Rohlaenge, _F, Brushes.Black, New Rectangle(x + 2, OffsetY, _WidthRohlaenge - 4, tmpY), _sf)                  'Rohlänge
        x += _WidthRohlaenge
        g.DrawLine(Pens.Black, x, 0, x, Settings.BeladeBildHeight)

        g.DrawString(Anzahl, _F, Brushes.Black, New Rectangle(x + 2, OffsetY, _WidthAnzahl - 4, tmpY), _sf)                  'Anzahl
        x += _WidthAnzahl

        If BildSichtbar Then
            OffsetY += _CellHeight
        Else
            OffsetY += _CellHeightSmall
        End If

    End Sub

    ''' <summary>
    ''' Draws a 100x100 tile at the origin of g. The picture is fitted into 96x96 and centred. The
    ''' profile name with the count goes top-left and the raw length in mm bottom-right, each on a
    ''' light grey label with a grey border. Nothing is drawn when the .wmf file is missing; if it
    ''' exists but cannot be loaded, only the labels appear.
    ''' </summary>
    Public Sub DrawProfilPic(ByVal g As Graphics, ByVal PathProfile As String, ByVal Anzahl As Integer)
        Dim tF As FileInfo
        Dim tSF As SizeF
        Dim pic As Imaging.Metafile
        Dim ex As Exception
        Dim Ratio As PointF
        Dim tR As Rectangle


        If Not PathProfile.EndsWith("\") Then PathProfile &= "\"
        tF = New FileInfo(PathProfile & Me._Profilname & "\" & Me._Profilname & ".wmf")

        If tF.Exists Then
            pic = Nothing
            Try
                Dim img As Image = Image.FromFile(tF.FullName)
                pic = TryCast(img, Imaging.Metafile)
                If pic Is Nothing Then img.Dispose()
            Catch ex
            End Try

            If pic IsNot Nothing AndAlso pic.Width > 0 AndAlso pic.Height > 0 Then
                ' Same aspect-ratio fit as in Draw. A 200x100 picture gives ratios 0.48 and 0.96,
                ' so it is drawn 96x48 with its top at (100-48)/2 = 26.
                tR = New Rectangle(2, 2, 96, 96)    'Bild Zeichnen
                Ratio.X = tR.Width / pic.Width
                Ratio.Y = tR.Height / pic.Height
                If Ratio.X >= Ratio.Y Then
                    tR.Width = pic.Width * Ratio.Y
                    tR.Location = New Point((100 - tR.Width) / 2, tR.Top)
                Else
                    tR.Height = pic.Height * Ratio.X
                    tR.Location = New Point(tR.Left, (100 - tR.Height) / 2)
                End If

                g.DrawImage(pic, tR, New Rectangle(0, 0, pic.Width, pic.Height), GraphicsUnit.Pixel)
            End If

            If pic IsNot Nothing Then pic.Dispose()

            tSF = g.MeasureString(String.Format("{0}  {1}x", _Profilname, Anzahl), _F) 'Profilname Zeichnen
            g.FillRectangle(Brushes.LightGray, New RectangleF(0, 0, tSF.Width, tSF.Height))
            g.DrawRectangle(Pens.Gray, New Rectangle(0, 0, tSF.Width, tSF.Height))
            g.DrawString(String.Format("{0}  {1}x", _Profilname, Anzahl), _F, Brushes.Black, 0, 0)

            tSF = g.MeasureString(String.Format("{0}mm", _Rohlaenge), _F)       'Rohlaenge Zeichnen
            ' The label is placed so its bottom-right corner sits at (99,99), inside the tile.
            g.FillRectangle(Brushes.LightGray, New RectangleF(99 - tSF.Width, 99 - tSF.Height, tSF.Width, tSF.Height))
            g.DrawRectangle(Pens.Gray, New Rectangle(99 - tSF.Width, 99 - tSF.Height, tSF.Width, tSF.Height))
            g.DrawString(String.Format("{0}mm", _Rohlaenge), _F, Brushes.Black, 99 - tSF.Width, 99 - tSF.Height)
        End If

    End Sub

End Class
