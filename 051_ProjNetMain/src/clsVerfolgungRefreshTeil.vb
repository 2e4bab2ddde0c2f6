''' <summary>
''' Shows the part records of one ring-buffer position in a C1FlexGrid and keeps them current on a
''' 200 ms timer. Each tick calls readVal, which reads the position's caption and, in buffer mode,
''' its in/out indices and index buffer through cVerf.cAds. When any of these change, or renew is
''' set, it builds an XML tree: a record template from Teiledaten.xml or writeSymbolToXML, copied
''' once per buffered entry. GetXMLData turns that tree into grid rows and attaches clsRowNodeData
''' to the value cells. RefreshFlexData then re-reads every visible value cell by the path
''' getVarName derives, and write sends an edited cell back; showPos retargets the position and
''' close stops the timer.
''' </summary>
Friend Class clsVerfolgungRefreshTeil
    ''' <summary>
    ''' Links one grid value cell to the XML node it was built from; plc caches that node's variable
    ''' path, with a leading ".", and stays empty until the path is first needed.
    ''' </summary>
    Private Class clsRowNodeData
        Public node As System.Xml.XmlNode
        Public plc As String
    End Class
    ''' <summary>
    ''' Created empty in New and showPos and handed out through dataSource; dataMember falls back to
    ''' an empty string when it holds no table.
    ''' </summary>
    Private ds As DataSet
    ''' <summary>
    ''' Ring-buffer position on display; it becomes the array index in every symbol path, as in
    ''' cVerf.plc &amp; "[" &amp; pos &amp; "]".
    ''' </summary>
    Private pos As Integer
    Private grid As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents tmrUpdate As Windows.Forms.Timer
    Private frmA As frmVerfolgungShowTeile
    '
    Private cVerf As clsVerfolgung
    Private count As Integer
    Private anzahlText As String
    Private posText As String
    Private tVerText As String
    Private tDatText As String
    ''' <summary>
    ''' Makes the next readVal rebuild the grid even when in, out and buffer are unchanged; New and
    ''' showPos set it, and only a successful rebuild clears it.
    ''' </summary>
    Private renew As Boolean
    '
    Public Sub New(ByVal cVerfolgung As clsVerfolgung, _
                   ByVal RingBuffPosition As Integer, _
                   ByVal frm As frmVerfolgungShowTeile, _
                   ByVal gridAnz As C1.Win.C1FlexGrid.C1FlexGrid)
        '
        Try
            ' The timer starts enabled, so ticks begin as soon as the object exists.
            renew = True
            pos = RingBuffPosition
            frmA = frm
            grid = gridAnz
            cVerf = cVerfolgung
            tmrUpdate = New Windows.Forms.Timer
            tmrUpdate.Interval = 200
            tmrUpdate.Enabled = True
            '
            res.resName = "System"
            anzahlText = res.resStr("Teileanzahl :")
            res.resName = "System"
            posText = res.resStr("Position :")
            res.resName = "System"
            tVerText = res.resStr("Teileverfolgung")
            res.resName = "System"
            tDatText = res.resStr("Teiledaten")
            ' The position number is appended to the caption, so position 3 gives the looked-up
            ' "Position :" text followed by " 3".
            posText = posText & " " & ((pos))
            '
            ds = New DataSet
            '
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Points an existing instance at another position without creating a new timer. Setting renew
    ''' forces the next tick to rebuild the grid for the new position.
    ''' </summary>
    Public Sub showPos(ByVal cVerfolgung As clsVerfolgung, ByVal RingBuffPosition As Integer)
        '
        Try
            renew = True
            pos = RingBuffPosition
            cVerf = cVerfolgung
            res.resName = "System"
            anzahlText = res.resStr("Teileanzahl :")
            res.resName = "System"
            posText = res.resStr("Position :")
            posText = posText & " " & ((pos))
            res.resName = "System"
            tVerText = res.resStr("Teileverfolgung")
            res.resName = "System"
            tDatText = res.resStr("Teiledaten")
            '
            ds = New DataSet
            '
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' After this no more ticks fire; the form and tracking references are dropped, so readVal must
    ''' not be called again.
    ''' </summary>
    Public Sub close()
        '
        Try
            tmrUpdate.Stop()
            tmrUpdate.Enabled = False
            '
            frmA = Nothing
            cVerf = Nothing
            '
        Catch ex As Exception
        End Try
    End Sub
    '
    '
    Public Function dataSource() As DataSet
        Return (ds)
    End Function
    ''' <summary>
    ''' Returns the first table's name, or "" when ds has no table, because the exception is
    ''' swallowed.
    ''' </summary>
    Public Function dataMember() As String
        Dim erg As String = ""
        '
        Try
            erg = ds.Tables(0).TableName
        Catch ex As Exception
        End Try
        '
        Return (erg)
    End Function


    Private Sub tmrUpdate_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrUpdate.Tick
        ' Keeps a tick from re-entering readVal while an earlier call has not yet returned.
        Static running As Boolean
        '
        Try
            ' Reads are skipped while the form is hidden. If frmA itself fails here, the exception
            ' is swallowed and the tick carries on.
            If frmA.Visible = False Then Exit Sub
        Catch ex As Exception

        End Try

        If office Then : Exit Sub : End If
        If running Then : Exit Sub : End If
        running = True
        Try
            readVal()
        Catch ex As Exception
        End Try
        ' readVal traps its own exceptions, so this reset is always reached and the guard cannot
        ' stay stuck.
        running = False
    End Sub
    ''' <summary>
    ''' Reads the position's state and rebuilds the grid when needed, then always refreshes the
    ''' visible values. Exceptions from the rebuild go to cBuild.msgBoxComm.
    ''' </summary>
    Public Sub readVal()
        ' Static locals keep their values between ticks for this instance. lastIn starts at -1, so
        ' the first successful read always counts as a change.
        Static lastIn As Integer = -1
        Static lastOut As Integer
        Static _oldVal() As Integer
        Static _buff() As Integer
        Dim inVal As Integer
        Dim outVal As Integer
        Dim j As Integer
        Dim index As Integer
        Dim neuTot As Long
        Dim buffSize As Integer
        Dim message As String
        Dim msgarr() As String
        Dim redInfo As Boolean
        Dim xmlRead As String
        Dim path As String
        '
        redInfo = False
        Try
            '
            message = "Postion " & ((pos))
            neuTot = cVerf.cAds.ReadFromPLC(cVerf.plc & "[" & ((pos)) & "].Caption", message, False)
            ' When the caption read succeeds, only the text before the first '#' is kept, so
            ' "Line#2" becomes "Line".
            If neuTot = 0 Then
                '
                msgarr = message.Split("#"c)
                If Not msgarr.GetUpperBound(0) < 1 Then
                    message = msgarr(0)
                End If
                '
            End If
            '
            If Not cVerf.plcTeileDat = "" Then
                neuTot = 0
                neuTot = cVerf.cAds.ReadFromPLC(cVerf.plc & "[" & ((pos)) & "].buff", _buff, False)
                neuTot = cVerf.cAds.ReadSymbolSize(cVerf.plc & "[" & ((pos)) & "].buff", buffSize, False)
                neuTot = cVerf.cAds.ReadFromPLC(cVerf.plc & "[" & ((pos)) & "].in", inVal, False)
                ' The two results are ORed, so a failure of either the in read or the out read
                ' leaves neuTot nonzero. The buff and size results are overwritten and never
                ' checked.
                neuTot = neuTot Or cVerf.cAds.ReadFromPLC(cVerf.plc & "[" & ((pos)) & "].out", outVal, False)

                If neuTot = 0 Then

                    ' Number of buffered entries, with wrap-around. With buffSize 10, in 2 and out
                    ' 7 the count is 10-(7-2) = 5; with in 7 and out 2 it is also 5; with in equal
                    ' to out it is 0.
                    count = 0
                    If inVal > outVal Then
                        count = inVal - outVal
                    End If
                    If inVal < outVal Then
                        count = buffSize - (outVal - inVal)
                    End If
                    If count > 0 Then
                    Else
                    End If
                    '
                    If Not lastIn = inVal Then lastIn = inVal : redInfo = True
                    If Not lastOut = outVal Then lastOut = outVal : redInfo = True
                    If Not IsEqual(_buff, _oldVal) Then _oldVal = _buff : redInfo = True
                    ' The header row and the form title are updated on every tick, even when
                    ' nothing is rebuilt.
                    grid.Item(0, 0) = tDatText
                    grid.Item(0, 1) = message & "        " & posText & "     " & anzahlText & count
                    frmA.Text = message & "        " & posText & "     " & anzahlText & count
                    If redInfo Or renew Then
                        xmlRead = ""
                        neuTot = 0
                        ' A Teiledaten.xml file takes precedence. Without it, the template XML is
                        ' generated from cVerf.plcTeiledaten, and a zero result means the
                        ' generation worked.
                        path = appPath & "\System\Teiledaten.xml"
                        If IO.File.Exists(path) Then
                            xmlRead = IO.File.ReadAllText(path)
                        Else
                            neuTot = cVerf.cAds.writeSymbolToXML(cVerf.plcTeiledaten, xmlRead, "")
                        End If
                        If neuTot = 0 Then
                            Dim xmlDoc As New Xml.XmlDocument
                            Dim newNode As Xml.XmlNode
                            xmlDoc.LoadXml(xmlRead)
                            ' Goes four levels down the first-child chain to reach one record's
                            ' XML; single mode goes only three levels down, so the two modes
                            ' expect differently nested source documents.
                            xmlRead = xmlDoc.ChildNodes(0).ChildNodes(0).ChildNodes(0).ChildNodes(0).OuterXml
                            Dim newIndxNote As Xml.XmlNode
                            Dim newIndxAttr As Xml.XmlAttribute
                            '
                            xmlDoc = New Xml.XmlDocument
                            newNode = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "dataentry", "")
                            xmlDoc.AppendChild(newNode)
                            ' Walks from out to in and wraps at buffSize. With size 10, out 8 and
                            ' in 2, j takes 8, 9, 0, 1, giving four entries that match count. Each
                            ' entry is a plcTeiledatenName element whose index attribute is
                            ' _buff(j) and whose content is the template.
                            j = outVal
                            Do Until j = inVal
                                Try
                                    index = _buff(j)
                                Catch ex As Exception
                                    ' A buffer slot that cannot be read becomes index 0 instead of
                                    ' stopping the rebuild.
                                    index = 0
                                End Try
                                newIndxNote = xmlDoc.CreateNode(Xml.XmlNodeType.Element, cVerf.plcTeiledatenName, "")
                                newIndxAttr = xmlDoc.CreateAttribute("index")
                                newIndxAttr.Value = index
                                newIndxNote.Attributes.Append(newIndxAttr)
                                newIndxNote.InnerXml = xmlRead
                                newNode.AppendChild(newIndxNote)
                                j = j + 1
                                If Not j < buffSize Then j = 0
                            Loop
                            '
                            grid.Rows.Count = 1
                            grid.Enabled = False
                            grid.Visible = False
                            GetXMLData(grid, xmlDoc.ChildNodes(0), 0, True)
                            grid.Enabled = True
                            grid.Visible = True
                            grid.AutoSizeCols()
                            grid.Refresh()
                            grid.AllowEditing = True
                            ' This line is reached only after the XML parsed. If the rebuild
                            ' throws, renew stays set and the next tick tries again.
                            renew = False
                        End If
                        '
                    End If
                Else
                    ' On a failed in/out read, row 0 shows "Error" and the nonzero result code
                    ' instead of the caption.
                    grid.Item(0, 0) = "Error"
                    grid.Item(0, 1) = neuTot
                End If
            Else
                If renew Then
                    grid.Item(0, 0) = tDatText
                    grid.Item(0, 1) = message & "        " & posText
                    frmA.Text = message & "        " & posText
                    xmlRead = ""
                    neuTot = 0
                    path = appPath & "\System\Teiledaten.xml"
                    If IO.File.Exists(path) Then
                        xmlRead = IO.File.ReadAllText(path)
                    Else
                        neuTot = cVerf.cAds.writeSymbolToXML(cVerf.plcTeiledaten, xmlRead, "")
                    End If
                    If neuTot = 0 Then
                        Dim xmlDoc As New Xml.XmlDocument
                        Dim newNode As Xml.XmlNode
                        xmlDoc.LoadXml(xmlRead)
                        xmlRead = xmlDoc.ChildNodes(0).ChildNodes(0).ChildNodes(0).OuterXml
                        xmlDoc = New Xml.XmlDocument
                        newNode = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "dataentry", "")
                        newNode.InnerXml = xmlRead
                        xmlDoc.AppendChild(newNode)
                        Try
                            ' Setting the template's index attribute to pos makes getVarName put
                            ' "[pos]" into each value path. A template without that attribute is
                            ' shown as it is.
                            xmlDoc.ChildNodes(0).ChildNodes(0).Attributes.Item("index").Value = ((pos))
                        Catch ex As Exception
                        End Try
                        '  
                        grid.Rows.Count = 1
                        grid.Enabled = False
                        grid.Visible = False
                        GetXMLData(grid, xmlDoc.ChildNodes(0), 0, True)
                        grid.Enabled = True
                        grid.Visible = True
                        grid.AutoSizeCols()
                        grid.Refresh()
                        '
                        grid.AllowEditing = True
                        renew = False
                    End If
                    '
                End If
            End If
        Catch ex As Exception
            '
            cBuild.msgBoxComm(ex, "Error insert Teiledaten")
            '
        End Try
        '
        Try
            ' Runs after every readVal, whatever its outcome, so visible values are re-read on
            ' each tick.
            RefreshFlexData()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads every value cell in the visible row range from the controller into the grid, using
    ''' each cell's cached path and working that path out on first use.
    ''' </summary>
    Private Sub RefreshFlexData()
        Dim n1 As Integer
        Dim n2 As Integer
        Dim i As Integer
        Dim value As String
        Dim Output As String
        Dim vbInt As Long
        Dim cVar As C1.Win.C1FlexGrid.Column
        Dim cRowData As clsRowNodeData
        Try
            ' Formular aktualisieren falls sichtbar
            n1 = grid.TopRow
            n2 = grid.BottomRow
            ' A TopRow of -1 means there are no rows to show, so nothing is read.
            If n1 = -1 Then
                Exit Sub
            End If
            For i = n1 To n2
                ' Rows hidden by collapsed tree nodes are skipped, so only values the user can see
                ' cause reads.
                If grid.Rows(i).IsVisible Then
                    For Each cVar In grid.Cols
                        cRowData = grid.GetUserData(i, cVar.Index)
                        If Not cRowData Is Nothing Then
                            value = cRowData.plc
                            ' The path is derived once and cached back into the cell's user data.
                            ' For a node Speed inside Teil with index 5 inside dataentry,
                            ' getVarName gives "Teil[5].Speed", which is stored as
                            ' ".Teil[5].Speed".
                            If value = "" Then
                                value = getVarName(cRowData.node, "")
                                value = "." & value
                                cRowData.plc = value
                                grid.SetUserData(i, cVar.Index, cRowData)
                            End If
                            '
                            Output = ""
                            ' Output is cleared before each read and its text goes straight into
                            ' the cell; the read's result code is not checked.
                            vbInt = cVerf.cAds.ReadFromPLC(value, Output, False)
                            grid.Rows(i).Item(cVar.Index) = Output
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sends the edited cell's text to the variable behind it. The path is derived the same way as
    ''' in RefreshFlexData but is not cached here.
    ''' </summary>
    Friend Sub write(ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        Dim cRowData As clsRowNodeData
        Try
            cRowData = grid.GetUserData(e.Row, e.Col)
            If Not cRowData Is Nothing Then
                Dim plcVar As String = cRowData.plc
                If plcVar = "" Then
                    plcVar = getVarName(cRowData.node, "")
                    plcVar = "." & plcVar
                End If
                '
                Dim value As String = grid.Item(e.Row, e.Col).ToString
                Dim ok As Long = cVerf.cAds.WriteToPLC(plcVar, value, False)
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Takes the data cell under the mouse, caches its path and strips "plcTeiledatenName[" from
    ''' it; "Teil[5].Speed" leaves "5].Speed" for getValue. Only a result above zero is returned;
    ''' otherwise the function returns -1.
    ''' </summary>
    Friend Function getTeileIndx() As Integer
        Dim col As Integer
        Dim row As Integer
        Dim nodeData As clsRowNodeData
        Dim txt As String
        Dim val As Integer
        Dim erg As Integer = -1
        Try
            col = grid.MouseCol
            row = grid.MouseRow
            '
            nodeData = grid.GetUserData(row, col)
            If Not nodeData Is Nothing Then
                txt = getVarName(nodeData.node, "")
                nodeData.plc = "." & txt
                txt = txt.Replace(cVerf.plcTeiledatenName & "[", "")
                val = getValue(txt)
                If val > 0 Then
                    erg = val
                End If
            End If
        Catch ex As Exception

        End Try
        Return (erg)
    End Function


    ''' <summary>
    ''' Builds a filter from the part record at the current row, such as "LosName='X' and
    ''' TeileNr=12". Returns "" when no data cell is found or the index is not above zero.
    ''' </summary>
    Friend Function getWhereClause() As String
        Dim val As String = ""
        Dim nodeData As clsRowNodeData
        Dim txt As String
        Dim val2 As Integer
        Dim col As Integer
        Dim row As Integer
        Dim err As Long
        Dim erg As String = ""

        Try
            ' Only column 1 holds data cells. Parent rows carry no user data, so up to two rows
            ' below the current one are also tried.
            col = 1
            row = grid.Row
            '
            Try
                ' An out-of-range row throws here, and that is treated as having no cell.
                nodeData = grid.GetUserData(row, col)
            Catch ex As Exception
                nodeData = Nothing
            End Try
            If nodeData Is Nothing Then
                Try
                    row = row + 1
                    nodeData = grid.GetUserData(row, col)
                Catch ex As Exception
                    nodeData = Nothing
                End Try
            End If
            If nodeData Is Nothing Then
                Try
                    row = row + 1
                    nodeData = grid.GetUserData(row, col)
                Catch ex As Exception
                    nodeData = Nothing
                End Try
            End If


            If Not nodeData Is Nothing Then
                txt = getVarName(nodeData.node, "")
                nodeData.plc = "." & txt
                txt = txt.Replace(cVerf.plcTeiledatenName & "[", "")
                val2 = getValue(txt)

                If val2 > 0 Then
                    Dim plcVar As String = cVerf.plcTeileDat & "[" & ((val2)) & "]" & cVerf.plcProdDat & ".LosName"
                    err = cVerf.cAds.ReadFromPLC(plcVar, txt, False)
                    If err = 0 Then
                        If Not txt = "" Then
                            ' Single quotes are doubled, so A'B becomes 'A''B'. TeileNr is added
                            ' only when it is non-empty and numeric, and an empty LosName leaves
                            ' the result empty.
                            erg = "LosName='" & txt.Replace("'", "''") & "'"
                            plcVar = cVerf.plcTeileDat & "[" & ((val2)) & "]" & cVerf.plcProdDat & ".TeileNr"
                            err = cVerf.cAds.ReadFromPLC(plcVar, txt, False)
                            If err = 0 Then
                                If Not txt = "" Then
                                    If IsNumeric(txt) Then
                                        erg = erg & " and TeileNr=" & txt
                                    End If
                                End If
                            End If
                        End If
                    End If
                    val = erg
                End If
            End If

        Catch ex As Exception

        End Try
        '
        Return (val)
    End Function


    ''' <summary>
    ''' Builds a dotted variable path by walking from the node up through its ancestors. Index
    ''' attributes become "[n]", while dataentry and non-element ancestors add nothing. varType
    ''' receives the start node's VarType attribute, and root drops the start node's own name. On
    ''' Error Resume Next lets the walk carry on after any failing step.
    ''' </summary>
    Private Function getVarName(ByVal s As System.Xml.XmlNode, Optional ByRef varType As String = "", Optional ByVal root As Boolean = False) As String
        On Error Resume Next
        Dim erg As String = ""
        Dim node As System.Xml.XmlNode
        Dim attrNode As System.Xml.XmlNode
        Dim oldNode As System.Xml.XmlNode
        Dim addId As String
        '
        Dim retVar As String = ""
        '
        If Not s Is Nothing Then
            '
            Err.Clear()
            ' The shallow clone keeps the node's attributes but not its children, so the @VarType
            ' and @index queries address only this node.
            node = s.CloneNode(False)
            varType = ""
            attrNode = node.SelectSingleNode("@VarType")
            If Not attrNode Is Nothing Then
                varType = attrNode.Value
            End If
            addId = ""
            attrNode = node.SelectSingleNode("@index")
            If Not attrNode Is Nothing Then
                addId = attrNode.Value
            End If
            If Not addId = "" Then addId = "[" & addId & "]"
            If node.NodeType = Xml.XmlNodeType.Element Then
                retVar = node.Name & addId & retVar
            Else
                retVar = ""
            End If
            If root Then
                retVar = ""
            End If
            '
            While Not s Is Nothing
                oldNode = node
                s = s.ParentNode
                If Not s Is Nothing Then
                    '
                    node = s.CloneNode(False)
                    '
                    If Not node.Name = "" Then
                        If node.NodeType = Xml.XmlNodeType.Element Then
                            If Not node.Name = "dataentry" Then
                                addId = ""
                                attrNode = node.SelectSingleNode("@index")
                                If Not attrNode Is Nothing Then
                                    addId = attrNode.Value
                                End If
                                If Not addId = "" Then addId = "[" & addId & "]"
                                ' An ancestor named exactly "Global." contributes only a leading
                                ' dot.
                                If node.Name = "Global." Then
                                    retVar = "." & retVar
                                Else
                                    If Not retVar = "" Then
                                        Dim idnode As Boolean = False
                                        If Not addId = "" Then
                                            If oldNode.Name.ToUpper = node.Name.ToUpper Then
                                                Dim oldnodeC As System.Xml.XmlNode = oldNode.CloneNode(False)
                                                attrNode = oldnodeC.SelectSingleNode("@index")
                                                If Not attrNode Is Nothing Then ' das oldNodet mit id
                                                    idnode = True
                                                End If
                                            End If
                                        End If
                                        If idnode Then ' dabei alt node au id vom Vorgänger
                                            addId = ""
                                            attrNode = node.SelectSingleNode("@index")
                                            If Not attrNode Is Nothing Then
                                                addId = attrNode.Value
                                            End If
                                            If Not addId = "" Then addId = "[" & addId & "]"
                                            retVar = node.Name & addId & retVar.Substring(node.Name.Length)
                                        Else
                                            ' The usual case prefixes "Name[idx]." to the path
                                            ' built so far.
                                            retVar = node.Name & addId & "." & retVar
                                        End If
                                    Else
                                        ' When the path is still empty, because root is set or the
                                        ' start node was not an element, this ancestor starts the
                                        ' path without a dot.
                                        retVar = node.Name & addId
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            End While
        End If
        '
        erg = retVar
        Return (erg)
    End Function

    ''' <summary>
    ''' Recursively adds one tree row per node and skips comments and whitespace. Leaf values go
    ''' into column 1 with clsRowNodeData and the "Data" style, and an attributed element shows its
    ''' first attribute's XML in column 1. With first set at level 0, the root gets no row and its
    ''' children start at level 0. The function always returns 1.
    ''' </summary>
    Private Function GetXMLData(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, _
                                     ByVal node As System.Xml.XmlNode, _
                                     ByVal level As Integer, _
                                          Optional ByVal first As Boolean = False) As Integer
        Dim retInt As Integer = 1
        Dim row As Integer
        Dim cRowData As clsRowNodeData
        Dim first1 As Boolean
        Dim idVal As Integer = -1

        If node Is Nothing Then
            retInt = 1
            Return retInt
        End If
        If node.NodeType = Xml.XmlNodeType.Comment Then
            retInt = 1
            Return retInt
        End If
        If node.NodeType = Xml.XmlNodeType.Whitespace Then
            retInt = 1
            Return retInt
        End If
        '
        If level <> 0 Or Not first Then
            row = flex.Rows.Count
            flex.Rows.Add()

            flex(row, 0) = node.Name
            If node.Attributes IsNot Nothing AndAlso node.Attributes.Count > 0 Then
                '
                Try
                    ' An index attribute turns the row name into "Teil[5]". A missing or
                    ' non-numeric index throws, and the plain name is kept.
                    idVal = node.Attributes.GetNamedItem("index").Value
                    flex(row, 0) = node.Name & "[" & ((idVal)) & "]"
                Catch ex As Exception

                End Try
            End If

            If node.NodeType = Xml.XmlNodeType.Text Then
                ' A text node is shown under its parent element's name.
                flex(row, 0) = node.ParentNode.Name
            End If
            flex.Rows(row).IsNode = True
            flex.Rows(row).Node.Level = level
        End If

        ' A node whose only child is a text leaf becomes a single value row that holds its
        ' InnerText.
        If node.ChildNodes.Count = 1 And Not first Then
            If node.ChildNodes(0).ChildNodes.Count = 0 Then
                flex(row, 1) = node.InnerText
                cRowData = New clsRowNodeData
                cRowData.node = node
                flex.SetUserData(row, 1, cRowData)
                flex.SetCellStyle(row, 1, flex.Styles("Data"))
            Else
                If node.Attributes.Count > 0 Then
                    flex(row, 1) = node.Attributes.Item(0).OuterXml
                Else
                    ' A node without attributes whose single child has its own children gets an
                    ' extra row, one level deeper, named after that child.
                    row = flex.Rows.Count
                    level = level + 1
                    flex.Rows.Add()
                    flex.Rows(row).IsNode = True
                    flex.Rows(row).Node.Level = level
                    flex(row, 0) = node.ChildNodes(0).Name
                End If
                first1 = True
                Dim childNode As System.Xml.XmlNode
                For Each childNode In node.ChildNodes
                    GetXMLData(flex, childNode, level + 1)
                    first1 = False
                Next
                Return retInt
            End If
        End If
        ' A childless node, such as a text node inside mixed content, also becomes an editable
        ' value cell.
        If node.ChildNodes.Count = 0 Then
            flex(row, 1) = node.InnerText
            cRowData = New clsRowNodeData
            cRowData.node = node
            flex.SetUserData(row, 1, cRowData)
            flex.SetCellStyle(row, 1, flex.Styles("Data"))
        End If
        flex.Rows(row).IsNode = True
        flex.Rows(row).Node.Level = level
        If node.ChildNodes.Count > 1 Or first Then
            If node.Attributes.Count > 0 Then
                flex(row, 1) = node.Attributes.Item(0).OuterXml
            End If
            Dim childNode As System.Xml.XmlNode
            For Each childNode In node.ChildNodes

                ' In the multi-child branch, children of a level-0 node are also placed at level
                ' 0, while deeper nodes indent by one.
                If level = 0 Then
                    GetXMLData(flex, childNode, level)
                Else
                    GetXMLData(flex, childNode, level + 1)
                End If
                first1 = False
            Next
        End If
        '
        Return retInt
    End Function
End Class
