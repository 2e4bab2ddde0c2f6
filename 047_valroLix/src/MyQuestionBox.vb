''' <summary>
''' Builds a configurable modal question dialog. The first constructor takes a labeltext bundle and
''' turns up to four non-empty option strings into stacked check boxes. When no options are given,
''' it turns the text lines into labels instead, and it relabels or collapses the Yes, No and Cancel
''' buttons. The second constructor makes a single-message notice that shows only the Yes button and
''' can close itself on a timer. Both constructors stack content inside pnlOptions using the running
''' offset ltop and size the form from it. Check box clicks toggle OptionChecked, and each button
''' sets DialogResult before closing, so callers read both after the dialog returns.
''' </summary>
Public Class MyQuestionBox


    ''' <summary>
    ''' Counts the check boxes created or, when there are none, the text labels, and supplies the
    ''' number used in each control's Name and Tag.
    ''' </summary>
    Private withOptions As Integer
    ''' <summary>
    ''' Four flags with indices 0 to 3, one per option slot; only checkBox_Click changes them, so
    ''' callers read them after the dialog closes.
    ''' </summary>
    Public OptionChecked() As Boolean = New Boolean(3) {}

    ''' <summary>
    ''' Parameter bundle for the first constructor: array slots left Nothing or blank are skipped,
    ''' and button texts replace the designer captions only when non-empty.
    ''' </summary>
    Public Class labeltext
        Public DialogHeader As String
        Public DialogCaption As String
        Public DialogOptionText(3) As String
        Public DialogText(3) As String
        Public ButtonText(2) As String
        Public NoAbortKey As Boolean
        Public NoNoKey As Boolean
        Public ShowInTaskBar As Boolean
        Public ShowOnTop As Boolean = False
        Public NotCenteredToScreen As Boolean = False
        Public DialogFont As Font
    End Class

    ''' <summary>
    ''' Lays out controls top to bottom, with ltop holding the next free y offset inside pnlOptions.
    ''' </summary>
    Public Sub New(ByVal msgText As labeltext)
        Dim ltop As Integer = 0
        Dim myDataClass As ProjNetMain.clsAppData = New ProjNetMain.clsAppData   ' um projStyleIcons einzubinden

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        With msgText
            Me.Text = .DialogHeader
            If Not IsNothing(.DialogCaption) AndAlso .DialogCaption.Length > 0 Then
                Me.MyLblCaption.Text = .DialogCaption
            Else
                Me.MyLblCaption.Visible = False
                ' Without a caption, the panel moves up into the caption's place so no empty gap
                ' remains above the content.
                Me.pnlOptions.Location = Me.MyLblCaption.Location
            End If
            ' Removes whatever the designer placed in the panel, so only the generated controls
            ' remain.
            Me.pnlOptions.Controls.Clear()
            'Optionen
            Me.withOptions = 0
            For Each item_h As String In .DialogOptionText
                If Not IsNothing(item_h) AndAlso item_h.Trim.Length > 0 Then
                    Dim ckb As New System.Windows.Forms.CheckBox
                    ckb.Name = "cb" & Me.withOptions.ToString
                    ' Tag numbers count only non-empty entries: options "", "A", "B", Nothing give
                    ' A the Tag 0 and B the Tag 1, and checkBox_Click uses this as the
                    ' OptionChecked index.
                    ckb.Tag = Me.withOptions.ToString
                    ckb.AutoSize = True
                    ckb.Height = 20
                    ckb.Location = New System.Drawing.Point(0, ltop)
                    ckb.TextAlign = ContentAlignment.MiddleLeft
                    ckb.Checked = False
                    ckb.Text = item_h

                    Me.pnlOptions.Controls.Add(ckb)
                    AddHandler ckb.Click, AddressOf checkBox_Click
                    ' Fixed 24-pixel row pitch, so three options end with ltop = 72.
                    ltop = ltop + 24
                    Me.withOptions += 1
                End If
            Next
            ' Text lines appear only when no option was given; otherwise DialogText is ignored
            ' entirely.
            If Me.withOptions = 0 Then
                'kein Label für withOptions -> Text setzen
                For Each item_h As String In .DialogText
                    If Not IsNothing(item_h) AndAlso item_h.Trim.Length > 0 Then
                        Dim lb As New MyTempLabel
                        lb.Name = "lb" & Me.withOptions.ToString
                        lb.Tag = Me.withOptions.ToString
                        lb.AutoSize = True
                        lb.Location = New Point(0, ltop)
                        If .DialogFont IsNot Nothing Then
                            lb.Font = .DialogFont
                        End If
                        lb.TextAlign = ContentAlignment.MiddleLeft
                        lb.Text = item_h

                        Me.pnlOptions.Controls.Add(lb)
                        ' Advances by the measured text height plus 4.5, rounded by CInt; a height
                        ' of 15 gives 19.5, which becomes 20.
                        ltop = CInt(ltop + (GetTextSize(item_h, lb).Height + 0.5 + 4))
                        Me.withOptions += 1
                    End If
                Next
            End If
            'Buton-Text ZUWEISUNG beginnt
            If Not IsNothing(.ButtonText(0)) AndAlso .ButtonText(0).Length > 0 Then Me.Yes_Button.Text = .ButtonText(0)
            ' NoNoKey hides No, collapses its table column to zero width and moves Yes to the
            ' right edge with No's size.
            If Not .NoNoKey Then
                If Not IsNothing(.ButtonText(1)) AndAlso .ButtonText(1).Length > 0 Then Me.No_Button.Text = .ButtonText(1)
            Else
                Me.No_Button.Visible = False
                Me.TableLayoutPanel1.ColumnStyles.Item(1).SizeType = SizeType.Absolute
                Me.TableLayoutPanel1.ColumnStyles.Item(1).Width = 0
                Me.Yes_Button.Dock = DockStyle.Right
                Me.Yes_Button.Size = Me.No_Button.Size
            End If
            ' NoAbortKey hides Cancel the same way, by collapsing column 2 to zero width.
            If .NoAbortKey Then
                Me.Cancel_Button.Visible = False
                Me.TableLayoutPanel1.ColumnStyles.Item(2).SizeType = SizeType.Absolute
                Me.TableLayoutPanel1.ColumnStyles.Item(2).Width = 0
            Else
                If Not IsNothing(.ButtonText(2)) AndAlso .ButtonText(2).Length > 0 Then Me.Cancel_Button.Text = .ButtonText(2)
            End If
            'Buton-Text ZUWEISUNG ende 
            Me.ShowInTaskbar = .ShowInTaskBar
            Me.TopMost = .ShowOnTop
            If .ShowOnTop Then Me.TopMost = False
            ' Height grows with the content: a panel top of 40, three options (72) and a 30-pixel
            ' button row give 40 + 72 + 60 = 172.
            Me.Height = Me.pnlOptions.Location.Y + ltop + 2 * Me.TableLayoutPanel1.Height
            ' With Manual, the form uses its Location instead of a computed start position.
            If .NotCenteredToScreen Then Me.StartPosition = FormStartPosition.Manual
            'Icons zuweisen
            If VisuInBeckhoffstyle(-1) Then
                Me.picInfotext.Image = myDataClass.ConnBuilder.StyleIcons.ImageScalToSize(True,
                                                                                         projStyleIcons.StyleIcons.DefIconNames.Info,
                                                                                         32, 32, False)
                Me.picQuestionmark.Image = myDataClass.ConnBuilder.StyleIcons.ImageScalToSize(True,
                                                                                         projStyleIcons.StyleIcons.DefIconNames.QuestionMark32,
                                                                                         32, 32, False)
            Else
                Me.picInfotext.Image = myDataClass.ConnBuilder.StyleIcons.GetImageFromStyleImageList(False, projStyleIcons.StyleIcons.DefIconNames.Info, 32)
                Me.picQuestionmark.Image = myDataClass.ConnBuilder.StyleIcons.GetImageFromStyleImageList(False, projStyleIcons.StyleIcons.DefIconNames.QuestionMark32, 32)
            End If

        End With

    End Sub

    ''' <summary>
    ''' Notice variant: one message label, only the Yes button (text "Ok" by default), and
    ''' auto-close after displayTime seconds unless displayTime is zero or less.
    ''' </summary>
    Public Sub New(ByVal msgText As String, ByVal dialogHeader As String, Optional ByVal captionText As String = Nothing, Optional ByVal buttonText As String = "Ok", Optional ByVal displayTime As Integer = 20, Optional ByVal showOnTop As Boolean = True)
        Dim ltop As Integer = 0
        Dim myDataClass As ProjNetMain.clsAppData = New ProjNetMain.clsAppData   ' um projStyleIcons einzubinden

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Me.Text = dialogHeader
        If Not IsNothing(captionText) AndAlso captionText.Length > 0 Then
            Me.MyLblCaption.Text = captionText
        Else
            Me.MyLblCaption.Visible = False
            Me.pnlOptions.Location = Me.MyLblCaption.Location
        End If
        Me.pnlOptions.Controls.Clear()

        If Not IsNothing(msgText) AndAlso msgText.Trim.Length > 0 Then
            ' Fixed at 1, so the single label is named lb1.
            Me.withOptions = 1
            Dim lb As New MyTempLabel
            lb.Name = "lb" & Me.withOptions.ToString
            lb.Tag = Me.withOptions.ToString
            lb.AutoSize = True
            lb.Location = New Point(0, ltop)
            lb.TextAlign = ContentAlignment.MiddleLeft
            lb.Text = msgText

            Me.pnlOptions.Controls.Add(lb)
            ' Measures the message with a line break appended, which reserves height for one extra
            ' line below the text.
            ltop = CInt(ltop + (GetTextSize(msgText & vbCrLf, lb).Height + 0.5 + 4))
        End If
        'Buton-Text ZUWEISUNG beginnt
        If Not IsNothing(buttonText) AndAlso buttonText.Length > 0 Then Me.Yes_Button.Text = buttonText

        ' No and Cancel are always hidden here and their columns collapsed, leaving Yes as the
        ' only button.
        Me.No_Button.Visible = False
        Me.TableLayoutPanel1.ColumnStyles.Item(1).SizeType = SizeType.Absolute
        Me.TableLayoutPanel1.ColumnStyles.Item(1).Width = 0
        Me.Yes_Button.Dock = DockStyle.Right
        Me.Yes_Button.Size = Me.Yes_Button.Size

        Me.Cancel_Button.Visible = False
        Me.TableLayoutPanel1.ColumnStyles.Item(2).SizeType = SizeType.Absolute
        Me.TableLayoutPanel1.ColumnStyles.Item(2).Width = 0
        'Buton-Text ZUWEISUNG ende 

        'Icons zuweisen
        If VisuInBeckhoffstyle(-1) Then
            ' This branch uses 48-pixel icons, the other 32-pixel ones.
            Me.picInfotext.Image = myDataClass.ConnBuilder.StyleIcons.ImageScalToSize(True,
                                                                                     projStyleIcons.StyleIcons.DefIconNames.Info,
                                                                                     48, 48, False)
            Me.picQuestionmark.Image = myDataClass.ConnBuilder.StyleIcons.ImageScalToSize(True,
                                                                                     projStyleIcons.StyleIcons.DefIconNames.QuestionMark32,
                                                                                     48, 48, False)
        Else
            Me.picInfotext.Image = myDataClass.ConnBuilder.StyleIcons.GetImageFromStyleImageList(False, projStyleIcons.StyleIcons.DefIconNames.Info, 32)
            Me.picQuestionmark.Image = myDataClass.ConnBuilder.StyleIcons.GetImageFromStyleImageList(False, projStyleIcons.StyleIcons.DefIconNames.QuestionMark32, 32)
        End If
        ' A notice shows only the info icon.
        picQuestionmark.Visible = False
        picInfotext.Visible = True

        Me.ShowInTaskbar = True
        Me.Height = Me.pnlOptions.Location.Y + ltop + 2 * Me.TableLayoutPanel1.Height
        If displayTime > 0 Then
            ' Converts seconds to milliseconds, so the default 20 becomes 20000.
            Me.tmrToDisplay.Interval = displayTime * 1000
            Me.tmrToDisplay.Enabled = True
            Me.TopMost = True
            Me.TopMost = False
        Else
            Me.TopMost = showOnTop
            If showOnTop Then Me.TopMost = False
        End If


    End Sub

    ''' <summary>
    ''' Each button sets DialogResult before closing, so a ShowDialog caller receives Yes, No or
    ''' Cancel.
    ''' </summary>
    Private Sub Yes_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub No_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub checkBox_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Toggles the flag instead of reading Checked, so the flag follows the number of
            ' clicks; a failed Tag conversion or an out-of-range index is swallowed and changes
            ' nothing.
            OptionChecked(CType(CType(sender, CheckBox).Tag, Integer)) = Not OptionChecked(CType(CType(sender, CheckBox).Tag, Integer))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Closes the notice once the display time elapses; any exception during closing or disposing
    ''' is ignored.
    ''' </summary>
    Private Sub tmrToDisplay_Tick(sender As Object, e As EventArgs) Handles tmrToDisplay.Tick
        Try
            Me.Close()
            MyBase.Dispose()
        Catch ex As Exception

        End Try
    End Sub
End Class
