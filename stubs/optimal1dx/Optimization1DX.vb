' Stand-in for the outside optimal1dx library (Optimization1DX, a 1D cutting optimiser): only the
' members 001_NordaRa calls. Lengths are whole numbers (the caller uses 1/100 mm). The cutting is a
' first-fit-decreasing: the longest demand piece first, each on the first repository piece (in the
' order given) that still holds it plus one saw cut.
Public Class Optimization1DX

    Public Event OnFinish()

    Private ReadOnly _repository As New List(Of Integer)
    Private ReadOnly _demand As New List(Of Integer())      ' {length, partNo}
    Private _placedOn As Integer() = {}
    Private _utilized As New List(Of Integer)               ' repository indexes that hold pieces
    Private _used As Integer() = {}

    ''' <summary>Width of one saw cut, taken from each piece placed.</summary>
    Public Property SawBladeWidth As Integer

    Public Sub AddRepositoryPiece(ByVal length As Integer)
        _repository.Add(length)
    End Sub

    Public Sub AddDemandPiece(ByVal length As Integer, ByVal partNo As Integer)
        _demand.Add(New Integer() {length, partNo})
    End Sub

    Public ReadOnly Property NumberOfDemandPieces As Integer
        Get
            Return _demand.Count
        End Get
    End Property

    Public ReadOnly Property TotalNumberOfUtilizedRepositoryPieces As Integer
        Get
            Return _utilized.Count
        End Get
    End Property

    ''' <summary>Runs the cutting and raises OnFinish when done.</summary>
    Public Sub Optimize()
        ReDim _placedOn(_demand.Count - 1)
        ReDim _used(_repository.Count - 1)
        _utilized = New List(Of Integer)
        Dim order = Enumerable.Range(0, _demand.Count).OrderByDescending(Function(i) _demand(i)(0)).ToList()
        For Each d In order
            _placedOn(d) = -1
            For r As Integer = 0 To _repository.Count - 1
                If _used(r) + _demand(d)(0) + SawBladeWidth <= _repository(r) Then
                    _used(r) += _demand(d)(0) + SawBladeWidth
                    _placedOn(d) = r
                    If Not _utilized.Contains(r) Then _utilized.Add(r)
                    Exit For
                End If
            Next
        Next
        _utilized.Sort()
        RaiseEvent OnFinish()
    End Sub

    ''' <summary>Where demand piece nr went: length -1 when it fits on no repository piece.</summary>
    Public Sub DemandPieceUtilized(ByVal nr As Integer, ByRef length As Integer, ByRef partNo As Integer, ByRef onPiece As Integer, ByRef leftOrRight As Integer)
        partNo = _demand(nr)(1)
        onPiece = _placedOn(nr)
        length = If(onPiece < 0, -1, _demand(nr)(0))
        leftOrRight = 0
    End Sub

    ''' <summary>The leftover of the nr-th utilized repository piece.</summary>
    Public Sub GetWaste(ByVal nr As Integer, ByRef length As Integer, ByRef onPiece As Integer, ByRef leftOrRight As Integer)
        onPiece = _utilized(nr)
        length = _repository(onPiece) - _used(onPiece)
        leftOrRight = 0
    End Sub
End Class
