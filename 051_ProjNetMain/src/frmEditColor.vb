''' <summary>
''' Dialog form for editing one color, held in setColor as a decimal signed ARGB integer string or
''' empty, together with a variable name taken from txtPLCVar. The color can be set by the system
''' color picker, by a combo entry (grid color or named system color), or by typing decimal or hex
''' text. Each of these paths writes setColor and then calls initColorControls, which repaints the
''' preview label, text box and hex label from it. The caller reads OK, setColor and setConnectVar
''' after the form closes. cFormRes is created in Load and released in FormClosing.
''' </summary>
Friend Class frmEditColor
    Public cFormRes As clsFormRes
    Public setColor As String
    Public setConnectVar As String
    Public OK As Boolean
    ''' <summary>
    ''' Set when txtDezimalColor gets focus or a key press, and cleared once the typed text has been
    ''' applied; while it is set, btnOK applies the text instead of closing.
    ''' </summary>
    Private setDezColor As Boolean

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' With the flag set, this click only commits the typed value and leaves the dialog open; a
        ' second click then closes it with OK = True.
        If setDezColor = True Then
            getDezColor()
            Try
                initColorControls()
            Catch ex As Exception
            End Try
            setDezColor = False
        Else
            OK = True
            setConnectVar = txtPLCVar.Text
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        OK = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' color is expected to be a decimal Int32 string or empty; any failure is swallowed so the
    ''' dialog still opens with whatever was set.
    ''' </summary>
    Public Sub New(ByVal color As String, ByVal connectVar As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Try
            setColor = color
            setConnectVar = connectVar
            txtPLCVar.Text = connectVar
            OK = False
            initColorControls()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Converts the text box to a decimal ARGB string in setColor. An unparseable entry, or one
    ''' that throws, sets setColor to empty.
    ''' </summary>
    Private Sub getDezColor()
        Dim tmpStr As String
        Dim tmpLng As Long
        Try
            ' IsNumeric also accepts "&h..." literals, so those are excluded here and sent to the
            ' hex branch.
            If IsNumeric(txtDezimalColor.Text) = True AndAlso txtDezimalColor.Text.Trim.ToLower.StartsWith("&h") = False Then
                setColor = Val(txtDezimalColor.Text).ToString
            Else
                tmpStr = txtDezimalColor.Text
                tmpStr = tmpStr.Trim
                tmpStr = tmpStr.ToLower
                tmpStr = tmpStr.Replace("&", "")
                tmpStr = tmpStr.Replace("h", "")
                tmpStr = tmpStr.Replace("#", "")
                If tmpStr = "" Then
                    setColor = ""
                    Exit Sub
                End If
                ' Left-pads to six hex digits so that "FF" prefixed below is the alpha byte, e.g.
                ' "ff" becomes "0000ff".
                While tmpStr.Length < 6
                    tmpStr = "0" + tmpStr
                End While
                ' Forces full alpha and turns the unsigned value into a signed 32-bit ARGB. For
                ' example "#FF0000" gives "ff0000", CLng("&hFFff0000") = 4294901760, and
                ' 4294901760 - 4294967295 - 1 = -65536.
                tmpLng = (CLng("&hFF" + tmpStr) - CLng("&hffffffff") - 1)
                setColor = tmpLng.ToString
            End If
        Catch ex As Exception
            setColor = ""
        End Try
    End Sub
    ''' <summary>
    ''' Empty setColor shows the "Empty" state. Otherwise setColor must parse as an Int32; if it
    ''' doesn't, the exception is swallowed and the controls keep whatever part was already updated.
    ''' </summary>
    Private Sub initColorControls()
        Try
            If setColor <> "" Then
                lblAktColor.BackColor = System.Drawing.Color.FromArgb(CInt(setColor))
                lblAktColor.Text = "Color :" + setColor
                txtDezimalColor.Text = setColor
                ' Hex of a negative value gives its 32-bit two's complement, e.g. -65536 shows as
                ' "FFFF0000 (Hex)".
                lblHexWert.Text = Hex(setColor) + " (Hex)"
            Else
                ' The back color is set twice; MainBackColor below is what stays visible.
                lblAktColor.BackColor = Color.Transparent
                lblAktColor.Text = ""
                txtDezimalColor.Text = ""
                lblHexWert.Text = ""
                lblAktColor.BackColor = MainBackColor
                lblAktColor.Text = "Color : Empty"
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub frmEditColor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Escape hides the form rather than closing it, so OK keeps its current value.
    ''' </summary>
    Private Sub frmColorDialog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Hide()
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub frmColorDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim KnownColorName As String

        Try
            ' Blank entries act as separators; showSelColor treats an empty selection as no
            ' change.
            cboColor.Items.Add("")
            ' Entries with the "DG_" prefix are resolved by showSelColor to the grid color values,
            ' not to system color names.
            cboColor.Items.Add("DG_CaptionBackColor")
            cboColor.Items.Add("DG_CaptionBackColor2")
            cboColor.Items.Add("DG_SplitCaptionBackColor")
            cboColor.Items.Add("DG_SplitCaptionBackColor2")
            cboColor.Items.Add("DG_HeaderBackColor")
            cboColor.Items.Add("DG_HeaderBackColor2")
            cboColor.Items.Add("DG_HighlightRowColor")
            cboColor.Items.Add("DG_HighlightRowColor2")
            cboColor.Items.Add("DG_SelectedRowColor")
            cboColor.Items.Add("DG_SelectedRowColor2")
            cboColor.Items.Add("DG_SelectedCellColor")
            cboColor.Items.Add("DG_SelectedCellColor2")
            cboColor.Items.Add("DG_FilterBarColor")
            cboColor.Items.Add("DG_FilterBarColor2")
            cboColor.Items.Add("DG_AlternateColor")
            cboColor.Items.Add("")
            cboColor.Items.Add("ButtonFace")
            cboColor.Items.Add("Control")
            cboColor.Items.Add("Info")
            For Each KnownColorName In [Enum].GetNames(GetType(System.Drawing.KnownColor))
                cboColor.Items.Add(KnownColorName)
            Next
        Catch ex As Exception

        End Try
        ' Created after the list fill and outside its Try, so a failure here is not swallowed.
        cFormRes = New clsFormRes(Me, "EditColor", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        initColorControls()
    End Sub

    Private Sub btnColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnColor.Click
        Dim ColorDialog1 As New ColorDialog
        Dim Result As DialogResult
        Dim argb As Int32
        ColorDialog1.AllowFullOpen = True
        ColorDialog1.AnyColor = True
        ColorDialog1.ShowHelp = True
        ColorDialog1.SolidColorOnly = False
        Result = ColorDialog1.ShowDialog()

        If (Result = DialogResult.OK) Then
            argb = ColorDialog1.Color.ToArgb
            ' A zero ARGB result is not stored, and setColor keeps its previous value.
            If argb <> 0 Then
                setColor = argb
                lblAktColor.BackColor = System.Drawing.Color.FromArgb(argb)
                ' Overwritten by initColorControls below, which repaints from setColor.
                lblAktColor.Text = "Color :" + setColor
            End If

        End If
        initColorControls()
    End Sub
    ''' <summary>
    ''' Resolves the combo text to an ARGB value in setColor. Non-"DG_" names go through
    ''' Color.FromName, and an unknown name yields ARGB 0, which is stored as "0".
    ''' </summary>
    Public Sub showSelColor()
        Dim foundColor As System.Drawing.Color
        Dim tmpColor As Integer
        foundColor = Nothing
        Dim selection As String = ""
        If cboColor.SelectedItem IsNot Nothing Then
            selection = cboColor.SelectedItem.ToString
        End If
        If selection <> "" AndAlso selection.StartsWith("DG_") = False Then
            foundColor = System.Drawing.Color.FromName(selection)
            tmpColor = foundColor.ToArgb
            setColor = tmpColor
            lblAktColor.Text = "Color :" + tmpColor.ToString
            lblAktColor.BackColor = foundColor
        Else
            Select Case selection
                Case "DG_CaptionBackColor"
                    tmpColor = gridCaptionBackColor
                Case "DG_CaptionBackColor2"
                    tmpColor = gridCaptionBackColor2
                Case "DG_SplitCaptionBackColor"
                    tmpColor = gridSplitCaptionBackColor
                Case "DG_SplitCaptionBackColor2"
                    tmpColor = gridSplitCaptionBackColor2
                Case "DG_HeaderBackColor"
                    tmpColor = gridHeaderBackColor
                Case "DG_HeaderBackColor2"
                    tmpColor = gridHeaderBackColor2
                Case "DG_HighlightRowColor"
                    tmpColor = gridHighlightRowColor
                Case "DG_HighlightRowColor2"
                    tmpColor = gridHighlightRowColor2
                Case "DG_SelectedRowColor"
                    tmpColor = gridSelectedRowColor
                Case "DG_SelectedRowColor2"
                    tmpColor = gridSelectedRowColor2
                Case "DG_SelectedCellColor"
                    tmpColor = gridSelectedCellColor
                Case "DG_SelectedCellColor2"
                    tmpColor = gridSelectedCellColor2
                Case "DG_FilterBarColor"
                    tmpColor = gridFilterBarColor
                Case "DG_FilterBarColor2"
                    tmpColor = gridFilterBarColor2
                Case "DG_AlternateColor"
                    tmpColor = gridAlternatingRowColor
                ' Empty or unmatched selections give 0, which leaves setColor untouched.
                Case Else
                    tmpColor = 0
            End Select
            If tmpColor <> 0 Then
                setColor = tmpColor
                lblAktColor.Text = "Color :" + tmpColor.ToString
                ' foundColor is still the default Color here; initColorControls below repaints the
                ' label from setColor anyway.
                lblAktColor.BackColor = foundColor
            End If
        End If
        initColorControls()
    End Sub
    ''' <summary>
    ''' This handler and the two below all call showSelColor, so one change can run it several
    ''' times. Repeated calls reach the same result.
    ''' </summary>
    Private Sub cboColor_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboColor.SelectedValueChanged
        showSelColor()
    End Sub


    Private Sub cboColor_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboColor.SelectionChangeCommitted
        showSelColor()
    End Sub

    ''' <summary>
    ''' Reacting to text changes means a typed color name is applied while the user types.
    ''' </summary>
    Private Sub cboColor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboColor.TextChanged
        showSelColor()
    End Sub

    Private Sub btnDeleteColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteColor.Click
        setColor = ""
        lblAktColor.BackColor = MainBackColor
        lblAktColor.Text = "Color : Empty"
        initColorControls()
    End Sub

    Private Sub frmEditColor_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Try
            ' A modal instance is restored at once if minimized.
            If WindowState = FormWindowState.Minimized Then
                If Me.Modal = True Then Me.WindowState = FormWindowState.Normal
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtDezimalColor_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txtDezimalColor.Enter
        Try
            setDezColor = True
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Commits the typed text as soon as focus leaves the box and clears the pending flag.
    ''' </summary>
    Private Sub txtDezimalColor_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtDezimalColor.Leave
        Try
            getDezColor()
            initColorControls()
            setDezColor = False
        Catch ex As Exception
        End Try

    End Sub

    Private Sub txtDezimalColor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDezimalColor.KeyDown
        Try
            setDezColor = True
        Catch ex As Exception
        End Try
    End Sub
End Class
