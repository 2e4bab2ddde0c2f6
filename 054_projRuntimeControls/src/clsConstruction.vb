' Gives menu and COM access to a shared collection of runtime forms, colForm, which is not
' declared in this class. The constructor loads forms through getForms. addKonstructionMenus
' builds menu items that carry a form name in Tag, and the private handlers pass that Tag to
' ShowForm, deleteForm or addForm. close shuts the forms first and then cAdsCtrl.
Imports System.Drawing
Imports System.Windows.Forms
Imports projRuntimeControls.modRuntimeControls
<System.Runtime.InteropServices.ProgId("projRuntimeControls.clsConstruction")>
Public Class clsConstruction
    Private WithEvents m As modControls.myToolStripMenuItem
    Private colFrmName As New Collection
    Sub New()
        Try
            getForms(False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The two Try blocks are separate, so an error while closing forms still lets cAdsCtrl be
    ''' closed and released.
    ''' </summary>
    Public Sub close()
        Try
            flagAppEnde = True
            If colForm IsNot Nothing Then
                For Each fr As Form In colForm
                    fr.Close()
                Next
                ' Clearing happens only after the loop, so colForm is not changed while For Each
                ' walks it.
                colForm.Clear()
            End If
        Catch ex As Exception

        End Try
        Try
            If cAdsCtrl IsNot Nothing Then
                cAdsCtrl.close()
                cAdsCtrl = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub showConstrForm(ByVal frmName As String)
        Try
            showForm(frmName)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the menu from scratch on each call. With three forms it holds six top-level items:
    ''' Insert, the Delete submenu with three entries, one blank FloralWhite item, and three Show
    ''' items.
    ''' </summary>
    Public Sub addKonstructionMenus(ByVal menuItem As ToolStripMenuItem)
        flagAdmin = True
        Dim fr As Form
        Dim ItemNew As ToolStripItem
        Dim mm As ToolStripMenuItem
        Try
            menuItem.DropDownItems.Clear()
        Catch ex As Exception

        End Try
        Try
            ItemNew = menuItem.DropDownItems.Add(" Insert new Form", Nothing, AddressOf InsConstrForm)
            mm = CType(menuItem.DropDownItems.Add(" Delete Form", Nothing, Nothing), ToolStripMenuItem)
            For Each fr In colForm
                ItemNew = mm.DropDownItems.Add(fr.Name, Nothing, AddressOf DeleteConstrForm)
                ItemNew.Tag = fr.Name
            Next
            ItemNew = menuItem.DropDownItems.Add("")
            ItemNew.BackColor = Color.FloralWhite
            For Each fr In colForm
                ItemNew = menuItem.DropDownItems.Add(" Show Form " & fr.Name, Nothing, AddressOf showConstrForm)
                ItemNew.Tag = fr.Name
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the colFrmName field itself, refilled from colForm on every call, so a collection a
    ''' caller keeps changes on the next call. It returns Nothing if filling it throws.
    ''' </summary>
    Public Function formsCollection() As Collection
        Dim retColl As Collection = Nothing
        Try
            colFrmName.Clear()
            For Each fr As Form In colForm
                colFrmName.Add(fr.Name)
            Next
            retColl = colFrmName
        Catch ex As Exception

        End Try
        Return retColl
    End Function
    ''' <summary>
    ''' Tag is read late-bound and holds the form name set in addKonstructionMenus.
    ''' </summary>
    Private Sub showConstrForm(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ShowForm(sender.tag)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub DeleteConstrForm(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            deleteForm(sender.tag)
        Catch ex As Exception
            cBuild.msgBoxComm(ex)

        End Try
    End Sub
    Private Sub InsConstrForm(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim frmname As String = InputBox("New Formname")
            ' An empty entry, which is also what Cancel returns, adds no form.
            If frmname <> "" Then
                addForm(frmname)
            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex)

        End Try
    End Sub
End Class
