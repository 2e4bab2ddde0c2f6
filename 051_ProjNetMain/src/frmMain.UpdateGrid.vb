' Pushes edits made in the main form's grid back to the data source of the active connection
' (aktClsConn), and optionally hands the result to cWriteMaschdat.writeMaschdat. updateGrid and
' downloadGrid both branch on the connection's viewType: a database table behind a data adapter,
' an XML file written from a DataSet, or XmlNodes edited in place and saved as a document. The
' global flagAutodownload decides whether a write through cWriteMaschdat follows each save. A
' timer polls cHand while the active connection is in the SPSHand region. An errLine event from
' cFormRes recolours and fills the status label lblSPS.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports C1.Win.C1Input
Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1Pdf
Imports C1.Win.C1Report
Imports C1.C1Excel
Imports MsgBox
Imports projTpyParser.cVar
Imports projTpyParser.modTpy
Imports projStyleIcons.modStyleIcons
Imports ProjNetMain.ModTreeView
Imports ProjNetMain.modConst
Imports projADS.modADS
Imports projADS.frmADS
Imports System.Data.OleDb
Imports System.IO.Directory
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports projClsHpline
Imports projFhp
Imports projClsHand
Imports projFIp
Imports projClsProgHost
Imports ProjNetMain.modConnBuilder
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Erfolg is never changed, so every path returns 0. Apart from the guard, col is not used;
    ''' only row selects the record to write back.
    ''' </summary>
    Public Function updateGrid(ByVal row As Integer, ByVal col As Integer) As Integer
        Dim Erfolg As Integer = 0
        If office Then
            Return Erfolg
        End If
        If row < 0 Then
            Return Erfolg
        End If
        If col < 0 Then
            Return Erfolg
        End If
        If Not Me.Visible Then
            Return Erfolg
        End If
        Dim cc As clsConn

        Try
            Dim DBcolName As String = ""
            ' aktClsConn is read inside a Try so that a failing getter shows a message and ends
            ' the update instead of raising.
            cc = aktClsConn
        Catch exP As Exception
            cLog.msgBoxComm(exP, True)
            Return Erfolg
        End Try
        If cc Is Nothing Then
            Return Erfolg
        End If
        Try
            ' If viewType matches none of the three cases, or evaluating it throws, control falls
            ' through to l1 and the database path runs.
            Select Case cc.viewType
                Case clsConn.enumViewType.MDB
                    GoTo l1
                Case clsConn.enumViewType.xml
                    GoTo l2
                Case clsConn.enumViewType.dom
                    GoTo l3
            End Select
        Catch ex As Exception
        End Try
l1:
        Try
            ' Update and UpdateData commit the cell being edited into the bound DataSet, so the
            ' adapter below sees the change.
            grid1.Update()
            grid1.UpdateData()

            ' After the adapter update, only the first row with a non-empty RowError is reported,
            ' together with the UpdateCommand text. The table is then cleared and refilled from
            ' the source, which throws away the local changes that were not saved.
            cc.DbAdap.Update(cc.DbDataSet, cc.DBtable)
            Dim rErr As DataRow
            If cc.DbDataSet.Tables(cc.DBtable).HasErrors Then
                For Each rErr In cc.DbDataSet.Tables(cc.DBtable).GetErrors


                    Dim err As String = rErr.RowError
                    If err <> "" Then
                        cLog.msgBoxComm(rErr.RowError & vbCrLf & cc.DbAdap.UpdateCommand.CommandText)
                        Exit For
                    End If
                Next
                cc.DbDataSet.Tables(cc.DBtable).Clear()
                cc.DbAdap.FillSchema(cc.DbDataSet, SchemaType.Source, cc.DBtable)
                cc.DbAdap.Fill(cc.DbDataSet, cc.DBtable)
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
            cc.DbAdap.FillSchema(cc.DbDataSet, SchemaType.Source, cc.DBtable)
            cc.DbAdap.Fill(cc.DbDataSet, cc.DBtable)
        End Try

        Try
            ' Any failure of the writeMaschdat call is ignored, both here and in the XML branch.
            If flagAutodownload Then
                cWriteMaschdat.writeMaschdat(cConnData.getConnDataRow(cc))
            End If

        Catch ex As Exception
        End Try
        Return Erfolg
l2:

        Try
            grid1.Update()
            grid1.UpdateData()
        Catch ex As Exception
        End Try
        Try
            ' The whole DataSet is written over cc.FileName. A failure in the grid commit above
            ' does not stop this write.
            cc.DbDataSet.WriteXml(cc.FileName)
        Catch exP As Exception
            cLog.msgBoxComm(exP, "Error Update XML-File:" & cc.FileName, True)
        End Try
        Try
            If flagAutodownload Then
                cWriteMaschdat.writeMaschdat(cConnData.getConnDataRow(cc))
            End If

        Catch ex As Exception
        End Try
        Return Erfolg

