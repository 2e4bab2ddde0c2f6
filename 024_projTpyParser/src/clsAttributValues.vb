''' <summary>
''' The attributes of one element of the scan result (property name = value, from the type
''' description file, from presets and from the type mapping). ToString gives them as XML attribute
''' text with a leading space, ready to be put into an opening tag.
''' The overwrite, property-definition and preset-definition collections and the variable path are
''' shared by all instances; loadTpy sets them once per scan through one instance.
''' </summary>
Class clsAttributValues
    Private Shared colOverw As Collection
    Private Shared colPropDef As Collection
    Private Shared colPresetDefs As Collection
    Private Shared cName As clsVarName

    ' Attribute names in the order they were added, with their values, keyed by the upper-cased
    ' name.
    Private colNames As New Collection
    Private colValues As New Collection

    Public typname As String = ""
    Private typeVal As String = ""
    Private isArray As Boolean = False
    Private arrIndex As Integer = -1
    Private arrName As String = ""

    Public Sub setColOverw(col As Collection)
        colOverw = col
    End Sub

    Public Sub setColPropDef(col As Collection)
        colPropDef = col
    End Sub

    Public Sub setColPresetDefs(col As Collection)
        colPresetDefs = col
    End Sub

    Public Sub setClsVarName(c As clsVarName)
        cName = c
    End Sub

    ''' <summary>
    ''' Adds or replaces one attribute. The name is trimmed and upper-cased; a name that is no valid
    ''' XML attribute name is reported and left out. att is the property's Desc and is not written;
    ''' vName is the path the value was preset for.
    ''' </summary>
    Public Overloads Sub add(ByVal name As String, ByVal value As String, Optional ByVal att As String = "", Optional ByVal vName As String = "")
        Try
            Dim key As String = name.Trim.ToUpper
            Dim chk As String = key
            If Not isCorrectAtt(chk) Then
                msgBoxComm("Invalid attribute name: " & chk & IIf(vName = "", "", " Variable:" & vName))
                Exit Sub
            End If
            If colNames.Contains(key) Then
                colNames.Remove(key)
                colValues.Remove(key)
            End If
            colNames.Add(key, key)
            colValues.Add(value, key)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Takes over all attributes of c; those of the same name replace the ones here.
    ''' </summary>
    Public Overloads Sub add(ByVal c As clsAttributValues)
        Try
            If c Is Nothing Or c Is Me Then Exit Sub
            For Each key As String In c.colNames
                add(key, c.colValues.Item(key))
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Marks the attributes as belonging to element index of array arrayName, so ToString also
    ''' applies the presets made for the whole array. setIndex(False, -1, "") clears it.
    ''' </summary>
    Public Sub setIndex(ByVal flagArray As Boolean, ByVal index As Integer, ByVal arrayName As String)
        isArray = flagArray
        arrIndex = index
        arrName = arrayName
    End Sub

    ''' <summary>
    ''' Keeps the initial value text that getTypeVal found for the type ("0", " " or "").
    ''' </summary>
    Public Sub setTypeVal(ByVal val As String)
        typeVal = val
    End Sub

    ''' <summary>
    ''' The value of attribute key after the presets of the current variable path, or "".
    ''' </summary>
    Public Function item(ByVal key As String) As String
        Dim ret As String = ""
        Try
            Dim path As String = ""
            If cName IsNot Nothing Then path = cName.ToString
            Dim c As clsAttributValues = withOverwrites(path)
            key = key.Trim.ToUpper
            If c.colValues.Contains(key) Then ret = c.colValues.Item(key)
        Catch ex As Exception

        End Try
        Return ret
    End Function

    ''' <summary>
    ''' The attributes defined for the base type of an element with an elementary value
    ''' (property definitions kept by type name).
    ''' </summary>
    Public Function getBase() As String
        Try
            If typname = "" Or typeVal = "" Then Return ""
            If colPropDef Is Nothing Then Return ""
            If colPropDef.Contains(typname.ToUpper) Then
                Dim c As clsAttributValues = colPropDef.Item(typname.ToUpper)
                Return c.ToString()
            End If
        Catch ex As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Own attributes only, as " NAME=""value""" text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return attText()
    End Function

    ''' <summary>
    ''' The attributes with the presets of variable varName applied: first those of the whole
    ''' array (varName without its index), then those of the path itself.
    ''' </summary>
    Public Overloads Function ToString(ByVal varName As String) As String
        Return withOverwrites(varName).attText()
    End Function

    Private Function withOverwrites(ByVal varName As String) As clsAttributValues
        Dim c As New clsAttributValues
        c.add(Me)
        Try
            If colOverw Is Nothing Or varName = "" Then Return c
            Dim key As String = varName.ToUpper
            If isArray Then
                Dim idx As String = "[" & arrIndex & "]"
                If key.EndsWith(idx) Then
                    Dim keyArr As String = key.Substring(0, key.Length - idx.Length)
                    If colOverw.Contains(keyArr) Then c.add(CType(colOverw.Item(keyArr), clsAttributValues))
                End If
            End If
            If colOverw.Contains(key) Then c.add(CType(colOverw.Item(key), clsAttributValues))
        Catch ex As Exception

        End Try
        Return c
    End Function

    ''' <summary>
    ''' A value that names a preset definition (PresetDef) is replaced by the definition's value.
    ''' </summary>
    Private Function attText() As String
        Dim sb As New System.Text.StringBuilder
        Try
            For Each key As String In colNames
                Dim val As String = colValues.Item(key)
                If colPresetDefs IsNot Nothing AndAlso val IsNot Nothing Then
                    If colPresetDefs.Contains(val.Trim.ToUpper) Then
                        Dim p As clsTpyData = colPresetDefs.Item(val.Trim.ToUpper)
                        val = p.prop
                    End If
                End If
                sb.Append(" " & key & "=" & Chr(34) & System.Security.SecurityElement.Escape(val) & Chr(34))
            Next
        Catch ex As Exception

        End Try
        Return sb.ToString
    End Function
End Class
