''' <summary>
''' Zuschnittplan: the pieces cut from one stock length (Lagerlaenge), as entries of a piece type
''' (clsLamellenballen) with a count, in the order they were added, and how many stock bars are cut
''' by this plan. The trim before each entry's pieces is the one getVerschn set when they were added.
''' </summary>
Friend Class clsZuschnittplan
    Private lagerlaenge As Double
    Private anzLagerlaengen As Integer = 1
    Private ballen As New List(Of clsLamellenballen)
    Private anzahl As New List(Of Integer)
    Private verschnitt As New List(Of Integer)

    Public Sub Constructor(ByVal Lagerlaenge As Double)
        Me.lagerlaenge = Lagerlaenge
    End Sub

    Public Function copy() As clsZuschnittplan
        Dim p As New clsZuschnittplan
        p.lagerlaenge = lagerlaenge
        p.anzLagerlaengen = anzLagerlaengen
        p.ballen.AddRange(ballen)
        p.anzahl.AddRange(anzahl)
        p.verschnitt.AddRange(verschnitt)
        Return p
    End Function

    ''' <summary>Adds n pieces of cb after those already in the plan.</summary>
    Public Sub Hinzufuegen(ByVal cb As clsLamellenballen, ByVal n As Integer)
        If n <= 0 Then Exit Sub
        ballen.Add(cb)
        anzahl.Add(n)
        verschnitt.Add(cb.aktVerschnitt)
    End Sub

    ''' <summary>Takes n pieces of cb out again (from its last entry); an emptied entry is dropped.</summary>
    Public Sub Wegnehmen(ByVal cb As clsLamellenballen, ByVal n As Integer)
        If n <= 0 Then Exit Sub
        For i As Integer = ballen.Count - 1 To 0 Step -1
            If ballen(i) Is cb Then
                anzahl(i) -= n
                If anzahl(i) <= 0 Then
                    ballen.RemoveAt(i)
                    anzahl.RemoveAt(i)
                    verschnitt.RemoveAt(i)
                End If
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>Number of entries (piece types) in the plan.</summary>
    Public ReadOnly Property AnzahlLaengen() As Short
        Get
            Return CShort(ballen.Count)
        End Get
    End Property

    ''' <summary>Number of pieces of entry index (1-based).</summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Integer
        Get
            Return anzahl(index - 1)
        End Get
    End Property

    Public ReadOnly Property LamellenBallen(ByVal index As Integer) As clsLamellenballen
        Get
            Return ballen(index - 1)
        End Get
    End Property

    Public ReadOnly Property Lamellenlaenge(ByVal index As Integer) As Double
        Get
            Return ballen(index - 1).Lamellenlaenge
        End Get
    End Property

    ''' <summary>Sum of the piece lengths of one stock bar.</summary>
    Public ReadOnly Property Zuschnittlaenge() As Double
        Get
            Dim s As Double = 0
            For i As Integer = 0 To ballen.Count - 1
                s += anzahl(i) * ballen(i).Lamellenlaenge
            Next
            Return s
        End Get
    End Property

    ''' <summary>What is left of one stock bar after the pieces and their trims.</summary>
    Public ReadOnly Property RestAbsolut() As Double
        Get
            Dim s As Double = lagerlaenge
            For i As Integer = 0 To ballen.Count - 1
                s -= anzahl(i) * (ballen(i).Lamellenlaenge + verschnitt(i))
            Next
            Return s
        End Get
    End Property

    ''' <summary>Waste of one stock bar: all that is not a piece (trims and rest).</summary>
    Public ReadOnly Property VerschnittAbsolut() As Double
        Get
            Return lagerlaenge - Zuschnittlaenge
        End Get
    End Property

    Public ReadOnly Property AnzahlLagerlaengen() As Integer
        Get
            Return anzLagerlaengen
        End Get
    End Property

    Public Sub SetzeAnzahlLagerlaengen(ByVal n As Integer)
        anzLagerlaengen = n
    End Sub

    ''' <summary>The piece type cut last, Nothing for an empty plan.</summary>
    Public Function getLastTeil() As clsLamellenballen
        If ballen.Count = 0 Then Return Nothing
        Return ballen(ballen.Count - 1)
    End Function

    Public Function DumpZuschnittplan() As String
        Dim ret As String = anzLagerlaengen & " x " & lagerlaenge & ":"
        For i As Integer = 0 To ballen.Count - 1
            ret = ret & "  " & anzahl(i) & " * " & ballen(i).Lamellenlaenge & " (Teil " & ballen(i).teileNr & ")"
        Next
        Return ret & "  Rest: " & RestAbsolut & "  Verschnitt: " & VerschnittAbsolut & vbNewLine
    End Function
End Class
