' Collects the cutting orders of one lot and profile as entries keyed by part number and piece
' length, merging duplicates and keeping the entries sorted by ascending length. The cutting table
' reads the entries by position through the count and length properties. After each chosen bar
' layout, ZuschnittplanAbbuchen books the cut pieces back onto the matching entries. The uncut
' total decides when cutting stops, and the longest cut length feeds the last-part rule of the
' search.
#Region "Imports"


#End Region

''' <summary>
''' Diese Klasse verwaltet die Schneideaufträge für Träger- oder Lamellenballen,
'''  die zunächst vom Benutzer konfiguriert werden.
''' </summary>
Friend Class clsSchneideauftraege
    Private conf As clsNetOpti.struct_config


#Region "Public - Properties"
    Public rohLaenge As Double
    Public los As String
    Public profil As String
    Public sTeile As String
    ''' <summary>
    ''' 1-based collection keyed "teileNr#Lamellenlaenge"; its positions follow ascending length,
    ''' which sets the order in which the cutting search tries lengths.
    ''' </summary>
    Private m_ballen As New Collection
    Public Sub New(ByVal configdata As clsNetOpti.struct_config)
        conf = configdata
    End Sub

    Public Sub Hinzufuegen(ByVal cb As clsLamellenballen)
        'Hierüber prüfen, ob eine Lamellengröße mehrfach auftritt (UNIQUE)
        On Error Resume Next

        ' The same part in two lengths gives two entries, and ZuschnittplanAbbuchen rebuilds
        ' exactly this key from the plan to find them again.
        Dim k As String
        k = cb.teileNr & "#" & cb.Lamellenlaenge
        ' A missing key makes Item raise an error that Resume Next swallows, leaving eintrag
        ' Nothing and Err.Number nonzero, which selects the new-entry branch.
        Dim eintrag As clsLamellenballen = m_ballen.Item(k)
        If Err.Number = 0 Then
            'Teilenummer mit Teillänge schon vorhanden
            'addieren
            eintrag.AnzahlLamellen += cb.AnzahlLamellen
        Else
            ' ^ schlug fehl, k ist neu
            eintrag = New clsLamellenballen(conf)
            eintrag.copy(cb)
            eintrag.AnzahlLamellen = cb.AnzahlLamellen
            eintrag.Lamellenlaenge = cb.Lamellenlaenge
            'Eingefügt an die richtige Stelle (nach Laenge sortieren)
            Dim i As Int16
            ' Stops at the first entry at least as long as the new one; with lengths 100 and 250,
            ' a new 200 stops at i = 2 and is inserted before 250.
            For i = 1 To m_ballen.Count
                If m_ballen(i).Lamellenlaenge >= cb.Lamellenlaenge Then
                    Exit For
                End If
            Next
            ' On an empty collection, or for a length longer than all others, the loop leaves i at
            ' Count+1, so the entry is appended.
            If i > m_ballen.Count Then
                m_ballen.Add(eintrag, k)
            Else
                m_ballen.Add(eintrag, k, i)
            End If
            ' Clears the error left by the failed key lookup.
            Err.Clear()
        End If
     End Sub

    ''' <summary>
    ''' The cutting loop repeats while this is positive and stops when a round leaves it unchanged.
    ''' </summary>
    Public ReadOnly Property AnzahlUngeschnitteneLamellen() As Integer
        Get
            Dim i As Int16
            Dim ac As Integer
            Dim cb As clsLamellenballen
            For i = 1 To m_ballen.Count
                cb = m_ballen(i)
                ac += cb.AnzahlLamellen - cb.AnzahlGeschnitten
            Next
            Return ac
        End Get
    End Property

    Public ReadOnly Property AnzahlGeschnitteneLamellen() As Integer
        Get
            Dim i As Int16
            Dim ac As Integer
            Dim cb As clsLamellenballen
            For i = 1 To m_ballen.Count
                cb = m_ballen(i)
                ac += cb.AnzahlGeschnitten
            Next
            Return ac
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 while nothing is booked as cut; findeLaenge treats 0 as the no-cut case of its
    ''' last-part rule.
    ''' </summary>
    Public ReadOnly Property MaxLaengeGeschnittenerLamellen() As Double
        Get
            Dim i As Int16
            Dim cb As clsLamellenballen
            Dim lamellaen As Double = 0.0
            For i = 1 To m_ballen.Count
                cb = m_ballen(i)
                If cb.AnzahlGeschnitten > 0 Then
                    If cb.Lamellenlaenge > lamellaen Then lamellaen = cb.Lamellenlaenge
                End If
            Next
            Return lamellaen
        End Get
    End Property
    ''' <summary>
    ''' Wie viele Lamellenarten gibt es?
    ''' </summary>
    Public ReadOnly Property Anzahl() As Int16
        Get
            Return m_ballen.Count
        End Get
    End Property


    ''' <summary>
    ''' Wie viele Lamellen einer Lamellenart sind vorhanden
    ''' </summary>
    ''' <param name="index">Index des Eintrags in der Collection</param>
    Default Public ReadOnly Property AnzahlLamellen(ByVal index As Object, Optional ByVal nurUngeschnittene As Boolean = False) As Integer
        Get
            Dim cb As clsLamellenballen
            cb = CType(m_ballen(index), clsLamellenballen)
            ' The index may be a position or a key; with 10 pieces of which 4 are cut,
            ' nurUngeschnittene gives 6, otherwise 10.
            Return cb.AnzahlLamellen - CType(IIf(nurUngeschnittene, cb.AnzahlGeschnitten, 0), Integer)
        End Get
    End Property

    Public ReadOnly Property Lamellenlaenge(ByVal index As Object) As Double
        Get
            Return m_ballen(index).Lamellenlaenge
        End Get
    End Property

    ''' <summary>
    ''' Verweis auf Besondere Eigenschaft
    ''' </summary>
    ''' <param name="index">Index des Eintrags in der Collection</param>
    Public ReadOnly Property LamellenBallen(ByVal index As Object) As clsLamellenballen
        Get
            Return CType(m_ballen(index), clsLamellenballen)
        End Get
    End Property
