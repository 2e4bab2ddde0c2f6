Imports System.IO
Imports System.Xml

''' <summary>
''' Display colour schema of a form or grid. The schemas stand in appPath\System\ColorSchema.xml:
''' &lt;Schema Name="Base"&gt; holds &lt;Entry Id="CAPTIONCOLOR" Value="#RRGGBB"/&gt; lines, and an
''' &lt;Area Name="..."&gt; inside a schema overrides entries for that form area. A schema name that
''' is not in the file takes "Base".
''' </summary>
Public Class clsColorSchema

    Public Const SCHEMA_FILE As String = "\System\ColorSchema.xml"
    Public Const SCHEMA_BASE As String = "Base"

    Public Enum SCHEMADATA_ID
        BACKCOLOR
        MAINCOLOR
        MAINCOLORVAL
        CAPTIONCOLOR
        CAPTIONCOLOR2
        COLCAPTIONCOLOR
        COLCAPTIONCOLOR2
        ROWBASEBACKCOLOR
        ROWBASEBACKCOLOR2
        ROWBASEFORECOLOR
        ALTERNATEROWCOLOR
        ALTERNATEROWCOLOR2
        ROWSELECTCOLOR
        ROWSELECTCOLOR2
        ROWHEIGHLIGHTCOLOR
        ROWHEIGHLIGHTCOLOR2
        ROWTOGGLECOLOR
        CELLSELECTCOLOR
        CELLSELECTCOLOR2
        CLR_SELECTCELL
        clrBackSelectCell
        clrBackSelectCell2
        gradientModeSelectCell
        gridBackColor
        GRIDSELECTCOLOR
        FILTERLINECOLOR
        FILTERLINECOLOR2
        EDITABLECOLOR
        INFOTEXTCOLOR
        FUNCTIONCOLOR
        BUTTON1COLOR
        PLCMANUAL1COLOR
        PLCMANUAL2COLOR
        ERRORPRIOR0COLOR
        ERRORPRIOR1COLOR
        ERRORPRIOR2COLOR
        ERRORPRIOR3COLOR
        FIRSTLINIECOLOR
        LOADLINESCOLOR
        MARKGTLTCOLOR
        RESTLENGHTFORECOLOR
        START_ROWHEIGHT
        START_CAPTIONHEIGHT
        WRAPMODE
    End Enum

    ''' <summary>One entry of a schema: a colour, or a number for the size and mode entries.</summary>
    Public Class clsColorEntry
        Public Id As SCHEMADATA_ID
        Public Value As Object

        Public Sub New(ByVal entryId As SCHEMADATA_ID, ByVal entryValue As String)
            Id = entryId
            If IsNumberEntry(entryId) Then
                Value = CInt(Val(entryValue))
            ElseIf entryValue.StartsWith("#") OrElse Not IsNumeric(entryValue) Then
                Value = ColorTranslator.FromHtml(entryValue)
            Else
                Value = Color.FromArgb(CInt(entryValue))
            End If
        End Sub

        Public Shared Function IsNumberEntry(ByVal entryId As SCHEMADATA_ID) As Boolean
            Select Case entryId
                Case SCHEMADATA_ID.START_ROWHEIGHT, SCHEMADATA_ID.START_CAPTIONHEIGHT, SCHEMADATA_ID.WRAPMODE,
                     SCHEMADATA_ID.EDITABLECOLOR, SCHEMADATA_ID.gradientModeSelectCell
                    Return True
            End Select
            Return False
        End Function
    End Class

    Private entries As New Dictionary(Of SCHEMADATA_ID, clsColorEntry)
    Private schemaName As String

    ''' <summary>Name of the schema that was loaded ("Base" when the asked one stands nowhere).</summary>
    Public ReadOnly Property Name() As String
        Get
            Return schemaName
        End Get
    End Property

    ''' <param name="applPath">application path</param>
    ''' <param name="area">form area (a name, or the form itself) whose Area entries override the schema</param>
    ''' <param name="schema">schema name</param>
    Public Sub New(ByVal applPath As String, ByVal area As Object, ByVal schema As String)
        Dim areaName As String = ""
        If TypeOf area Is Form Then
            areaName = CType(area, Form).Name
        ElseIf area IsNot Nothing Then
            areaName = CStr(area)
        End If
        If String.IsNullOrEmpty(schema) Then schema = SCHEMA_BASE
        schemaName = schema

        Try
            Dim doc As New XmlDocument
            doc.Load(applPath & SCHEMA_FILE)
            Dim node As XmlNode = findSchema(doc, schema)
            If node Is Nothing Then
                schemaName = SCHEMA_BASE
                node = findSchema(doc, SCHEMA_BASE)
            End If
            If node Is Nothing Then Exit Sub
            readEntries(node.SelectNodes("Entry"))
            If areaName <> "" Then
                For Each areaNode As XmlNode In node.SelectNodes("Area")
                    If String.Compare(areaNode.Attributes("Name").Value, areaName, True) = 0 Then readEntries(areaNode.SelectNodes("Entry"))
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Function findSchema(ByVal doc As XmlDocument, ByVal schema As String) As XmlNode
        For Each node As XmlNode In doc.DocumentElement.SelectNodes("Schema")
            If String.Compare(node.Attributes("Name").Value, schema, True) = 0 Then Return node
        Next
        Return Nothing
    End Function

    Private Sub readEntries(ByVal nodes As XmlNodeList)
        For Each node As XmlNode In nodes
            Try
                Dim id As SCHEMADATA_ID = CType([Enum].Parse(GetType(SCHEMADATA_ID), node.Attributes("Id").Value, True), SCHEMADATA_ID)
                entries(id) = New clsColorEntry(id, node.Attributes("Value").Value)
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Value of a schema entry: a Color, or an Integer for the size and mode entries.
    ''' </summary>
    ''' <param name="id">entry</param>
    ''' <param name="darker">change the colour to darker instead of lighter</param>
    ''' <param name="percent">brightness change in percent (0 = as in the schema)</param>
    ''' <param name="defValue">value when the schema holds no such entry</param>
    Public Function getDataFromSchema(ByVal id As SCHEMADATA_ID,
                                      Optional ByVal darker As Boolean = False,
                                      Optional ByVal percent As Single = 0,
                                      Optional ByVal defValue As Object = Nothing) As Object
        Dim entry As clsColorEntry = Nothing
        If Not entries.TryGetValue(id, entry) Then
            If defValue IsNot Nothing Then Return defValue
            If clsColorEntry.IsNumberEntry(id) Then Return 0
            Return Color.Empty
        End If
        If percent = 0 OrElse Not TypeOf entry.Value Is Color Then Return entry.Value

        Dim col As Color = CType(entry.Value, Color)
        Dim f As Single = percent / 100.0F
        If darker Then
            Return Color.FromArgb(col.A, CInt(col.R * (1 - f)), CInt(col.G * (1 - f)), CInt(col.B * (1 - f)))
        End If
        Return Color.FromArgb(col.A, CInt(col.R + (255 - col.R) * f), CInt(col.G + (255 - col.G) * f), CInt(col.B + (255 - col.B) * f))
    End Function

End Class
