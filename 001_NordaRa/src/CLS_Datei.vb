' Holds one set of production data (lots, their optimisation data, bars, parts and a steel
' preview) and moves it between a fixed-width TX text file with an optional label file, an XML
' file, a Jet database reached through OLE DB, WinForms tree views and a loading-list bitmap.
' ReadTxFile builds exactly one lot with one Optidaten by calling the readTx record readers, which
' consume tokens through CheckIdentifier and ParseZeile and advance a line pointer they share with
' the caller. ReadXMLFile instead creates one lot per matching XML child node. Most other methods
' pass the work on to the lots, and the tree selection, renumbering, optimisation and history
' methods look only at the first lot. WriteProgMdb and the delete methods report failure as a
' returned text and return Nothing on success.
Imports System.IO
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
''' <summary>
''' Klasse zur Interpretation von in TXT oder mehrer XML-Datei
''' vorliegenden Fertigungsdaten
''' </summary>
<Serializable()> _
Public Class CLS_Datei
    Implements ICloneable


#Region "Classinternals"
    ''' <summary>
    ''' Set to the file name without extension by ReadTxFile, by the Name attribute in ReadXMLFile,
    ''' and to the full file name passed to WriteXMLFile, which is then written out as the Name
    ''' attribute.
    ''' </summary>
    Private _Name As String
    ''' <summary>
    ''' Set to the current time when a TX or XML file is read, and copied by both clone methods.
    ''' </summary>
    Private _date As Date
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so Length checks and For Each loops in the
    ''' other methods work before anything has been read; ReadTxFile resizes it to exactly one lot,
    ''' and ReadXMLFile to one lot per node.
    ''' </summary>
    Private _OptiZuschnittdaten() As CLS_OptiZuschnittdaten = New CLS_OptiZuschnittdaten() {}
    ''' <summary>
    ''' Replaced by a new empty preview at the start of every TX read; Clone and CloneGefiltert call
    ''' its Clone, so it must not be Nothing when they run.
    ''' </summary>
    Private _Stahlpreview As CLS_StahlPreview = New CLS_StahlPreview
    ''' <summary>
    ''' Only stored, exposed through its property and carried over by Clone.
    ''' </summary>
    Private _StessTestDaten As Boolean

#End Region

