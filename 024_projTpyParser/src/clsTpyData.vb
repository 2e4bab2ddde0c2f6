''' <summary>
''' Holds one variable or type entry read from the type description file.
''' </summary>
Class clsTpyData
    ''' <summary>
    ''' Unlike the other text fields, name has no initial value, so it stays Nothing until assigned.
    ''' </summary>
    Public name As String
    Public type As String = ""
    'subName wird bei UDTs für die SubProperty-Name verwendet. Beispiel SysPathShort in M_DP.ST
    Public subName As String = ""
    Public prop As String = ""
    Public propDesc As String = ""
    Public AttrText As New clsAttributValues
    'node-Property für den Zugriff auf das Quell-Xml-Element
    Public node As System.Xml.XmlNode
    Public Deco As String = ""
    Public isArray As Boolean
    'lBount und uBound enhalten die Informationen zur Arraybegrenzung
    Public lBound, uBound As Integer
    Public defText As String = ""
    'Um zu Kennzeichnen ob ein Wert für einer Property vorhanden ist, also ein DefaultText existiert
    Public defValue As String = ""
    'Die Defaultwert wird als Wert in der property "Initialisierung" eingetragen
    Public order As Integer = 0
    Public tab As Boolean = False
End Class
