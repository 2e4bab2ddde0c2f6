Option Strict On

Imports System.Windows.Forms
Imports System.Xml

''' <summary>
''' Klasse zur Speicherung einer Profil-Erweiterung. Speichert jede Spalte die sich in der DB Tabelle ProfilSYRINEX befindet, die nicht fester Teil der Klasse CLS_Profil ist.
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class CLS_Profil_Extension
    Implements ICloneable
#Region "Properties"


    ''' <summary>
    ''' Spaltenindex in der Tabelle
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Column_ID As Integer


    ''' <summary>
    ''' Name der Spalte in der Tabelle
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Column_Name As String


    ''' <summary>
    ''' Datentyp der Spalte
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Column_Type As Type


    ''' <summary>
    ''' Wert der Spalte
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Column_Val As Object

#End Region

#Region "Construktoren"

    Sub New()

    End Sub

    ''' <summary>
    ''' This only records the column's position, name and type. The value is filled in later by
    ''' read, which uses the index, so that reader must have the same column layout.
    ''' </summary>
    Sub New(dr As OleDb.OleDbDataReader, Index As Integer)
        _Column_ID = Index
        _Column_Name = dr.GetName(Index)
        _Column_Type = dr.GetFieldType(Index)
    End Sub

#End Region

#Region "Clone"
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim X As New CLS_Profil_Extension

        X.Column_ID = _Column_ID
        X.Column_Name = _Column_Name
        X.Column_Type = _Column_Type
        ' The value object is assigned, not copied.
        X.Column_Val = _Column_Val

        Return X
    End Function
#End Region

    ''' <summary>
    ''' (Über)Schreibt die Werte des Profils aus dem übergebenen DR
    ''' </summary>
    ''' <param name="dr"></param>
    ''' <remarks></remarks>
    Public Sub read(dr As OleDb.OleDbDataReader)
        _Column_Val = dr.GetValue(_Column_ID)
    End Sub

#Region "TreeView"

    Public Sub ToTreeView(TV As TreeView)
        Dim N As TreeNode

        N = TV.Nodes.Add(Texte("Profil-Extension: {0}", _Column_Name))
        N.Nodes.Add(Texte("Column_ID: {0}", _Column_ID))
        N.Nodes.Add(Texte("Column_Name: {0}", _Column_Name))
        N.Nodes.Add(Texte("Column_Type: {0}", _Column_Type.ToString))
        N.Nodes.Add(Texte("Column_Val: {0}", _Column_Val.ToString))


    End Sub

#End Region

#Region "XML"

    Public Sub WriteToXML(Writer As XmlWriter)
        Writer.WriteStartElement("Extension")
        Writer.WriteElementString("ID", CStr(_Column_ID))
        Writer.WriteElementString("Name", _Column_Name)
        Writer.WriteElementString("Type", _Column_Type.ToString)

        ' Column_Val must be set first, either by read or by ReadXMLNode. A DBNull value is
        ' written as an empty string.
        Writer.WriteElementString("Val", _Column_Val.ToString)
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' After loading, Column_Val is always the element's text, whatever Type says. Type.GetType
    ''' returns Nothing for a name it cannot resolve.
    ''' </summary>
    Public Sub ReadXMLNode(XML As XmlNode)


        For Each CH As XmlNode In XML.ChildNodes
            Select Case CH.Name
                Case "ID"
                    _Column_ID = CInt(CH.InnerText)
                Case "Name"
                    _Column_Name = CH.InnerText
                Case "Type"
                    _Column_Type = Type.GetType(CH.InnerText)
                Case "Val"
                    _Column_Val = CH.InnerText
                Case Else
                    Throw Texte.AsException("[108]Unbekannter Node '{0}' auf XML-Ebene 'Profil_Extension'", CH.Name)
            End Select
        Next


    End Sub

#End Region

#Region "Database"

    ''' <summary>
    ''' Gibt die Extension als Datafield Wert in den StringBuilder aus...
    ''' </summary>
    ''' <param name="Writer"></param>
    ''' <remarks></remarks>
    Public Sub GetXMLString(ByRef Writer As XmlWriter)

        ' Types are compared by name, so a Type restored from XML and one taken from the reader
        ' both match. Single and Double values pass through ToString and back to Double before
        ' formatting. String values are parsed as numbers, so non-numeric text throws. Any other
        ' column type throws. A NULL or empty value is written as 0, as the profile's other empty
        ' fields are, so the answer never keeps the previous profile's value.
        If IsDBNull(_Column_Val) OrElse _Column_Val Is Nothing OrElse _Column_Val.ToString() = "" Then
            Writer.WriteElementString(_Column_Name, "0")
            Exit Sub
        End If

        Select Case _Column_Type.ToString()
            Case GetType(Byte).ToString
                Writer.WriteElementString(_Column_Name, CByte(_Column_Val).ToString)

            Case GetType(Int16).ToString, GetType(Short).ToString
                Writer.WriteElementString(_Column_Name, CShort(_Column_Val).ToString)

            Case GetType(Int32).ToString, GetType(Integer).ToString
                Writer.WriteElementString(_Column_Name, CInt(_Column_Val).ToString)

            Case GetType(Single).ToString
                Writer.WriteElementString(_Column_Name, XML_ValueString(CDbl(CSng(_Column_Val).ToString)))

            Case GetType(Double).ToString
                Writer.WriteElementString(_Column_Name, XML_ValueString(CDbl(CDbl(_Column_Val).ToString)))

            Case GetType(String).ToString
                Writer.WriteElementString(_Column_Name, XML_ValueString(CDbl(_Column_Val)))
            Case Else
                Throw Texte.AsException("Profildatenerweiterung für Typ '{0}' noch nicht vollständig. Bitte erweitern lassen", _Column_Type.ToString)
        End Select

    End Sub

#End Region

End Class
