' Holds one machining step (name, description, numbers, length, start offset, X/Y/Z position) plus
' a name-keyed set of R-parameters, and moves it between an in-memory copy, a TreeView, the
' program's own XML format and a second XML layout. WriteToXML and ReadXMLNode form a round trip.
' The child elements share names, and each parameter serialises itself inside the step element.
' GetXMLString writes a separate layout whose element names come from Settings, and it exports
' only parameters R250 to R299.
Option Strict On
Option Explicit On
Imports System.Xml
Imports System.Windows.Forms

<Serializable()> _
Public Class CLS_Bearbeitung
	Implements ICloneable


	Private _Name As String
	Private _Beschreibung As String
	Private _BNr As Integer
	Private _WKZ As Short
	Private _BearbLaenge As Double
	Private _StartPosOffset As Double


	''' <summary>
	''' Created with the instance so a new object has an empty, non-null map. ReadXMLNode adds to
	''' it, while Clone and the writers iterate it.
	''' </summary>
	Private _R_Parameter As Dictionary(Of String, CLS_RParameter) = New Dictionary(Of String, CLS_RParameter)

	Private _XPos As Double
	Private _YPos As Double
	Private _ZPos As Double

	Public Property [Name]() As String
		Get
			Return _Name
		End Get
		Set(ByVal Value As String)
			_Name = Value
		End Set
	End Property

	Public Property Beschreibung() As String
		Get
			Return _Beschreibung
		End Get
		Set(ByVal Value As String)
			_Beschreibung = Value
		End Set
	End Property

	Public Property BNr() As Integer
		Get
			Return _BNr
		End Get
		Set(ByVal Value As Integer)
			_BNr = Value
		End Set
	End Property

	Public Property WKZ() As Short
		Get
			Return _WKZ
		End Get
		Set(ByVal Value As Short)
			_WKZ = Value
		End Set
	End Property

	Public Property BearbLaenge() As Double
		Get
			Return _BearbLaenge
		End Get
		Set(ByVal Value As Double)
			_BearbLaenge = Value
		End Set
	End Property

	''' <summary>
	''' The setter stores the caller's dictionary itself, so later changes through either reference
	''' are seen by both.
	''' </summary>
	Public Property R_Parameter() As Dictionary(Of String, CLS_RParameter)
		Get
			Return _R_Parameter
		End Get
		Set(ByVal Value As Dictionary(Of String, CLS_RParameter))
			_R_Parameter = Value
		End Set
	End Property

	Public Property StartPosOffset() As Double
		Get
			Return _StartPosOffset
		End Get
		Set(value As Double)
			_StartPosOffset = value
		End Set
	End Property

	Public Property XPos() As Double
		Get
			Return _XPos
		End Get
		Set(value As Double)
			_XPos = value
		End Set
	End Property

	Public Property YPos() As Double
		Get
			Return _YPos
		End Get
		Set(value As Double)
			_YPos = value
		End Set
	End Property

	Public Property ZPos() As Double
		Get
			Return _ZPos
		End Get
		Set(value As Double)
			_ZPos = value
		End Set
	End Property

    ''' <summary>
    ''' Deep copy. Value fields and strings are assigned directly because they are values or
    ''' immutable. The parameter map is rebuilt with each entry cloned, so editing a parameter of
    ''' the copy leaves the original untouched.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim ret As CLS_Bearbeitung = New CLS_Bearbeitung
        ret.Name = _Name
        ret.Beschreibung = _Beschreibung
        ret.BNr = _BNr
        ret.WKZ = _WKZ
        ret.BearbLaenge = _BearbLaenge
        ret.StartPosOffset = _StartPosOffset
        ret.XPos = _XPos
        ret.YPos = _YPos
        ret.ZPos = _ZPos
        ret.R_Parameter = New Dictionary(Of String, CLS_RParameter)
        For Each kvp As KeyValuePair(Of String, CLS_RParameter) In _R_Parameter
            ret.R_Parameter.Add(kvp.Key, CType(kvp.Value.Clone, CLS_RParameter))
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Builds one top node with a child per field, lets each parameter append its own nodes under
    ''' it, and adds the finished node to the TreeView's root. Calling it twice adds two nodes.
    ''' </summary>
    Public Sub ToTreeview(ByVal TV As TreeView)
        Dim nBearb As TreeNode = New TreeNode(String.Format("Bearbeitung : {0}", _Name))
        nBearb.Nodes.Add(Texte("Beschreibung : {0}", _Beschreibung))
        nBearb.Nodes.Add(Texte("BNr : {0}", _BNr))
        nBearb.Nodes.Add(Texte("WKZ : {0}", _WKZ))
        nBearb.Nodes.Add(Texte("BearbLaenge : {0}", _BearbLaenge))
        nBearb.Nodes.Add(Texte("StartPosOffset : {0}", _StartPosOffset))
        nBearb.Nodes.Add(Texte("Xpos : {0}", _XPos))
        nBearb.Nodes.Add(Texte("Ypos : {0}", _YPos))
        nBearb.Nodes.Add(Texte("Zpos : {0}", _ZPos))
        For Each kvp As KeyValuePair(Of String, CLS_RParameter) In _R_Parameter
            kvp.Value.ToTreeview(nBearb)
        Next

        TV.Nodes.Add(nBearb)
    End Sub

	''' <summary>
	''' Numbers go through XML_ValueString so that ReadXMLNode can parse them back with XMLVal.
	''' Parameters are written after the scalar fields, in dictionary order.
	''' </summary>
	Public Sub WriteToXML(ByVal Writer As XmlWriter)
		Writer.WriteStartElement("Bearbeitung")
		Writer.WriteElementString("Name", _Name)
		Writer.WriteElementString("Beschreibung", _Beschreibung)
		Writer.WriteElementString("BNr", MOD_XMLVal.XML_ValueString(_BNr))
		Writer.WriteElementString("WKZ",MOD_XMLVal.XML_ValueString(_WKZ))
		Writer.WriteElementString("BearbLaenge", MOD_XMLVal.XML_ValueString(_BearbLaenge))
		Writer.WriteElementString("StartPosOffset", MOD_XMLVal.XML_ValueString(_StartPosOffset))
		Writer.WriteElementString("XPos", MOD_XMLVal.XML_ValueString(_XPos))
		Writer.WriteElementString("YPos", MOD_XMLVal.XML_ValueString(_YPos))
		Writer.WriteElementString("ZPos", MOD_XMLVal.XML_ValueString(_ZPos))
		For Each kvp As KeyValuePair(Of String,CLS_RParameter) In _R_Parameter
			kvp.Value.WriteToXML(Writer)
		Next
		Writer.WriteEndElement()
	End Sub

	''' <summary>
	''' Fills this existing instance from child elements in any order. Fields that are absent keep
	''' their current values, and existing parameters are not cleared first. Any unrecognised
	''' element throws, so a field added to WriteToXML needs a matching Case here.
	''' </summary>
	Public Sub ReadXMLNode(ByVal XML As XmlNode)
		For Each c As XmlNode In XML.ChildNodes
			Select Case c.Name
				Case "Name"
					_Name = c.InnerText
				Case "Beschreibung"
					_Beschreibung = c.InnerText
				Case "BNr"
					_BNr = CInt(MOD_XMLVal.XMLVal(c))
				Case "WKZ"
					_WKZ = CShort(MOD_XMLVal.XMLVal(c))
				Case "BearbLaenge"
					_BearbLaenge = MOD_XMLVal.XMLVal(c)
				Case "StartPosOffset"
					_StartPosOffset = MOD_XMLVal.XMLVal(c)
				Case "XPos"
					_XPos = MOD_XMLVal.XMLVal(c)
				Case "YPos"
					_YPos = MOD_XMLVal.XMLVal(c)
				Case "ZPos"
					_ZPos = MOD_XMLVal.XMLVal(c)
				Case "R-Parameter"
					Dim rp As New CLS_RParameter
					rp.ReadXMLNode(c)
					' Keyed by the parameter's own Name after reading. A second parameter with the
					' same name overwrites the first instead of failing.
					_R_Parameter(rp.Name) = rp
				Case Else
					Throw Texte.AsException("[108]Unbekannter Node '{0}' auf XML-Ebene 'Bearbeitungen'", c.Name)
			End Select
		Next

	End Sub

	''' <summary>
	''' Unlike WriteToXML, most values here use CStr, which formats with the current culture. A
	''' double such as 1.5 therefore becomes "1,5" under a German culture. Only R-parameter values
	''' use XML_ValueString.
	''' </summary>
	Public Sub GetXMLString(ByRef Writer As XmlWriter, ByVal Index As Integer)
		Writer.WriteStartElement(Settings.QUAMEVEX_WB)
		Writer.WriteAttributeString("index", CStr(Index))
		Writer.WriteElementString(Settings.QUAMEVEX_WB_Bezeichnung, _Beschreibung)
		Writer.WriteElementString(Settings.QUAMEVEX_WB_WBNr, CStr(_BNr))
		Writer.WriteElementString(Settings.QUAMEVEX_WB_WKZNr, CStr(_WKZ))
		Writer.WriteElementString(Settings.QUAMEVEX_WB_XPos, CStr(_XPos))
		Writer.WriteElementString(Settings.QUAMEVEX_WB_Ypos, CStr(_YPos))
		Writer.WriteElementString(Settings.QUAMEVEX_WB_ZPos, CStr(_ZPos))
		Writer.WriteElementString(Settings.QUAMEVEX_WB_QuamevexLaenge, CStr(_BearbLaenge))
		Writer.WriteElementString(Settings.QUAMEVEX_WB_VorPosOffset, CStr(_StartPosOffset))
		Writer.WriteElementString(Settings.QUAMEVEX_WB_Upr, _Name)
		' Checks the exact keys "R250" to "R299" in ascending order, whatever the dictionary order
		' is. Other keys are skipped. For example, keys R12 and R255 produce one element with
		' index="255".
		For rNr As Integer = 250 To 299
			If _R_Parameter.ContainsKey("R" & CStr(rNr)) Then
				Writer.WriteStartElement(Settings.QUAMEVEX_R)
				Writer.WriteAttributeString("index", CStr(rNr))
				Writer.WriteValue(MOD_XMLVal.XML_ValueString(_R_Parameter("R" & CStr(rNr)).Value))
				Writer.WriteEndElement()
			End If
		Next
		Writer.WriteEndElement()
	End Sub
End Class
