' Reads a DXF drawing, which is text made of group-code and value line pairs, into a
' GrafikElementeDataSet. ReadDxf loads every line into _dxfStream, rewrites decimal points for the
' current culture and hands the array to _ReadCAD. _ReadCAD scans for "  0" record starts. It
' turns LAYER and LTYPE table records into Layer and Linien rows, and turns LINE, CIRCLE, ARC and
' ELLIPSE entities into Profil rows through _WriteProfil. Nested loops hand their position back to
' the outer scan by assigning i, j and k directly and by jumping to _Ende or _Weiter. Failures
' show a message box instead of being thrown, and rows added before the failure stay in the
' dataset.
Imports FS = System.IO

''' <summary>
''' The only state kept between calls is _dxfStream, which each ReadDxf call replaces. All results
''' go into the dataset passed by the caller.
''' </summary>
Public Class DxfReader

#Region "lokale Variablen"

    ''' <summary>
    ''' Every line of the drawing, held in memory, with each "." already turned into the current
    ''' culture's decimal separator.
    ''' </summary>
    Private _dxfStream As String()


    Private _Start As Integer
    
    Private _CurrentFile As String



#End Region

    Public Sub New()

    End Sub

#Region "Einlesen"

    ''' <summary>
    ''' Fills _Dataset from the drawing at _File and tags every row with _Objekt. When the file does
    ''' not exist, the method returns without a message and adds no rows.
    ''' </summary>
    Public Sub ReadDxf(ByVal _File As String, ByRef _Dataset As GrafikElementeDataSet, ByVal _Objekt As String)
        If FS.File.Exists(_File) = True Then
            Try
                _dxfStream = FS.File.ReadAllLines(_File)
                For i As Integer = 0 To _dxfStream.Count - 1
                    ' This runs on every line, not only numbers, so the later implicit and CSng
                    ' conversions read "12.5" as twelve and a half under the current culture. Under
                    ' a comma culture, names containing a dot are stored with a comma instead.
                    _dxfStream(i) = _dxfStream(i).Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                Next

                ' _ReadCAD catches its own errors, so the Catch below only sees failures from
                ' reading the file or from the decimal-separator pass.
                _ReadCAD(_dxfStream, _Dataset, _Objekt)
            Catch ex As Exception
                MessageBox.Show("Fehler beim lesen 1")
            End Try


        End If
    End Sub

    ''' <summary>
    ''' Expects lines in DXF order, a group-code line followed by its value line. i only goes to
    ''' Count - 2, so reading i + 1 always stays inside the array. Inner loops hand their position
    ''' back by assigning i, j or k, so each Next resumes where the inner scan stopped and records
    ''' are not read twice. Codes are matched by line text alone, with the leading spaces of the
    ''' right-aligned three-character DXF group codes.
    ''' </summary>
    Private Sub _ReadCAD(ByVal _dxfStream As String(), ByRef _dataset As GrafikElementeDataSet, ByVal _Objekt As String)
        Try
            For i As Integer = 0 To _dxfStream.Count - 2
                ' A "  0" line starts a record, and the line after it names the record type that
                ' selects the branch.
                If _dxfStream(i).ToString = "  0" Then

                    Select Case _dxfStream(i + 1).ToString
                        Case "TABLE"
                            ' These hold the fields of the table record being collected. Each new
                            ' LAYER or LTYPE record resets them, so values never carry over from
                            ' one record to the next.
                            Dim _Farbe As Integer = 0
                            Dim _Layer As String = String.Empty
                            Dim _LayerName As String = String.Empty
                            Dim _Linientyp As String = String.Empty
                            Dim _LinienRaster As String = String.Empty
                            ''''''Layer einlesen
                            For j As Integer = i + 1 To _dxfStream.Count - 2
                                ' Within a table, reaching ENDTAB ends the table scan. Tables
                                ' other than LAYER and LTYPE are walked over line by line until
                                ' this point.
                                If _dxfStream(j).ToString = "  0" And _dxfStream(j + 1).ToString = "ENDTAB" Then Exit For
                                ' The "  2" directly after TABLE carries the table name, which
                                ' decides whether the records are read at all.
                                If _dxfStream(j).ToString = "  2" Then
                                    Select Case _dxfStream(j + 1).ToString
                                        Case "LAYER"
                                            ' k searches for each "  0" / "LAYER" record start.
                                            ' The l loop below then collects that record's codes
                                            ' until the next "  0".
                                            For k As Integer = j + 1 To _dxfStream.Count - 2
                                                If (_dxfStream(k).ToString = "  0") And _dxfStream(k + 1).ToString = "LAYER" Then
                                                    _Layer = String.Empty
                                                    _Farbe = 0
                                                    _LayerName = String.Empty
                                                    For l As Integer = k + 1 To _dxfStream.Count - 2
                                                        Select Case _dxfStream(l).ToString
                                                            Case "  2"
                                                                _Layer = _dxfStream(l + 1).ToString
                                                            Case " 62"
                                                                ' The value is converted implicitly to Integer. A
                                                                ' non-numeric value throws, and the Catch at the end
                                                                ' of this method stops the whole read.
                                                                _Farbe = _dxfStream(l + 1).ToString
                                                            Case "  6"
                                                                _LayerName = _dxfStream(l + 1).ToString
                                                            Case "  0"
                                                                ' A record is written only when the next "  0"
                                                                ' (following record or ENDTAB) is reached, which
                                                                ' collects all of its fields first.
                                                                Dim _Row As GrafikElementeDataSet.LayerRow = _dataset.Layer.NewLayerRow()
                                                                _Row._2 = _Layer
                                                                _Row._62 = _Farbe
                                                                _Row._6 = _LayerName
                                                                _Row._Objekt = _Objekt
                                                                _dataset.Layer.Rows.Add(_Row)
                                                                ' For the last record, i becomes l - 1. After the
                                                                ' jump to _Ende, the outer Next lands on the "  0"
                                                                ' before ENDTAB, which matches no case, and scanning
                                                                ' continues after the table.
                                                                If _dxfStream(l + 1).ToString = "ENDTAB" Then
                                                                    i = l - 1
                                                                    GoTo _Ende
                                                                End If
                                                                ' Setting k to l - 1 makes the k loop's Next land on
                                                                ' the "  0" that starts the following record, so the
                                                                ' If above picks it up straight away.
                                                                k = l - 1
                                                                Exit For
                                                        End Select
                                                        k = l - 1
                                                    Next
                                                End If
                                                ' j follows k, so when the k loop ends, the table
                                                ' scan carries on from there instead of revisiting
                                                ' lines already read.
                                                j = k - 1
                                            Next

                                        Case "LTYPE"
                                            For k As Integer = j + 1 To _dxfStream.Count - 2
                                                ' Same pattern as the LAYER branch: find each "  0"
                                                ' / "LTYPE" record, collect its codes with l, and
                                                ' write the row on the next "  0".
                                                If _dxfStream(k).ToString = "  0" And _dxfStream(k + 1).ToString = "LTYPE" Then
                                                    _Layer = String.Empty
                                                    _Linientyp = String.Empty
                                                    _Farbe = 0
                                                    _LinienRaster = String.Empty
                                                    For l As Integer = k + 1 To _dxfStream.Count - 2
                                                        Select Case _dxfStream(l).ToString
                                                            Case "  2"
                                                                _Layer = _dxfStream(l + 1).ToString
                                                            Case "  3"
                                                                _Linientyp = _dxfStream(l + 1).ToString
                                                            ' This value goes into _Farbe, which the Linien row
                                                            ' below does not take.
                                                            Case " 73"
                                                                _Farbe = _dxfStream(l + 1).ToString
                                                            Case " 40"
                                                                'Nicht vorhanden
                                                            Case " 49"
                                                                ' Each " 49" value is stored as an absolute number
                                                                ' and joined with ";". For example, the values 0.5
                                                                ' and -0.25 become "0,5;0,25" under a comma culture
                                                                ' and "0.5;0.25" under a dot culture, because the
                                                                ' Single is turned back into a string with the
                                                                ' current culture.
                                                                If _LinienRaster = String.Empty Then
                                                                    _LinienRaster = Math.Abs(CSng(_dxfStream(l + 1).ToString))
                                                                Else
                                                                    _LinienRaster = _LinienRaster & ";" & Math.Abs(CSng(_dxfStream(l + 1).ToString))
                                                                End If

                                                            Case "  0"
                                                                Dim _Row As GrafikElementeDataSet.LinienRow = _dataset.Linien.NewLinienRow()
                                                                _Row._2 = _Layer
                                                                _Row._3 = _Linientyp
                                                                _Row._LineRaster = _LinienRaster
                                                                _Row._Objekt = _Objekt
                                                                _dataset.Linien.Rows.Add(_Row)
                                                                ' The last LTYPE record leaves the nested loops the
                                                                ' same way as in the LAYER branch, with i parked on
                                                                ' the "  0" before ENDTAB.
                                                                If _dxfStream(l + 1).ToString = "ENDTAB" Then
                                                                    i = l - 1
                                                                    GoTo _Ende
                                                                End If
                                                                k = l - 1
                                                                Exit For
                                                        End Select
                                                        k = l - 1
                                                    Next

                                                End If
                                                j = k - 1

                                            Next

                                    End Select
                                End If
                                ' Keeps the outer index level with the table scan. When the Exit
                                ' For above fires, this line is skipped, so i stays one line
                                ' before the ENDTAB record start.
                                i = j
                            Next

                        Case "SECTION"

                            For j As Integer = i + 1 To _dxfStream.Count - 2
                                ' Only the ENTITIES section is read here. Other sections are left
                                ' to the outer scan.
                                If _dxfStream(j).ToString = "  2" And _dxfStream(j + 1).ToString = "ENTITIES" Then

                                    ' Nothing in this loop watches for the end of the section. k
                                    ' steps one line at a time up to the last line, with j and
                                    ' then i following it. Any later "  0" followed by one of the
                                    ' four entity types is read as well, and the outer scan ends
                                    ' once this loop ends.
                                    For k As Integer = j + 1 To _dxfStream.Count - 2
                                        ' Assigning Nothing to a numeric variable gives 0, so any
                                        ' code an entity lacks is passed on as 0. _sWinkel starts
                                        ' at 360 instead, so a CIRCLE, which has no " 50", is
                                        ' stored with 360 and 0 as its angles.
                                        Dim _Farbe As Integer = Nothing
                                        Dim _Layer As String = String.Empty
                                        Dim _Typ As String = String.Empty
                                        Dim _x As Single = Nothing
                                        Dim _y As Single = Nothing
                                        Dim _x1 As Single = Nothing
                                        Dim _y1 As Single = Nothing
                                        Dim _x2 As Single = Nothing
                                        Dim _y2 As Single = Nothing
                                        Dim _sWinkel As Single = 360
                                        Dim _rWinkel As Single = Nothing


                                        ' The type is taken from line k + 1. Lines that do not
                                        ' name one of the four cases fall through, and the loop
                                        ' just moves one line further.
                                        Dim _ElementTyp As String = _dxfStream(k + 1).ToString
                                        Select Case _ElementTyp
                                            Case "LINE"
                                                _ElementTyp = "Line"
                                                For n As Integer = k + 1 To _dxfStream.Count - 2
                                                    Select Case _dxfStream(n).ToString
                                                        Case "  8"
                                                            ' The " 8" value goes into _Typ and the " 6" value
                                                            ' into _Layer. _WriteProfil receives them in that
                                                            ' order as its _8 and _6 parameters, so each ends up
                                                            ' in the column of the same code.
                                                            _Typ = _dxfStream(n + 1).ToString
                                                        Case "  6"
                                                            _Layer = _dxfStream(n + 1).ToString
                                                        Case " 62"
                                                            _Farbe = _dxfStream(n + 1).ToString
                                                        Case " 10"
                                                            ' The value is converted implicitly to Single. The
                                                            ' earlier decimal-separator pass is what lets "12.5"
                                                            ' parse as twelve and a half under any culture.
                                                            _x = _dxfStream(n + 1).ToString
                                                        Case " 20"
                                                            _y = _dxfStream(n + 1).ToString
                                                        Case " 11"
                                                            _x1 = _dxfStream(n + 1).ToString
                                                        Case " 21"
                                                            _y1 = _dxfStream(n + 1).ToString
                                                        Case "  0"
                                                            ' Only ENDTAB leaves through _Ende. Any other record
                                                            ' after the entity, for example an ENDSEC, takes the
                                                            ' Else branch, so the last entity is still written.
                                                            If _dxfStream(n + 1).ToString = "ENDTAB" Then
                                                                i = n - 1
                                                                GoTo _Ende
                                                            Else
                                                                _WriteProfil(_ElementTyp, _Farbe, _Layer, _Typ, _x, _x1, _y, _y1, _x2, _y2, 0, _sWinkel, _rWinkel, _dataset, _Objekt)
                                                            End If
                                                            ' k = n - 1, followed by j = k - 1 at _Weiter, makes
                                                            ' the k loop's Next land on the "  0" that ended
                                                            ' this entity. The following entity is therefore
                                                            ' recognised on the next pass.
                                                            k = n - 1
                                                            GoTo _Weiter
                                                    End Select
                                                    k = n - 1
                                                Next
                                            Case "CIRCLE"
                                                _ElementTyp = "Circle"
                                                For ck As Integer = k + 1 To _dxfStream.Count - 2
                                                    Select Case _dxfStream(ck).ToString
                                                        Case "  8"
                                                            _Typ = _dxfStream(ck + 1).ToString
                                                        Case "  6"
                                                            _Layer = _dxfStream(ck + 1).ToString
                                                        Case " 62"
                                                            _Farbe = _dxfStream(ck + 1).ToString
                                                        Case " 10"
                                                            _x = _dxfStream(ck + 1).ToString
                                                        Case " 20"
                                                            _y = _dxfStream(ck + 1).ToString
                                                        Case " 40"
                                                            ' The radius is stored doubled, as a diameter. For
                                                            ' example, " 40" with 12.5 gives 25 in _x2, which
                                                            ' _WriteProfil writes to column _40.
                                                            _x2 = CSng(_dxfStream(ck + 1).ToString) * 2
                                                        Case " 50"
                                                            ' Start and end angles replace the defaults of 360
                                                            ' and 0 only when the entity carries " 50" and "
                                                            ' 51".
                                                            _sWinkel = _dxfStream(ck + 1).ToString
                                                        Case " 51"
                                                            _rWinkel = _dxfStream(ck + 1).ToString
                                                        Case "  0"
                                                            If _dxfStream(ck + 1).ToString = "ENDTAB" Then
                                                                i = ck - 1
                                                                GoTo _Ende
                                                            Else
                                                                _WriteProfil(_ElementTyp, _Farbe, _Layer, _Typ, _x, _x1, _y, _y1, _x2, _y2, 0, _sWinkel, _rWinkel, _dataset, _Objekt)
                                                            End If
                                                            k = ck - 1
                                                            GoTo _Weiter
                                                    End Select
                                                    k = ck - 1
                                                Next

                                            Case "ARC"
                                                _ElementTyp = "Arc"
                                                For ca As Integer = k + 1 To _dxfStream.Count - 2
                                                    Select Case _dxfStream(ca).ToString
                                                        Case "  8"
                                                            _Typ = _dxfStream(ca + 1).ToString
                                                        Case "  6"
                                                            _Layer = _dxfStream(ca + 1).ToString
                                                        Case " 62"
                                                            _Farbe = _dxfStream(ca + 1).ToString
                                                        Case " 10"
                                                            _x = _dxfStream(ca + 1).ToString
                                                        Case " 20"
                                                            _y = _dxfStream(ca + 1).ToString
                                                        Case " 40"
                                                            ' As for CIRCLE, the radius is doubled, so an arc
                                                            ' with radius 3 is passed on as 6.
                                                            _x2 = CSng(_dxfStream(ca + 1).ToString) * 2
                                                        Case " 50"
                                                            _sWinkel = _dxfStream(ca + 1).ToString
                                                        Case " 51"
                                                            _rWinkel = _dxfStream(ca + 1).ToString
                                                        Case "  0"
                                                            If _dxfStream(ca + 1).ToString = "ENDTAB" Then
                                                                i = ca - 1
                                                                GoTo _Ende
                                                            Else
                                                                _WriteProfil(_ElementTyp, _Farbe, _Layer, _Typ, _x, _x1, _y, _y1, _x2, _y2, 0, _sWinkel, _rWinkel, _dataset, _Objekt)
                                                            End If
                                                            k = ca - 1
                                                            GoTo _Weiter
                                                    End Select
                                                    k = ca - 1
                                                Next

                                            Case "ELLIPSE"
                                                _ElementTyp = "Ellipse"
                                                For ce As Integer = k + 1 To _dxfStream.Count - 2
                                                    Select Case _dxfStream(ce).ToString
                                                        Case "  8"
                                                            _Typ = _dxfStream(ce + 1).ToString
                                                        Case "  6"
                                                            _Layer = _dxfStream(ce + 1).ToString
                                                        Case " 62"
                                                            _Farbe = _dxfStream(ce + 1).ToString
                                                        Case " 10"
                                                            _x = _dxfStream(ce + 1).ToString
                                                        Case " 20"
                                                            _y = _dxfStream(ce + 1).ToString
                                                        Case " 11"
                                                            ' The " 11" and " 21" values are passed to
                                                            ' _WriteProfil in the same columns a LINE uses for
                                                            ' its end point.
                                                            _x1 = _dxfStream(ce + 1).ToString
                                                        Case " 21"
                                                            _y1 = _dxfStream(ce + 1).ToString
                                                        ' These codes are matched but nothing is stored, so
                                                        ' for an ELLIPSE _x2 stays 0 and the _40 column is
                                                        ' written as 0.
                                                        Case " 40"
                                                        Case " 41"
                                                        Case " 42"
                                                        Case "  0"
                                                            If _dxfStream(ce + 1).ToString = "ENDTAB" Then
                                                                i = ce - 1
                                                                GoTo _Ende
                                                            Else
                                                                _WriteProfil(_ElementTyp, _Farbe, _Layer, _Typ, _x, _x1, _y, _y1, _x2, _y2, 0, _sWinkel, _rWinkel, _dataset, _Objekt)

                                                            End If
                                                            k = ce - 1
                                                            GoTo _Weiter
                                                    End Select
                                                    k = ce - 1
                                                Next

                                        End Select
' Target for every entity branch once its row has been handled. Moving j along with k keeps the
' section scan from going back over entity lines.
_Weiter:
                                        j = k - 1
                                    Next
                                ElseIf _dxfStream(j).ToString = "  2" Then
                                    Exit For
                                End If
                                ' i = j - 1 means the outer Next resumes at the line this scan
                                ' stopped on.
                                i = j - 1

                            Next

                    End Select
' Jump target for the nested loops. It sits inside the If, so the outer Next runs directly after
' it, with i already set by the branch that jumped.
_Ende:
                End If
            Next
        Catch ex As Exception
            ' Every exception in the scan, including failed number conversions, ends up here. Rows
            ' added before the failure stay in the dataset, and the rest of the file is not read.
            MessageBox.Show("Fehler beim lesen 2")

        End Try
    End Sub

    ''' <summary>
    ''' Writes one entity as a Profil row, with each value in the column named after its group code.
    ''' _41 always receives _y2, which no entity branch assigns, so it is always 0. The caller
    ''' passes a literal 0 for _42.
    ''' </summary>
    Private Sub _WriteProfil(ByVal ElementTyp As String, ByVal _Farbe As Integer, ByVal _6 As String, ByVal _8 As String, ByVal _10 As Single, ByVal _11 As Single, ByVal _20 As Single, ByVal _21 As Single, ByVal _40 As Single, ByVal _41 As Single, ByVal _42 As Single, ByVal _50 As Single, ByVal _51 As Single, ByRef _Dataset As GrafikElementeDataSet, ByVal _Objekt As String)
        ' Only when _Objekt equals "Profil" are entities stored. For any other value they are
        ' parsed and discarded, while Layer and Linien rows are still written for every _Objekt.
        If _Objekt = "Profil" Then
            Dim _Row As GrafikElementeDataSet.ProfilRow = _Dataset.Profil.NewProfilRow
            _Row._Objekt = _Objekt
            _Row.ElementTyp = ElementTyp
            _Row._10 = _10
            _Row._11 = _11
            _Row._20 = _20
            _Row._21 = _21
            _Row._40 = _40
            _Row._41 = _41
            _Row._42 = _42
            _Row._50 = _50
            _Row._51 = _51
            _Row._6 = _6
            _Row._8 = _8
            _Row._62 = _Farbe
            ' Rows join the passed dataset immediately, so entities read before a later failure
            ' remain in the Profil table.
            _Dataset.Profil.Rows.Add(_Row)
        End If

    End Sub

#End Region

End Class
