''' <summary>
''' A dialog that collects up to four text entries, or shows a selection grid instead, configured
''' from a labeltext object. SetInputMask copies the header, caption, labels, initial texts and
''' button captions onto the designer controls. It hides fields whose label is empty and shrinks the
''' form to match, and it moves everything down when the caption spans several lines. OK trims all
''' four fields and closes with DialogResult.OK, while Cancel closes with DialogResult.Cancel.
''' Activation and Return keys move focus through the visible fields in order, ending on the OK
''' button.
''' </summary>
Public Class MyDataInputBox
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Settings passed to SetInputMask: index i of Label and inpText belongs to field slot i (0 to
    ''' 3), and entries past index 3 are ignored. ButtonText holds two entries, 0 for OK and 1 for
    ''' Cancel, and both start as Nothing so the designer captions stay.
    ''' </summary>
    Public Class labeltext
        Public DialogHeader As String
        Public DialogCaption As String
        Public Label() As String = {"", "", "", ""}
        Public inpText() As String = {"", "", "", ""}
        Public ButtonText(1) As String
        ''' <summary>
        ''' When True, all four text fields are hidden and the grid is shown in their place.
        ''' </summary>
        Public showSelectBox As Boolean = False
    End Class

    ''' <summary>
    ''' Leaves the designer layout unchanged; SetInputMask must be called before showing to get a
    ''' configured layout.
    ''' </summary>
    Public Sub New()
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Visible = False
    End Sub
    ''' <summary>
    ''' InitializeComponent must run first because SetInputMask reads and moves the controls it
    ''' creates.
    ''' </summary>
    Public Sub New(ByRef lbltext As labeltext)
        Dim tmpsize As New System.Drawing.Size
        Dim inpText() As String = {"", "", "", ""}
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        SetInputMask(lbltext)
    End Sub
    ''' <summary>
    ''' Every size and position change is relative to the current layout, so each call adds its
    ''' shifts and shrinkages on top of the previous ones.
    ''' </summary>
    Public Sub SetInputMask(ByRef lbltext As labeltext)
        Dim tmpsize As New System.Drawing.Size
        ' Local copy padded to four empty strings, so a shorter lbltext.inpText leaves the
        ' remaining fields empty.
        Dim inpText() As String = {"", "", "", ""}
        Dim i As Integer
        Dim shiftYvalue As Integer = 0
        Me.Text = lbltext.DialogHeader
        Me.MyLblCaption.Text = lbltext.DialogCaption
        ' A multi-line caption pushes the labels, fields and grid down by the measured caption
        ' height plus one text line. For example, a caption measuring 26 with a line height of 13
        ' shifts everything by about 39 and grows the form by the same amount.
        If lbltext.DialogCaption.Contains(New String(vbNewLine.ToCharArray)) Then
            shiftYvalue += modABTools.GetTextSize(MyLblCaption.Text, MyLblCaption).Height + 0.5
            shiftYvalue += modABTools.GetTextSize("8", MyLblCaption).Height + 0.5
            Me.Height += shiftYvalue
            MyLblLabel0.Location = New Point(MyLblLabel0.Location.X, MyLblLabel0.Location.Y + shiftYvalue)
            MyLblLabel1.Location = New Point(MyLblLabel1.Location.X, MyLblLabel1.Location.Y + shiftYvalue)
            MyLblLabel2.Location = New Point(MyLblLabel2.Location.X, MyLblLabel2.Location.Y + shiftYvalue)
            MyLblLabel3.Location = New Point(MyLblLabel3.Location.X, MyLblLabel3.Location.Y + shiftYvalue)
        End If

        If lbltext.Label IsNot Nothing Then
            ' If Label has fewer than four entries, the remaining labels keep their designer text
            ' and so decide on their own whether their field is shown.
            For i = 0 To lbltext.Label.Length - 1
                Select Case i
                    Case 0
                        MyLblLabel0.Text = lbltext.Label(i)
                    Case 1
                        MyLblLabel1.Text = lbltext.Label(i)
                    Case 2
                        MyLblLabel2.Text = lbltext.Label(i)
                    Case 3
                        MyLblLabel3.Text = lbltext.Label(i)
                End Select
            Next
        End If
        If lbltext.inpText IsNot Nothing Then
            For i = 0 To lbltext.inpText.Length - 1
                Select Case i
                    Case 0
                        inpText(0) = lbltext.inpText(i)
                    Case 1
                        inpText(1) = lbltext.inpText(i)
                    Case 2
                        inpText(2) = lbltext.inpText(i)
                    Case 3
                        inpText(3) = lbltext.inpText(i)
                End Select
            Next
        End If


        ' check and set input text 0
        Me.cmbLabel0.Items.Clear()
        Me.cmbLabel0.DropDownStyle = ComboBoxStyle.Simple
        ' A field is hidden when its label is empty or grid mode is on, and each hidden field
        ' takes its own height plus 19 off the form. With only two labels set, two fields are
        ' hidden and the form loses twice that amount.
        If MyLblLabel0.Text.Length = 0 OrElse lbltext.showSelectBox Then
            cmbLabel0.Visible = False
            tmpsize = Me.Size
            tmpsize.Height -= (Me.cmbLabel0.Height + 19)
            Me.Size = tmpsize

        Else
            ' Only visible fields need the shift; the labels were already moved above.
            If shiftYvalue > 0 Then
                cmbLabel0.Location = New Point(cmbLabel0.Location.X, cmbLabel0.Location.Y + shiftYvalue)
            End If
            Me.cmbLabel0.Text = inpText(0)
            cmbLabel0.Visible = True
        End If

        ' check and set input text 1
        Me.cmbLabel1.Items.Clear()
        Me.cmbLabel1.DropDownStyle = ComboBoxStyle.Simple
        If MyLblLabel1.Text.Length = 0 OrElse lbltext.showSelectBox Then
            cmbLabel1.Visible = False
            tmpsize = Me.Size
            tmpsize.Height -= (Me.cmbLabel1.Height + 19)
            Me.Size = tmpsize

        Else
            If shiftYvalue > 0 Then
                cmbLabel1.Location = New Point(cmbLabel1.Location.X, cmbLabel1.Location.Y + shiftYvalue)
            End If
            Me.cmbLabel1.Text = inpText(1)
            cmbLabel1.Visible = True
        End If

        ' check and set input text 2
        Me.cmbLabel2.Items.Clear()
        Me.cmbLabel2.DropDownStyle = ComboBoxStyle.Simple
        If MyLblLabel2.Text.Length = 0 OrElse lbltext.showSelectBox Then
            cmbLabel2.Visible = False
            tmpsize = Me.Size
            tmpsize.Height -= (Me.cmbLabel2.Height + 19)
            Me.Size = tmpsize
        Else
            If shiftYvalue > 0 Then
                cmbLabel2.Location = New Point(cmbLabel2.Location.X, cmbLabel2.Location.Y + shiftYvalue)
            End If
            Me.cmbLabel2.Text = inpText(2)
            cmbLabel2.Visible = True
        End If

        ' check and set input text 3
        Me.cmbLabel3.Items.Clear()
        Me.cmbLabel3.DropDownStyle = ComboBoxStyle.Simple
        If MyLblLabel3.Text.Length = 0 OrElse lbltext.showSelectBox Then
            cmbLabel3.Visible = False
            tmpsize = Me.Size
            tmpsize.Height -= (Me.cmbLabel3.Height + 19)
            Me.Size = tmpsize
        Else
            If shiftYvalue > 0 Then
                cmbLabel3.Location = New Point(cmbLabel3.Location.X, cmbLabel3.Location.Y + shiftYvalue)
            End If
            Me.cmbLabel3.Text = inpText(3)
            cmbLabel3.Visible = True

        End If
        Me.gridSelectList.Columns.Clear()
        ' Without the grid, it is collapsed to height 20 and the form grows by 10. In grid mode it
        ' is 200 high and as wide as the first field. It sits at the first field's position plus
        ' the caption shift, because that hidden field was never moved, and the form grows by 219.
        If lbltext.showSelectBox = False Then
            Me.gridSelectList.Visible = False
            tmpsize = Me.gridSelectList.Size
            tmpsize.Height = 20
            Me.gridSelectList.Size = tmpsize
            tmpsize = Me.Size
            tmpsize.Height += 10
            Me.Size = tmpsize
        Else
            tmpsize = Me.gridSelectList.Size
            tmpsize.Height = 200
            tmpsize.Width = Me.cmbLabel0.Width
            Me.gridSelectList.Size = tmpsize
            Me.gridSelectList.Location = New Point(Me.cmbLabel0.Location.X, Me.cmbLabel0.Location.Y + shiftYvalue)
            tmpsize = Me.Size
            tmpsize.Height += Me.gridSelectList.Height + 19
            Me.Size = tmpsize
            Me.gridSelectList.Visible = True
        End If

        ' Nothing or an empty caption keeps the button's existing text.
        If lbltext.ButtonText(0) IsNot Nothing AndAlso lbltext.ButtonText(0).Length > 0 Then Me.OK_Button.Text = lbltext.ButtonText(0)
        If lbltext.ButtonText(1) IsNot Nothing AndAlso lbltext.ButtonText(1).Length > 0 Then Me.Cancel_Button.Text = lbltext.ButtonText(1)

    End Sub
    ''' <summary>
    ''' Called only from the OK path, so the caller reads trimmed values after OK while Cancel
    ''' leaves the texts as typed.
    ''' </summary>
    Private Sub trimTextFields()
        Me.cmbLabel0.Text = Me.cmbLabel0.Text.Trim
        Me.cmbLabel1.Text = Me.cmbLabel1.Text.Trim
        Me.cmbLabel2.Text = Me.cmbLabel2.Text.Trim
        Me.cmbLabel3.Text = Me.cmbLabel3.Text.Trim
    End Sub
    ''' <summary>
    ''' The texts are trimmed before the result is set, so they are already final when the dialog
    ''' closes.
    ''' </summary>
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        trimTextFields()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs each time the form becomes active and focuses the first visible input in slot order,
    ''' falling back to the grid. Any exception from Focus is swallowed.
    ''' </summary>
    Private Sub MyDataInputBox_Activated(sender As Object, e As System.EventArgs) Handles MyBase.Activated
        Try


            If cmbLabel0.Visible Then
                cmbLabel0.Focus()
            ElseIf cmbLabel1.Visible Then
                cmbLabel1.Focus()
            ElseIf cmbLabel2.Visible Then
                cmbLabel2.Focus()
            ElseIf cmbLabel3.Visible Then
                cmbLabel3.Focus()
            ElseIf gridSelectList.Visible Then
                gridSelectList.Focus()
            End If

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Return moves focus to the next visible field, skipping hidden ones, or to the OK button
    ''' after the last one. Clearing SelectionLength drops any highlighted text, and Handled keeps
    ''' the key from being processed further.
    ''' </summary>
    Private Sub cmbLabel0_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbLabel0.KeyDown
        Try
            If e.KeyCode = Keys.Return Then
                cmbLabel0.SelectionLength = 0
                If cmbLabel1.Visible Then
                    cmbLabel1.Focus()
                ElseIf cmbLabel2.Visible Then
                    cmbLabel2.Focus()
                ElseIf cmbLabel3.Visible Then
                    cmbLabel3.Focus()
                Else
                    Me.OK_Button.Focus()
                End If
                e.Handled = True
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Same Return handling as field 0, starting the search at field 2.
    ''' </summary>
    Private Sub cmbLabel1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbLabel1.KeyDown
        Try
            If e.KeyCode = Keys.Return Then
                cmbLabel1.SelectionLength = 0
                If cmbLabel2.Visible Then
                    cmbLabel2.Focus()
                ElseIf cmbLabel3.Visible Then
                    cmbLabel3.Focus()
                Else
                    Me.OK_Button.Focus()
                End If
                e.Handled = True
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Same Return handling, with only field 3 left before the OK button.
    ''' </summary>
    Private Sub cmbLabel2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbLabel2.KeyDown
        Try
            If e.KeyCode = Keys.Return Then
                cmbLabel2.SelectionLength = 0
                If cmbLabel3.Visible Then
                    cmbLabel3.Focus()
                Else
                    Me.OK_Button.Focus()
                End If
                e.Handled = True
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The last field always hands focus to the OK button on Return.
    ''' </summary>
    Private Sub cmbLabel3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbLabel3.KeyDown
        Try
            If e.KeyCode = Keys.Return Then
                cmbLabel3.SelectionLength = 0
                Me.OK_Button.Focus()
                e.Handled = True
            End If
        Catch
        End Try
    End Sub

End Class
