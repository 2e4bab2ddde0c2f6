' A dialog for editing a control's user text, plus whichever extra settings fit the control type:
' PLC variable, font size, maximized flag, column alignment, wrapping, trimming, display format or
' menu alignment. The constructor shows only the panels that apply and stacks them 35 pixels
' apart. On OK, the edited values are copied into the public set* fields and OK becomes True, so
' the caller reads those fields after the form closes. A translation section reads and writes
' strings for other languages through res, keyed by setKey. Load creates cFormRes and FormClosing
' releases it.
Imports System.Windows.Forms


Friend Class frmEditUserText

    ''' <summary>
    ''' Created in Load and closed in FormClosing; stays Nothing if its constructor throws.
    ''' </summary>
    Public cFormRes As clsFormRes

    Public setUserText As String = ""
    Public setConnectVar As String
    Public setFontSize As String
    Public OK As Boolean
    Public setProperty As clsControlProperty
    Public setKey As String = ""
    ''' <summary>
    ''' Holds "-1" on input when the cell-translation checkbox is hidden, "1" or "0" while it is
    ''' shown, and "" after OK when it was hidden.
    ''' </summary>
    Public setLangKey As String = ""
    ''' <summary>
    ''' For GridCaption only, this holds the numeric value of the alignment enum as a string, or ""
    ''' when no alignment is chosen.
    ''' </summary>
    Public setAlignCol As String = ""

    ''' <summary>
    ''' Copied from the constructor; it decides which blocks in the OK handler apply.
    ''' </summary>
    Private ctlType As String = ""


    ''' <summary>
    ''' Each type-specific block has its own Try, so a parse failure in one block leaves the other
    ''' results intact and the form still closes.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        OK = True
        setConnectVar = txtPLCVar.Text
        setUserText = txtUserText.Text
        setFontSize = txtFontSize.Text
        ' Covers the case where a caller set setProperty to Nothing after construction.
        If setProperty Is Nothing Then setProperty = New clsControlProperty("", ctlType)
        If setUserText <> "" Then
            Try
                If setKey <> "" Then
                    ' The edited text is stored as the German entry for setKey. Any failure is
                    ' swallowed, so the other values are still returned.
                    res.setLanguageResStr(setUserText, setKey, "German")
                End If
            Catch ex As Exception

            End Try
        End If
        ' A hidden checkbox returns "" rather than the "-1" that was passed in.
        If chkCellTranslation.Visible = False Then
            setLangKey = ""
        Else
            ' ThreeState is False, so Indeterminate should not occur; if it does, it counts as
            ' checked.
            Select Case chkCellTranslation.CheckState
                Case CheckState.Checked
                    setLangKey = "1"
                Case CheckState.Indeterminate
                    setLangKey = "1"
                Case CheckState.Unchecked
                    setLangKey = "0"
            End Select
        End If
        Try
            If ctlType = "Form" Then
                setProperty.maximized = Windows.Forms.FormWindowState.Normal
                ' Val treats non-numeric text as 0, so "abc" gives Normal and "1" gives Maximized,
                ' matching the "0"/"1" the constructor writes.
                If Val(txtMaxProp.Text) > 0 Then setProperty.maximized = Windows.Forms.FormWindowState.Maximized
            End If
        Catch ex As Exception

        End Try
        Try
            If ctlType = "GridCaption" Then
                If cboAlignCol.Text.Length > 0 Then
                    ' The combo text is parsed back to the C1 enum by name, and its integer value
                    ' is stored as a string. A name missing from the enum throws, which skips the
                    ' rest of this block.
                    Dim al As C1.Win.C1TrueDBGrid.AlignHorzEnum = CType([Enum].Parse(GetType(C1.Win.C1TrueDBGrid.AlignHorzEnum), cboAlignCol.Text), C1.Win.C1TrueDBGrid.AlignHorzEnum)
                    setAlignCol = CInt(al).ToString
                Else
                    setAlignCol = ""
                End If
                If cboWrap.Text.Length > 0 Then
                    Dim al As C1.Win.C1TrueDBGrid.TextWrapping = CType([Enum].Parse(GetType(C1.Win.C1TrueDBGrid.TextWrapping), cboWrap.Text), C1.Win.C1TrueDBGrid.TextWrapping)
                    setProperty.textWrap = CInt(al)
                Else
                    ' -1 marks "not set". The constructor only selects a value when it is >= 0, so
                    ' an empty choice stays empty when the dialog is reopened.
                    setProperty.textWrap = -1
                End If
                If cboTrimming.Text.Length > 0 Then
                    Dim al As System.Drawing.StringTrimming = CType([Enum].Parse(GetType(System.Drawing.StringTrimming), cboTrimming.Text), System.Drawing.StringTrimming)
                    setProperty.stringTrim = CInt(al)
                Else
                    setProperty.stringTrim = -1
                End If
                ' Only the index is stored, not the text. For example, choosing "Word" in the
                ' trimming combo above stores 2.
                If cboDisplformat.Text.Length > 0 Then
                    setProperty.displFormat = cboDisplformat.SelectedIndex
                Else
                    setProperty.displFormat = 0
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            If ctlType = "Menu" Then
                ' For menus the enum value goes straight into setProperty.alignment and
                ' setAlignCol is left as it was. An empty choice falls back to Left.
                If cboAlignCol.Text <> "" Then
                    Dim al As System.Windows.Forms.ToolStripItemAlignment = CType([Enum].Parse(GetType(System.Windows.Forms.ToolStripItemAlignment), cboAlignCol.Text), System.Windows.Forms.ToolStripItemAlignment)
                    setProperty.alignment = al
                Else
                    setProperty.alignment = System.Windows.Forms.ToolStripItemAlignment.Left
                End If
            End If
        Catch ex As Exception

        End Try

        Me.Close()
    End Sub

    ''' <summary>
    ''' Only OK is reset; the set* fields keep whatever values the constructor put there.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        OK = False
        Close()
    End Sub

    ''' <summary>
    ''' Prop is only read to seed the controls. The results of OK are written into the new
    ''' setProperty instance created below.
    ''' </summary>
    Public Sub New(ByVal CtrlType As String, ByVal userText As String, ByVal connectVar As String, ByVal fontSize As String, ByVal Prop As clsControlProperty, ByVal key As String, Optional ByVal langKey As String = "-1")

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        Dim ypos As New Point
        Dim alList As String

        ' Fügt Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ctlType = CtrlType
        ' Prop is only read to seed the controls; all results are written to this fresh instance.
        setProperty = New clsControlProperty("", CtrlType)

        ' ypos starts at the PLC panel's position and moves down 35 for each panel that is shown.
        ' With Y=10 and both PLC and font panels shown, PLC sits at 10, font at 45, and the next
        ' panel at 80.
        ypos = panPlcVar.Location
        setUserText = userText
        txtUserText.Text = userText
        setKey = key
        setLangKey = langKey
        ' The key values are normalised to "1" or "0". Any other value shows the box unchecked.
        If setLangKey = "-1" Then
            chkCellTranslation.Visible = False
        Else
            chkCellTranslation.Visible = True
            chkCellTranslation.ThreeState = False
            Try
                Select Case setLangKey
                    Case "1"
                        chkCellTranslation.CheckState = CheckState.Checked
                        setLangKey = "1"
                    Case "0"
                        chkCellTranslation.CheckState = CheckState.Unchecked
                        setLangKey = "0"
                    Case Else
                        chkCellTranslation.CheckState = CheckState.Unchecked
                        setLangKey = "0"
                End Select
            Catch ex As Exception
                setLangKey = "0"
                chkCellTranslation.CheckState = CheckState.Unchecked
            End Try
        End If


        setConnectVar = ""
        txtPLCVar.Text = ""
        ' Only Nothing hides the PLC panel. An empty string still shows it with a blank text box.
        If connectVar Is Nothing Then
            panPlcVar.Visible = False
        Else
            panPlcVar.Location = ypos
            ypos.Y = ypos.Y + 35
            panPlcVar.Visible = True
            setConnectVar = connectVar
            txtPLCVar.Text = connectVar
        End If
        setFontSize = ""
        txtFontSize.Text = ""
        ' In Visual Basic "" equals vbNullString, so both Nothing and an empty string hide the
        ' font panel.
        If fontSize = vbNullString Then
            panFont.Visible = False
        Else
            panFont.Location = ypos
            ypos.Y = ypos.Y + 35
            panFont.Visible = True
            txtFontSize.Text = fontSize
        End If
        txtMaxProp.Text = "0"
        If Prop IsNot Nothing Then
            If Prop.maximized = FormWindowState.Maximized Then
                txtMaxProp.Text = "1"
            End If
        End If
        panMaxProp.Visible = False
        ' An empty type takes no action; only "Form" shows the maximize panel.
        If CtrlType = vbNullString Then
        ElseIf CtrlType = "Form" Then
            panMaxProp.Location = ypos
            ypos.Y = ypos.Y + 35
            panMaxProp.Visible = True
        End If
        Try
            panAlignCol.Visible = False
            panTrimming.Visible = False
            panWrap.Visible = False
            panDisplformat.Visible = False
            setAlignCol = ""
            ' GridCaption needs a non-null Prop, but Menu does not. Both share cboAlignCol,
            ' refilled with the enum names that fit, and an empty first entry means "none".
            If CtrlType = "GridCaption" And Prop IsNot Nothing Then
                panAlignCol.Location = ypos
                ypos.Y = ypos.Y + 35
                panAlignCol.Visible = True
                cboAlignCol.Items.Clear()
                cboAlignCol.Items.Add("")
                For Each alList In [Enum].GetNames(GetType(C1.Win.C1TrueDBGrid.AlignHorzEnum))
                    cboAlignCol.Items.Add(alList)
                Next
                Try
                    If Prop IsNot Nothing Then
                        If Prop.sAlignment <> "" Then
                            ' sAlignment is converted with CInt, so a non-numeric value throws.
                            ' The catch then leaves the combo blank and setAlignCol at "".
                            Dim al As C1.Win.C1TrueDBGrid.AlignHorzEnum = CInt(Prop.sAlignment)
                            cboAlignCol.Text = al.ToString
                            setAlignCol = Prop.sAlignment
                        End If
                    End If
                Catch
                End Try
            End If
            ' This is an ElseIf chain, so the wrap, trimming and format panels appear only for
            ' GridCaption and never alongside the menu case.
            If CtrlType = "Menu" Then
                panAlignCol.Location = ypos
                ypos.Y = ypos.Y + 35
                panAlignCol.Visible = True
                cboAlignCol.Items.Clear()
                cboAlignCol.Items.Add("")
                For Each alList In [Enum].GetNames(GetType(System.Windows.Forms.ToolStripItemAlignment))
                    cboAlignCol.Items.Add(alList)
                Next
                Try
                    If Prop IsNot Nothing Then
                        If Prop.sAlignment <> "" Then
                            Dim al As System.Windows.Forms.ToolStripItemAlignment = CInt(Prop.sAlignment)
                            cboAlignCol.Text = al.ToString
                            setAlignCol = Prop.sAlignment
                        End If
                    End If
                Catch
                End Try
            ElseIf CtrlType = "GridCaption" And Prop IsNot Nothing Then
                panWrap.Location = ypos
                ypos.Y = ypos.Y + 35
                panWrap.Visible = True
                cboWrap.Items.Clear()
                cboWrap.Items.Add("")
                cboWrap.Text = ""
                For Each alList In [Enum].GetNames(GetType(C1.Win.C1TrueDBGrid.TextWrapping))
                    cboWrap.Items.Add(alList)
                Next
                Try
                    ' A negative stored value leaves the combo on the empty entry.
                    If Prop.textWrap >= 0 Then
                        Dim al As C1.Win.C1TrueDBGrid.TextWrapping = CType(Prop.textWrap, C1.Win.C1TrueDBGrid.TextWrapping)
                        cboWrap.Text = al.ToString
                    End If
                Catch
                End Try
                panTrimming.Location = ypos
                ypos.Y = ypos.Y + 35
                panTrimming.Visible = True
                cboTrimming.Items.Clear()
                cboTrimming.Items.Add("")
                cboTrimming.Text = ""
                For Each alList In [Enum].GetNames(GetType(System.Drawing.StringTrimming))
                    cboTrimming.Items.Add(alList)
                Next
                Try
                    If Prop.stringTrim >= 0 Then
                        Dim al As System.Drawing.StringTrimming = CType(Prop.stringTrim, System.Drawing.StringTrimming)
                        cboTrimming.Text = al.ToString
                    End If
                Catch
                End Try
                panDisplformat.Location = ypos
                ypos.Y = ypos.Y + 35
                panDisplformat.Visible = True
                cboDisplformat.Text = ""
                cboDisplformat.Items.AddRange(Prop.PropDisplFmt)
                Try
                    ' An index beyond the list falls back to the first format. A negative index
                    ' throws, and the error is swallowed.
                    If Prop.displFormat <= cboDisplformat.Items.Count - 1 Then
                        cboDisplformat.SelectedIndex = Prop.displFormat
                    Else
                        cboDisplformat.SelectedIndex = 0
                    End If
                Catch
                End Try

            End If
            'Translation
            Try
                cboLanguage.Items.Clear()
                ' German is left out because it is the base language written on OK. If the current
                ' language is not in the list, the first entry is used. With an empty list, the
                ' assignment throws and the catch leaves the combo empty.
                For Each alList In colLangStr
                    If alList <> "German" Then cboLanguage.Items.Add(alList)
                Next
                cboLanguage.SelectedItem = aktLanguageStr
                If cboLanguage.Text = "" Then cboLanguage.SelectedIndex = 0
            Catch ex As Exception

            End Try
            panTranslate.Location = ypos
            Dim wpos As Size
            wpos = New Size
            wpos = Me.Size
            ' The form height follows the last stacked panel, plus a 100 pixel margin for the
            ' buttons below.
            wpos.Height = panTranslate.Location.Y + panTranslate.Height + 100
            Me.Size = wpos
        Catch ex As Exception

        End Try
        Try
            If cboLanguage.Text <> "" Then
                ' resName must be set before each lookup. The original userText and key are used
                ' to fetch the current translation.
                res.resName = "System"
                txtTranslate.Text = res.getLanguageResStr(userText, key, cboLanguage.Text)
            End If
        Catch ex As Exception

        End Try


        OK = False
    End Sub

    ''' <summary>
    ''' If Load failed, cFormRes is Nothing; the call then throws and the catch ignores it.
    ''' </summary>
    Private Sub frmEditUserText_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Escape only hides the form and does not change OK, which stays as the constructor left it.
    ''' </summary>
    Private Sub frmEditUserText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Escape
                    e.Handled = True
                    Me.Hide()
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmEditUserText_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cFormRes = New clsFormRes(Me, "EditUserText", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception
        End Try
    End Sub
 
    ''' <summary>
    ''' A modal dialog cannot stay minimized; it is restored to Normal at once.
    ''' </summary>
    Private Sub frmEditUserText_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            If WindowState = FormWindowState.Minimized Then
                If Modal = True Then WindowState = FormWindowState.Normal
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' This also fires when the constructor assigns SelectedItem. Without a key or language, the
    ''' translation box is cleared instead of looked up.
    ''' </summary>
    Private Sub cboLanguage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLanguage.SelectedIndexChanged
        Try
            If setKey <> "" Then
                If cboLanguage.Text <> "" Then
                    res.resName = "System"
                    txtTranslate.Text = res.getLanguageResStr(txtUserText.Text, setKey, cboLanguage.Text)
                Else
                    txtTranslate.Text = ""
                End If
            Else
                txtTranslate.Text = ""
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The text is saved only with a key, a known language and non-empty text, so an empty box
    ''' cannot erase a stored translation.
    ''' </summary>
    Private Sub btnSetTranslation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetTranslation.Click
        Try
            If (setKey <> "") Then
                If cboLanguage.Text <> "" Then
                    If colLangStr.Contains(cboLanguage.Text) Then
                        If txtTranslate.Text <> "" Then
                            res.resName = "System"
                            res.setLanguageResStr(txtTranslate.Text, setKey, cboLanguage.Text)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' The transparent background is reapplied on every visibility change.
    ''' </summary>
    Private Sub chkCellTranslation_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCellTranslation.VisibleChanged
        Try
            chkCellTranslation.BackColor = Color.Transparent
        Catch ex As Exception

        End Try
    End Sub
End Class
