' A dialog form with up to six labelled text rows whose captions, buttons, file-picker icon and
' parameter drop-down come from a labeltext settings object. It returns OK, Retry (the middle
' button) or Cancel. SetInputMask copies the settings into the controls and private fields, hides
' empty rows 4 and 5 and shrinks the form. Clicking the icon or choosing a parameter inserts text
' into the row stored during setup, and drop-down choices are passed to the optional callback so
' the caller can adjust the form. SetInputMask must run before those handlers, since they read the
' fields it sets.
Imports System.ComponentModel

Public Class MyResourceInputBox

    ''' <summary>
    ''' Settings carrier for SetInputMask. Label holds one caption per row 0 to 5. ButtonText index
    ''' 0 is the OK button, 1 the middle Copy button and 2 the Cancel button. An empty Label(4) or
    ''' Label(5) hides that row, an empty ButtonText(1) hides the middle button, and an empty
    ''' SelectedFilePath hides the file icon.
    ''' </summary>
    Public Class labeltext
        '
        Public DialogHeader As String = ""
        Public DialogCaption As String = ""
        Public Label() As String = {"", "", "", "", "", ""}
        Public ButtonText() As String = {"", "", ""}
        '
        Public SelectedFilePath As String = ""
        Public SelectFileFilter As String = ""
        Public FileDialogDescriptionen As String = ""
        ''' <summary>
        ''' Row index that sets the icon's vertical position (53 + 40 * row) and chooses which row
        ''' receives the picked path. The position is applied even when the icon stays hidden.
        ''' </summary>
        Public SelectIconYRow As Integer
        Public SelectFullPath As Boolean = True
        '
        Public SelectParamYRow As Integer = -1
        '
        Public addressOf_SetDefaultDropDownSelect As SetDefaultDropDownSelect
    End Class

    ''' <summary>
    ''' Receives 0 to 3 for a choice in a row drop-down, 999 for the parameter drop-down and -1 for
    ''' any other sender. inpBox is the dialog itself, so the callee can change its controls.
    ''' </summary>
    Public Delegate Sub SetDefaultDropDownSelect(ByVal fieldIndex As Integer, _
                                             ByVal dropDownSelect As String, _
                                             ByRef inpBox As MyResourceInputBox)

    ''' <summary>
    ''' Copied from labeltext by SetInputMask and read later by the click handlers. If no file path
    ''' was given, they keep their defaults.
    ''' </summary>
    Private selPath As String
    Private selFilter As String
    Private fileDialogDescr As String
    Private fileDialogRow As Integer
    Private selFullPath As Boolean
    '
    Private paramDialogRow As Integer
    Private addrOf_SetDefaultDropDownSelect As SetDefaultDropDownSelect

    ''' <summary>
    ''' Builds the controls and starts hidden. No settings are applied, so SetInputMask has to be
    ''' called before the handlers are used.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()

        Me.Visible = False
        '
    End Sub

    ''' <summary>
    ''' Builds the controls and applies the given settings at once.
    ''' </summary>
    Public Sub New(lbltext As labeltext)

        MyBase.New()

        InitializeComponent()

        '
        Me.SetInputMask(lbltext)

    End Sub

    ''' <summary>
    ''' Any exception is swallowed, so a failure part-way leaves the form set up only as far as it
    ''' got. Each hidden row shrinks the form by the combo height plus 19. For a combo 21 pixels
    ''' tall that is 40, matching the 40-pixel row spacing used below.
    ''' </summary>
    Public Sub SetInputMask(lbltext As labeltext)
        Try
            Dim loc As Point = New Point
            Dim si As Size = New Size
            '
            Dim clA As New ProjNetMain.clsAppData

            With lbltext
                Me.Text = .DialogHeader
                Me.MyLblCaption.Text = .DialogCaption
                '
                Me.MyLblLabel0.Text = .Label(0)
                Me.MyLblLabel1.Text = .Label(1)
                Me.MyLblLabel2.Text = .Label(2)
                Me.MyLblLabel3.Text = .Label(3)
                Me.MyLblLabel4.Text = .Label(4)
                Me.MyLblLabel5.Text = .Label(5)
                '
                Me.OK_Button.Text = .ButtonText(0)
                Me.Cancel_Button.Text = .ButtonText(2)
                '
                Me.cmbLabel0.Items.Clear()
                ' All row boxes become Simple-style text fields. Their items are cleared on every
                ' call, so calling again on the same form keeps no old entries.
                Me.cmbLabel0.DropDownStyle = ComboBoxStyle.Simple
                '
                Me.cmbLabel1.Items.Clear()
                Me.cmbLabel1.DropDownStyle = ComboBoxStyle.Simple
                '
                Me.cmbLabel2.Items.Clear()
                Me.cmbLabel2.DropDownStyle = ComboBoxStyle.Simple
                '
                Me.cmbLabel3.Items.Clear()
                Me.cmbLabel3.DropDownStyle = ComboBoxStyle.Simple
                '
                Me.cmbLabel4.Items.Clear()
                Me.cmbLabel4.DropDownStyle = ComboBoxStyle.Simple
                ' Only the combo is hidden here; the caption is already empty, so the row appears
                ' blank.
                If .Label(4) Is Nothing OrElse .Label(4).Length = 0 Then
                    Me.cmbLabel4.Visible = False
                    si = Me.Size
                    si.Height -= Me.cmbLabel4.Height + 19
                    Me.Size = si
                Else
                    Me.cmbLabel4.Visible = True
                End If
                '
                Me.cmbLabel5.Items.Clear()
                Me.cmbLabel5.DropDownStyle = ComboBoxStyle.Simple

                If .Label(5) Is Nothing OrElse .Label(5).Length = 0 Then
                    Me.cmbLabel5.Visible = False
                    si = Me.Size
                    si.Height -= Me.cmbLabel5.Height + 19
                    Me.Size = si
                Else
                    ' When row 4 is hidden but row 5 is shown, row 5 moves into row 4's place so
                    ' no gap remains.
                    If Not Me.cmbLabel4.Visible Then
                        Me.MyLblLabel5.Location = Me.MyLblLabel4.Location
                        Me.cmbLabel5.Location = Me.cmbLabel4.Location
                    End If
                    Me.cmbLabel5.Visible = True
                End If
                '
                loc = Me.pbGetFileName.Location
                ' Example: SelectIconYRow = 2 gives Y = 53 + 80 = 133.
                loc.Y = 53 + 40 * .SelectIconYRow
                Me.pbGetFileName.Location = loc
                '
                If .SelectedFilePath.Length = 0 Then
                    Me.pbGetFileName.Visible = False
                Else
                    Me.pbGetFileName.Visible = True
                    selPath = .SelectedFilePath
                    If .SelectFileFilter.Length > 0 Then
                        selFilter = .SelectFileFilter
                    Else
                        ' Fallback filter that matches every file name.
                        selFilter = "Anyone: (*.*)|*.*"
                    End If
                    fileDialogDescr = .FileDialogDescriptionen
                    fileDialogRow = .SelectIconYRow
                    selFullPath = .SelectFullPath
                End If
                '
                Me.cmbGetParameter.Items.Clear()
                ' DropDownList lets the user pick only listed items. The list is emptied here, so
                ' the caller fills it after setup.
                Me.cmbGetParameter.DropDownStyle = ComboBoxStyle.DropDownList
                If (.SelectParamYRow >= 0) Then
                    loc = Me.cmbGetParameter.Location
                    ' Example: SelectParamYRow = 3 puts the drop-down 120 pixels below the first
                    ' row.
                    loc.Y = Me.cmbLabel0.Location.Y + 40 * .SelectParamYRow
                    Me.cmbGetParameter.Location = loc
                    Me.cmbGetParameter.Visible = True
                    paramDialogRow = .SelectParamYRow
                Else
                    Me.cmbGetParameter.Visible = False
                End If
                '
                If Not .ButtonText(1) Is Nothing AndAlso .ButtonText(1).Length > 0 Then
                    Me.Copy_Button.Text = .ButtonText(1)
                Else
                    Me.Copy_Button.Visible = False
                    Me.TableLayoutPanel1.ColumnStyles(1).SizeType = SizeType.Absolute
                    Me.TableLayoutPanel1.ColumnStyles(1).Width = 0
                End If
                '
                If Not .addressOf_SetDefaultDropDownSelect Is Nothing Then
                    Me.addrOf_SetDefaultDropDownSelect = .addressOf_SetDefaultDropDownSelect
                End If
                '
                Dim imgVisu As Integer = -1
                ' When this check returns True, the icon is a 48x48 scaled image; otherwise it is
                ' a 32-pixel image from the style image list.
                If modABTools.VisuInBeckhoffstyle(imgVisu) Then
                    '
                    Me.pbGetFileName.Image = clA.ConnBuilder.StyleIcons.ImageScalToSize(True, projStyleIcons.StyleIcons.DefIconNames.ApplicationFileOpen, 48, 48, False)
                    '
                Else
                    '
                    Me.pbGetFileName.Image = clA.ConnBuilder.StyleIcons.GetImageFromStyleImageList(False, projStyleIcons.StyleIcons.DefIconNames.ApplicationFileOpen, 32)
                    '
                End If
            End With
            '
        Catch ex As Exception

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Copies the items into a string array, sorts it with Array.Sort's default string comparison,
    ''' then clears the collection and adds the items back in order. Duplicates are kept. An empty
    ''' collection returns early, and any exception is swallowed.
    ''' </summary>
    Public Sub SortComboxItems(ByRef cmbitems As ComboBox.ObjectCollection)
        Try
            If cmbitems.Count <= 0 Then
                Exit Sub
            End If
            Dim i As Integer = -1
            ' Sized exactly to the item count, so each index from 0 to Count - 1 is filled once.
            Dim myStuff(cmbitems.Count - 1) As String
            For Each sitm As String In cmbitems
                i += 1
                myStuff(i) = sitm
            Next
            Array.Sort(myStuff)
            cmbitems.Clear()
            For Each sitm As String In myStuff
                cmbitems.Add(sitm)
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Inserts addText plus a trailing space at the end of the current selection. Example: text
    ''' "abc" with the caret after "a" and no selection, inserting "X", gives "aX bc". Row 2 instead
    ''' appends a leading space and the text at the very end. An index outside 0 to 5 changes
    ''' nothing.
    ''' </summary>
    Private Sub addTextToTextField(ByVal index As Integer, ByVal addText As String)
        Try
            ' insert text at selection
            Select Case index
                Case 0
                    With Me.cmbLabel0
                        .Text = .Text.Insert(.SelectionStart + .SelectionLength, addText & " ")
                    End With
                Case 1
                    With Me.cmbLabel1
                        .Text = .Text.Insert(.SelectionStart + .SelectionLength, addText & " ")
                    End With
                Case 2
                    With Me.cmbLabel2
                        .Text = .Text.Insert(0 + (.Text.Length), " " & addText)
                    End With
                Case 3
                    With Me.cmbLabel3
                        .Text = .Text.Insert(.SelectionStart + .SelectionLength, addText & " ")
                    End With
                Case 4
                    With Me.cmbLabel4
                        .Text = .Text.Insert(.SelectionStart + .SelectionLength, addText & " ")
                    End With
                Case 5
                    With Me.cmbLabel5
                        .Text = .Text.Insert(.SelectionStart + .SelectionLength, addText & " ")
                    End With
                Case Else
            End Select
        Catch ex As Exception

        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Removes leading and trailing spaces, including the separators left by addTextToTextField.
    ''' Only OK and Copy call this, so after Cancel the text stays as typed.
    ''' </summary>
    Private Sub trimTextFields()
        Me.cmbLabel0.Text = Me.cmbLabel0.Text.Trim
        Me.cmbLabel1.Text = Me.cmbLabel1.Text.Trim
        Me.cmbLabel2.Text = Me.cmbLabel2.Text.Trim
        Me.cmbLabel3.Text = Me.cmbLabel3.Text.Trim
        Me.cmbLabel4.Text = Me.cmbLabel4.Text.Trim
        Me.cmbLabel5.Text = Me.cmbLabel5.Text.Trim
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.trimTextFields()
        ' DialogResult is set before Close so a caller using ShowDialog receives it.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Copy_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Copy_Button.Click
        Me.trimTextFields()
        ' The middle button reports Retry, so callers can tell it apart from OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' No trimming on Cancel, because the input is being discarded.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub getFileName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbGetFileName.Click
        '
        Try
            Dim selPt As String = ""
            ' Passes the path, filter, description and full-path flag stored by SetInputMask. Only
            ' when getFilePath returns True is its output selPt inserted into the icon's row.
            Dim bRet As Boolean = getFilePath(Me.selPath, selPt, Me.selFilter, _
                                               Me.fileDialogDescr, Me.selFullPath, False)
            If bRet Then
                addTextToTextField(Me.fileDialogRow, selPt)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the chosen parameter into the row given by SelectParamYRow, then tells the callback
    ''' with field index 999. Any exception is swallowed.
    ''' </summary>
    Private Sub cmbGetParameter_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbGetParameter.SelectedIndexChanged
        Try
            If Me.cmbGetParameter.SelectedItem.ToString.Length > 0 Then
                addTextToTextField(Me.paramDialogRow, Me.cmbGetParameter.SelectedItem.ToString)
                If Not Me.addrOf_SetDefaultDropDownSelect Is Nothing Then
                    Me.addrOf_SetDefaultDropDownSelect.Invoke(999, Me.cmbGetParameter.SelectedItem.ToString, Me)
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Handles the drop-downs of rows 0 to 3 only. Select Case True takes the first branch whose
    ''' sender matches and passes that row's index and chosen text to the callback.
    ''' </summary>
    Private Sub cmbLabel_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbLabel0.SelectedIndexChanged, _
                                                                                              cmbLabel1.SelectedIndexChanged, _
                                                                                              cmbLabel2.SelectedIndexChanged, _
                                                                                              cmbLabel3.SelectedIndexChanged
        ' Hier gibt es die Möglichkeit einen weiteren Indikator in den Zeilen 4 und 5 zu setzen
        Try
            If Not Me.addrOf_SetDefaultDropDownSelect Is Nothing Then
                Select Case True
                    Case (sender Is Me.cmbLabel0)
                        Me.addrOf_SetDefaultDropDownSelect.Invoke(0, Me.cmbLabel0.SelectedItem.ToString, Me)
                    Case (sender Is Me.cmbLabel1)
                        Me.addrOf_SetDefaultDropDownSelect.Invoke(1, Me.cmbLabel1.SelectedItem.ToString, Me)
                    Case (sender Is Me.cmbLabel2)
                        Me.addrOf_SetDefaultDropDownSelect.Invoke(2, Me.cmbLabel2.SelectedItem.ToString, Me)
                    Case (sender Is Me.cmbLabel3)
                        Me.addrOf_SetDefaultDropDownSelect.Invoke(3, Me.cmbLabel3.SelectedItem.ToString, Me)
                    Case Else
                        Me.addrOf_SetDefaultDropDownSelect.Invoke(-1, CType(sender, ComboBox).SelectedItem.ToString, Me)
                End Select
                '
            End If
        Catch ex As Exception

        Finally

        End Try
    End Sub

End Class
