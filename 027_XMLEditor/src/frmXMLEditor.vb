Imports System.Xml
Imports System.IO
Imports TCXMLDATASRVLib

Public Class frmXMLEditor
    Private WithEvents ds As DataSet
    ''' <summary>
    ''' loadedFile is the file last read without error and is used by Save and Read Values. fname is
    ''' the last file chosen in Open and is used by Reload and grid edit saves.
    ''' </summary>
    Dim loadedFile As String
    Dim fname As String
    Public Sub New()
        On Error Resume Next
        Me.InitializeComponent()
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) _
    Handles TreeView1.AfterSelect

        ' Tables built by showXML are named by the tree node's FullPath, so this lookup finds
        ' them. A node with no leaf values has no table, and the grid then shows nothing.
        DataGrid1.DataSource = ds.Tables(sender.selectednode.fullpath)
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        If loadedFile <> "" Then
            Dim d As XmlDocument = EditedDocument()
            If d IsNot Nothing Then
                d.Save(loadedFile)
            Else
                ds.WriteXml(loadedFile)
            End If
        End If
    End Sub

    Private Function EditedDocument() As XmlDocument
        For Each t As DataTable In ds.Tables
            If t.Columns.Contains("Node") AndAlso t.Rows.Count > 0 AndAlso TypeOf t.Rows(0)("Node") Is XmlNode Then
                Return CType(t.Rows(0)("Node"), XmlNode).OwnerDocument
            End If
        Next
        Return Nothing
    End Function

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ReloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReloadToolStripMenuItem.Click
        On Error Resume Next
        If File.Exists(fname) = True Then
            ds = New DataSet
            ds.ReadXml(fname)
            If Err.Number = 0 Then
                loadedFile = fname
                DataGrid1.DataSource = ds

                TreeView1.Nodes.Clear()
                Dim dt As DataTable

                ' Only the last table is checked. If it has an "index" column, the tree shows just
                ' that table's name and showXML is not run, so rows carry no XmlNode for editing.
                dt = ds.Tables(ds.Tables.Count - 1)
                If dt.Columns.Contains("index") = True Then
                    TreeView1.Nodes.Add(dt.TableName)
                Else
                    showXML(fname, Me.TreeView1, Me.ds)

                End If
            Else
                MsgBox(Err.Description)
            End If
        Else
            MsgBox("File not found " & fname)
        End If
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        On Error Resume Next
        Dim ofd As New OpenFileDialog
        Dim i As Integer
        ofd.Filter = "xml|*.xml"
        ofd.InitialDirectory = Application.StartupPath
        i = ofd.ShowDialog
        ' The dialog result is not checked. Cancel leaves FileName empty and ends here.
        If ofd.FileName = "" Then
            Exit Sub
        End If
        If File.Exists(ofd.FileName) = True Then
            ds = New DataSet
            ds.ReadXml(ofd.FileName)
            If Err.Number = 0 Then
                loadedFile = ofd.FileName
                fname = ofd.FileName
                DataGrid1.DataSource = ds

                TreeView1.Nodes.Clear()
                Dim dt As DataTable

                dt = ds.Tables(ds.Tables.Count - 1)
                If dt.Columns.Contains("index") = True Then
                    TreeView1.Nodes.Add(dt.TableName)
                Else
                    showXML(ofd.FileName, Me.TreeView1, Me.ds)

                End If
            Else
                MsgBox(Err.Description)
            End If
        Else
            MsgBox("File not found " & ofd.FileName)
        End If
    End Sub

    Private Sub WriteXMLToPLCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WriteXMLToPLCToolStripMenuItem.Click
        Dim tx As TCXMLDATASRVLib.TcXmlDataSrv
        tx = New TCXMLDATASRVLib.TcXmlDataSrv
        On Error Resume Next
        tx.IgnoreOrder = True
        Dim d As XmlDocument = EditedDocument()
        tx.WriteXmlToSymbol("", 801, "", If(d Is Nothing, ds.GetXml, d.DocumentElement.OuterXml), "")
        If Err.Number Then
            MsgBox("Error:" & Err.Number & "/" & Err.Description)
        End If


    End Sub

    Private Sub GenerateXMLFileFromSymbolToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerateXMLFileFromSymbolToolStripMenuItem.Click
        Dim tx As TCXMLDATASRVLib.TcXmlDataSrv
        Dim openfile As OpenFileDialog
        Dim xmlFileName As String
        tx = New TCXMLDATASRVLib.TcXmlDataSrv
        openfile = New OpenFileDialog
        On Error Resume Next

        Dim r As DialogResult
        Dim si As String
        ' InputBox returns an empty string on Cancel, which the test below treats as no input.
        si = InputBox("Symbol Name?:" & vbCrLf & "Globale Variablen z.B. "".Daten.Struct""" & vbCrLf & "Locale Variable z.B. ""Main.Daten.Struct""")

        tx.IgnoreOrder = True
        If si <> "" Then
            openfile.CheckFileExists = False
            openfile.CheckPathExists = True
            openfile.Filter = "xml files (*.xml)|*.xml"
            openfile.DefaultExt = "xml"
            openfile.Multiselect = False
            openfile.ValidateNames = True
            r = openfile.ShowDialog
            If r = Windows.Forms.DialogResult.OK Then
                xmlFileName = openfile.FileName
                ' A name without a drive colon is taken relative to the startup folder. The
                ' backslash is added only when missing, so "data.xml" becomes StartupPath &
                ' "\data.xml".
                If InStr(xmlFileName, ":") = 0 Then
                    If xmlFileName.First() <> "\" Then
                        xmlFileName = "\" & xmlFileName
                    End If
                    xmlFileName = Application.StartupPath & xmlFileName
                End If

                ' CheckFileExists is off, so a new file name may be typed. DefaultExt adds ".xml"
                ' only when no extension is given, so other extensions are rejected here.
                If xmlFileName.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) = False Then
                    MsgBox("Only XML Extensions allowed...!")
                    Exit Sub
                End If
                Dim pname As String = si
                ' si is not empty here, so First() has a character. A leading dot marks a global
                ' variable, and "#" stands in for the dot after Global until the replacements
                ' below.
                If pname.First() = "." Then
                    pname = pname.Insert(0, "Global#")
                Else
                    ' A local name needs at least one dot.
                    If pname.Contains(".") = False Then
                        MsgBox("Plese give a korrect Symbol Name!" & vbCrLf & si & " ins not a correct Symbol Name")
                        Exit Sub

                    End If
                End If
                pname = pname.Insert(0, ".dataentry.")
                ' Dots become slashes for the data server path, then "#" becomes a dot, so the dot
                ' after Global survives. Example: ".Daten.Struct" gives
                ' "/dataentry/Global./Daten/Struct", and "Main.Daten.Struct" gives
                ' "/dataentry/Main/Daten/Struct". Any "#" typed in the symbol name also ends up as
                ' a dot.
                pname = pname.Replace(".", "/")
                pname = pname.Replace("#", ".")
                tx.WriteSymbolToXmlFile("", 801, si, xmlFileName, pname, True)


                If Err.Number Then
                    MsgBox("HEX:" & Hex(Err.Number) & "  " & Err.Description)
                End If
            End If
        End If
    End Sub

    Private Sub ParsePLCPropertyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParsePLCPropertyToolStripMenuItem.Click
        Dim filedialog As New OpenFileDialog
        Dim r As DialogResult
        Dim fname As String
        Dim ret As String
        Dim expo As DrabeVex.TPYDataExport
        Dim tpy As Long
        Dim fld As New System.Windows.Forms.FolderBrowserDialog
        Dim fname2 As String
        expo = New DrabeVex.TPYDataExport
        On Error Resume Next
        Me.UseWaitCursor = True

        filedialog.CheckFileExists = True
        filedialog.CheckPathExists = True
        filedialog.Filter = "tpy files (*.tpy)|*.tpy"
        filedialog.DefaultExt = "tpy"
        filedialog.Multiselect = False
        filedialog.ValidateNames = True
        filedialog.InitialDirectory = Application.StartupPath
        r = filedialog.ShowDialog
        If r = Windows.Forms.DialogResult.OK Then
            fname = filedialog.FileName

            If IsNothing(expo) Then
                MsgBox(Err.Description)
            Else
                tpy = 0

                ' Err is cleared before each call so that, under On Error Resume Next, Err.Number
                ' reflects only that call.
                Err.Clear()
                expo.LoadTPYData(fname)

                If Err.Number Then
                    MsgBox(Err.Description)
                Else
                    If tpy Then
                        Exit Sub
                    Else
                        ret = ""
                        Err.Clear()
                        ret = expo.ExtractDatatypes
                        If Err.Number Then
                            MsgBox(Err.Description)
                        Else
                            Dim ls() As String
                            Dim s As String

                            ls = ret.Split(",")
                            ret = ret.Replace(",", vbTab)

                            PropertyDialog.ListBox1.Items.Clear()
                            For Each s In ls
                                PropertyDialog.ListBox1.Items.Add(s)
                            Next
                            PropertyDialog.ShowDialog()
                            If PropertyDialog.DialogResult = Windows.Forms.DialogResult.OK Then
                                ret = ""
                                If PropertyDialog.ListBox1.SelectedItems.Count > 0 Then
                                    ' Selected type names are joined with commas, the same form
                                    ' ExtractDatatypes returned.
                                    For Each s In PropertyDialog.ListBox1.SelectedItems
                                        If ret = "" Then
                                            ret = s
                                        Else
                                            ret = ret & "," & s
                                        End If
                                    Next
                                    If ret <> "" Then
                                        fld.ShowNewFolderButton = True
                                        fname2 = Application.StartupPath
                                        fld.SelectedPath = fname2
                                        fld.Description = "Please select the application Path, where to generate the XML-Files!"
                                        r = fld.ShowDialog
                                        If r = Windows.Forms.DialogResult.OK Then
                                            fname2 = fld.SelectedPath

                                            tpy = 0
                                            Err.Clear()
                                            expo.WriteXmlData(ret, fname2, True, True)
                                            If Err.Number Then
                                                MsgBox(Err.Description)
                                            Else
                                                tpy = 0
                                                Err.Clear()
                                                ' This uses the .tpy path from the first dialog and
                                                ' the output folder chosen above.
                                                expo.GenerateMessageTask(fname, fname2, 100)
                                                If Err.Number Then
                                                    MsgBox(Err.Description)
                                                Else
                                                    MsgBox("Job successful finished, No error's found!", MsgBoxStyle.Information, "Generate XML from propertys")
                                                End If
                                            End If
                                        End If
                                    Else
                                    End If

                                Else
                                    MsgBox("No selection found!")
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        expo = Nothing
        Me.UseWaitCursor = False
    End Sub

    Private Sub ReadValuesFromPLCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadValuesFromPLCToolStripMenuItem.Click
        Dim tx As TCXMLDATASRVLib.TcXmlDataSrv
        tx = New TCXMLDATASRVLib.TcXmlDataSrv
        On Error Resume Next
        If loadedFile = "" Then Exit Sub
        Err.Clear()
        tx.IgnoreOrder = True
        ' This overwrites the opened file with the controller's current values and then reloads
        ' it.
        tx.WriteSymbolToXmlFile("", 801, "", loadedFile, "", True)
        If Err.Number Then
            MsgBox("Error:" & Err.Number & "/" & Err.Description)
        Else
            If loadedFile <> "" Then
                ds = New DataSet
                ds.ReadXml(loadedFile)
                DataGrid1.DataSource = ds

                TreeView1.Nodes.Clear()
                ' The tree becomes a flat list of table names from plain ReadXml, so these rows
                ' carry no XmlNode for the grid edit handler.
                For Each dt As Object In ds.Tables
                    TreeView1.Nodes.Add(dt.TableName)
                Next
            End If
        End If
    End Sub
