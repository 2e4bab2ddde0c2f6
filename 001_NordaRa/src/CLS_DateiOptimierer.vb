' Places the demanded parts onto the available stock bars with an Optimization1DX instance, then
' turns its answer back into bar and part objects. Optimize builds the request from Staebe and
' Teile. The OnFinish handler assigns cloned parts to bars, works out and classifies each used
' bar's remainder, and copies every bar that received parts into Ergebniss. Both steps index
' Staebe and Teile by position, so neither list may be reordered or replaced between them, and
' Profil must be set before the handler runs.
Imports TwinCAT.Ads
Imports optimal1dx

Public Class CLS_DateiOptimierer
    ''' <summary>Vom Leitstand übergebene Profildaten</summary>
    Private _Profil As CLS_Profil
    ''' <summary>Teiledaten des aktuellen Bedarfs</summary>
    Private _Teile As New List(Of CLS_Teiledaten)
    ''' <summary>Die möglichen Stäbe, mit denen Optimiert werden soll.</summary>
    Private _Staebe As New List(Of CLS_Stabdaten)
    ''' <summary>Resultat der Optimierung</summary>
    Private _Ergebniss As New List(Of CLS_Stabdaten)
    ''' <summary>Aktuell geschedulte Teile</summary>
    Private _TeileIndexFertig As New List(Of Integer)
    ''' <summary>Das Optimierungsobject</summary>
    Private WithEvents _OPT As Optimization1DX
    ''' <summary>Erstellt</summary>
    Private Fertig As Boolean = False

    ''' <summary>Profil</summary>
    Public Property Profil() As CLS_Profil
        Set(value As CLS_Profil)
            _Profil = value
        End Set
        Get
            Return _Profil
        End Get
    End Property
    ''' <summary>Teiledaten des Auftrags</summary>
    Public Property Teile() As List(Of CLS_Teiledaten)
        Set(value As List(Of CLS_Teiledaten))
            _Teile = value
        End Set
        Get
            Return _Teile
        End Get
    End Property
    ''' <summary>Gesamtes Stocklager</summary>
    Public Property Staebe() As List(Of CLS_Stabdaten)
        Set(value As List(Of CLS_Stabdaten))
            _Staebe = value
        End Set
        Get
            Return _Staebe
        End Get
    End Property
    ''' <summary>Ergebnis einer OPtimierung</summary>
    Public Property Ergebniss() As List(Of CLS_Stabdaten)
        Set(value As List(Of CLS_Stabdaten))
            _Ergebniss = value
        End Set
        Get
            Return _Ergebniss
        End Get
    End Property

    ''' <summary>Optimiert die Teile auf die Stäbe (Längen in 1/100 mm)</summary>
    Public Sub Optimize(ByVal Saegeblattbreite As Double)
        _OPT = New Optimization1DX
        ' Lengths are passed in hundredths of a millimetre and CInt rounds, so a 4.2 mm blade
        ' becomes 420.
        _OPT.SawBladeWidth = CInt(Saegeblattbreite * 100)
        For Each St As CLS_Stabdaten In _Staebe
            ' Stock bars are added in list order, and the handler uses the returned repository
            ' index directly as a position in _Staebe.
            _OPT.AddRepositoryPiece(CInt(St.Rohlaenge * 100))
        Next
        For Nr As Integer = 0 To _Teile.Count - 1
            ' The loop index is passed as the part's identifier, which the handler gets back to
            ' find the part in _Teile.
            _OPT.AddDemandPiece(CInt(_Teile(Nr).Laenge * 100), Nr)
        Next
        _OPT.Optimize()
    End Sub

    ''' <summary>Daten sind vorbereitet</summary>
    Private Sub _OPT_OnFinish() Handles _OPT.OnFinish
        Dim WertHasLength, TeileNr, LoR, WertHasOnPieces As Integer
        For Nr As Integer = 0 To _OPT.NumberOfDemandPieces - 1
            ' Fills the ByRef variables for one demand piece; a length of -1 means the piece was
            ' not placed on any bar.
            _OPT.DemandPieceUtilized(Nr, WertHasLength, TeileNr, WertHasOnPieces, LoR)
            If WertHasLength > -1 Then
                _Staebe(WertHasOnPieces).AddTeil(_Teile(TeileNr).Clone)
                _TeileIndexFertig.Add(Nr)
            End If
        Next

        'Restlängen errechnen
        Dim Laenge As Integer = 0
        For RestNr As Integer = 0 To _OPT.TotalNumberOfUtilizedRepositoryPieces - 1
            _OPT.GetWaste(RestNr, Laenge, WertHasOnPieces, LoR)
            ' The waste comes back in hundredths of a millimetre and is rounded up to whole
            ' millimetres, so 12345 becomes 124.
            _Staebe(WertHasOnPieces).Restelaenge = Math.Ceiling(Laenge / 100)
            'Daneben noch den Rest um den Optimierrest vergrößern
            If _Staebe(WertHasOnPieces).Restelaenge + Profil.OptimierRest >= Profil.GrenzeRest Then
                ' Example: a remainder of 124 plus an OptimierRest of 10 gives 134, which against
                ' a GrenzeRest of 130 sets the marker to 1; with a GrenzeRest of 140 it would get
                ' 2.
                _Staebe(WertHasOnPieces).Restekennung = 1
            Else 'Rest wird verschrottet
                _Staebe(WertHasOnPieces).Restekennung = 2
            End If
        Next

        'Ergebnisse in die Stabdatenklasse hängern
        For Each St As CLS_Stabdaten In _Staebe
            ' Bars that received no parts are left out of the result.
            If St.Teiledaten.Length > 0 Then
                _Ergebniss.Add(St.Clone)
            End If
        Next
        Fertig = True
    End Sub
End Class
