''' <summary>
''' Lays out ordered pieces on stock bars of one length through repeated single-bar searches. Each
''' round, FindeOptimalenPlan runs the recursive VerteileLaengenOptimal, which uses findeLaenge to
''' pick the next usable length and getVerschn for the trim each piece needs after the previous one,
''' and keeps in m_besterPlan the layout with the least absolute waste. The order collection then
''' books that layout on as many bars as the remaining pieces allow, and one single-bar copy per bar
''' is stored. Rounds stop when no pieces remain or a round books nothing, and the totals and
''' reports are computed from the stored copies.
''' </summary>
Friend Class clsSchneidetisch
    Private conf As clsNetOpti.struct_config
    Private m_zuschnittplaene As New Collection
    Private m_besterPlan As clsZuschnittplan
    Private m_besterZuschnitt As clsZuschnittplan
    Private rohLaenge As Double
    Private abbruch As Boolean
    Private maxrun As Integer
    Public Sub New(ByVal configdata As clsNetOpti.struct_config)
        conf = configdata
    End Sub

    Public Sub Zuschneiden(ByVal auftraege As clsSchneideauftraege, ByVal Lagerlaenge As Double)
        m_zuschnittplaene = New Collection
        m_besterZuschnitt = Nothing
        rohLaenge = Lagerlaenge
        'Loop bis alle Lamellen zugeschnitten sind
        'do until Lagerstäben nicht mehr verwendet werden
        While auftraege.AnzahlUngeschnitteneLamellen() > 0
            ' The uncut count before this round, compared at the end to detect a round that booked
            ' nothing.
            Dim anz As Integer
            anz = auftraege.AnzahlUngeschnitteneLamellen
            Dim besterPlan As clsZuschnittplan
            Dim neuerPlan As clsZuschnittplan
            Dim i As Short
            besterPlan = FindeOptimalenPlan(auftraege, Lagerlaenge)
            ' Booking also sets the plan's bar count, which becomes 0 when some length in it has
            ' fewer uncut pieces than the plan uses per bar.
            auftraege.ZuschnittplanAbbuchen(besterPlan)
            If besterPlan.AnzahlLagerlaengen > 0 Then
                'Die Schnittpläne in eine übersichtliche Collection abspeichern
                neuerPlan = Nothing
                ' Each copy is set to a count of 1, so the collection holds one entry per bar and
                ' the indexer addresses single bars.
                For i = 1 To besterPlan.AnzahlLagerlaengen
                    neuerPlan = besterPlan.copy
                    neuerPlan.SetzeAnzahlLagerlaengen(1)
                    m_zuschnittplaene.Add(neuerPlan)
                Next
                ' Only the last copy of each round is compared, and a strictly smaller waste is
                ' required, so the earlier plan wins ties.
                If m_besterZuschnitt Is Nothing Then
                    m_besterZuschnitt = neuerPlan
                Else
                    If m_besterZuschnitt.VerschnittAbsolut > neuerPlan.VerschnittAbsolut Then
                        m_besterZuschnitt = neuerPlan
                    End If
                End If
            End If
            ' A round without progress means no remaining piece can be placed, and those pieces
            ' stay uncut in the orders.
            If anz = auftraege.AnzahlUngeschnitteneLamellen Then
                'Kein Ballen kann weiter bearbeitet werden
                Exit While
            End If
        End While
    End Sub


#Region "Properties"

    Public ReadOnly Property Gesamtstabanzahl() As Integer
        Get
            Dim i As Int16, ret As Short
            For i = 1 To m_zuschnittplaene.Count
                ret += m_zuschnittplaene(i).AnzahlLagerlaengen
            Next
            Return ret
        End Get
    End Property

    Public ReadOnly Property GesamtverschnittAbsolut() As Double
        Get
            Dim i As Int16, ret As Double
            For i = 1 To m_zuschnittplaene.Count
                ret += m_zuschnittplaene(i).VerschnittAbsolut
            Next
            Return ret
        End Get
    End Property

    Public ReadOnly Property GesamtrestverschnittAbsolut() As Double
        Get
            Dim i As Int16, ret As Double
            For i = 1 To m_zuschnittplaene.Count
                ret += m_zuschnittplaene(i).RestAbsolut
            Next
            Return ret
        End Get
    End Property

    Public ReadOnly Property GesamtverschnittProzent() As Double
        Get
            ' With plans present, the result is waste over total bar length using the first plan's
            ' length; for example, 900 over 3 bars of 6000 gives 5 percent.
            If m_zuschnittplaene.Count = 0 Then Return 0.0
            Return (GesamtverschnittAbsolut / (Gesamtstabanzahl * m_zuschnittplaene(1).Lagerlaenge)) * 100
        End Get
    End Property

    Public ReadOnly Property AnzahlZuschnittplaene() As Short
        Get
            Return m_zuschnittplaene.Count
        End Get
    End Property

    Default Public ReadOnly Property clsZuschnittplan(ByVal index As Short) As clsZuschnittplan
        Get
            Return CType(m_zuschnittplaene(index), clsZuschnittplan)
        End Get
    End Property

    Public ReadOnly Property bestZuschnittplan() As clsZuschnittplan
        Get
            Return m_besterZuschnitt
        End Get
    End Property

#End Region

#Region "Friend - Funktionen"

    Public Sub Dump()
        Dim i As Short
        Debug.Print("======================")
        For i = 1 To m_zuschnittplaene.Count
            m_zuschnittplaene(i).Dump()
        Next
        Debug.Print(": " & Format$(Me.GesamtverschnittProzent, "##0.0") & "%, " & Me.GesamtverschnittAbsolut & _
             ", Stäbe: " & Me.Gesamtstabanzahl)
    End Sub

    Public Function DumpSchnittplaene() As String
        ' Resume Next lets the report continue past the best-plan line when m_besterZuschnitt is
        ' Nothing because no plan was stored.
        On Error Resume Next
        Dim ret As String
        Dim i As Short
        ret = "Schneideplan (" & Now() & "), Lagerlaenge " & rohLaenge & ":" & vbNewLine & vbNewLine
        For i = 1 To m_zuschnittplaene.Count
            ret = ret & m_zuschnittplaene(i).DumpZuschnittplan
        Next
        ret = ret & "=============================" & vbNewLine
        ret = ret & "Bester Plan:"
        ret = ret & m_besterZuschnitt.DumpZuschnittplan
        ret = ret & "=============================" & vbNewLine
        If conf.flagVerschn Then
            ret = ret & "Gesamtverschnitt: " & Format$(Me.GesamtverschnittProzent, "##0.0") & _
                "%, Verschnitt:" & Me.GesamtverschnittAbsolut & _
                " Rest:" & Me.GesamtrestverschnittAbsolut & _
                ", Benötigte Stäbe: " & Me.Gesamtstabanzahl
        Else
            ret = ret & "Gesamtverschnitt: " & Format$(Me.GesamtverschnittProzent, "##0.0") & _
            "%, Absoluter Verschnitt:" & Me.GesamtverschnittAbsolut & _
            ", Benötigte Stäbe: " & Me.Gesamtstabanzahl
        End If
        DumpSchnittplaene = ret
    End Function

#End Region

#Region "private Funktionen"

    '''<summary>
    ''' Findet die Permutation mit der größten Auslastung
    ''' </summary>
    ''' <returns>Der beste Plan für einen Lagerstab</returns>
    Private Function FindeOptimalenPlan(ByVal auftraege As clsSchneideauftraege, ByVal Lagerlaenge As Double) As clsZuschnittplan
        ' The working plan is changed in place during the search, so the best layout is kept as a
        ' copy, and m_besterPlan is cleared so the previous round's result cannot win.
        Dim besterPlan As New clsZuschnittplan
        'Plan auf einem Stab verteilen
        besterPlan.Constructor(Lagerlaenge)
        m_besterPlan = Nothing
        VerteileLaengenOptimal(auftraege, 1, Lagerlaenge, besterPlan, 0)
        Return m_besterPlan
    End Function


    ''' <summary>
    ''' Verteilt auf einem Lagerstab alle möglichen Längen und speichert die
    '''  Plananordnung mit der höchsten Materialnutzung
    ''' </summary>
    ''' <param name="auftraege">Alle möglichen Längen und Anzahlen</param>
    ''' <param name="index">Weise auf die Länge im clsSchneiendeauftrag</param>
    ''' <param name="restlaenge">Wie lang ist der Reststab noch?</param>
    ''' <param name="plan">Welche Teile gehören bisher zu diesem Plan?</param>
    Private Function VerteileLaengenOptimal(ByVal auftraege As clsSchneideauftraege, ByVal index As Int16, ByVal restlaenge As Double, ByVal plan As clsZuschnittplan, ByVal level As Int16)
        Dim anzahl As Int16
        ' Only the top call resets the stop flag and the leaf counter, so the maxOptiRun limit
        ' applies to each single-bar search.
        If level = 0 Then
            abbruch = False
            maxrun = 0
        End If
        If abbruch Then Exit Function
        'Lamellenlänge finden, die in Frage kommt
        findeLaenge(auftraege, index, restlaenge, plan, level)
        ' findeLaenge has moved index by reference to the first acceptable entry, or to Anzahl+1
        ' when none is left.
        If index <= auftraege.Anzahl Then
            'Es gibt eine Lamelle der passenden Größe
            Do
                Dim laenge As Double
                anzahl = 1
                ' The count is the number of whole pieces, including their trim when trim cuts are
                ' enabled, that fit into the remaining length. It is then capped at the uncut pieces.
                Dim stueck As Double = auftraege.Lamellenlaenge(index)
                If conf.flagVerschn Then
                    stueck += getVerschn(auftraege.LamellenBallen(index), plan)
                End If
                anzahl = CType(Math.Floor(restlaenge / stueck), Int16)
                If anzahl > auftraege.AnzahlLamellen(index, True) Then
                    anzahl = auftraege.AnzahlLamellen(index, True)
                End If
                If conf.flagVerschn Then
                    ' The trim comes from the plan before these pieces are added. With 6000 left,
                    ' a length of 1450 and a trim of 5, 4 pieces leave 180; with only 3 uncut,
                    ' 1635 is left.
                    laenge = restlaenge - (anzahl * (auftraege.Lamellenlaenge(index) + getVerschn(auftraege.LamellenBallen(index), plan)))
                Else
                    laenge = restlaenge - (anzahl * auftraege.Lamellenlaenge(index))
                End If
                ' Adds the pieces, explores all continuations with later entries on the remaining
                ' length, then removes the pieces so the plan is unchanged for the next
                ' alternative.
                plan.Hinzufuegen(auftraege.LamellenBallen(index), anzahl)
                VerteileLaengenOptimal(auftraege, index + 1, laenge, plan, level + 1)
                plan.Wegnehmen(auftraege.LamellenBallen(index), anzahl)
                ' At the top level only the first acceptable length is tried, so every layout of
                ' this search starts with it; deeper levels move on to the next acceptable entry.
                If level = 0 Then
                    Exit Do
                End If
                index += 1
                'Es gibt eine Lamelle der passenden Größe
                'und eine weitere Lamelle der passenden Größe
                findeLaenge(auftraege, index, restlaenge, plan, level)
            Loop Until index > auftraege.Anzahl
        Else
            ' No further entry fits, so this is a complete layout; once maxOptiRun is passed,
            ' every later call returns at once.
            maxrun += 1
            If maxrun > conf.maxOptiRun Then
                abbruch = True
            End If
            'Es gibt keine passende Lamelle für den allerletzten Rest
            'Überprüfen, ob plan besser ist als alle bisherigen (alter Plan besser)
            If m_besterPlan Is Nothing Then
                m_besterPlan = plan.copy
            Else
                ' A strictly smaller waste replaces the stored copy, so the first layout found
                ' wins ties.
                If plan.VerschnittAbsolut < m_besterPlan.VerschnittAbsolut Then
                    m_besterPlan = plan.copy
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Scans from index for the first entry with uncut pieces that fits the remaining length and
    ''' passes the rules below, then writes i back to index, which is Anzahl+1 when the loop runs
    ''' out.
    ''' </summary>
    Private Function findeLaenge(ByRef auftraege As clsSchneideauftraege, ByRef index As Short, ByRef Restlaenge As Double, ByRef plan As clsZuschnittplan, ByRef level As Int16)
        Dim i As Int32
        Dim tlen As Double
        For i = index To auftraege.Anzahl
            If auftraege.AnzahlLamellen(i, True) > 0 And auftraege.Lamellenlaenge(i) <= Restlaenge Then
                If conf.maxLenLastTeil > 0 Then
                    ' tlen is the longest length already booked as cut in earlier rounds, not the
                    ' longest in this plan.
                    tlen = auftraege.MaxLaengeGeschnittenerLamellen
                    If tlen > 0 Then
                        'Teiletabelle!
                        If tlen >= conf.maxLenLastTeil Then
                            'Keine Änderung mehr, da ein Teil größer ist, als das Maximum
                            Exit For
                        Else
                            ' Limit 2000, tlen 1500, length 800 and 1400 left give 1300, so the
                            ' entry passes early; entries failing these tests still reach the trim
                            ' check below.
                            If auftraege.Lamellenlaenge(i) + (conf.maxLenLastTeil - tlen) <= Restlaenge Then
                                Exit For
                            End If
                        End If
                    Else
                        ' When nothing is cut yet, an entry longer than the limit passes at once,
                        ' and a shorter one passes early if the limit itself still fits.
                        If auftraege.Lamellenlaenge(i) > conf.maxLenLastTeil Then
                            'Noch keine geschnittene Lamelle,
                            Exit For
                        Else
                            'Das kleinstmögliche Teil, das passt, ist länger als das maximale, dann geht es auch mit allen größeren
                            If conf.maxLenLastTeil <= Restlaenge Then
                                Exit For
                            End If
                        End If
                    End If
                End If
                ' With trim enabled, the piece plus the trim it needs after the plan's last part
                ' must fit; without trim, the first fitting entry is accepted.
                If conf.flagVerschn Then
                    'Prüfen, ob ein Teil mit Verschnitt darauf passt
                    If auftraege.Lamellenlaenge(i) + getVerschn(auftraege.LamellenBallen(i), plan) <= Restlaenge Then
                        Exit For
                    End If
                Else
                    Exit For
                End If
            End If
        Next
        index = i
    End Function

    ''' <summary>
    ''' Ermittelt ob schon Teile vor diesem geschnitten wurden, um den Verschnitt zu minimieren
    ''' </summary>
    Public Function getVerschn(ByVal cb As clsLamellenballen, ByVal plan As clsZuschnittplan) As Integer
        Dim cb2 As clsLamellenballen
        ' With no previous part, the start cut applies; every path also stores the chosen value in
        ' aktVerschnitt for the order report.
        cb2 = plan.getLastTeil()
        If cb2 Is Nothing Then
            cb.aktVerschnitt = cb.anschnitt
            getVerschn = cb.anschnitt
        Else
            If cb2.abKombi <> "" And cb.anFolgeKombi <> "" Then
                Dim idx As Int16
                ' From the match onward the text is split on "|" and its second field is read as
                ' the trim, so "B|7|C|3" with abKombi "C" gives 3.
                idx = InStr(cb.anFolgeKombi, cb2.abKombi)
                If idx > 0 Then
                    Dim sverschn As String
                    Dim arr As Object
                    sverschn = Mid(cb.anFolgeKombi, idx)
                    arr = Split(sverschn, "|")
                    If UBound(arr) >= 1 Then
                        Dim verschn As Integer
                        verschn = CInt(Val(arr(1)))
                        If verschn > 0 Then
                            'Hier Verschnitt da!
                            cb.aktVerschnitt = verschn
                            getVerschn = verschn
                            Exit Function
                        End If
                    End If
                End If
            End If
            ' Without a matching combination, or with a value of 0 or less, the part's default
            ' trim is used.
            cb.aktVerschnitt = cb.defVerschnitt
            getVerschn = cb.defVerschnitt
        End If
    End Function
#End Region
End Class
