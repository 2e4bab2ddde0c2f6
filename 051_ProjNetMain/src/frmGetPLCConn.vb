' Edits one PLC connection fragment of the form <PLCVar Name="..." Field="..." XMLFile="..."/> and
' returns it as text. The caller passes the current fragment and a data-source row to edit. edit
' fills the field combo from that table's schema, parses the fragment into the PLC, FIELD and
' XMLFILE fields, and has fillConnString turn them into list items. It then shows the form modally
' and returns ret. Add, Update and Delete change the items in the checked list, and only OK
' rebuilds ret from them. A field that starts with "@" is shown as the plain column name with
' chkLanguage ticked.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Data.OleDb
Partial Friend Class frmGetPLCConn
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One entry of the checked list; the list box shows the text from ToString, so all three
    ''' values are visible to the user.
    ''' </summary>
    Private Class clsListData

        Public plc As String
        Public field As String
        Private xmlFileValue As String
        Public Property xmlfile() As String
            Get
                Return xmlFileValue
            End Get
            Set(value As String)
                xmlFileValue = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return "PLC=" & plc & "  Field=" & [field] & "  XMLFile=" & xmlFileValue
        End Function

    End Class

    ''' <summary>
    ''' Created in Load and released in FormClosing.
    ''' </summary>
    Public cFormRes As clsFormRes
    ''' <summary>
    ''' Starts as the fragment passed to edit, or an empty PLCVar, and only btnOK_Click replaces it,
    ''' so Cancel and Escape return it unchanged.
    ''' </summary>
    Private ret As String
    Private ds As DataSet
    Private dom As XmlDocument
    ''' <summary>
    ''' Raw attribute values parsed by edit and read by fillConnString; PLC and FIELD may hold
    ''' several "~"-separated entries.
    ''' </summary>
    Private PLC, FIELD, XMLFILE As String

    ''' <summary>
    ''' Blocks in ShowDialog until the form closes, then returns ret; r must supply the Path and
    ''' Table columns read by fillcbo.
    ''' </summary>
    Public Function edit(ByVal plcString As String, ByVal r As DataRow) As String

        Dim x As XmlNode
        Dim s As String



        Try
            ' If any of the three columns is missing, the label shows a single space instead.
            Me.lblInfo.Text = r.Item("Region").ToString & vbNewLine & r.Item("File").ToString & vbNewLine & r.Item("Table").ToString
        Catch ex As Exception
            Me.lblInfo.Text = " "
        End Try

        ' The combo is filled first so the field names picked further down can match its items.
        fillcbo(r)
        Me.lstConn.BackColor = Color.FloralWhite
        Me.lstConn.CheckOnClick = True
        Me.lstConn.HorizontalScrollbar = True
        ret = plcString
        Me.txtPLCVar.Text = ""
        Me.cboField.SelectedItem = ""
        PLC = ""
        FIELD = ""
        XMLFILE = ""
        Me.chkLanguage.Checked = False
        If plcString = "" Then
            ' Empty input becomes an empty PLCVar, so parsing gives empty PLC and FIELD and the
            ' list stays empty; this default is also returned on Cancel.
            ret = "<PLCVar Name=" & Chr(34) & Chr(34) & " Field=" & Chr(34) & Chr(34) & "/>"
        End If
        Me.lstConn.Items.Clear()

        'get the PLC and Field attribute from ret
        Try
            dom = New XmlDocument
            ' The fragment is wrapped in a PLCConn root so PLCVar can be found as its child;
            ' malformed XML throws into the empty Catch and leaves the list empty.
            s = "<PLCConn>" & ret & "</PLCConn>"
            dom.LoadXml(s)
            x = dom.SelectSingleNode("PLCConn")
            x = x.SelectSingleNode("PLCVar")
            If Not x Is Nothing Then
                ' A missing Name or Field attribute makes .Value fail on Nothing, which jumps past
                ' fillConnString so no items are added.
                s = x.Attributes("Name").Value
                PLC = s
                s = x.Attributes("Field").Value
                FIELD = s
                Try
                    ' XMLFile is optional and falls back to "" when the attribute is absent.
                    s = x.Attributes("XMLFile").Value
                    XMLFILE = s
                Catch ex As Exception
                    XMLFILE = ""
                End Try
            End If



            fillConnString()
        Catch ex As Exception

        End Try


        Try
            ' The editors are prefilled from the first list item.
            If Me.lstConn.Items.Count > 0 Then
                Dim CurrentItemInList As clsListData = CType(Me.lstConn.Items(0), clsListData)
                Me.txtPLCVar.Text = CurrentItemInList.plc
                Me.txtXMLFile.Text = CurrentItemInList.xmlfile
                Try
                    ' The "@" marker is stripped before selecting, because the combo holds bare
                    ' column names.
                    If CurrentItemInList.field.StartsWith("@") Then
                        Me.chkLanguage.Checked = True
                        Me.cboField.SelectedItem = CurrentItemInList.field.Substring(1)
                    Else
                        Me.cboField.SelectedItem = CurrentItemInList.field
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try


        Me.ShowDialog()


        Return ret
    End Function


    ''' <summary>
    ''' Lists the table's column names by reading only its schema from the database at Path; the
    ''' leading "" item lets the user choose no field, and any failure leaves that as the only item.
    ''' </summary>
    Public Sub fillcbo(ByVal r As DataRow)

        Try
            Me.cboField.Items.Clear()
            Me.cboField.Items.Add("")
            Dim path, table As String
            path = r.Item("Path").ToString
            table = r.Item("Table").ToString

            Dim cn As New OleDbConnection
            cn.ConnectionString = modPublic.getConnString(path)
            Dim ds As New DataSet("dataentry")

            cn.Open()

            ' "]" in the table name is doubled so it stays inside the bracketed identifier: a
            ' table a]b becomes [a]]b].
            Dim da As New OleDbDataAdapter("Select * from [" & Replace(table, "]", "]]") & "]", cn)
            Try
                ' SchemaType.Source creates a DataTable named after the table with its columns but
                ' no rows, which is all the loop below reads.
                da.FillSchema(ds, SchemaType.Source, table)

                For Each column As DataColumn In ds.Tables(table).Columns
                    Me.cboField.Items.Add(column.ColumnName)
                Next

                ds.Clear()
            Finally
                ' Runs even when the schema read throws, so the adapter is disposed and the
                ' connection closed before the outer Catch.
                da.Dispose()
                cn.Close()
            End Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds one list item for each "~"-separated PLC entry and pairs it with the field at the
    ''' same position.
    ''' </summary>
    Public Sub fillConnString()

        Try



            Me.lstConn.Items.Clear()

            Dim plcList(), fieldList() As String
            plcList = Split(PLC, "~")
            fieldList = Split(FIELD, "~")

            Dim i As Integer
            Dim curplc, curfield, s As String
            ' The split branch runs when either list has more than one entry: PLC "A~B~C" with
            ' FIELD "f1~f2" gives items (A,f1), (B,f2) and (C,"").
            If plcList.GetUpperBound(0) > 0 Or fieldList.GetUpperBound(0) > 0 Then
                s = ""
                i = 0
                For Each curplc In plcList


                    curfield = ""
                    ' Fields beyond the number of PLC entries are dropped, and missing ones become
                    ' "". Every item in this branch gets the XMLFile value.
                    If Not fieldList.GetUpperBound(0) < i Then
                        curfield = fieldList(i)
                    End If

                    If s = "" Then
                        s = "PLC=" & curplc & "    Field=" & curfield
                    Else
                        s = s & vbNewLine & "PLC=" & curplc & "    Field=" & curfield

                    End If

                    Dim a As New clsListData
                    a.plc = curplc
                    a.field = curfield
                    a.xmlfile = XMLFILE

                    Me.lstConn.Items.Add(a)

                    i = i + 1
                Next
            Else
                s = "PLC=" & PLC & "   Field=" & FIELD & "   XMLFile=" & XMLFILE

                ' With a single entry, an empty PLC adds no item even if FIELD has a value.
                If Not PLC = "" Then
                    Dim a As New clsListData
                    a.plc = PLC
                    a.field = FIELD
                    a.xmlfile = XMLFILE
                    Me.lstConn.Items.Add(a)

                End If

            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click

        If Me.lstConn.Items.Count = 0 Then
            ' An empty list gives a PLCVar with empty Name and Field and no XMLFile attribute.
            ret = "<PLCVar Name=" & Chr(34) & Chr(34) & " Field=" & Chr(34) & Chr(34) & " />"
        Else
            Dim allPLC, allField, allFilenames As String
            allPLC = ""
            allField = ""
            allFilenames = ""

            For Each li As clsListData In Me.lstConn.Items


                ' Only the first item's XMLFile is kept; the XMLFile values of later items are not
                ' written.
                If li Is Me.lstConn.Items(0) Then
                    allPLC = li.plc
                    allField = li.field
                    allFilenames = li.xmlfile
                Else
                    allPLC = allPLC & "~" & li.plc
                    allField = allField & "~" & li.field
                End If
            Next

            ' SecurityElement.Escape turns characters such as quotes, < and & into entities so the
            ' values cannot break the attribute syntax.
            ret = "<PLCVar Name=" & Chr(34) & System.Security.SecurityElement.Escape(allPLC) & Chr(34) & " Field=" & Chr(34) & System.Security.SecurityElement.Escape(allField) & Chr(34) & " XMLFile=" & Chr(34) & System.Security.SecurityElement.Escape(allFilenames) & Chr(34) & "/>"


        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Releases cFormRes when the form closes; an error, for example when Load failed to create it,
    ''' is ignored.
    ''' </summary>
    Private Sub frmGetPLCConn_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmGetPLCConn_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form like Cancel and leaves ret as it was.
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            e.Handled = True

            Me.Close()
        End If
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Appends a new item from the editors; the "@" marker is only added when a field is selected.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        Dim s As New clsListData
        Dim f As String
        ' Convert.ToString turns a missing selection into "", so the item gets an empty field.
        f = Convert.ToString(Me.cboField.SelectedItem)
        s.plc = Me.txtPLCVar.Text

        If f <> "" Then
            If Me.chkLanguage.Checked Then
                f = "@" & f
            End If
        End If
        s.field = f
        s.xmlfile = Me.txtXMLFile.Text
        Me.lstConn.Items.Add(s)
        Me.lstConn.Refresh()

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If Me.lstConn.Items.Count > 0 Then
            ' Walks from the last index down so a removal does not shift items that have not been
            ' visited yet.
            Dim i As Integer = Me.lstConn.Items.Count - 1

            While Not i < 0

                If Me.lstConn.GetItemChecked(i) Then
                    Me.lstConn.Items.RemoveAt(i)
                Else

                End If


                i -= 1
            End While
        End If


    End Sub

    Private Sub lblConnection_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Failures creating cFormRes are ignored, so the form still opens.
    ''' </summary>
    Private Sub frmGetPLCConn_Load(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            cFormRes = New clsFormRes(Me, "GetPLCConn", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmGetPLCConn_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Try
            ' A minimized modal form is restored, since the caller stays blocked in ShowDialog
            ' until it closes.
            If Me.WindowState = FormWindowState.Minimized Then
                If Me.Modal Then
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
        Catch ex As Exception

        End Try


    End Sub


    ''' <summary>
    ''' Loads the editors from the checked item with the highest index, or from item 0 when none is
    ''' checked.
    ''' </summary>
    Private Sub lstConn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstConn.Click
        Try
            Dim i As Integer = 0

            If Me.lstConn.Items.Count > 0 Then
                i = Me.lstConn.Items.Count - 1

                While Not i < 0

                    Dim CurrentItemInList As clsListData

                    If Me.lstConn.GetItemChecked(i) Then
                        CurrentItemInList = CType(Me.lstConn.Items(i), clsListData)
                        Me.txtPLCVar.Text = CurrentItemInList.plc
                        Me.txtXMLFile.Text = CurrentItemInList.xmlfile

                        Try
                            If CurrentItemInList.field.StartsWith("@") Then
                                Me.chkLanguage.Checked = True
                                Me.cboField.SelectedItem = CurrentItemInList.field.Substring(1)
                            Else
                                ' The language box is unchecked explicitly here, since a previous
                                ' selection may have left it ticked.
                                Me.chkLanguage.Checked = False
                                Me.cboField.SelectedItem = CurrentItemInList.field
                            End If
                        Catch ex As Exception

                        End Try
                        Exit While

                    Else
                        If i = 0 Then

                            CurrentItemInList = CType(Me.lstConn.Items(i), clsListData)
                            Me.txtPLCVar.Text = CurrentItemInList.plc
                            Me.txtXMLFile.Text = CurrentItemInList.xmlfile

                            Try
                                If CurrentItemInList.field.StartsWith("@") Then
                                    Me.chkLanguage.Checked = True
                                    Me.cboField.SelectedItem = CurrentItemInList.field.Substring(1)
                                Else
                                    Me.chkLanguage.Checked = False
                                    Me.cboField.SelectedItem = CurrentItemInList.field
                                End If
                            Catch ex As Exception

                            End Try
                        End If

                    End If


                    i -= 1
                End While
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes the editors into the same item lstConn_Click would pick: the checked item with the
    ''' highest index, or item 0 when none is checked.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Try
            Dim i As Integer = 0

            If Me.lstConn.Items.Count > 0 Then
                i = Me.lstConn.Items.Count - 1

                While Not i < 0

                    Dim CurrentItemInList As clsListData

                    If Me.lstConn.GetItemChecked(i) Then
                        CurrentItemInList = CType(Me.lstConn.Items(i), clsListData)
                        CurrentItemInList.plc = Me.txtPLCVar.Text
                        CurrentItemInList.xmlfile = Me.txtXMLFile.Text


                        Try


                            ' With no selected field ToString fails, so the field is left
                            ' unchanged while plc and xmlfile have already been updated.
                            CurrentItemInList.field = Me.cboField.SelectedItem.ToString

                            If CurrentItemInList.field <> "" Then
                                If Me.chkLanguage.Checked Then
                                    CurrentItemInList.field = "@" & CurrentItemInList.field
                                End If
                            End If

                        Catch ex As Exception

                        End Try
                        Exit While

                    Else
                        If i = 0 Then

                            CurrentItemInList = CType(Me.lstConn.Items(i), clsListData)
                            CurrentItemInList.plc = Me.txtPLCVar.Text
                            CurrentItemInList.xmlfile = Me.txtXMLFile.Text
                            Try


                                CurrentItemInList.field = Me.cboField.SelectedItem.ToString

                                If CurrentItemInList.field <> "" Then
                                    If Me.chkLanguage.Checked Then
                                        CurrentItemInList.field = "@" & CurrentItemInList.field
                                    End If
                                End If

                            Catch ex As Exception

                            End Try

                        End If
                    End If


                    i -= 1
                End While


            End If

            ' Redraws the list after an item's values have been changed in place.
            Me.lstConn.Refresh()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the language box background transparent each time its visibility changes.
    ''' </summary>
    Private Sub chkLanguage_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLanguage.VisibleChanged
        Try
            Me.chkLanguage.BackColor = Color.Transparent
        Catch ex As Exception

        End Try


    End Sub
End Class
