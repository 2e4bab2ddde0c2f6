''' <summary>
''' An XML-serializable set of entry data with defaults: lot name "Testdaten", length offset 100 and
''' both auto-increment flags on. Its parts are written under an Items element, each as an Item with
''' attribute values and a nested list of WB entries.
''' </summary>
Public Class CLS_Einfahrdaten
    Public Losname As String = "Testdaten"
    Public Profil As String
    Public ProfilFarbe As String
    Public Stahlprofil As String
    Public LaengenOffset As Double = 100
    Public AutoIncrement As Boolean = True
    Public AutoIncrementBarcode As Boolean = True
    Public LastBarcode As String
    ''' <summary>
    ''' A new object starts with ten blank parts, each with Nr 0, angles and length 0, and flags
    ''' False.
    ''' </summary>
    <Xml.Serialization.XmlArray("Items")> Public Teile() As CLS_EinfahrdatenItem = New CLS_EinfahrdatenItem() {New CLS_EinfahrdatenItem, New CLS_EinfahrdatenItem, New CLS_EinfahrdatenItem, New CLS_EinfahrdatenItem, New CLS_EinfahrdatenItem, New CLS_EinfahrdatenItem, New CLS_EinfahrdatenItem, New CLS_EinfahrdatenItem, New CLS_EinfahrdatenItem, New CLS_EinfahrdatenItem}
End Class


<Xml.Serialization.XmlType("Item")> Public Class CLS_EinfahrdatenItem
    <Xml.Serialization.XmlAttribute> Public Nr As Integer
    <Xml.Serialization.XmlAttribute> Public Anwinkel As Double
    <Xml.Serialization.XmlAttribute> Public Abwinkel As Double
    <Xml.Serialization.XmlAttribute> Public Laenge As Double
    <Xml.Serialization.XmlAttribute> Public Anwahl As Boolean
    <Xml.Serialization.XmlAttribute> Public QuamevexEnde As Boolean
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so a fresh item can be looped over without a
    ''' null check.
    ''' </summary>
    Public WBs() As CLS_EinfahrdatenWB = New CLS_EinfahrdatenWB() {}
End Class

<Xml.Serialization.XmlType("WB")> Public Class CLS_EinfahrdatenWB
    <Xml.Serialization.XmlAttribute> Public WBNummer As String
    <Xml.Serialization.XmlAttribute> Public Position As Double
    <Xml.Serialization.XmlAttribute> Public L As Double
    <Xml.Serialization.XmlAttribute> Public Z As Double
    <Xml.Serialization.XmlAttribute> Public Y As Double

End Class