#End Region

#Region "Public - Funktionen"

    Public Sub Dump()
        Dim i As Int16
        For i = 1 To m_ballen.Count
            Debug.Print(m_ballen(i).AnzahlLamellen & " x " & m_ballen(i).Lamellenlaenge)
        Next i
    End Sub

    Public Function dumpAuftraege() As String
        Dim i As Short
        Dim ret As String
        ret = "Teilelängen   Los:" & Me.los & "    Profil:" & Me.profil & vbNewLine
        For i = 1 To m_ballen.Count
            ' The start cut is printed once, from the first entry, and each line shows
            ' aktVerschnitt, the trim that getVerschn last stored there.
            If conf.flagVerschn Then
                If i = 1 Then
                    ret = ret & " Anschnitt: " & m_ballen(i).anschnitt & vbNewLine
                End If
                ret = ret & "  " & m_ballen(i).AnzahlLamellen & " * " & m_ballen(i).Lamellenlaenge & "  Verschnitt: " & m_ballen(i).aktVerschnitt & vbNewLine
            Else
                ret = ret & "  " & m_ballen(i).AnzahlLamellen & " * " & m_ballen(i).Lamellenlaenge & vbNewLine
            End If
        Next
        ret = ret & "==================================" & vbNewLine
        dumpAuftraege = ret
    End Function
#End Region

#Region "Friend - Funktionen"

    ''' <summary>
    ''' The first pass starts at 10000 and lowers the bar count to the smallest quotient of uncut
    ''' pieces divided by pieces per bar. With 3 per bar of a length with 10 uncut and 1 per bar of
    ''' another with 2 uncut, the quotients 3 and 2 give 2 bars.
    ''' </summary>
    Friend Sub ZuschnittplanAbbuchen(ByVal plan As clsZuschnittplan)
        Dim i As Int16, j As Int16
        Dim clscb As clsLamellenballen
        Dim key As String
        plan.SetzeAnzahlLagerlaengen(10000)
        For i = 1 To plan.AnzahlLaengen
            key = plan.LamellenBallen(i).teileNr & "#" & plan.Lamellenlaenge(i)
            clscb = CType(m_ballen(key), clsLamellenballen)
            j = (clscb.AnzahlLamellen - clscb.AnzahlGeschnitten) \ plan(i)
            If j < plan.AnzahlLagerlaengen Then plan.SetzeAnzahlLagerlaengen(j)
        Next i
        ' Books bar count times pieces per bar, 6 and 2 in that example; since the count never
        ' exceeds any quotient, no entry is booked past its ordered amount.
        For i = 1 To plan.AnzahlLaengen
            key = plan.LamellenBallen(i).teileNr & "#" & plan.Lamellenlaenge(i)
            clscb = CType(m_ballen(key), clsLamellenballen)
            clscb.AnzahlGeschnitten += (plan.AnzahlLagerlaengen * plan(i))
        Next i

    End Sub

#End Region

End Class