l3:
        ' di starts as Nothing. If reading the "Node" cell throws, the outer Catch swallows it and
        ' l4 still runs. di.OwnerDocument then throws inside l4's Try, so nothing is saved and no
        ' message appears.
        Dim di As XmlNode = Nothing
        Try
            Try
                grid1.Update()
                grid1.UpdateData()
            Catch ex As Exception
            End Try


            If Not row < 0 Then

                Dim flagWert As Boolean = False
                Dim flagValue As Boolean = False
                Dim DBcolName As String = ""
                DBcolName = grid1.Columns("Node").DataField
                ' The "Node" column holds the XmlNode bound to this row, so the edits below change
                ' the loaded document directly.
                di = CType(grid1.Item(row, "Node"), XmlNode)
                Dim col1 As C1.Win.C1TrueDBGrid.C1DataColumn
                Try
                    ' Setting Value on an element node throws (XmlElement rejects it), so each
                    ' case falls back to InnerText. Every successful write is announced through
                    ' cBuild.firechangeMaschdatValue with the file name and the node's name.
                    Select Case cc.updateType
                        Case clsConn.enumUpdateType.Wert
                            col1 = grid1.Columns("Wert")

                            Try

                                di.Value = grid1.Item(row, "Wert").ToString()
                                cBuild.firechangeMaschdatValue(cc.FileName, di.Name)
                            Catch ex As Exception
                                Try
                                    di.InnerText = grid1.Item(row, "Wert").ToString()
                                    cBuild.firechangeMaschdatValue(cc.FileName, di.Name)
                                Catch

                                End Try
                            End Try

                        Case clsConn.enumUpdateType.Value
                            col1 = grid1.Columns("Value")
                            Try

                                di.Value = grid1.Item(row, "Value").ToString()
                                cBuild.firechangeMaschdatValue(cc.FileName, di.Name)
                            Catch ex As Exception
                                Try
                                    di.InnerText = grid1.Item(row, "Value").ToString()
                                    cBuild.firechangeMaschdatValue(cc.FileName, di.Name)
                                Catch

                                End Try
                            End Try
                        ' The DataField of each grid column is used as an XPath relative to the
                        ' row node. For example, a column with DataField "X" selects the child
                        ' element X, and its first child gets the cell text. When that first child
                        ' is a text node, the name passed on is "#text".
                        Case clsConn.enumUpdateType.Table
                            For Each col1 In grid1.Columns
                                Try
                                    Dim di1 As XmlNode
                                    di1 = di.SelectSingleNode(col1.DataField)
                                    If Not di1 Is Nothing Then
                                        Try
                                            di1.ChildNodes(0).Value = grid1.Item(row, col1.DataField).ToString()
                                            cBuild.firechangeMaschdatValue(cc.FileName, di1.ChildNodes(0).Name)
                                        Catch ex As Exception
                                            Try
                                                di1.InnerText = grid1.Item(row, col1.DataField).ToString()
                                                cBuild.firechangeMaschdatValue(cc.FileName, di1.Name)
                                            Catch exP As Exception
                                                ' The message reports ex, the first failure, rather
                                                ' than the InnerText failure exP.
                                                cLog.msgBoxComm(ex, "Error Write to DOM-File:" & cc.FileName, True)

                                            End Try

                                        End Try
                                    End If
                                Catch exP As Exception
                                    cLog.msgBoxComm(exP, "Error Write to DOM-File:" & cc.FileName, True)
                                End Try
                            Next

                    End Select
                    ' Control reaches the fallback after this jump only if something in the Try
                    ' throws before it, for example a column lookup at the start of a case. An
                    ' updateType that matches no case still jumps to l4 and writes nothing.
                    GoTo l4
                Catch exP As Exception
                End Try
                ' The probe tries "Wert" and then "Value". A flag is set only if its lookup does
                ' not throw. If neither is set, every column is written as in the Table case.
                Try
                    col1 = grid1.Columns("Wert")
                    flagWert = True
                Catch exP As Exception
                    Try

                        col1 = grid1.Columns("Value")
                        flagValue = True
                    Catch

                    End Try
                End Try

                If flagWert Then
                    Try

                        ' The same Value-then-InnerText fallback as in the Wert case above.
                        di.Value = grid1.Item(row, "Wert").ToString()
                        cBuild.firechangeMaschdatValue(cc.FileName, di.Name)
                    Catch ex As Exception
                        Try
                            di.InnerText = grid1.Item(row, "Wert").ToString()
                            cBuild.firechangeMaschdatValue(cc.FileName, di.Name)
                        Catch

                        End Try


                    End Try

                ElseIf flagValue Then
                    Try

                        di.Value = grid1.Item(row, "Value").ToString()
                        cBuild.firechangeMaschdatValue(cc.FileName, di.Name)
                    Catch ex As Exception
                        Try
                            di.InnerText = grid1.Item(row, "Value").ToString()
                            cBuild.firechangeMaschdatValue(cc.FileName, di.Name)
                        Catch

                        End Try

                    End Try

                Else

                    ' This loop does the same as the Table case: each column's DataField is looked
                    ' up as a child path of the row node.
                    For Each col1 In grid1.Columns
                        Try
                            Dim di1 As XmlNode
                            di1 = di.SelectSingleNode(col1.DataField)
                            If Not di1 Is Nothing Then
                                Try
                                    di1.ChildNodes(0).Value = grid1.Item(row, col1.DataField).ToString()
                                    cBuild.firechangeMaschdatValue(cc.FileName, di1.ChildNodes(0).Name)
                                Catch ex As Exception
                                    Try
                                        di1.InnerText = grid1.Item(row, col1.DataField).ToString()
                                        cBuild.firechangeMaschdatValue(cc.FileName, di1.Name)
                                    Catch exP As Exception
                                        cLog.msgBoxComm(ex, "Error Write to DOM-File:" & cc.FileName, True)

                                    End Try

                                End Try
                            End If
                        Catch exP As Exception
                            cLog.msgBoxComm(exP, "Error Write to DOM-File:" & cc.FileName, True)
                        End Try
                    Next
                End If

            End If
        Catch exP As Exception

        End Try
