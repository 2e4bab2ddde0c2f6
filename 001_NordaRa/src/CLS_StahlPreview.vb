''' <summary>
''' Keeps a list of piece records for a steel preview. Add and Count pass through to the list, and
''' Clone builds a new list with a Clone of each item. ProfilName gives the steel name of the first
''' item, or an empty string when the list has none.
''' </summary>
<Serializable()> Public Class CLS_StahlPreview
    Implements ICloneable

    Private _Items As List(Of CLS_Teiledaten)

#Region "Properties"
    Public Property Items() As List(Of CLS_Teiledaten)
        Get
            Return _Items
        End Get
        Set(ByVal value As List(Of CLS_Teiledaten))
            _Items = value
        End Set
    End Property
#End Region

    Public Sub New()
        _Items = New List(Of CLS_Teiledaten)
    End Sub


    Public Function Clone() As Object Implements ICloneable.Clone
        'Anlegen für Objekt
        Dim ObjMn As New CLS_StahlPreview

        'Items kopieren
        For Each _Itm As CLS_Teiledaten In _Items
            ObjMn.Add(CType(_Itm.Clone, CLS_Teiledaten))
        Next


        Return ObjMn
    End Function

    ''' <summary>
    ''' The StahlPreview node is attached to RootNode only when the list exists and has at least one
    ''' item. It is returned in every case, so with no items the caller receives a detached, empty
    ''' node.
    ''' </summary>
    Public Function ToTreeview(ByRef RootNode As TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel) As TreeNode
        'Einen neuen Node erstellen
        Dim _tmpNode As New TreeNode("StahlPreview")

        'Daten hinzufügen
        If Not _Items Is Nothing AndAlso _Items.Count > 0 Then

            'Items
            For Each _Item As CLS_Teiledaten In _Items
                _Item.ToTreeview(_tmpNode, ShowLevel)
            Next

            'Node zuweisen
            RootNode.Nodes.Add(_tmpNode)
        End If

        Return _tmpNode
    End Function

    Public Sub Add(ByVal Item As CLS_Teiledaten)
        _Items.Add(Item)
    End Sub

    Public Function Count() As Integer
        Return _Items.Count
    End Function

    Public Function ProfilName() As String
        Dim _Result As String = ""

        If _Items.Count > 0 Then
            Return _Items.Item(0).StahlName
        Else
            Return _Result
        End If
    End Function


End Class
