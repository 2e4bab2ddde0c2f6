' Holds one cut piece of a bar: its length, its part number and a rest flag and a waste flag.
' GetXMLString writes these as five XML elements into a writer supplied by the caller. The bar
' number is passed in as an argument because the object does not store it, and each flag is
' written as 1 or 0.
Imports System.Xml
Public Class CLS_Stabdaten_Rest

    Private _IstAbfall As Boolean
    Private _IstRest As Boolean
    Private _Laenge As Double
    Private _TeileNr As Integer

#Region "Properties"
    Public Property IstAbfall() As Boolean
        Get
            Return _IstAbfall
        End Get
        Set(ByVal value As Boolean)
            _IstAbfall = value
        End Set
    End Property

    Public Property IstRest() As Boolean
        Get
            Return _IstRest
        End Get
        Set(ByVal value As Boolean)
            _IstRest = value
        End Set
    End Property

    Public Property Laenge() As Double
        Get
            Return _Laenge
        End Get
        Set(ByVal value As Double)
            _Laenge = value
        End Set
    End Property

    Public Property TeileNr() As Integer
        Get
            Return _TeileNr
        End Get
        Set(ByVal value As Integer)
            _TeileNr = value
        End Set
    End Property
#End Region

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The parameter order is the rest flag first and then the waste flag, which is the reverse of
    ''' the field declaration order, so swapped arguments swap the two meanings without any error.
    ''' </summary>
    Public Sub New(ByVal istrest As Boolean, ByVal istabfall As Boolean, ByVal laenge As Double, ByVal teilenr As Integer)
        _IstRest = istrest
        _IstAbfall = istabfall
        _Laenge = laenge
        _TeileNr = teilenr
    End Sub

    ''' <summary>
    ''' Writes the elements in a fixed order (bar number, part number, length, rest flag, waste
    ''' flag) into whatever element the writer has open, with numbers converted to text implicitly.
    ''' The flags come out as 1 or 0 rather than True or False.
    ''' </summary>
    Public Sub GetXMLString(ByRef writer As XmlWriter, ByVal StabNr As Integer)
        writer.WriteElementString(Settings.QUAMEVEX_TD_StabNr, StabNr)
        writer.WriteElementString(Settings.QUAMEVEX_TD_TeileNr, _TeileNr)
        writer.WriteElementString(Settings.QUAMEVEX_TD_TeileLaenge, _Laenge)

        If _IstRest Then
            writer.WriteElementString(Settings.QUAMEVEX_TD_istRest, 1)
        Else
            writer.WriteElementString(Settings.QUAMEVEX_TD_istRest, 0)
        End If

        If _IstAbfall Then
            writer.WriteElementString(Settings.QUAMEVEX_TD_istAbfall, 1)
        Else
            writer.WriteElementString(Settings.QUAMEVEX_TD_istAbfall, 0)
        End If

    End Sub
End Class
