''' <summary>
''' Lets the user choose a C1TrueDBGrid DataViewEnum name from a combo box and returns the choice
''' through setDataView and OK. The constructor fills the combo from the enum names in order and
''' preselects the index passed in as text. The OK button writes the selected index back as text,
''' while Cancel leaves setDataView unchanged. Load creates the form resource object and FormClosing
''' closes it.
''' </summary>
Friend Class frmEditDataView

    Public cFormRes As clsFormRes

    Public setDataView As String     '=DataView
    Public OK As Boolean

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        OK = True

        ' Index 0 is stored as "", and the constructor maps both "" and "0" back to the first
        ' item. Other indexes are stored as decimal text, so index 2 becomes "2".
        If cboDataView.SelectedIndex > 0 Then
            setDataView = cboDataView.SelectedIndex.ToString
        Else
            setDataView = ""
        End If

        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        OK = False
        Me.Close()

    End Sub

    Public Sub New(ByVal dataview As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim DataViewItems() As String
        Dim Item As String

        Try
            setDataView = dataview
        Catch ex As Exception

        End Try
        Try
            DataViewItems = System.Enum.GetNames(GetType(C1.Win.C1TrueDBGrid.DataViewEnum))
            For Each Item In DataViewItems
                cboDataView.Items.Add(Item)
            Next Item
        Catch ex As Exception

        End Try


        Try

            If setDataView = "" Then
                cboDataView.SelectedIndex = 0
            Else
                ' Non-numeric or out-of-range text throws here and the exception is swallowed. The
                ' combo is then left with no selection (index -1), which btnOK stores as "".
                cboDataView.SelectedIndex = CInt(setDataView)
            End If
        Catch ex As Exception

        End Try

        ' Because OK starts as False, closing the dialog with the window's close box counts as a
        ' cancel.
        OK = False

    End Sub

    Private Sub frmEditUserText_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            ' The Catch also covers cFormRes being Nothing when its creation in Load failed.
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmEditUserText_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            cFormRes = New clsFormRes(Me, "EditDataView", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmEditDataView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If Me.WindowState = FormWindowState.Minimized Then
                ' Es wird getrennt ausgewertet, ob es sich um einen modalen oder nicht
                ' modalen Dialog handelt, sonst wird der Eigentümer ebenfalls minimiert.
                If Me.Modal Then
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