#Region "XML"
    Private Sub showXML(ByVal file As String, ByRef trv As TreeView, ByRef ds As DataSet)
        Try
            Dim xDoc As XmlDocument = New XmlDocument()
            ' Without a resolver, Load does not fetch external DTDs or entities.
            xDoc.XmlResolver = Nothing
            xDoc.Load(file)
            ' The root tree node is named after the file without its extension, so every table
            ' name starts with it. For example, file params.xml gives tables like
            ' "params\Axis\Limit".
            trv.Nodes.Add(New TreeNode(Path.GetFileNameWithoutExtension(file)))
            Dim xNode As New TreeNode
            xNode = trv.Nodes(trv.Nodes.Count - 1)
            AddNode(xDoc.DocumentElement, xNode, ds)
            trv.ExpandAll()
        Catch xmlExc As XmlException
            MessageBox.Show(xmlExc.Message)
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try
    End Sub
    Private Sub AddNode(ByRef inXmlNode As XmlNode, ByRef inTreeNode As TreeNode, ByRef ds As DataSet)
        Dim xNode As TreeNode
        Dim xXmlNode As XmlNode
        If inXmlNode.HasChildNodes Then
            Dim nodeList As XmlNodeList = inXmlNode.ChildNodes


            For i1 As Integer = 0 To nodeList.Count - 1
                xXmlNode = inXmlNode.ChildNodes(i1)
                ' An element whose only child is text or CDATA becomes one row in its parent's
                ' table. The row keeps the text node, so a grid edit can set its Value.
                If xXmlNode.ChildNodes.Count = 1 Then
                    Select Case xXmlNode.ChildNodes(0).NodeType
                        Case XmlNodeType.CDATA, XmlNodeType.Text
                            addDataset(ds, inTreeNode.FullPath, xXmlNode.Name, xXmlNode.ChildNodes(0).Value, xXmlNode.ChildNodes(0))
                        Case Else
                            xNode = inTreeNode.Nodes.Add(xXmlNode.Name)
                            AddNode(xXmlNode, xNode, ds)
                    End Select
                Else
                    ' An element with no children becomes a row with a null value, and the row
                    ' keeps the element itself.
                    If xXmlNode.ChildNodes.Count = 0 Then
                        addDataset(ds, inTreeNode.FullPath, xXmlNode.Name, xXmlNode.Value, xXmlNode)

                    Else
                        xNode = inTreeNode.Nodes.Add(xXmlNode.Name)
                        AddNode(xXmlNode, xNode, ds)
                    End If
                End If

            Next
        Else
            If inXmlNode.NodeType = XmlNodeType.Text Then
            Else
                If inXmlNode.NodeType = XmlNodeType.Element Then

                    addDataset(ds, inTreeNode.FullPath, inXmlNode.Name, inXmlNode.InnerXml.Trim, inXmlNode)
                Else
                    addDataset(ds, inTreeNode.FullPath, inXmlNode.Name, inXmlNode.InnerXml.Trim, inXmlNode)


                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' There is one table per tree path, with columns Bezeichnung (element name), Wert (value) and
    ''' Node (source XmlNode). The grid edit handler relies on this column order. Repeated element
    ''' names add one row each. Any exception is swallowed and the row is lost.
    ''' </summary>
    Public Sub addDataset(ByVal ds As DataSet, ByVal tab As String, ByVal Col As String, ByVal val As Object, ByVal n As XmlNode)

        Dim row As DataRow
        Dim tab2 As DataTable
        Try
            If Not ds.Tables.Contains(tab) Then
                tab2 = ds.Tables.Add(tab)
                tab2.Columns.Add("Bezeichnung")
                tab2.Columns.Add("Wert")
                tab2.Columns.Add("Node", GetType(Object))
            Else
                tab2 = ds.Tables(tab)
            End If
            row = tab2.NewRow
            row(0) = Col
            row(1) = val
            row(2) = n

            tab2.Rows.Add(row)

        Catch ex As Exception

        End Try


    End Sub
#End Region

    Private Sub DataGrid1_AfterColEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles DataGrid1.AfterColEdit

    End Sub

    Private Sub DataGrid1_AfterColUpdate(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles DataGrid1.AfterColUpdate
        Try
            ' Column 2 holds the XmlNode that addDataset stored, and column 1 holds its value, so
            ' this works only on tables built by showXML. The edit goes into the XmlDocument
            ' loaded there, not into ds.
            Dim n As XmlNode = DataGrid1(DataGrid1.Row, 2)
            Try
                ' Text and CDATA nodes take Value. Setting Value on an element throws, so empty
                ' elements fall back to InnerText. Any other failure is dropped without notice.
                n.Value = DataGrid1(DataGrid1.Row, 1)
            Catch ex As Exception
                Try
                    n.InnerText = DataGrid1(DataGrid1.Row, 1)
                Catch ex2 As Exception

                End Try
            End Try
            ' The whole owner document is saved to the opened file after every single cell edit.
            n.OwnerDocument.Save(fname)
        Catch ex As Exception

        End Try
    End Sub
End Class
