Imports System.Xml

''' <summary>
''' Number values of the XML files: read from a node or attribute and written, both with a decimal
''' point whatever the culture.
''' </summary>
<HideModuleName()> _
Public Module MOD_XMLVal
    Public Function XMLVal(ByVal Node As XmlNode) As Double
        Dim Wert As Double = 0
        Double.TryParse(Node.InnerText.Trim.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Wert)
        Return Wert
    End Function

    Public Function XML_ValueString(ByVal Value As Double) As String
        Return Value.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
End Module