l4:
        Try
            Dim flagUpdate As Boolean = True
            ' Without flagAutodownload, or when cc.flagDownload is False, the document is only
            ' saved to cc.FileName. When both are set, the next step depends on cAds.isRunning.
            If flagAutodownload Then
                If Not cc.flagDownload Then

                    Try
                        di.OwnerDocument.Save(cc.FileName)
                    Catch exP As Exception
                        cLog.msgBoxComm(exP, "Error Update DOM-File:" & cc.FileName, True)
                    End Try
                Else
                    If cAds.isRunning Then

                        ' When cAds is running, the document goes straight to writeMaschdat and is
                        ' not saved to disk here. A throw from this call ends in the outer Catch
                        ' with no message.
                        cWriteMaschdat.writeMaschdat(cConnData.getConnDataRow(cc), di.OwnerDocument)


                    Else
                        Try
                            ' When cAds is not running, the document is saved to file first, and
                            ' then writeMaschdat is called with the connection row only.
                            di.OwnerDocument.Save(cc.FileName)
                        Catch exP As Exception
                            cLog.msgBoxComm(exP, "Error Update DOM-File:" & cc.FileName, True)
                        End Try


                        cWriteMaschdat.writeMaschdat(cConnData.getConnDataRow(cc))
                    End If
                End If
            Else
                Try
                    di.OwnerDocument.Save(cc.FileName)
                Catch exP As Exception
                    cLog.msgBoxComm(exP, "Error Update DOM-File:" & cc.FileName, True)
                End Try


            End If
        Catch exP As Exception

        End Try
        Return Erfolg
    End Function

    ''' <summary>
    ''' downloadGrid uses the same dispatch as updateGrid, including the fall-through to l1 for an
    ''' unmatched viewType. It writes through writeMaschdat without first committing the grid.
    ''' </summary>
    Public Sub downloadGrid()
        Dim cc As clsConn
        Try
            Dim DBcolName As String = ""
            cc = aktClsConn
        Catch exP As Exception
            cLog.msgBoxComm(exP, True)
            Exit Sub
        End Try

        If cc Is Nothing Then Exit Sub
        Try
            Select Case cc.viewType
                Case clsConn.enumViewType.MDB
                    GoTo l1
                Case clsConn.enumViewType.xml
                    GoTo l2
                Case clsConn.enumViewType.dom
                    GoTo l3
            End Select
        Catch ex As Exception
        End Try
l1:


        Try
            cWriteMaschdat.writeMaschdat(cConnData.getConnDataRow(cc))
        Catch ex As Exception
        End Try
        Exit Sub
l2:
        Try
            cWriteMaschdat.writeMaschdat(cConnData.getConnDataRow(cc))
        Catch ex As Exception
        End Try
        Exit Sub
l3:
        Try
            ' For DOM connections the write happens only when cc.flagDownload is set. For MDB and
            ' XML it always happens, and any failure is ignored.
            If cc.flagDownload Then
                cWriteMaschdat.writeMaschdat(cConnData.getConnDataRow(cc))
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' On each tick, PLC values are read only while the form is visible and the active connection's
    ''' region is SPSHand. Every exception is swallowed, so a tick never raises.
    ''' </summary>
    Private Sub tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr.Tick

        Try
            If Not Me.Visible Then
                Exit Sub
            End If
            If aktClsConn Is Nothing Then
                Exit Sub
            End If

            If aktClsConn.region = clsConnBuilder.enumRegion.SPSHand Then
                cHand.readPLCValues(False)
            End If


        Catch ex As Exception
        End Try
    End Sub


    Private Sub cFormRes_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles cFormRes.errLine
        Try

            ' The colours are applied in their own Try, so a failure here does not stop the text
            ' update below.
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor

        Catch ex As Exception

        End Try
        Try
            ' A non-empty bereich gives the text "bereich => meldetext"; for example, "A" and "B"
            ' give "A => B". With bereich empty, an empty meldetext hides the label; otherwise
            ' meldetext is shown alone.
            If Not e.bereich = "" Then
                lblSPS.Text = e.bereich & " => " & e.meldetext

                lblSPS.Visible = True

            Else
                If e.meldetext = "" Then
                    lblSPS.Visible = False

                Else

                    lblSPS.Text = e.meldetext

                    lblSPS.Visible = True
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

End Class