#Region "Funktionen um Altdaten im TX-Format zu lesen"
    ''' <summary>
    ''' Parses a TX file into one lot, then reads the label file of the same base name if one
    ''' exists. Errors raised inside the Try block come back as a text naming the line index and
    ''' content where parsing stopped. On success the function ends without a Return, so it returns
    ''' Nothing, and callers must test for Nothing to detect success.
    ''' </summary>
    Function ReadTxFile(ByVal Filename As String) As String
        Dim TempText As String = Nothing
        Dim ErrorString As String
        Dim Zeilen As New List(Of String)
        Dim TempEtiketten() As String = {}
        ' Stays -1 until the text has been split, so the error handler can tell that no line is
        ' available yet.
        Dim ZeilenPointer As Integer = -1
        ' Collects every part number from KT records and every nonzero remnant number from KR
        ' records, both to reject duplicates and to find free numbers for bars that have no
        ' remnant number.
        Dim gefundeneTeileNummern As New List(Of Integer)
        Try
            Dim info As New System.IO.FileInfo(Filename)
            ' A missing file goes through the same catch path and becomes an error text rather
            ' than an exception.
            If info.Exists = False Then Throw Texte.AsException("Datei konnte nicht geöffnet werden")

            ' Name and date are set before parsing, so they keep these values even when the read
            ' later fails.
            Me._date = System.DateTime.Now
            Me._Name = System.IO.Path.GetFileNameWithoutExtension(Filename)

            Me._Stahlpreview = New CLS_StahlPreview

            ' Forces the structure to one lot with one Optidaten and an empty bar list; every TX
            ' record below is written into this single Optidaten.
            ReDim Preserve Me._OptiZuschnittdaten(0)
            Me._OptiZuschnittdaten(0) = New CLS_OptiZuschnittdaten
            ReDim Preserve Me._OptiZuschnittdaten(0).Optidaten(0)
            Me._OptiZuschnittdaten(0).Optidaten(0) = New CLS_Optidaten
            Me._OptiZuschnittdaten(0).Optidaten(0).Maschine = "BRALANOR"
            Me._OptiZuschnittdaten(0).Optidaten(0).Name = Me._Name
            ReDim Preserve Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(-1)

            gefundeneTeileNummern.Clear()

            ' The codepage comes from the settings and is passed to Encoding.GetEncoding, so an
            ' unknown codepage raises an exception here, which the catch turns into an error text.
            Dim sr As StreamReader = New StreamReader(info.FullName, System.Text.Encoding.GetEncoding(Settings.XmlDataServerCodepageTX))
            TempText = sr.ReadToEnd
            ' NUL characters are stripped before the emptiness test, so a file holding only NULs
            ' counts as empty and raises error 113.
            TempText = TempText.Replace(Chr(0), "")
            sr.Close()
            If String.IsNullOrEmpty(TempText) = True Then
                Throw Texte.AsException("[113]Der Textdatensatz {0} enthällt keine gültigen Daten oder nur Hex0-Zeichen", info.FullName)
            End If
            Zeilen = New List(Of String)
            ZeilenPointer = 0
            ' Index in the bar array of the bar chosen by the last KS record; KT and KR records
            ' are attached to that bar, so they rely on a KS record coming before them.
            Dim akt_Stabnr As Integer = -1
            ' CR characters are removed before splitting on LF, so CRLF and LF files give the same
            ' lines. A trailing newline leaves one empty last entry, which the blank-line branch
            ' skips.
            Zeilen.AddRange(TempText.Replace(vbCr, "").Split(vbLf))

            ' Each reader consumes one complete record, including C continuation lines, and leaves
            ' ZeilenPointer on the line after it. Blank lines are skipped one at a time. Any other
            ' line start aborts the read with "Unbekanntes Token".
            Do While ZeilenPointer < Zeilen.Count
                If Zeilen(ZeilenPointer).Trim = "" Then
                    ZeilenPointer += 1
                ElseIf CheckIdentifier(Zeilen(ZeilenPointer), "KB") = True Then
                    ' KB records fill the loading table: every KB adds one new bar, identified by
                    ' its StabNr.
                    Dim akt_Stab As CLS_Stabdaten = readTxKB(Zeilen, ZeilenPointer)
                    For Each Stab As CLS_Stabdaten In Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten
                        If Stab.StabNr = akt_Stab.StabNr Then
                            ' The reader has already moved past the record, so the pointer is
                            ' moved back one line to make the error text show the record's last
                            ' line.
                            ZeilenPointer -= 1
                            Throw Texte.AsException("Stab Nr.{0} ist doppelt definiert", akt_Stab.StabNr)
                        End If
                    Next
                    Me._OptiZuschnittdaten(0).Optidaten(0).addStab(akt_Stab)

                ElseIf CheckIdentifier(Zeilen(ZeilenPointer), "KS") = True Then
                    ' A KS record adds no bar. It only selects an existing bar by StabNr so that
                    ' the following KT and KR records know where to go, and an unknown StabNr is
                    ' an error.
                    Dim akt_Stab As CLS_Stabdaten = readTxKS(Zeilen, ZeilenPointer)
                    akt_Stabnr = -1
                    For i As Integer = 0 To Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten.Length - 1
                        If Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(i).StabNr = akt_Stab.StabNr Then akt_Stabnr = i : Exit For
                    Next
                    If akt_Stabnr = -1 Then
                        ZeilenPointer -= 1
                        Throw Texte.AsException("Stab Nr.{0} ist in Beladetabelle nicht angegeben,aber in Stabdaten definiert. Zeile: {1}:{2}", akt_Stab.StabNr, ZeilenPointer + 1, Zeilen(ZeilenPointer))
                    End If


                ElseIf CheckIdentifier(Zeilen(ZeilenPointer), "KT") = True Then
                    ' The part is added to the bar before its number is checked, so a rejected
                    ' part is already in the bar, but the read aborts anyway.
                    Dim akt_Teil As CLS_Teiledaten = readTxKT(Zeilen, ZeilenPointer)
                    If Not akt_Teil.Werkzeugdaten Is Nothing AndAlso akt_Teil.Werkzeugdaten.Length > 0 Then
                        ' Gives the first tool record the part number, because the N token may
                        ' appear after the tool data in the record.
                        akt_Teil.Werkzeugdaten(0).TeileNr = akt_Teil.TeileNr
                    End If
                    ' The part takes the StabNr of the bar chosen by KS, whatever StabNr its own
                    ' record might have held.
                    akt_Teil.StabNr = Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(akt_Stabnr).StabNr
                    Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(akt_Stabnr).AddTeil(akt_Teil)
                    If akt_Teil.TeileNr = 0 Then
                        ZeilenPointer -= 1
                        Throw Texte.AsException("Teile Nr.0 ist nicht erlaubt")
                    End If
                    ' Part numbers must be unique across the whole file, not only within one bar.
                    If Not gefundeneTeileNummern.Contains(akt_Teil.TeileNr) Then
                        gefundeneTeileNummern.Add(akt_Teil.TeileNr)
                    Else
                        ZeilenPointer -= 1
                        Throw Texte.AsException("Teil Nr.{0} ist doppelt definiert", akt_Teil.TeileNr)
                    End If
                ElseIf CheckIdentifier(Zeilen(ZeilenPointer), "KR") = True Then
                    ' A KR record describes the remnant of the current bar. Its length, number and
                    ' type are copied onto the bar, and no part is added.
                    Dim akt_Teil As CLS_Teiledaten = readTxKR(Zeilen, ZeilenPointer)
                    Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(akt_Stabnr).Restelaenge = akt_Teil.Laenge
                    Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(akt_Stabnr).ResteTeileNr = akt_Teil.TeileNr
                    ' Val turns the type text into a number, so "1" gives 1 and a non-numeric type
                    ' gives 0.
                    Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(akt_Stabnr).Restekennung = Val(akt_Teil.TeileTyp)
                    ' Remnant number 0 is allowed and skips the duplicate check. The bar keeps
                    ' ResteTeileNr 0, and the loop after parsing replaces it with a free number.
                    If akt_Teil.TeileNr = 0 Then
                    Else
                        If Not gefundeneTeileNummern.Contains(akt_Teil.TeileNr) Then
                            gefundeneTeileNummern.Add(akt_Teil.TeileNr)
                        Else
                            ZeilenPointer -= 1
                            Throw Texte.AsException("Teil Nr.{0} ist doppelt definiert", akt_Teil.TeileNr)
                        End If
                    End If

                Else
                    Throw Texte.AsException("Unbekanntes Token. Zeile:{0}:{1}", ZeilenPointer, Zeilen(ZeilenPointer))
                End If

            Loop
            'kein Restekeyword in Etikettenkopf ->Nummern neu vergeben
            Dim FreieNr As Integer = 1
            ' Free numbers are counted up from 1, and each one handed out is added to the used
            ' set. Example: with used numbers {1, 2, 4} and two bars without a remnant number, the
            ' first bar gets 3 and the second gets 5.
            For i As Integer = 0 To Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten.Length - 1
                With Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(i)
                    If .ResteTeileNr = 0 Then
                        Do Until gefundeneTeileNummern.Contains(FreieNr) = False And FreieNr <> Integer.MaxValue
                            FreieNr += 1
                        Loop
                        .ResteTeileNr = FreieNr
                        gefundeneTeileNummern.Add(FreieNr)
                    End If
                End With

            Next


            ' Builds "<directory>\<base name>.<extension>" for the label file. Dots are removed
            ' from the configured extension, so a setting of ".xyz" or "xyz" gives the same path,
            ' and the separating dot is added here.
            Dim key As String() = {info.DirectoryName, "\", System.IO.Path.GetFileNameWithoutExtension(Filename), ".", Settings.DataServerExtensionET.Replace(".", "")}


            info = New FileInfo(Join(key, ""))
            If info.Exists = True Then

                ' The label file has its own codepage setting, separate from the TX file.
                sr = New StreamReader(info.FullName, System.Text.Encoding.GetEncoding(Settings.XmlDataServerCodepageET))
                TempText = sr.ReadToEnd
                TempText = TempText.Replace(Chr(0), "")
                sr.Close()
                If String.IsNullOrEmpty(TempText) = True Then
                    Throw Texte.AsException("[114]Der Etikettendatensatz {0} enthällt keine gültigen Daten oder nur Hex0-Zeichen", info.FullName)

                End If

                ' Holds the label texts, with the label number used as the index. readTxED grows
                ' the array as higher numbers appear.
                ReDim TempEtiketten(-1)
                Zeilen.Clear()
                Zeilen.AddRange(TempText.Replace(vbCr, "").Split(vbLf))
                ZeilenPointer = 0
                ' The label file may contain only ED records and blank lines. The error handler
                ' reports lines from this file, because Zeilen now holds the label lines.
                Do While ZeilenPointer < Zeilen.Count
                    If Zeilen(ZeilenPointer).Trim = "" Then
                        ZeilenPointer += 1
                    ElseIf CheckIdentifier(Zeilen(ZeilenPointer), "ED") = True Then
                        readTxED(Zeilen, ZeilenPointer, TempEtiketten)
                    Else
                        Throw Texte.AsException("Unbekanntes Token Etikettendatei. Zeile:{0}:{1}", ZeilenPointer, Zeilen(ZeilenPointer))
                    End If
                Loop
                ' Finds a dollar sign followed by three digits and one non-digit character; the
                ' captured group holds the four characters after the dollar sign.
                Dim ETRegex As Regex = New Regex("\$(\d{3}\D)", RegexOptions.Compiled Or RegexOptions.IgnoreCase)
                Dim ETMatch As Match
                For i As Integer = 0 To TempEtiketten.Length - 1
                    If Not String.IsNullOrEmpty(TempEtiketten(i)) Then
                        Dim ETMatches As MatchCollection = ETRegex.Matches(TempEtiketten(i))
                        ' Matches are replaced from last to first. Each replacement shortens the
                        ' text from five characters to one, so working backwards keeps the stored
                        ' indexes of the earlier matches valid.
                        For MatchIndex As Integer = ETMatches.Count - 1 To 0 Step -1
                            ETMatch = ETMatches(MatchIndex)
                            TempEtiketten(i) = TempEtiketten(i).Remove(ETMatch.Index, ETMatch.Length)
                            ' Val reads the leading three digits and stops at the non-digit, so
                            ' "$065;" becomes Chr(65), "A". The non-digit character is consumed
                            ' together with the digits.
                            TempEtiketten(i) = TempEtiketten(i).Insert(ETMatch.Index, Chr(Val(ETMatch.Groups(1).Value)))
                        Next
                    End If
                Next
                ' The empty-data check and the sort below run only inside this branch, so they
                ' happen only when a label file exists.
                If Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten.Length = 0 Then Throw Texte.AsException("[115]Der Datensatz {0} enthällt keine Daten", Me._OptiZuschnittdaten(0).Optidaten(0).Name)

                For iii As Integer = 0 To Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten.Length - 1
                    Dim akt_Stab As CLS_Stabdaten = Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(iii)
                    For iiii As Integer = 0 To akt_Stab.Teiledaten.Length - 1
                        Dim akt_Teil As CLS_Teiledaten = akt_Stab.Teiledaten(iiii)
                        If Not akt_Teil.Etikettendaten Is Nothing AndAlso akt_Teil.Etikettendaten.Length > 0 Then
                            ' A part gets label text only when its label number lies inside the
                            ' array; numbers outside it leave Druckdaten unchanged without an
                            ' error.
                            If akt_Teil.Etikettendaten(0).EtikettNr >= 0 And akt_Teil.Etikettendaten(0).EtikettNr <= TempEtiketten.Length - 1 Then
                                akt_Teil.Etikettendaten(0).Druckdaten = TempEtiketten(akt_Teil.Etikettendaten(0).EtikettNr)
                            End If
                        End If
                    Next


                Next

                If Not Me._OptiZuschnittdaten Is Nothing AndAlso Me._OptiZuschnittdaten.Length > 0 AndAlso Not Me._OptiZuschnittdaten(0).Optidaten Is Nothing AndAlso Me._OptiZuschnittdaten(0).Optidaten.Length > 0 AndAlso Not Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten Is Nothing AndAlso Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten.Length > 0 Then
                    ' Sorting uses CLS_Stabdaten's own comparison. It runs after the labels are
                    ' assigned, because labels are attached through the part objects, not through
                    ' array positions.
                    Array.Sort(Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten)
                End If

            End If
            ' This check runs whether or not a label file was found and covers every part in every
            ' lot.
            If Settings.XmlDataServerTXCheckBarcode Then
                'Doppeltevorhandene Barcodes finden

                Dim vorhandeneBarcodes As New List(Of String)
                Dim gefundeneDoppelteBarcodes As New List(Of String)
                Dim doppelteTeilenummern As New List(Of Integer)
                For Each OptiZuschnitt As CLS_OptiZuschnittdaten In Me._OptiZuschnittdaten
                    For Each Optidaten As CLS_Optidaten In OptiZuschnitt.Optidaten
                        For Each Stabdaten As CLS_Stabdaten In Optidaten.Stabdaten
                            For Each Teiledaten As CLS_Teiledaten In Stabdaten.Teiledaten
                                ' The first occurrence of a barcode goes into vorhandeneBarcodes.
                                ' Later occurrences add a barcode and part-number pair, and the
                                ' two lists are filled in step, so index i of one list belongs to
                                ' index i of the other.
                                If vorhandeneBarcodes.Contains(Teiledaten.Barcode) Then
                                    If gefundeneDoppelteBarcodes.Contains(Teiledaten.Barcode) = False Or doppelteTeilenummern.Contains(Teiledaten.TeileNr) = False Then
                                        gefundeneDoppelteBarcodes.Add(Teiledaten.Barcode)
                                        doppelteTeilenummern.Add(Teiledaten.TeileNr)
                                    End If
                                Else
                                    vorhandeneBarcodes.Add(Teiledaten.Barcode)
                                End If
                            Next
                        Next
                    Next
                Next
                If gefundeneDoppelteBarcodes.Count > 0 Then
                    ErrorString = ""
                    For i As Integer = 0 To gefundeneDoppelteBarcodes.Count - 1
                        If i > 0 Then
                            ErrorString &= vbNewLine
                        End If
                        ' Builds one line per duplicate, for example: Teil: 12 Barcode: "ABC".
                        ErrorString &= Texte.AsString("Teil: {0} Barcode: ""{1}""", doppelteTeilenummern(i), gefundeneDoppelteBarcodes(i))
                    Next
                    ' A barcode conflict belongs to no single line, so the error text points at
                    ' the first line.
                    ZeilenPointer = 0
                    Throw Texte.AsException("Fehler: Folgende Teile haben den gleichen Barcode{1}{0}", ErrorString, vbNewLine)
                End If


            End If
        Catch ex As Exception
            ' Keeps the pointer inside the line list. With no lines at all, Count-1 is -1, the
            ' pointer ends at -1, and the message without line content is used.
            If ZeilenPointer < 0 Then ZeilenPointer = 0
            If ZeilenPointer > Zeilen.Count - 1 Then ZeilenPointer = Zeilen.Count - 1
            If ZeilenPointer >= 0 Then
                ' The reported line number is the 0-based index, whereas the readers' own messages
                ' add 1.
                Return Texte.AsString("Fehler beim lesen des TX-Datensatzes Zeile:{2} ""{1}"" {3}Message:{3}{0}", ex.Message, Zeilen(ZeilenPointer), ZeilenPointer, vbNewLine)
            Else
                Return Texte.AsString("Fehler beim lesen des TX-Datensatzes {1}Message:{1}{0}", ex.Message, vbNewLine)
            End If
        End Try

    End Function
    ''' <summary>
    ''' Reads one ED line into TempEtiketten. ByRef on the array lets ReDim Preserve hand the grown
    ''' array back to the caller. Label text can only be given after an N token on the same line has
    ''' set the label number.
    ''' </summary>
    Private Sub readTxED(ByRef Zeilen As List(Of String), ByRef Pointer As Integer, ByRef TempEtiketten As String())
        Dim AktZeile As String = Zeilen(Pointer)
        Dim EtikettenNr As Integer = -1
        Do While AktZeile.Trim.Length > 0
            If CheckIdentifier(AktZeile, "ED") = True Then
                ParseZeile(AktZeile, "ED", 0, Zeilen, Pointer)
            ElseIf CheckIdentifier(AktZeile, "N") = True Then
                ' N carries four characters; for example "N0012" selects index 12 and grows the
                ' array to 13 entries. The new entries are Nothing until text is appended.
                EtikettenNr = Val(ParseZeile(AktZeile, "N", 4, Zeilen, Pointer))
                If EtikettenNr > TempEtiketten.Length - 1 Then
                    ReDim Preserve TempEtiketten(EtikettenNr)
                End If
            ElseIf CheckIdentifier(AktZeile, "T") = True Then
                If EtikettenNr = -1 Then Throw Texte.AsException("Etikettendefinition ohne EtikettNr  Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer + 1, Zeilen(Pointer), vbCrLf, AktZeile)
                ParseZeile(AktZeile, "T", 0, Zeilen, Pointer)
                ' T takes the whole rest of the line as text, and &= appends to earlier text for
                ' the same number, so several ED lines can build one label. Appending to Nothing
                ' gives just the new text.
                TempEtiketten(EtikettenNr) &= AktZeile
                ' Clearing the line ends the loop, so nothing after the T text is read as a token.
                AktZeile = ""
            Else
                Throw Texte.AsException("Unbekanntes Token  Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer + 1, Zeilen(Pointer), vbCrLf, AktZeile)
            End If
        Loop

        ' ED records have no C continuation, so exactly one line is consumed.
        Pointer += 1
    End Sub

    ''' <summary>
    ''' Reads one KB record into a new bar. Tokens follow each other without separators, and each
    ''' has a fixed width: TB 8, TF from the settings, N 3, A 2, E 1, B 20, L 5. A and E are read
    ''' only to skip their characters. Two-letter tokens are tested before the one-letter ones that
    ''' share their first letter.
    ''' </summary>
    Private Function readTxKB(ByRef Zeilen As List(Of String), ByRef Pointer As Integer) As CLS_Stabdaten
        Dim TempStabdaten As New CLS_Stabdaten
        Dim AktZeile As String = Zeilen(Pointer)
        If CheckIdentifier(AktZeile, "KB") = True Then
            ParseZeile(AktZeile, "KB", 0, Zeilen, Pointer)
        Else
            Throw Texte.AsException("Fehler in KB-Auswertung")
        End If
        Do While AktZeile.Trim.Length > 0
            If CheckIdentifier(AktZeile, "RA") = True Then
                ParseZeile(AktZeile, "RA", 0, Zeilen, Pointer)
            ElseIf CheckIdentifier(AktZeile, "TB") = True Then
                ' TB and B both set ProfilName, so when a record has both, the one read later
                ' wins.
                TempStabdaten.ProfilName = ParseZeile(AktZeile, "TB", 8, Zeilen, Pointer)
            ElseIf CheckIdentifier(AktZeile, "TF") = True Then
                TempStabdaten.Profilfarbe = ParseZeile(AktZeile, "TF", Settings.XmlDataServerTXOpt_KB_TF, Zeilen, Pointer)
            ElseIf CheckIdentifier(AktZeile, "N") = True Then
                TempStabdaten.StabNr = Val(ParseZeile(AktZeile, "N", 3, Zeilen, Pointer))
            ElseIf CheckIdentifier(AktZeile, "A") = True Then
                ParseZeile(AktZeile, "A", 2, Zeilen, Pointer)
            ElseIf CheckIdentifier(AktZeile, "E") = True Then
                ParseZeile(AktZeile, "E", 1, Zeilen, Pointer)
            ElseIf CheckIdentifier(AktZeile, "B") = True Then
                TempStabdaten.ProfilName = ParseZeile(AktZeile, "B", 20, Zeilen, Pointer)
            ElseIf CheckIdentifier(AktZeile, "L") = True Then
                ' The length is stored divided by ten, so "L06500" gives a Rohlaenge of 650.
                TempStabdaten.Rohlaenge = Val(ParseZeile(AktZeile, "L", 5, Zeilen, Pointer)) / 10
            ElseIf CheckIdentifier(AktZeile, "C") = True Then
                ' C must be the last token on its line. The record continues on the next line,
                ' which must start again with KB, and that prefix is stripped before parsing goes
                ' on.
                ParseZeile(AktZeile, "C", 0, Zeilen, Pointer)
                If AktZeile.Trim.Length > 0 Then
                    Throw Texte.AsException("Weitere Token nach Fortsetzung ""C""! Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer + 1, Zeilen(Pointer), vbCrLf, AktZeile)
                End If
                Pointer += 1
                If Pointer > Zeilen.Count - 1 Then
                    Throw Texte.AsException("Nach Fortsetzung ""C"" keine weiteren Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer, Zeilen(Pointer - 1), vbCrLf, AktZeile)
                End If
                AktZeile = Zeilen(Pointer)
                If CheckIdentifier(AktZeile, "KB") = True Then
                    ParseZeile(AktZeile, "KB", 0, Zeilen, Pointer)
                Else
                    Throw Texte.AsException("Fehler in KB-Auswertung")
                End If
            Else
                Throw Texte.AsException("Unbekanntes Token  Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer + 1, Zeilen(Pointer), vbCrLf, AktZeile)
            End If
        Loop
        ' Moves past the last line of the record, including any continuation lines.
        Pointer += 1
        Return TempStabdaten
    End Function
    ''' <summary>
    ''' Reads a KS record. Only StabNr and Rohlaenge are taken, and the caller uses only StabNr to
    ''' find the bar. B consumes two characters that are not stored.
    ''' </summary>
    Private Function readTxKS(ByRef Zeilen As List(Of String), ByRef Pointer As Integer) As CLS_Stabdaten
        Dim TempStabdaten As New CLS_Stabdaten
        Dim AktZeile As String = Zeilen(Pointer)
        If CheckIdentifier(AktZeile, "KS") = True Then
            ParseZeile(AktZeile, "KS", 0, Zeilen, Pointer)
        Else
            Throw Texte.AsException("Fehler in KS-Auswertung")
        End If
        Do While AktZeile.Trim.Length > 0
            If CheckIdentifier(AktZeile, "N") = True Then
                TempStabdaten.StabNr = Val(ParseZeile(AktZeile, "N", 3, Zeilen, Pointer))
            ElseIf CheckIdentifier(AktZeile, "L") = True Then
                TempStabdaten.Rohlaenge = Val(ParseZeile(AktZeile, "L", 5, Zeilen, Pointer)) / 10
            ElseIf CheckIdentifier(AktZeile, "B") = True Then
                ParseZeile(AktZeile, "B", 2, Zeilen, Pointer)

            ElseIf CheckIdentifier(AktZeile, "C") = True Then
                ParseZeile(AktZeile, "C", 0, Zeilen, Pointer)
                If AktZeile.Trim.Length > 0 Then
                    Throw Texte.AsException("Weitere Token nach Fortsetzung ""C""! Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer + 1, Zeilen(Pointer), vbCrLf, AktZeile)
                End If
                Pointer += 1
                If Pointer > Zeilen.Count - 1 Then
                    Throw Texte.AsException("Nach Fortsetzung ""C"" keine weiteren Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer, Zeilen(Pointer - 1), vbCrLf, AktZeile)
                End If
                AktZeile = Zeilen(Pointer)
                If CheckIdentifier(AktZeile, "KS") = True Then
                    ParseZeile(AktZeile, "KS", 0, Zeilen, Pointer)
                Else
                    Throw Texte.AsException("Fehler in KS-Auswertung")
                End If
            Else
                Throw Texte.AsException("Unbekanntes Token  Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer + 1, Zeilen(Pointer), vbCrLf, AktZeile)
            End If

        Loop
        ' Leaves the pointer on the line after the record, as the main loop expects.
        Pointer += 1
        Return TempStabdaten
    End Function
    ''' <summary>
    ''' Reads one KT record into a new part. The order of the tests matters: FW, GG, WB, DE and BI
    ''' come before F, G and the other single letters, because CheckIdentifier compares prefixes and
    ''' "F" would also match "FW".
    ''' </summary>
    Private Function readTxKT(ByRef Zeilen As List(Of String), ByRef Pointer As Integer) As CLS_Teiledaten
        Dim TempTeiledaten As New CLS_Teiledaten
        Dim AktZeile As String = Zeilen(Pointer)
        If CheckIdentifier(AktZeile, "KT") = True Then
            ParseZeile(AktZeile, "KT", 0, Zeilen, Pointer)
        Else
            Throw Texte.AsException("Fehler in KT-Auswertung")
        End If
        Do While AktZeile.Trim.Length > 0
            If CheckIdentifier(AktZeile, "FW") = True Then
                ' FW holds wagon and compartment as three digits each; "003012" gives WagenNr 3
                ' and FachNr 12. Any other length after trimming is an error.
                Dim Fachwagen As String = ParseZeile(AktZeile, "FW", 6, Zeilen, Pointer)
                If Fachwagen.Length = 6 Then
                    TempTeiledaten.WagenNr = CInt(Fachwagen.Substring(0, 3))
                    TempTeiledaten.FachNr = CInt(Fachwagen.Substring(3, 3))
                Else
                    Throw Texte.AsException("Fehler Fachwagendefinietion Zeile {0}:{1}", Pointer + 1, Zeilen(Pointer))
                End If
            ElseIf CheckIdentifier(AktZeile, "GG") = True Then
                ' GG holds two signed angles of five characters each, in hundredths. "+4500-4500"
                ' gives AnGehrung 45 and AbGehrung -45, and the setting below may flip the second
                ' angle to 45.
                Dim Winkel As String = ParseZeile(AktZeile, "GG", 10, Zeilen, Pointer)
                If Winkel.StartsWith("+") Or Winkel.StartsWith("-") Then
                    TempTeiledaten.AnGehrung = Val(Winkel.Substring(0, 5)) / 100
                    Winkel = Winkel.Substring(5)
                Else
                    Throw Texte.AsException("Fehler Winkeldefinition Zeile {0}:{1}", Pointer + 1, Zeilen(Pointer))
                End If
                If Winkel.StartsWith("+") Or Winkel.StartsWith("-") Then
                    TempTeiledaten.AbGehrung = Val(Winkel.Substring(0, 5)) / 100
                    With Settings
                        If .XmlDataServerAbschnittmalMinusEins = True Then
                            TempTeiledaten.AbGehrung *= -1
                        End If
                    End With

                Else
                    Throw Texte.AsException("Fehler Winkeldefinition Zeile {0}:{1}", Pointer + 1, Zeilen(Pointer))
                End If


                ' This runs after any sign flip, so an angle of 0 at either end becomes 90 when
                ' the setting is on.
                If Settings.XmlDataServerTX0gleich90 = True And TempTeiledaten.AnGehrung = 0 Then
                    TempTeiledaten.AnGehrung = 90
                End If

                If Settings.XmlDataServerTX0gleich90 = True And TempTeiledaten.AbGehrung = 0 Then
                    TempTeiledaten.AbGehrung = 90
                End If


            ElseIf CheckIdentifier(AktZeile, "WB") = True Then
                ' WB does not use ParseZeile. It reads up to the next ";" and splits on commas.
                ' "WB,3,1250,40;" gives BNr 3, XPos 125 and YPos 4, and ZPos is set only when a
                ' fifth value is present. The three leading fields (WB, number and X) are
                ' required.
                Dim Position As Integer = AktZeile.IndexOf(";")
                If Position > -1 Then
                    Dim akt_Bearbeitung As New CLS_ProfilBearb
                    Dim AktWB As String = AktZeile.Substring(0, Position)
                    AktZeile = AktZeile.Remove(0, Position + 1)
                    Dim Worte() As String = AktWB.Split(","c)
                    If Worte.Length >= 3 AndAlso Worte(0).ToUpper = "WB" Then
                        akt_Bearbeitung.BNr = CInt(Worte(1).Trim)
                        akt_Bearbeitung.XPos = Val(Worte(2)) / 10

                    Else
                        Throw Texte.AsException("Fehler WB-Definition Zeile {0}:{1}", Pointer + 1, Zeilen(Pointer))
                    End If
                    If Worte.Length >= 4 Then
                        akt_Bearbeitung.YPos = Val(Worte(3)) / 10
                    End If
                    If Worte.Length >= 5 Then
                        akt_Bearbeitung.ZPos = Val(Worte(4)) / 10
                    End If
                    TempTeiledaten.AddBearbeitung(akt_Bearbeitung)
                Else
                    Throw Texte.AsException("Fehler WB-Definition Zeile {0}:{1}", Pointer + 1, Zeilen(Pointer))
                End If

            ElseIf CheckIdentifier(AktZeile, "DE") = True Then
                ' DE takes 11 characters, and the label number is the four characters at offset 2;
                ' "xx0007xxxxx" gives EtikettNr 7. The label is created here if N has not created
                ' it yet.
                Dim DruckText As String = ParseZeile(AktZeile, "DE", 11, Zeilen, Pointer)
                If TempTeiledaten.Etikettendaten Is Nothing OrElse TempTeiledaten.Etikettendaten.Length = 0 Then
                    ReDim Preserve TempTeiledaten.Etikettendaten(0)
                    TempTeiledaten.Etikettendaten(0) = New CLS_Etikettendaten
                    TempTeiledaten.Etikettendaten(0).TeileNr = TempTeiledaten.TeileNr
                End If
                TempTeiledaten.Etikettendaten(0).EtikettNr = Val(DruckText.Substring(2, 4))
            ElseIf CheckIdentifier(AktZeile, "BI") = True Then
                Dim Position As Integer = AktZeile.IndexOf(";")
                If Position > -1 Then
                    ' The barcode is everything between the "BI" prefix and the next ";", so
                    ' "BIABC123;" gives "ABC123".
                    TempTeiledaten.Barcode = AktZeile.Substring(2, Position - 2)
                    AktZeile = AktZeile.Remove(0, Position + 1)

                Else
                    Throw Texte.AsException("Fehler BI-Definition Zeile {0}:{1}", Pointer + 1, Zeilen(Pointer))
                End If

            ElseIf CheckIdentifier(AktZeile, "F") = True Then
                ' F also sets FachNr, so when a record has both FW and F, the later token wins.
                TempTeiledaten.FachNr = CInt(Val(ParseZeile(AktZeile, "F", 3, Zeilen, Pointer)))
            ElseIf CheckIdentifier(AktZeile, "N") = True Then
                ' Creates the label here if none exists yet, so that it carries the part number.
                ' If DE came first, the label already exists and keeps the TeileNr copied when it
                ' was created.
                TempTeiledaten.TeileNr = Val(ParseZeile(AktZeile, "N", 4, Zeilen, Pointer))
                If TempTeiledaten.Etikettendaten Is Nothing OrElse TempTeiledaten.Etikettendaten.Length = 0 Then
                    ReDim Preserve TempTeiledaten.Etikettendaten(0)
                    TempTeiledaten.Etikettendaten(0) = New CLS_Etikettendaten
                    TempTeiledaten.Etikettendaten(0).TeileNr = TempTeiledaten.TeileNr
                End If
            ElseIf CheckIdentifier(AktZeile, "K") = True Then
                TempTeiledaten.Kommission = ParseZeile(AktZeile, "K", Settings.XmlDataServerTXOpt_KT_K, Zeilen, Pointer)
            ElseIf CheckIdentifier(AktZeile, "P") = True Then
                TempTeiledaten.Position = ParseZeile(AktZeile, "P", 5, Zeilen, Pointer)
            ElseIf CheckIdentifier(AktZeile, "T") = True Then
                TempTeiledaten.Bezeichnung = ParseZeile(AktZeile, "T", 2, Zeilen, Pointer)
            ElseIf CheckIdentifier(AktZeile, "L") = True Then
                ' The five-character text is divided by ten through implicit conversion, so
                ' "06500" gives 650.
                TempTeiledaten.Laenge = Val(ParseZeile(AktZeile, "L", 5, Zeilen, Pointer) / 10)
            ElseIf CheckIdentifier(AktZeile, "S") = True Then
                ' S holds nine characters: a one-digit selection, a length of five characters in
                ' tenths, and the name. "112345ABC" gives Stahlanwahl 1, Stahllaenge 1234.5 and
                ' StahlName "ABC".
                Dim Stahlkennung As String = ParseZeile(AktZeile, "S", 9, Zeilen, Pointer)
                TempTeiledaten.Stahlanwahl = CShort(Stahlkennung.Substring(0, 1))
                TempTeiledaten.Stahllaenge = Val(Stahlkennung.Substring(1, 5)) / 10
                TempTeiledaten.StahlName = Stahlkennung.Substring(6)
            ElseIf CheckIdentifier(AktZeile, "G") = True Then
                ' G holds two flags: "1" gives a 45 degree cut at that end, and anything else
                ' gives 90. "10" gives AnGehrung 45 and AbGehrung 90.
                Dim gehrungen As String = ParseZeile(AktZeile, "G", 2, Zeilen, Pointer)
                If gehrungen.Substring(0, 1) = "1" Then TempTeiledaten.AnGehrung = 45 Else TempTeiledaten.AnGehrung = 90
                If gehrungen.Substring(1, 1) = "1" Then TempTeiledaten.AbGehrung = 45 Else TempTeiledaten.AbGehrung = 90
            ElseIf CheckIdentifier(AktZeile, "C") = True Then
                ParseZeile(AktZeile, "C", 0, Zeilen, Pointer)
                If AktZeile.Trim.Length > 0 Then
                    Throw Texte.AsException("Weitere Token nach Fortsetzung ""C""! Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer + 1, Zeilen(Pointer), vbCrLf, AktZeile)
                End If
                Pointer += 1
                If Pointer > Zeilen.Count - 1 Then
                    Throw Texte.AsException("Nach Fortsetzung ""C"" keine weiteren Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer, Zeilen(Pointer - 1), vbCrLf, AktZeile)
                End If
                AktZeile = Zeilen(Pointer)
                If CheckIdentifier(AktZeile, "KT") = True Then
                    ParseZeile(AktZeile, "KT", 0, Zeilen, Pointer)
                Else
                    Throw Texte.AsException("Fehler in KT-Auswertung")
                End If
            Else
                Throw Texte.AsException("Unbekanntes Token  Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer + 1, Zeilen(Pointer), vbCrLf, AktZeile)
            End If

        Loop
        Pointer += 1
        Return TempTeiledaten
    End Function
    ''' <summary>
    ''' Reads a KR remnant record. It returns a part object only as a carrier for number, length and
    ''' type, which the caller copies onto the current bar.
    ''' </summary>
    Private Function readTxKR(ByRef Zeilen As List(Of String), ByRef Pointer As Integer) As CLS_Teiledaten
        Dim TempTeiledaten As New CLS_Teiledaten
        Dim AktZeile As String = Zeilen(Pointer)
        If CheckIdentifier(AktZeile, "KR") = True Then
            ParseZeile(AktZeile, "KR", 0, Zeilen, Pointer)
        Else
            Throw Texte.AsException("Fehler in KR-Auswertung")
        End If
        Do While AktZeile.Trim.Length > 0
            If CheckIdentifier(AktZeile, "DE") = True Then
                Dim DruckText As String = ParseZeile(AktZeile, "DE", 11, Zeilen, Pointer)
                ' ReDim without Preserve replaces any earlier label, and the number at offset 2 of
                ' the DE value goes into the label's TeileNr, not its EtikettNr.
                ReDim TempTeiledaten.Etikettendaten(0)
                TempTeiledaten.Etikettendaten(0) = New CLS_Etikettendaten
                TempTeiledaten.Etikettendaten(0).TeileNr = Val(DruckText.Substring(2, 4))
            ElseIf CheckIdentifier(AktZeile, "N") = True Then
                TempTeiledaten.TeileNr = Val(ParseZeile(AktZeile, "N", 4, Zeilen, Pointer))
            ElseIf CheckIdentifier(AktZeile, "L") = True Then
                TempTeiledaten.Laenge = Val(ParseZeile(AktZeile, "L", 5, Zeilen, Pointer) / 10)
            ElseIf CheckIdentifier(AktZeile, "A") = True Then
                ' A takes one character as the remnant type, which the caller turns into a number.
                TempTeiledaten.TeileTyp = ParseZeile(AktZeile, "A", 1, Zeilen, Pointer)
            ElseIf CheckIdentifier(AktZeile, "C") = True Then
                ParseZeile(AktZeile, "C", 0, Zeilen, Pointer)
                If AktZeile.Trim.Length > 0 Then
                    Throw Texte.AsException("Weitere Token nach Fortsetzung ""C""! Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer + 1, Zeilen(Pointer), vbCrLf, AktZeile)
                End If
                Pointer += 1
                If Pointer > Zeilen.Count - 1 Then
                    Throw Texte.AsException("Nach Fortsetzung ""C"" keine weiteren Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer, Zeilen(Pointer - 1), vbCrLf, AktZeile)
                End If
                AktZeile = Zeilen(Pointer)
                If CheckIdentifier(AktZeile, "KR") = True Then
                    ParseZeile(AktZeile, "KR", 0, Zeilen, Pointer)
                Else
                    Throw Texte.AsException("Fehler in KR-Auswertung")
                End If
            Else
                Throw Texte.AsException("Unbekanntes Token  Zeile {0}:{1}{2}Fehler bei Position: {3}", Pointer + 1, Zeilen(Pointer), vbCrLf, AktZeile)
            End If
        Loop
        Pointer += 1
        Return TempTeiledaten
    End Function
    ''' <summary>
    ''' Case-insensitive prefix test; a line shorter than the identifier never matches.
    ''' </summary>
    Private Function CheckIdentifier(ByVal zeile As String, ByVal Identifier As String) As Boolean
        If zeile.Length < Identifier.Length Then Return False
        If zeile.Substring(0, Len(Identifier)).ToUpper = Identifier.ToUpper Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Strips the identifier from the ByRef line, then cuts off up to Len characters and returns
    ''' them trimmed, so the caller's line shrinks with each token. Example: "N012L06500" with "N"
    ''' and 3 returns "012" and leaves "L06500". Len 0 only strips the identifier. Zeilen and
    ''' Pointer are used only for error texts.
    ''' </summary>
    Private Function ParseZeile(ByRef zeile As String, ByVal Identifier As String, ByVal Len As Integer, ByVal Zeilen As List(Of String), ByVal Pointer As Integer) As String
        If zeile.Length >= Identifier.Length AndAlso CheckIdentifier(zeile, Identifier) = True Then
            zeile = zeile.Remove(0, Identifier.Length)
            Dim ParaLen As Integer = Len
            If zeile.Length < ParaLen Then
                ParaLen = zeile.Length
            End If
            ' A shorter value is accepted, but a token with no characters left at all fails when
            ' it needs a value.
            If ParaLen = 0 And Len > 0 Then
                Throw Texte.AsException("Kein Wert für {2} gefunden Zeile {0}:{1}", Pointer + 1, Zeilen(Pointer), Identifier)
            End If
            Dim ParaWert As String = zeile.Substring(0, ParaLen)
            zeile = zeile.Remove(0, ParaLen)
            Return ParaWert.Trim
        Else
            ' The readers test the identifier before calling, so this branch is reached only when
            ' a caller passes an identifier that the line does not start with.
            Throw Texte.AsException("Unbekannter Fehler beim Parsen. Zeile {0}:{1}", Pointer + 1, Zeilen(Pointer))
        End If

    End Function
#End Region


#Region "Properties"

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Property OptiZuschnittdaten() As CLS_OptiZuschnittdaten()
        Get
            Return _OptiZuschnittdaten
        End Get
        Set(ByVal Value As CLS_OptiZuschnittdaten())
            _OptiZuschnittdaten = Value
        End Set
    End Property


    Public Property [date]() As Date
        Get
            Return _date
        End Get
        Set(ByVal Value As Date)
            _date = Value
        End Set
    End Property
    Public Property Stahlpreview() As CLS_StahlPreview
        Get
            Return _Stahlpreview
        End Get
        Set(ByVal Value As CLS_StahlPreview)
            _Stahlpreview = Value
        End Set
    End Property
    Public Property StessTestDaten As Boolean
        Get
            Return _StessTestDaten
        End Get
        Set(value As Boolean)
            _StessTestDaten = value
        End Set
    End Property


#End Region

#Region "Functions"
    ''' <summary>
    ''' Deep copy: every lot and the steel preview are copied through their own Clone methods, not
    ''' shared.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim tmpDatei As New CLS_Datei
        tmpDatei.Name = Me._Name
        tmpDatei.date = Me._date
        ' ReDim on the new empty array sizes it to the source length; an empty source gives upper
        ' bound -1, an empty array.
        ReDim Preserve tmpDatei.OptiZuschnittdaten(Me._OptiZuschnittdaten.Length - 1)
        For i As Integer = 0 To Me._OptiZuschnittdaten.Length - 1
            tmpDatei.OptiZuschnittdaten(i) = DirectCast(Me._OptiZuschnittdaten(i).Clone, CLS_OptiZuschnittdaten)
        Next
        tmpDatei.Stahlpreview = DirectCast(Me._Stahlpreview.Clone, CLS_StahlPreview)
        tmpDatei.StessTestDaten = Me._StessTestDaten
        Return tmpDatei
    End Function

    ''' <summary>
    ''' Copies only the lots whose Gefiltert flag is set, each through its own CloneGefiltert.
    ''' StessTestDaten stays at its default False in the copy.
    ''' </summary>
    Public Function CloneGefiltert() As CLS_Datei
        Dim tmpDatei As New CLS_Datei
        tmpDatei.Name = Me._Name
        tmpDatei.date = Me._date
        ReDim Preserve tmpDatei.OptiZuschnittdaten(-1)
        For i As Integer = 0 To Me._OptiZuschnittdaten.Length - 1
            If Me._OptiZuschnittdaten(i).Gefiltert = True Then
                ' Grows the array by one slot for each accepted lot, so the copy has no empty
                ' entries.
                ReDim Preserve tmpDatei.OptiZuschnittdaten(tmpDatei.OptiZuschnittdaten.Length)
                tmpDatei.OptiZuschnittdaten(tmpDatei.OptiZuschnittdaten.Length - 1) = Me._OptiZuschnittdaten(i).CloneGefiltert
            End If
        Next
        tmpDatei.Stahlpreview = DirectCast(Me._Stahlpreview.Clone, CLS_StahlPreview)
        Return tmpDatei
    End Function

    ''' <summary>
    ''' Fills the data from an XML file whose root is "Datei" or "File". A missing file returns
    ''' without any change or error. Unknown attributes or child nodes on the root raise numbered
    ''' exceptions, which are not caught here.
    ''' </summary>
    Public Sub ReadXMLFile(ByVal Filename As String)
        Dim Info As New FileInfo(Filename)

        If Info.Exists = True Then
            ' Existing lots are dropped only once the file is known to exist.
            ReDim Preserve Me._OptiZuschnittdaten(-1)

            Dim actNode As Xml.XmlNode, tmpNode As Xml.XmlNode
            Dim tmpXML As New Xml.XmlDocument
            tmpXML.Load(Info.FullName)
            actNode = tmpXML.FirstChild
            ' Skips a leading XML declaration node, so that the root element is tested instead.
            If actNode.Name <> "Datei" AndAlso actNode.Name <> "File" AndAlso actNode.Name = "xml" Then
                actNode = actNode.NextSibling
            End If
            If actNode.Name = "Datei" OrElse actNode.Name = "File" Then
                If Not actNode.Attributes Is Nothing Then
                    Dim tmpAttribute As Xml.XmlAttribute
                    Dim Name As String
                    For Each tmpAttribute In actNode.Attributes
                        Name = tmpAttribute.Name
                        Select Case Name
                            Case "Name"
                                Me._Name = tmpAttribute.Value

                            Case Else
                                Throw Texte.AsException("[29]Unbekanntes Attribut '{0}' auf XML-Ebene 'Datei'", tmpAttribute.Name)

                        End Select

                    Next
                End If
                If Not actNode.ChildNodes Is Nothing Then
                    For Each tmpNode In actNode.ChildNodes
                        Select Case tmpNode.Name
                            Case "OptiZuschnittdaten", "OptiCuttingData"
                                ' Every OptiZuschnittdaten or OptiCuttingData child adds one lot,
                                ' which reads its own subtree.
                                ReDim Preserve Me._OptiZuschnittdaten(Me._OptiZuschnittdaten.Length)
                                Me._OptiZuschnittdaten(Me._OptiZuschnittdaten.Length - 1) = New CLS_OptiZuschnittdaten
                                Me._OptiZuschnittdaten(Me._OptiZuschnittdaten.Length - 1).ReadXMLNode(tmpNode)
                                ' When the setting is on, the first Optidaten of the first lot is
                                ' renamed after the file's base name. This runs again for every
                                ' lot node but always targets index 0.
                                If Settings.XmlDataServerLosnameAusDateiname = True Then
                                    If Not Me._OptiZuschnittdaten Is Nothing _
                                    AndAlso Me._OptiZuschnittdaten.Length > 0 _
                                    AndAlso Not Me._OptiZuschnittdaten(0) Is Nothing _
                                    AndAlso Not Me._OptiZuschnittdaten(0).Optidaten Is Nothing _
                                    AndAlso Me._OptiZuschnittdaten(0).Optidaten.Length > 0 _
                                    AndAlso Not Me._OptiZuschnittdaten(0).Optidaten(0) Is Nothing Then
                                        Me._OptiZuschnittdaten(0).Optidaten(0).Name = System.IO.Path.GetFileNameWithoutExtension(Info.Name)
                                    End If
                                End If
                            Case Else
                                Throw Texte.AsException("[30]Unbekannter Node '{0}' auf XML-Ebene 'Datei'", tmpNode.Name)

                        End Select
                    Next
                End If


                ' The date is set to the time of loading; no date is read from the file.
                Me.date = Date.Now

                If Not Me._OptiZuschnittdaten Is Nothing _
                                    AndAlso Me._OptiZuschnittdaten.Length > 0 _
                                    AndAlso Not Me._OptiZuschnittdaten(0).Optidaten Is Nothing _
                                    AndAlso Me._OptiZuschnittdaten(0).Optidaten.Length > 0 _
                                   AndAlso Not Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten Is Nothing _
                                    AndAlso Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten.Length > 0 Then
                    ' Only the bars of the first Optidaten of the first lot are sorted.
                    Array.Sort(Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten)
                End If

            Else
                Throw Texte.AsException("[31]Datei '{0}' hat als RootNode nicht den Namen 'Datei' oder 'File'", Filename)
            End If

        End If


    End Sub
    ''' <summary>
    ''' Marks tool breaks. For each W_Bruch child, the first ProfilBearb anywhere whose
    ''' ID_Reihenfolge equals the ID attribute gets Werkzeugbruch set, searching the first tool
    ''' record of every part, so each part must have at least one tool record.
    ''' </summary>
    Public Sub ReadDebug(ByVal XML As Xml.XmlNode)
        Dim tmpNode As Xml.XmlNode
        For Each tmpNode In XML.ChildNodes
            Select Case tmpNode.Name
                Case "W_Bruch"
                    Dim ID As Integer = CInt(MOD_XMLVal.XMLVal(tmpNode.Attributes("ID")))
                    For Each OptiZuschnitt As CLS_OptiZuschnittdaten In Me._OptiZuschnittdaten
                        For Each Optidaten As CLS_Optidaten In OptiZuschnitt.Optidaten
                            For Each Stabdaten As CLS_Stabdaten In Optidaten.Stabdaten
                                For Each Teiledaten As CLS_Teiledaten In Stabdaten.Teiledaten
                                    For Each Profilbearb As CLS_ProfilBearb In Teiledaten.Werkzeugdaten(0).ProfilBearb
                                        If Profilbearb.ID_Reihenfolge = ID Then
                                            Profilbearb.Werkzeugbruch = True
                                            ' The label sits just before the outer Next, so the
                                            ' jump leaves all inner loops and carries on with the
                                            ' next XML child; only the first match is marked.
                                            GoTo FoundProfilbearb
                                        End If
                                    Next
                                Next
                            Next
                        Next
                    Next

            End Select
FoundProfilbearb:
        Next
    End Sub
    ''' <summary>
    ''' Writes the data as an indented UTF-16 XML file. Errors are shown in a message box rather
    ''' than thrown or returned, so callers cannot tell whether the write succeeded.
    ''' </summary>
    Public Sub WriteXMLFile(ByVal Path As String, ByVal Filename As String)
        Dim Writer As Xml.XmlWriter = Nothing
        Try
            ' Adds a trailing backslash so that simple concatenation gives a valid path.
            If Path.EndsWith("\") = False Then
                Path &= "\"
            End If
            Dim XMLSettings As New Xml.XmlWriterSettings
            XMLSettings.Indent = True
            XMLSettings.IndentChars = ("    ")
            XMLSettings.Encoding = System.Text.Encoding.Unicode
            XMLSettings.NewLineChars = vbNewLine
            Writer = Xml.XmlWriter.Create(Path & Filename, XMLSettings)
            ' The name is changed to the file name, extension included, before writing, so the
            ' written Name attribute and the in-memory name both become the file name.
            Me._Name = Filename
            Me.WriteToXML(Writer)
        Catch ex As Exception
            MsgBox(Texte.AsString("Fehler beim erzeugen der Exportdatei: {0}", ex.Message.ToString))
        Finally
            ' Flush and Close run even after an error, so a partly written file is still closed.
            If Writer Is Nothing = False Then
                Writer.Flush()
                Writer.Close()

            End If
        End Try


    End Sub

    ''' <summary>
    ''' Writes the "Datei" element with its Name attribute and lets each lot write its own element
    ''' inside it. The writer must be positioned where an element is allowed.
    ''' </summary>
    Public Sub WriteToXML(ByVal Writer As Xml.XmlWriter)
        Writer.WriteStartElement("Datei")
        Writer.WriteAttributeString("Name", Me._Name)
        For i As Integer = 0 To Me._OptiZuschnittdaten.Length - 1
            Me.OptiZuschnittdaten(i).WriteXMLFile(Writer)
        Next
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Builds a loading-list tree from all lots. The node is built even when Tv is Nothing, but it
    ''' is only attached when a tree view is given.
    ''' </summary>
    Public Sub toBeladeListe(ByVal Tv As Windows.Forms.TreeView)
        If Not Tv Is Nothing Then Tv.Nodes.Clear()
        Dim node As New Windows.Forms.TreeNode("Datei")
        node.ImageIndex = 3
        node.SelectedImageIndex = 3
        For Each Optizuschnitt As CLS_OptiZuschnittdaten In Me._OptiZuschnittdaten
            Optizuschnitt.toBeladeListe(node)
        Next
        If Not Tv Is Nothing Then Tv.Nodes.Add(node)
    End Sub
    ''' <summary>
    ''' Detail levels passed down to the ToTreeview methods of the lots and the steel preview.
    ''' </summary>
    Enum E_TreeviewShowLevel
        ShowOnlyPVC = 0
        ShowBerechnungen = 1
        ShowStahl = 2
        ShowDebug = 3
        ShowWerkzeug = 8
    End Enum
    ''' <summary>
    ''' Ordered write depths; WriteProgMdb compares them with "&lt;", so a level below Los writes
    ''' nothing, and Full at 999 lies above every other level.
    ''' </summary>
    Enum E_WriteLevel
        Undefinied = 0
        Los = 1
        Staebe = 2
        Teile = 3
        Bearbeitungen = 4
        Etiketten = 5
        Full = 999
    End Enum
    ''' <summary>
    ''' Options passed unchanged to each lot's WriteProgMdb.
    ''' </summary>
    <Serializable()> _
     Structure S_WriteProgMdbFlags
        Dim Level As E_WriteLevel
        Dim SetzeFreigabe As Boolean
        Dim DeleteProdLos As Boolean
        Dim DisableLogEntry As Boolean
        Dim ShowOverrideLos As Boolean

        ''' <summary>
        ''' DisableLogEntry is not a constructor argument and keeps its default False unless set
        ''' afterwards.
        ''' </summary>
        Sub New(ByVal _Level As E_WriteLevel, _
                ByVal _SetzeFreigabe As Boolean, _
                ByVal _DeleteProdLos As Boolean, ByVal _ShowOverrideLos As Boolean)
            Me.Level = _Level
            Me.SetzeFreigabe = _SetzeFreigabe
            Me.DeleteProdLos = _DeleteProdLos
            Me.ShowOverrideLos = _ShowOverrideLos
        End Sub
    End Structure
    ''' <summary>
    ''' Shows only the first lot as a checkbox tree. SuspendLayout and ResumeLayout enclose clearing
    ''' and refilling, so the control redraws once.
    ''' </summary>
    Public Sub ToSelectTreeview(ByRef TV As System.Windows.Forms.TreeView)
        If Not TV Is Nothing Then
            TV.SuspendLayout()
            TV.Nodes.Clear()
            TV.ShowRootLines = False
            TV.CheckBoxes = True
            If Not Me._OptiZuschnittdaten Is Nothing _
                                    AndAlso Me._OptiZuschnittdaten.Length > 0 _
                                    AndAlso Not Me._OptiZuschnittdaten(0) Is Nothing Then
                Me._OptiZuschnittdaten(0).ToSelectTreeview(TV)
            End If
            TV.ResumeLayout()
        End If
    End Sub
    Enum E_FilterUpdateDirection
        ToTreeview
        ToData
    End Enum
    ''' <summary>
    ''' Copies check states between the tree and the first lot, in the direction given. The caller's
    ''' flag reads True for the whole update and False afterwards, even when TV is Nothing.
    ''' </summary>
    Public Sub UpdateSelectTreeview(ByRef TV As System.Windows.Forms.TreeView, ByVal Direction As E_FilterUpdateDirection, ByRef LockTreeviewBit As Boolean)
        LockTreeviewBit = True
        If Not TV Is Nothing Then
            ' LockWindowUpdate on the tree's handle stops it redrawing during the update, and
            ' passing 0 releases the lock.
            LockWindowUpdate(TV.Handle)
            If Not Me._OptiZuschnittdaten Is Nothing _
                                    AndAlso Me._OptiZuschnittdaten.Length > 0 _
                                    AndAlso Not Me._OptiZuschnittdaten(0) Is Nothing Then
                Me._OptiZuschnittdaten(0).UpdateSelectTreeview(TV, Direction)
            End If
            LockWindowUpdate(0)
        End If
        LockTreeviewBit = False


    End Sub


    ''' <summary>
    ''' Writes all lots through one open connection and stops at the first lot that returns an error
    ''' text; Nothing means every lot was written. Exceptions become an error text naming this type.
    ''' </summary>
    Public Function WriteProgMdb(ByRef conn As OleDb.OleDbConnection, ByVal Flags As S_WriteProgMdbFlags) As String
        Dim retValue As String = Nothing

        Try
            ' Returns Nothing, meaning success, without touching the database when the level is
            ' below Los.
            If Flags.Level < E_WriteLevel.Los Then Return retValue
            If Not Me._OptiZuschnittdaten Is Nothing AndAlso Me._OptiZuschnittdaten.Length > 0 Then
                For Each _Opti As CLS_OptiZuschnittdaten In Me._OptiZuschnittdaten
                    retValue = _Opti.WriteProgMdb(conn, Flags)
                    If Not retValue Is Nothing Then Return retValue
                Next
            End If

        Catch ex As Exception
            Return Texte.AsString("Fehler beim schreiben von Fertigungsdaten in die Prog.MDB(Ebene:{0}/WriteProgMDB, Msg:{1}", Me.GetType.Name, ex.Message)


        End Try
    End Function
    ''' <summary>
    ''' Looks up every lot that has a part with the given barcode and deletes those lots from
    ''' LosNamen. A Nothing barcode is sent as an empty string. A lot with several matching parts
    ''' appears more than once in LosList, and its later delete commands match no rows. Returns
    ''' Nothing on success, or a text naming the barcode on failure, without the exception message.
    ''' </summary>
    Public Function DeleteBarcodeInSBZTeiledaten(ByVal Path As String, ByVal Barcode As String) As String
        Dim retValue As String = Nothing
        Dim conn2 As OleDb.OleDbConnection = Nothing
        Try
            conn2 = New OleDb.OleDbConnection(String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Path))
            conn2.Open()
            Dim Sql As String
            Dim OleCmd As OleDb.OleDbCommand
            Dim OleReader As OleDb.OleDbDataReader
            Sql = "SELECT LosNamen.LosName, TeileDaten.Barcode"
            Sql &= " FROM (LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName) INNER JOIN TeileDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName)"
            Sql &= " WHERE (((TeileDaten.Barcode)=?));"
            OleCmd = New OleDb.OleDbCommand(Sql, conn2)
            OleCmd.Parameters.AddWithValue("@Barcode", If(Barcode, ""))
            OleReader = OleCmd.ExecuteReader
            ' Lot names are collected first, so the reader is closed before the delete commands
            ' run on the same connection.
            Dim LosList As New List(Of String)
            Do While OleReader.Read
                Dim StrValue As String = Nothing
                FormatedDataReader(OleReader, "LosName", StrValue)
                LosList.Add(StrValue)
            Loop
            OleReader.Close()


            For Each Los In LosList
                Dim cmd2 As OleDb.OleDbCommand
                Dim SQL2 As New CLS_SQLStringBuilder
                ' Each delete command gets a single WHERE parameter on LosName, built by
                ' CLS_SQLStringBuilder; Clear resets the builder after use.
                SQL2.AddWhereParameter("LosName", Los)

                cmd2 = New OleDb.OleDbCommand(SQL2.GetDeleteString("LosNamen"), conn2)
                cmd2.Parameters.AddRange(SQL2.Parameters)
                cmd2.ExecuteNonQuery()
                cmd2.Dispose()
                SQL2.Clear()
                cmd2.Dispose()
            Next


            conn2.ResetState()
            conn2.Close()
        Catch ex As Exception
            If conn2 IsNot Nothing Then conn2.Close()
            Return Texte.AsString("Fehler beim löschen des Barcodes {0}", Barcode)
        End Try
    End Function
    ''' <summary>
    ''' Opens a Jet connection for the given file and calls the connection overload, returning its
    ''' result: Nothing on success or an error text.
    ''' </summary>
    Public Function WriteProgMdb(ByVal Path As String, ByVal Flags As S_WriteProgMdbFlags) As String
        Dim retValue As String = Nothing
        Try
            If Flags.Level < E_WriteLevel.Los Then Return retValue
            Dim conn As New OleDb.OleDbConnection(String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Path))
            conn.Open()
            retValue = WriteProgMdb(conn, Flags)
            conn.ResetState()
            conn.Close()

        Catch ex As Exception
            Return Texte.AsString("Fehler beim schreiben von Fertigungsdaten in die Prog.MDB(Ebene:{0}/WriteProgMDB, Msg:{1}", Me.GetType.Name, ex.Message)


        End Try
        Return retValue
    End Function
    ''' <summary>
    ''' Opens the database file and closes it again; it returns Nothing when that works and an error
    ''' text when it fails.
    ''' </summary>
    Public Function DeletefertigeDatenViaBarcode(ByVal Path As String) As String
        Dim retValue As String = Nothing

        Try
            Dim conn As New OleDb.OleDbConnection(String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Path))
            conn.Open()

            conn.ResetState()
            conn.Close()

        Catch ex As Exception
            Return Texte.AsString("Fehler beim schreiben von Fertigungsdaten in die Prog.MDB(Ebene:{0}/WriteProgMDB, Msg:{1}", Me.GetType.Name, ex.Message)


        End Try
    End Function
    ''' <summary>
    ''' True only when the first lot's first Optidaten holds at least one bar; other lots are not
    ''' checked.
    ''' </summary>
    Public Function DataExist() As Boolean
        If Not OptiZuschnittdaten Is Nothing AndAlso OptiZuschnittdaten.Length > 0 _
        AndAlso Not OptiZuschnittdaten(0).Optidaten Is Nothing AndAlso OptiZuschnittdaten(0).Optidaten.Length > 0 _
        AndAlso Not OptiZuschnittdaten(0).Optidaten(0).Stabdaten Is Nothing AndAlso OptiZuschnittdaten(0).Optidaten(0).Stabdaten.Length > 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the raw length of the first bar of the first Optidaten, or 0 when DataExist finds no
    ''' bars.
    ''' </summary>
    Public Function GetStabLenght() As Double
        If DataExist() = True Then
            Return OptiZuschnittdaten(0).Optidaten(0).Stabdaten(0).Rohlaenge
        End If
        Return 0.0
    End Function
#Region "ToTreeview"
    ''' <summary>
    ''' Builds the detail tree: a name node, then each lot and the steel preview at the given level.
    ''' The root node is returned whether or not a tree view was given.
    ''' </summary>
    Public Function ToTreeview(ByRef TV As System.Windows.Forms.TreeView, ByVal ShowLevel As E_TreeviewShowLevel) As System.Windows.Forms.TreeNode
        If Not TV Is Nothing Then TV.Nodes.Clear()
        Dim node As New System.Windows.Forms.TreeNode("Datei")
        Dim actNode As System.Windows.Forms.TreeNode = MOD_GetNodeName.GetNodeName("Name", Me._Name)
        node.Nodes.Add(actNode)
        For Each optizuschnitt As CLS_OptiZuschnittdaten In Me._OptiZuschnittdaten
            optizuschnitt.ToTreeview(node, ShowLevel)
        Next
        If Not Me._Stahlpreview Is Nothing Then Me._Stahlpreview.ToTreeview(node, ShowLevel)
        If Not TV Is Nothing Then TV.Nodes.Add(node)
        Return node
    End Function
#End Region

#Region "Neuvergabe Stabnummer"
    ''' <summary>
    ''' Renumbers the bars of each Optidaten in the first lot as 1 to n in array order, stamps each
    ''' part with its bar's new number, and then gives each bar a remnant number not used by any
    ''' part.
    ''' </summary>
    Public Sub NeuvergabeStabnummern()
        Dim AlleNummern As New List(Of Integer)
        For i As Integer = 0 To Me._OptiZuschnittdaten(0).Optidaten.Length - 1
            With Me._OptiZuschnittdaten(0).Optidaten(i)
                For ii As Integer = 0 To .Stabdaten.Length - 1
                    With .Stabdaten(ii)
                        .StabNr = ii + 1
                        For iii As Integer = 0 To .Teiledaten.Length - 1
                            With .Teiledaten(iii)
                                AlleNummern.Add(.TeileNr)
                                .StabNr = ii + 1
                            End With
                        Next

                    End With
                Next

                ' Faktor grows with every bar and skips part numbers, so remnant numbers within
                ' one Optidaten are distinct. Example: part numbers {1, 2, 5} and three bars give
                ' 3, 4 and 6. AlleNummern keeps the part numbers of earlier Optidaten, but Faktor
                ' starts again at 0 for each one.
                Dim Faktor As Integer = 0
                For ii As Integer = 0 To .Stabdaten.Length - 1
                    Faktor += 1
                    Do While AlleNummern.Contains(Faktor) = True
                        Faktor += 1
                    Loop
                    .Stabdaten(ii).ResteTeileNr = Faktor

                Next

            End With
        Next
    End Sub
#End Region

#Region "Optimieren"
    ''' <summary>
    ''' Optimises each Optidaten of the first lot. The first Cancel returns at once without
    ''' renumbering; otherwise the bars are renumbered and the last dialog result is returned. With
    ''' no Optidaten the loop never runs and the result is DialogResult.None.
    ''' </summary>
    Public Function Optimieren(ByVal ProfilePath As String, ByVal Saegeblattbreite As Double, ByVal Machine As Mod_Main.E_MachineID, ByVal ShowResteDialog As Boolean) As System.Windows.Forms.DialogResult
        Dim retValue As System.Windows.Forms.DialogResult
        For Each Opti As CLS_Optidaten In Me._OptiZuschnittdaten(0).Optidaten
            retValue = Opti.Optimieren(ProfilePath, Saegeblattbreite, Machine, ShowResteDialog)
            If retValue = Windows.Forms.DialogResult.Cancel Then Return retValue
        Next
        NeuvergabeStabnummern()
        Return retValue
    End Function
#End Region

#Region "StahlVorhandenStatus setzen"
    ''' <summary>
    ''' Passes the status update on to every Optidaten of the first lot.
    ''' </summary>
    Public Sub SetzeVerplantStatus()
        For Each Opti As CLS_Optidaten In Me._OptiZuschnittdaten(0).Optidaten
            Opti.SetzeVerplantStatus()
        Next
    End Sub

#End Region

#Region "HistoryText"
    ''' <summary>
    ''' Summarises only the first bar of the first Optidaten. Example: parts 4, 5 and 6, with steel
    ''' on 5, give "Los: X Stab:1 Teile: 4, 5, 6 davon mit Stahl:5". Without data the text is
    ''' "undefiniert".
    ''' </summary>
    Public Function toHistoryText() As String
        Dim retValue As String = "undefiniert"
        If Me.DataExist Then
            Dim gefundeneTeileNr() As String = {}
            Dim gefundeneStahl() As String = {}
            ' The integer part numbers are stored in string arrays through implicit conversion, so
            ' String.Join can list them.
            For i As Integer = 0 To Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(0).Teiledaten.Length - 1
                If Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(0).Teiledaten(i).StahlVorhandenAmBRALANOR Then
                    ReDim Preserve gefundeneStahl(gefundeneStahl.Length)
                    gefundeneStahl(gefundeneStahl.Length - 1) = Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(0).Teiledaten(i).TeileNr
                End If
                ReDim Preserve gefundeneTeileNr(gefundeneTeileNr.Length)
                gefundeneTeileNr(gefundeneTeileNr.Length - 1) = Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(0).Teiledaten(i).TeileNr
            Next
            retValue = Texte.AsString("Los: {0} Stab:{1} Teile: {2} davon mit Stahl:{3}", _
                                      Me._OptiZuschnittdaten(0).Optidaten(0).Name, _
                                      Me._OptiZuschnittdaten(0).Optidaten(0).Stabdaten(0).StabNr, _
                                      String.Join(", ", gefundeneTeileNr), _
                                      String.Join(", ", gefundeneStahl))


        End If

        Return retValue
    End Function

#End Region
    ''' <summary>
    ''' Passes the update on to every lot.
    ''' </summary>
    Public Sub AddTeileNummerZuBarcode()
        For Each OptiZuschnitt As CLS_OptiZuschnittdaten In Me._OptiZuschnittdaten
            OptiZuschnitt.AddTeileNummerZuBarcode()
        Next

    End Sub
    ''' <summary>
    ''' Draws the loading list of all released, unfinished and not cancelled bars from the database
    ''' into a bitmap sized by the settings, plus a 100x100 profile preview of the first row. Any
    ''' error is swallowed, and both bitmaps are returned as far as they were drawn.
    ''' </summary>
    Public Shared Function PaintBeladelist(ByVal pathProgMDB As String, ByVal PathProfile As String, ByVal Machine As Mod_Main.E_MachineID) As System.Drawing.Bitmap()
        Dim retValue(1) As System.Drawing.Bitmap
        retValue(0) = New System.Drawing.Bitmap(Settings.BeladeBildWidth, Settings.BeladeBildHeight, Imaging.PixelFormat.Format32bppArgb)
        retValue(1) = New System.Drawing.Bitmap(100, 100, Imaging.PixelFormat.Format32bppArgb)
        Dim gr As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(retValue(0))
        Dim gr2 As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(retValue(1))
        gr.Clear(Drawing.Color.White)
        gr2.Clear(Drawing.Color.White)


        Dim OleCmd As OleDb.OleDbCommand
        Dim Sql As String
        Dim OleReader As OleDb.OleDbDataReader
        Dim myOleConnection As OleDb.OleDbConnection
        Dim aktBLItem As CLS_BeladelisteItem
        Dim LastBLItem As CLS_BeladelisteItem
        Dim PreviewBLItem As CLS_BeladelisteItem
        Dim LastZeile As Integer
        Dim ZeilenNummer As Integer
        Dim PreviewStart As Integer
        Dim Headline As String
        Try
            myOleConnection = New OleDb.OleDbConnection(String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", pathProgMDB))
            myOleConnection.Open()

            Sql = "SELECT StabDaten.LosName, StabDaten.StabNr, StabDaten.Bezeichnung, StabDaten.ProfilName, StabDaten.Rohlaenge, (StabDaten.Rohlaenge-stabDaten.ResteLaenge) AS mindestlaenge, StabDaten.ProfilFarbe, StabDaten.Farbe"
            Sql &= " FROM LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName"
            ' A bar qualifies when either its lot or the bar itself is released, and neither lot
            ' nor bar is finished or cancelled; the ORDER BY keeps bars of one lot together in
            ' insertion order.
            Sql &= " WHERE (((LosNamen.Freigabe) Is Not Null) AND ((LosNamen.Fertig) Is Null) AND ((StabDaten.Fertig) Is Null) AND ((LosNamen.Stornierung) Is Null) AND ((StabDaten.Stornierung) Is Null)) OR (((StabDaten.Freigabe) Is Not Null) AND ((LosNamen.Fertig) Is Null) AND ((StabDaten.Fertig) Is Null) AND ((LosNamen.Stornierung) Is Null) AND ((StabDaten.Stornierung) Is Null))"
            Sql &= " ORDER BY LosNamen.ID, StabDaten.ID, StabDaten.StabNr;"

            OleCmd = New OleDb.OleDbCommand(Sql, myOleConnection)
            OleReader = OleCmd.ExecuteReader

            Headline = ""

            CLS_BeladelisteItem.DrawHeader(gr, ZeilenNummer, Machine)

            LastBLItem = New CLS_BeladelisteItem
            PreviewBLItem = New CLS_BeladelisteItem
            PreviewStart = -1
            LastZeile = 0
            Do While OleReader.Read
                aktBLItem = CLS_BeladelisteItem.FromDataReader(OleReader)

                ' The first row fills both the group item and the preview item, so the preview
                ' always shows the first bar in the list.
                If LastBLItem.Profilname = "" Then
                    LastBLItem = DirectCast(aktBLItem.Clone, CLS_BeladelisteItem)
                    PreviewBLItem = DirectCast(aktBLItem.Clone, CLS_BeladelisteItem)
                End If

                ' In VB "And" binds tighter than "Or", so colour only starts a new group on the
                ' BRALANOR machine. Profile, batch name and raw length start a new group on every
                ' machine.
                If aktBLItem.Profilname <> LastBLItem.Profilname Or aktBLItem.Farbe <> LastBLItem.Farbe And Machine = Mod_Main.E_MachineID.BRALANOR Or aktBLItem.Losname <> LastBLItem.Losname Or aktBLItem.Rohlaenge <> LastBLItem.Rohlaenge Then
                    ' Each group is drawn when the next row no longer matches it, with LastZeile
                    ' as its row count. Rows A, A, B draw group A with 2 rows when B arrives, and
                    ' B with 1 row after the loop.
                    LastBLItem.Draw(gr, ZeilenNummer, LastZeile, PathProfile, Machine, Headline)
                    ' PreviewStart is set once, to the row count of the first group drawn, and is
                    ' passed to the preview drawing.
                    If PreviewStart = -1 Then PreviewStart = LastZeile
                    LastZeile = 1
                Else
                    LastZeile += 1
                End If


                LastBLItem = DirectCast(aktBLItem.Clone, CLS_BeladelisteItem)


            Loop
            ' Draws the last group, which has no following row to trigger it.
            If LastZeile > 0 Then
                LastBLItem.Draw(gr, ZeilenNummer, LastZeile, PathProfile, Machine, Headline)
                If PreviewStart = -1 Then PreviewStart = LastZeile
            End If
            ' Draws a horizontal line across the full image width at the y value held in
            ' ZeilenNummer, closing the list.
            gr.DrawLine(Pens.Black, 0, ZeilenNummer, Settings.BeladeBildWidth, ZeilenNummer)

            OleReader.Close()
            OleCmd.Dispose()
            myOleConnection.Close()
            PreviewBLItem.DrawProfilPic(gr2, PathProfile, PreviewStart)
        Catch ex As Exception

        End Try
        ' The Graphics objects are released here, so the returned bitmaps can be used on their
        ' own.
        gr.Dispose()
        gr2.Dispose()
        Return retValue
    End Function

#End Region

End Class
