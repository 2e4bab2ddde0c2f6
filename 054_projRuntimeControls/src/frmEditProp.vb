' Edits one runtime control's stored properties, held in the DataRow r, plus shared settings in
' the optional DataRow rBase, and reports through flagOk and flagReconnect. Load reads r, rBase,
' ctrl and the function list from cApp, then runs readIt, which copies colour, picture, font and
' text into private working fields, and refreshIt, which shows them. The colour, picture and
' transparency handlers change only those working fields and call refreshIt again. OK writes the
' text boxes and working fields back to r and rBase, sets flagReconnect when a PLC, database or
' ADS value changed, and closes the form. Cancel and Esc close with both flags false.
Imports System.IO
Imports ProjNetMain

Friend Class frmEditProp

    ''' <summary>
    ''' When empty, Load hides the request and response fields and OK leaves PLCFormRequest and
    ''' PLCFormResponse in rBase untouched.
    ''' </summary>
    Public file As String    'Bildschirmmaske, oder Bibliothek
    Public frmName As String 'Welcher Bildschimaske
    ''' <summary>
    ''' Row of the edited control. Load reads and OK writes its columns; r is set before the form is
    ''' shown, because every field read goes through it.
    ''' </summary>
    Public r As DataRow    ' Die neue Zeile

    ''' <summary>
    ''' Optional row for the shared base settings (PLCBASE, ADS, PLCFormRequest, PLCFormResponse).
    ''' When Nothing, the base field is hidden and no base values are written.
    ''' </summary>
    Public rBase As DataRow    ' Die neue Zeile
    Public ctrl As Control 'Control welches bearbeitet wird
    'Wenn "" - > Basisvariable einträgt
    Public flagOk As Boolean
    ''' <summary>
    ''' Set by OK when a PLC address, database target, form request or response, or ADS value
    ''' differs from the stored one. The caller can use it to decide whether connections must be
    ''' rebuilt.
    ''' </summary>
    Public flagReconnect As Boolean

    ''' <summary>
    ''' When Nothing, both ADS groups are hidden. Otherwise it splits the stored ADS strings for
    ''' display and is given the new values on OK.
    ''' </summary>
    Public cAdsProp As clsADSPropertys

    ''' <summary>
    ''' Working copies of the row's values. The dialog handlers change only these and OK copies them
    ''' back to r, so Cancel leaves the colours, picture, font and text in r as they were.
    ''' </summary>
    Dim colB As Color 'BackColor
    Dim colF As Color 'ForeColor
    Dim pic As String 'Picture
    Dim fSize As String 'Fontsize
    Dim cWidth As Long 'Width
    Dim cHeight As Long 'Height
    Dim cText As String ' Text

    Private subFkt As clsSubFkt
    ''' <summary>
    ''' Sub-function entries built in Load. cboClick_SelectedIndexChanged filters them by fkt to
    ''' fill the parameter list.
    ''' </summary>
    Private colSubFkt As New Collection

    ''' <summary>
    ''' Full PLCFormRequest and PLCFormResponse values as loaded from rBase, base prefix included.
    ''' OK compares the rebuilt values against these to decide whether getForms(True) is called.
    ''' </summary>
    Dim plcFormReq As String
    Dim plcFormResp As String

    ''' <summary>
    ''' One entry of the function list. fkt is the name shown in cboClick, fktStr the whole source
    ''' line, and subFkt, path and parameter are the later "~" fields of that line.
    ''' </summary>
    Private Class clsSubFkt
        Public fkt As String
        Public fktStr As String
        Public subFkt As String
        Public path As String
        Public parameter As String
        ''' <summary>
        ''' Rebuilds a "~"-joined entry and leaves an empty slot for a missing path when a parameter
        ''' follows. For example, subFkt "Run", path "" and parameter "7" give "Run~~7", and with
        ''' path "dir" they give "Run~dir~7". An entry with only subFkt gives just "Run".
        ''' </summary>
        Overrides Function toString() As String
            Dim s As String
            s = subFkt
            If path <> "" Then
                s = s & "~" & path
            End If
            If parameter <> "" Then
                If path = "" Then
                    s = s & "~"
                End If
                s = s & "~" & parameter
            End If
            toString = s
        End Function
        Public Sub New()
            Me.fkt = ""
            Me.fktStr = ""
            Me.subFkt = ""
            Me.path = ""
            Me.parameter = ""
        End Sub
    End Class

    ''' <summary>
    ''' Lets the user pick a back colour, starting from the current colB. Cancelling the dialog
    ''' leaves colB and the transparent toggle unchanged.
    ''' </summary>
    Private Sub btnChangeBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeBackColor.Click
        Dim C As Color
        Dim i As ColorDialog

        i = New ColorDialog

        Try
            'Vorherige Farbe vorwählen
            Try
                C = colB
                i.Color = C
            Catch ex As Exception

            End Try

            Try
                ' Offers transparent and the two system colours as preset custom colours, so the
                ' usual defaults can be picked again.
                i.CustomColors = New Integer() {Color.Transparent.ToArgb, SystemColors.Control.ToArgb, SystemColors.Menu.ToArgb}
                i.FullOpen = True
                i.AllowFullOpen = True
                i.AnyColor = True

                If i.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Choosing a real colour switches the transparent toggle off, so OK stores the
                    ' chosen colour rather than Transparent.
                    Me.btnTransparent.Checked = False
                    C = i.Color
                Else
                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            Try
                colB = C
            Catch ex As Exception

            End Try
            ' Keeps the button caption readable on the new button background, which refreshIt sets
            ' to colB.
            btnChangeBackColor.ForeColor = ContrastColor(colB)
            refreshIt()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same as the back colour handler but for colF. It does not touch the transparent toggle.
    ''' </summary>
    Private Sub btnChangeForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeForeColor.Click
        Dim C As Color
        Dim i As ColorDialog

        i = New ColorDialog

        Try
            'Vorherige Farbe vorwählen
            Try
                C = colF
                i.Color = C
            Catch ex As Exception

            End Try

            Try
                i.CustomColors = New Integer() {Color.Transparent.ToArgb, SystemColors.Control.ToArgb, SystemColors.Menu.ToArgb}
                i.FullOpen = True
                i.AllowFullOpen = True
                i.AnyColor = True

                If i.ShowDialog = Windows.Forms.DialogResult.OK Then
                    C = i.Color
                Else
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            Try
                colF = C
            Catch ex As Exception

            End Try
            btnChangeForeColor.ForeColor = ContrastColor(colF)
            refreshIt()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Picks an image file and stores its path relative to appPathPicture in pic. The folder of the
    ''' current picture is preselected.
    ''' </summary>
    Private Sub btnSelectPicture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectPicture.Click
        Dim s As String
        Dim x As String
        Dim i As OpenFileDialog

        s = ""
        Try

            i = New OpenFileDialog
            i.InitialDirectory = appPathPicture
            If pic <> "" Then
                x = appPathPicture & "\" & pic
                i.InitialDirectory = Path.GetDirectoryName(x)
                ' With a current picture the dialog starts on that file. Cancelling then returns
                ' the same full path, which is reduced back to the old pic, so pic stays
                ' unchanged. Without a picture, cancelling returns "" and pic is not touched.
                i.FileName = x
            End If
            i.CheckFileExists = True
            i.ShowDialog()
            x = i.FileName
            If x <> "" Then
                ' Case-insensitive removal of the picture folder prefix. For example,
                ' appPathPicture & "\icons\a.png" becomes "icons\a.png". A file outside that
                ' folder keeps its full path.
                x = Replace(x, appPathPicture & "\", "", , , CompareMethod.Text)
                s = x
            End If
        Catch ex As Exception

        End Try

        Try
            If s <> "" Then
                pic = s
            End If
        Catch ex As Exception

        End Try

        Try
            refreshIt()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Esc acts like Cancel: neither flag is set, so the caller treats r as not changed.
    ''' </summary>
    Private Sub frmEditProp_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            If e.KeyCode = Keys.Escape Then 'Esc
                e.Handled = True
                Me.flagReconnect = False
                Me.flagOk = False
                Me.Close()

            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Fills all fields from r, rBase and cAdsProp and decides which fields fit the control type.
    ''' Every block has its own Try, so a missing column or a Nothing row only skips that block.
    ''' Visibility blocks further down override earlier ones for the same fields.
    ''' </summary>
    Private Sub frmEditProp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim a() As String
        Dim fktLines() As String
        Dim s As String
        Dim flag As Boolean
        Dim subFkt As clsSubFkt


        txtMDBWriteText.Enabled = True
        Me.flagReconnect = False

        plcFormReq = ""
        plcFormResp = ""

        'Name
        Try
            txtName.Text = ""
        Catch ex As Exception

        End Try
        Try
            s = r("Name")
            If s <> "" Then txtName.Text = s
        Catch ex As Exception

        End Try


        Try
            ' Controls whose names start with btnF, btnStrgF or btnShftF get no write-text fields.
            If ctrl.Name.StartsWith("btnF") Or ctrl.Name.StartsWith("btnStrgF") Or ctrl.Name.StartsWith("btnShftF") Then
                lblMDBWriteText.Visible = False
                lblPLCWriteText.Visible = False
                txtMDBWriteText.Visible = False
                txtPLCWriteText.Visible = False
            End If
        Catch ex As Exception

        End Try

        Try
            ' Cleared first so the entries are not duplicated if Load runs again on the same
            ' instance.
            colSubFkt.Clear()
        Catch ex As Exception

        End Try
        ' Fixed click actions. DynForm is seeded with a single "Ende" entry. Entries from the
        ' function list below always carry the "System-" prefix, so this seeded entry is the only
        ' one the DynForm case lists.
        Try
            cboClick.Items.Clear()
            cboClick.Items.Add("ShowForm")
            cboClick.Items.Add("DynForm")
            subFkt = New clsSubFkt
            subFkt.fkt = "DynForm"
            subFkt.fktStr = "DynForm#Ende"
            subFkt.subFkt = "Ende"
            colSubFkt.Add(subFkt)
            cboClick.Items.Add("SetPLCBit")
            cboClick.Items.Add("ShowHelp")
            cboClick.Items.Add("ShowLogdatei")
            cboClick.Items.Add("ShowLogin")
            cboClick.Items.Add("ShowLanguage")
            cboClick.Items.Add("ShowPlcErrList")
            cboClick.Items.Add("ShowAchshand")
            cboClick.Items.Add("ShowAnlagenstatus")
            cboClick.Items.Add("ShowTeileverfolgung")
            cboClick.Items.Add("ShowMachine")
            cboClick.Items.Add("ShowWatchlist")
        Catch ex As Exception

        End Try

        ' Each carriage-return line of the function list is split on "~": the name, then the
        ' sub-function, the path and the parameter. Names in the skip list below are not offered.
        ' Any other name becomes "System-" plus the name.
        Try
            s = cApp.getFkt()
            fktLines = s.Split(CChar(vbCr))
            For Each s In fktLines
                flag = False
                a = s.Split(CChar("~"))

                ' Trim also strips the line feed that remains at the start of a line, because the
                ' split is on carriage return only.
                a(0) = a(0).Trim

                Select Case a(0)
                    Case "ShowDynForm"
                    Case "Help"
                    Case "Shell"
                    Case "Maschine"
                    Case "Language"
                    Case "Logdatei"
                    Case "SPS-Fehler"
                    Case "Login"
                    Case "Achs-Hand"
                    Case "Teileverfolgung"
                    Case "Anlagenstatus"
                    Case "System"
                    Case "PageDown"
                    Case "PageUp"
                    Case "FormExit"
                    Case ""
                    Case Else
                        flag = True
                End Select

                ' Example: the line "Recipe~Load#2~data~x" adds "System-Recipe" to cboClick once.
                ' It also adds an entry with subFkt "Load~2", path "data" and parameter "x", whose
                ' toString is "Load~2~data~x". A line with no "~" adds only the name.
                If flag = True Then
                    a(0) = "System" & "-" & a(0)
                    If cboClick.Items.Contains(a(0)) = False Then cboClick.Items.Add(a(0))
                    If a.GetUpperBound(0) > 0 Then
                        subFkt = New clsSubFkt
                        subFkt.fkt = a(0)
                        subFkt.fktStr = s
                        subFkt.subFkt = a(1).Trim.Replace("#", "~")
                        subFkt.path = ""
                        If a.GetUpperBound(0) > 1 Then subFkt.path = a(2).Trim
                        If a.GetUpperBound(0) > 2 Then subFkt.parameter = a(3).Trim
                        colSubFkt.Add(subFkt)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try


        ' Only a myTextBox shows the PLC and database write-text fields. This overrides the
        ' function-key hiding above for those four fields.
        Try
            flag = False
            If ctrl.GetType.Name = "myTextBox" Then flag = True
            txtPLCWriteText.Visible = flag
            lblPLCWriteText.Visible = flag
            txtMDBWriteText.Visible = flag
            lblMDBWriteText.Visible = flag
        Catch ex As Exception

        End Try

        ' Only a myCheckBox shows the PLC read and write value fields.
        Try
            flag = False
            If ctrl.GetType.Name = "myCheckBox" Then flag = True
            txtPLCWriteValue.Visible = flag
            lblPLCWriteValue.Visible = flag
            txtPLCReadValue.Visible = flag
            lblPLCReadValue.Visible = flag
        Catch ex As Exception

        End Try

        Try
            flag = True
            ' The border colour field is always shown here, so the blank branch below never runs.
            ' An empty text is shown when the column is missing or not text.
            txtPLCBorderColor.Visible = flag
            lblPLCBorderColor.Visible = flag
            If flag = True Then
                txtPLCBorderColor.Text = r("PLCBorderColor")
            Else
                txtPLCBorderColor.Text = ""
            End If
        Catch ex As Exception
            txtPLCBorderColor.Text = ""
        End Try
        Try
            txtPLCBackColor.Text = r("PLCBackColor")
        Catch ex As Exception
        End Try

        Try
            txtPLCVisible.Text = r("PLCVisible")
        Catch ex As Exception
        End Try

        Try
            txtPLCReadText.Text = r("PLCReadText")
        Catch ex As Exception
        End Try
        Try
            txtPLCWriteText.Text = r("PLCWriteText")
        Catch ex As Exception
        End Try
        Try
            txtPLCReadValue.Text = r("PLCReadValue")
        Catch ex As Exception
        End Try
        Try
            txtPLCWriteValue.Text = r("PLCWriteValue")
        Catch ex As Exception
        End Try
        Try
            txtMDBWriteText.Text = r("MDBWriteText")
        Catch ex As Exception
        End Try
        Try
            txtPLCPicture.Text = r("PLCPicture")
        Catch ex As Exception
        End Try

        ' The base variable can be edited only when a base row was given. OK writes it back to
        ' rBase("PLCBase").
        Try

            txtPLCBase.Text = ""

            If rBase Is Nothing Then
                txtPLCBase.Visible = False
                lblPlcBase.Visible = False
            Else
                txtPLCBase.Visible = True
                lblPlcBase.Visible = True

                'PLCBASE
                Try
                    txtPLCBase.Text = rBase("PLCBASE")
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

        Try
            If cAdsProp Is Nothing Then
                grpADS.Visible = False
                grpADSGlobal.Visible = False
                txtAdsRuntime.Text = ""
                txtAdsNetId.Text = ""
                txtADSGlobalRuntime.Text = ""
                txtADSGlobalNetId.Text = ""
            Else
                Dim id As Integer = r("ID")
                Dim cADS As String = r("ADS")

                txtAdsRuntime.Text = ""
                txtAdsNetId.Text = ""
                txtADSGlobalRuntime.Text = ""
                txtADSGlobalNetId.Text = ""

                ' Stored ADS strings have the form "netid#runtime", as OK writes them. The
                ' control's own value comes from r and the global one from rBase.
                If cADS <> "" Then
                    cAdsProp.split(cADS, txtAdsNetId.Text, txtAdsRuntime.Text)
                End If

                cADS = ""
                ' rBase is used here without a Nothing check. If it is Nothing, the exception
                ' skips the remaining lines of this block, so both ADS groups stay hidden.
                cADS = rBase("ADS")
                If cADS <> "" Then
                    cAdsProp.split(cADS, txtADSGlobalNetId.Text, txtADSGlobalRuntime.Text)
                End If

                grpADS.Visible = True
                grpADSGlobal.Visible = True

            End If
        Catch ex As Exception
        End Try

        Try
            txtRequestShow.Text = ""
            txtResponseShow.Text = ""
            If file = "" Then
                lblShowWindow.Visible = False
                lblRequestShow.Visible = False
                lblResponseShow.Visible = False
                txtRequestShow.Visible = False
                txtResponseShow.Visible = False
            Else
                Dim cRequest As String = ""
                Dim cResponse As String = ""
                lblShowWindow.Visible = True

                txtRequestShow.Visible = True
                Try
                    ' The original value is kept in plcFormReq before the base prefix is removed
                    ' for display. Example: base "MAIN." and request "MAIN.req" show "req".
                    ' Replace removes every case-insensitive occurrence, not only a leading one.
                    cRequest = rBase("PLCFormRequest")
                    plcFormReq = cRequest
                    cRequest = Replace(cRequest, txtPLCBase.Text, "", , , CompareMethod.Text)
                Catch ex As Exception
                End Try
                Try
                    cResponse = rBase("PLCFormResponse")
                    plcFormResp = cResponse
                    cResponse = Replace(cResponse, txtPLCBase.Text, "", , , CompareMethod.Text)
                Catch ex As Exception
                End Try


                Try
                    txtRequestShow.Text = cRequest
                Catch ex As Exception

                End Try
                Try
                    txtResponseShow.Text = cResponse
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
        End Try

        Try

            ' ClickEvent is stored as "action#parameter#0|1", for example "SetPLCBit#M1#1". Each
            ' part is applied only if present, so a value without "#" sets just the action.
            btnTastRast.Visible = False
            s = r("ClickEvent")
            a = s.Split(CChar("#"))
            If a.GetUpperBound(0) >= 0 Then
                ' Setting the text raises cboClick_SelectedIndexChanged only if it changes the
                ' selected index. That handler clears cboClickPara, so the parameter is assigned
                ' after it.
                cboClick.Text = a(0)
                If a(0) = "SetBit" Then btnTastRast.Visible = True
            End If
            If a.GetUpperBound(0) >= 1 Then
                cboClickPara.Text = a(1)
                cboClickPara.Visible = True
            End If
            If a.GetUpperBound(0) >= 2 Then
                ' The third part is "0" or "1", as written by OK through Convert.ToInt16. CBool
                ' turns "1" into True.
                btnTastRast.Checked = CBool(a(2))

            End If
        Catch ex As Exception
        End Try

        ' A myTextBox cannot be transparent; readIt likewise replaces a stored transparent back
        ' colour for it.
        Try
            If ctrl.GetType.Name = "myTextBox" Then
                btnTransparent.Visible = False
                btnTransparent.Checked = False
            End If
        Catch ex As Exception
        End Try

        ' A combo box has no picture options and always shows the PLC write text, overriding the
        ' myTextBox rule above.
        Try
            If ctrl.GetType.Name = "myComboBox" Then
                btnSelectPicture.Visible = False
                btnTransparent.Visible = False
                btnTransparent.Checked = False
                btnDefPicSize.Visible = False
                btnDelPicture.Visible = False
                txtPLCWriteText.Visible = True
                lblPLCWriteText.Visible = True
                lblHelp.Visible = True

            End If
        Catch ex As Exception
        End Try

        Try
            ' Function-key buttons keep their fixed size, font and background, so the size, font
            ' and picture-size options are hidden.
            If ctrl.Name.StartsWith("btnF") Or ctrl.Name.StartsWith("btnStrgF") Or ctrl.Name.StartsWith("btnShftF") Then
                lblFont.Visible = False
                lblHeight.Visible = False
                lblWidth.Visible = False
                txtFontSize.Visible = False
                txtHeight.Visible = False
                txtWidth.Visible = False
                btnDefPicSize.Visible = False
                btnTransparent.Visible = False
            End If
        Catch ex As Exception
        End Try

        Try
            Try
                Me.cboLanguage.Items.Clear()
                For Each s In cApp.getCurrendLangStrings
                    ' German is left out of the choice. The German entry is the base text, which
                    ' txtText itself edits (see OK and btnSetTranslation).
                    If s <> "German" Then cboLanguage.Items.Add(s)
                Next
                Me.cboLanguage.SelectedItem = cApp.getCurrendLangString
                ' The current language may be German or not in the list; the first other language
                ' is then selected. An empty list throws here, and the Catch leaves the box empty.
                If Me.cboLanguage.Text = "" Then Me.cboLanguage.SelectedIndex = 0

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try


        Try
            ' readIt fills the working fields from r and refreshIt shows them. It comes after all
            ' fields are set because readIt depends on ctrl and the transparent toggle.
            readIt()
            refreshIt()
        Catch ex As Exception

        End Try

        Try
            Me.Text = "Edit Propertys" & " " & ctrl.GetType.Name & " " & ctrl.Name
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the colour, picture, font, text and size state from r into the working fields and
    ''' toggles. A missing or invalid colour falls back to Transparent for the back colour and Black
    ''' for the fore colour.
    ''' </summary>
    Private Sub readIt()
        Dim C As Color
        Dim Width As Long


        Try


            '***Übernehmen der Optionen für Form-jede Form kann etwas anders sein...
            '****************************************************

            '** BackColor holen:
            '**********************
            C = Color.Transparent
            Try
                C = Color.FromArgb(r("BackColor"))
            Catch ex As Exception
                C = Color.Transparent
            End Try
            colB = C


            btnChangeBackColor.ForeColor = ContrastColor(colB)
            btnTransparent.Checked = False

            '*Ist BackColor Transparent:
            '*************************
            If colB.ToArgb = Color.Transparent.ToArgb Then

                ' TextBox darf nicht Transparent sein
                '************************************
                If ctrl.GetType.Name = "myTextBox" Or _
                    (ctrl.Name.StartsWith("btnF")) Or (ctrl.Name.StartsWith("btnStrgF")) Or (ctrl.Name.StartsWith("btnShftF")) Then
                    ' A transparent back colour is replaced by White for a myTextBox and by Beige
                    ' for function-key buttons. The replacement is written straight into r, before
                    ' OK or Cancel.
                    If ctrl.GetType.Name = "myTextBox" Then
                        colB = Color.White
                    Else
                        colB = Color.Beige

                    End If
                    r("BackColor") = colB.ToArgb
                Else

                    '***Transparent aktuelle setzen
                    '******************************
                    btnTransparent.Checked = True
                End If
            End If

            'ForeColor holen
            '****************
            C = Color.Black
            Try
                C = Color.FromArgb(r("ForeColor"))
            Catch ex As Exception
                C = Color.Black
            End Try
            colF = C
            btnChangeForeColor.ForeColor = ContrastColor(colF)

            '**Picture holen
            '*****************

            ' Name Setzen
            Try
                ' A picture whose file is missing under appPathPicture is cleared. OK then writes
                ' the cleared value back to r("Picture").
                If System.IO.File.Exists(appPathPicture & "\" & r("Picture").ToString) Then
                    pic = r("Picture").ToString
                Else
                    pic = ""
                End If
            Catch ex As Exception

            End Try

            'Fontsize setzen
            '********************
            Try
                fSize = r("Font")
            Catch ex As Exception
                fSize = ""
            End Try

            'Text setzen
            '********************
            Try
                ' cText keeps the original text. It is the key for looking up translations, and OK
                ' uses it to tell whether the text was changed.
                cText = r("Text")
                If cText <> "" Then cApp.getLanguageResStr(cText, clsResourceKeys.dynamicText.ToString("", cText), "German")
            Catch ex As Exception
                cText = ""
            End Try
            Width = 0
            Try
                ' The size boxes show the control's current size, not the stored values. btnResize
                ' uses them.
                txtWidth.Text = ctrl.Width
                txtHeight.Text = ctrl.Height
            Catch ex As Exception
            End Try
            ' Zero width and height mean the default picture size (see OK). Height is read only
            ' when Width is 0; the toggle is set when both are 0, for example Width 0 and Height
            ' 120 leaves it off.
            Try
                Width = r("Width")
            Catch ex As Exception
                Width = 0

            End Try
            If Width = 0 Then
                Try
                    Width = r("Height")
                Catch ex As Exception
                    Width = 0

                End Try
            End If
            btnDefPicSize.Checked = False
            If Width = 0 Then btnDefPicSize.Checked = True


        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Shows the working fields on the form. It only displays values and writes nothing to r, so it
    ''' can run after any change.
    ''' </summary>
    Private Sub refreshIt()

        Try
            'SetBackColor liefert die Buttonfarbe zurück
            '************************
            btnChangeBackColor.BackColor = colB

            'SetForeColor Liefert Buttonfarbe zurück
            '******************************
            btnChangeForeColor.BackColor = colF

            'Setzt das Bild einund selektiert den Pfad
            '**********************************
            Try
                ' Image.FromFile keeps the file open until the image is disposed. The old image is
                ' disposed only after the new one is assigned, so the picture box never shows a
                ' disposed image, and the file is released for btnResize.
                Dim oldImg As Image = picture.Image
                If System.IO.File.Exists(appPathPicture & "\" & pic) Then
                    picture.Image = Image.FromFile(appPathPicture & "\" & pic)
                Else
                    picture.Image = Nothing
                End If
                If oldImg IsNot Nothing Then oldImg.Dispose()
            Catch ex As Exception
            End Try

            '*Die Schirftgröße
            '*****************
            Try
                txtFontSize.Text = fSize
            Catch ex As Exception
            End Try


            '*Der Text
            '*****************
            Try
                txtText.Text = cText
            Catch ex As Exception
            End Try

            '*Die Übersetzung
            '*****************
            Try
                ' The translation is read for the original text cText, not for what is currently
                ' typed in txtText.
                If Me.cboLanguage.Text <> "" Then
                    If cText <> "" Then
                        txtTranslate.Text = cApp.getLanguageResStr(cText, clsResourceKeys.dynamicText.ToString("", cText), Me.cboLanguage.Text)
                    Else
                        txtTranslate.Text = ""
                    End If
                Else
                    txtTranslate.Text = ""
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes every field back to r and rBase, then closes. Each PLC-related value is compared with
    ''' the stored one before being overwritten, and any difference sets flagReconnect. Name,
    ''' colours, picture, font, text and click action do not set it.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim s As String
        Me.flagReconnect = False
        Try
            Try
                s = Me.txtName.Text
                r("Name") = s
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try

        Try
            'OnClick Event
            If cboClick.Text <> "" Then
                ' Example: action "SetPLCBit", parameter "M1" and toggle on give "SetPLCBit#M1#1".
                ' An empty action clears the whole value, parameter included.
                r("ClickEvent") = cboClick.Text & "#" & cboClickPara.Text & "#" & CStr(Convert.ToInt16(btnTastRast.Checked))
            Else
                r("ClickEvent") = ""
            End If

            'PlcBackColor
            Try
                s = r("PLCBackColor")
            Catch ex As Exception
                s = ""
            End Try
            Try
                If s <> txtPLCBackColor.Text Then Me.flagReconnect = True
            Catch ex As Exception
            End Try
            r("PLCBackColor") = Me.txtPLCBackColor.Text
            Try
                ' A PLC-driven back colour switches the transparent toggle off before the colour
                ' block below reads it.
                If txtPLCBackColor.Text <> "" Then
                    'Transparent ausschalten
                    btnTransparent.Checked = False
                End If
            Catch ex As Exception
            End Try

            'PlcBorderColor
            Try
                s = r("PLCBorderColor")
            Catch ex As Exception
                s = ""
            End Try
            Try
                If s <> txtPLCBorderColor.Text Then Me.flagReconnect = True
            Catch ex As Exception
            End Try
            r("PLCBorderColor") = Me.txtPLCBorderColor.Text
            ' The field is always visible after Load, so the stored text is kept.
            If txtPLCBorderColor.Visible = False Then
                r("PLCBorderColor") = ""
            End If

            'PLCVisible setzen
            '*************************
            Try
                s = r("PLCVisible")
            Catch ex As Exception
                s = ""
            End Try
            Try
                If s <> txtPLCVisible.Text Then Me.flagReconnect = True
            Catch ex As Exception
            End Try
            r("PLCVisible") = Me.txtPLCVisible.Text

            'PLCReadBits setzen
            '*************************
            Try
                s = r("PLCReadText")
            Catch ex As Exception
                s = ""
            End Try
            Try
                If s <> txtPLCReadText.Text Then Me.flagReconnect = True
            Catch ex As Exception
            End Try
            Try
                s = r("PLCReadValue")
            Catch ex As Exception
                s = ""
            End Try
            Try
                If s <> txtPLCReadValue.Text Then Me.flagReconnect = True
            Catch ex As Exception
            End Try
            Try
                r("PLCReadText") = txtPLCReadText.Text
            Catch ex As Exception
            End Try
            Try
                r("PLCWriteText") = txtPLCWriteText.Text
            Catch ex As Exception
            End Try
            Try
                r("PLCReadValue") = txtPLCReadValue.Text
            Catch ex As Exception
            End Try
            Try
                r("PLCWriteValue") = txtPLCWriteValue.Text
            Catch ex As Exception
            End Try
            Try
                ' The base variable is saved before the request and response below, which prefix
                ' their shown text with it.
                If rBase IsNot Nothing Then rBase("PLCBase") = txtPLCBase.Text
            Catch ex As Exception
            End Try

            'MDBWriteText setzen
            '*****************
            Try
                s = r("MDBWriteText")
            Catch ex As Exception
                s = ""
            End Try
            Try
                If s <> txtMDBWriteText.Text Then Me.flagReconnect = True
            Catch ex As Exception
            End Try
            Try
                r("MDBWriteText") = txtMDBWriteText.Text
            Catch ex As Exception
            End Try
            'PLCPicture setzen
            '*************************
            Try
                s = r("PLCPicture")
            Catch ex As Exception
                s = ""
            End Try
            Try
                If s <> txtPLCPicture.Text Then Me.flagReconnect = True
            Catch ex As Exception
            End Try
            Try
                r("PLCPicture") = txtPLCPicture.Text
            Catch ex As Exception
            End Try

            ' Set here and again after the colour block, so a failure in a later block still
            ' leaves flagOk True.
            Me.flagOk = True

        Catch ex As Exception
        End Try


        Try
            s = txtRequestShow.Text

            ' The base prefix removed for display is added back. Example: base "MAIN." and shown
            ' "req2" give "MAIN.req2". If this differs from plcFormReq, getForms(True) is called
            ' before the value is stored.
            If Me.file <> "" Then
                If s <> "" Then
                    If txtPLCBase.Text <> "" Then s = txtPLCBase.Text & s
                    If s <> plcFormReq Then
                        getForms(True)
                    End If
                End If
            End If

            Try
                If rBase IsNot Nothing AndAlso Me.file <> "" Then
                    Try
                        ' An empty field is stored as an empty string with no prefix. When file is
                        ' empty the fields are hidden, so the request in rBase is left as it is.
                        If rBase("PLCFormRequest") <> s Then Me.flagReconnect = True
                    Catch ex As Exception
                    End Try
                    rBase("PLCFormRequest") = s
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try


        Try
            ' Same steps as for the request, compared with plcFormResp.
            s = txtResponseShow.Text

            If Me.file <> "" Then
                If s <> "" Then
                    If txtPLCBase.Text <> "" Then s = txtPLCBase.Text & s
                    If s <> plcFormResp Then
                        getForms(True)
                    End If
                End If
            End If

            Try
                If rBase IsNot Nothing AndAlso Me.file <> "" Then
                    Try
                        If rBase("PLCFormResponse") <> s Then Me.flagReconnect = True
                    Catch ex As Exception
                    End Try
                    rBase("PLCFormResponse") = s
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

        Try

            '*Die Farbe übernehmen
            '**********************
            r("ForeColor") = colF.ToArgb
            r("BackColor") = colB.ToArgb
            ' A transparent value is stored only while the toggle is on. If colB is still
            ' Transparent but the toggle is off, the light grey ARGB(255,244,244,244) is stored
            ' instead.
            If btnTransparent.Checked Then
                r("BackColor") = Color.Transparent.ToArgb
            Else
                ' Wieder zurück
                If colB.ToArgb = Color.Transparent.ToArgb Then
                    r("BackColor") = Color.FromArgb(255, 244, 244, 244).ToArgb
                End If
            End If
            r("Picture") = pic

            'Font
            '**********************
            Try
                r("Font") = txtFontSize.Text
            Catch ex As Exception
            End Try

            'Text
            Try
                ' An empty text leaves the language resources unchanged. For a text that had an
                ' original, cApp.resStr gets the old and new text with their dynamicText keys. A
                ' new text is registered under German with its own key.
                If txtText.Text <> "" Then
                    If cText <> "" Then
                        cApp.resStr(cText, clsResourceKeys.dynamicText.ToString("", cText), txtText.Text, clsResourceKeys.dynamicText.ToString("", txtText.Text))
                    Else
                        cApp.setLanguageResStr(txtText.Text, clsResourceKeys.dynamicText.ToString("", txtText.Text), "German")
                    End If
                    cText = txtText.Text
                End If
            Catch ex As Exception
            End Try

            ' Written even when empty, unlike the language resource step above.
            r("Text") = Me.txtText.Text
            ' Zero width and height mean default picture size.
            If Me.btnDefPicSize.Checked Then
                r("Width") = 0
                r("Height") = 0
            End If

            'Sperren
            '*******************
            Me.flagOk = True


        Catch ex As Exception
        End Try

        Try
            If Not rBase Is Nothing Then

                Try
                    ' The global ADS value is rebuilt as "netid#runtime", or "" when both boxes
                    ' are empty. Example: "1.2.3.4.1.1" and "851" give "1.2.3.4.1.1#851". A
                    ' difference from the stored value sets flagReconnect.
                    If txtADSGlobalNetId.Text <> "" Or txtADSGlobalRuntime.Text <> "" Then
                        If rBase("ADS") <> txtADSGlobalNetId.Text & "#" & txtADSGlobalRuntime.Text Then Me.flagReconnect = True
                    Else
                        If rBase("ADS") <> "" Then Me.flagReconnect = True
                    End If
                Catch ex As Exception

                End Try

                If txtADSGlobalNetId.Text <> "" Or txtADSGlobalRuntime.Text <> "" Then
                    rBase("ADS") = txtADSGlobalNetId.Text & "#" & txtADSGlobalRuntime.Text
                Else
                    rBase("ADS") = ""
                End If
            End If


            Try
                ' Same rule for the control's own ADS value in r. This part runs even without a
                ' base row.
                If txtAdsNetId.Text <> "" Or txtAdsRuntime.Text <> "" Then
                    If r("ADS") <> txtAdsNetId.Text & "#" & txtAdsRuntime.Text Then Me.flagReconnect = True
                Else
                    If r("ADS") <> "" Then Me.flagReconnect = True
                End If
            Catch ex As Exception

            End Try

            If txtAdsNetId.Text <> "" Or txtAdsRuntime.Text <> "" Then
                r("ADS") = txtAdsNetId.Text & "#" & txtAdsRuntime.Text
            Else
                r("ADS") = ""
            End If

        Catch ex As Exception
        End Try

        Try
            If rBase IsNot Nothing Then
                If cAdsProp IsNot Nothing Then
                    Dim x As Integer

                    ' ID 0 gets no entry of its own. The base entry always uses
                    ' an empty key together with the base variable.
                    x = r("ID")
                    If x <> 0 Then
                        cAdsProp.add(x.ToString, r("ADS"), "")
                    End If

                    cAdsProp.add("", rBase("ADS"), txtPLCBase.Text)

                End If
            End If
        Catch ex As Exception
        End Try

        Try
            ' Closing after all writes lets the caller read flagOk and flagReconnect together with
            ' the updated rows.
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only colB is changed here. OK stores Transparent only while btnTransparent is checked, and
    ''' otherwise replaces a transparent colB with light grey.
    ''' </summary>
    Private Sub btnTransparent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTransparent.Click
        Try
            colB = Color.Transparent
            refreshIt()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' r keeps any change readIt already made to BackColor, but nothing edited in the dialog is
    ''' written.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.flagReconnect = False
            Me.flagOk = False
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clears only the working value; OK then stores an empty Picture in r.
    ''' </summary>
    Private Sub btnDelPicture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelPicture.Click
        Try
            pic = ""
            refreshIt()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnResize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResize.Click
        Try
            Dim s As String

            s = pic
            s = appPathPicture & "\" & s

            Try
                ' The shown image is disposed first so that the file is no longer locked while
                ' ReSizeImage reads it. With no image, the exception is caught and the resize
                ' still runs.
                picture.Image.Dispose()
                picture.Image = Nothing
            Catch ex As Exception
            End Try
            ' The resized copy is saved as the old name plus ".bmp", and pic points to that
            ' copy, which OK stores. Resizing again appends another ".bmp".
            ReSizeImage(s, s & ".bmp", txtWidth.Text, txtHeight.Text, True)
            pic = pic & ".bmp"
            refreshIt()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the parameter choices for the selected action. The parameter is cleared each time,
    ''' so changing the action drops the old parameter.
    ''' </summary>
    Private Sub cboClick_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboClick.SelectedIndexChanged
        Dim frm As Form
        Dim subFkt As clsSubFkt

        Try


            cboClickPara.Items.Clear()

            cboClickPara.Visible = False
            btnTastRast.Visible = False
            cboClickPara.Text = ""

            Select Case cboClick.Text
                ' ShowForm offers the names of the forms in colForm as a fixed list.
                Case "ShowForm"
                    cboClickPara.Visible = True
                    cboClickPara.DroppedDown = True
                    cboClickPara.DropDownStyle = ComboBoxStyle.DropDownList
                    For Each frm In colForm
                        cboClickPara.Items.Add(frm.Name)
                    Next


                ' Lists the distinct subFkt values whose fkt matches. For "DynForm" this is the
                ' seeded "Ende" entry.
                Case "DynForm"
                    cboClickPara.Visible = True
                    cboClickPara.DroppedDown = True
                    cboClickPara.DropDownStyle = ComboBoxStyle.DropDownList
                    For Each subFkt In colSubFkt
                        If subFkt.fkt = cboClick.Text Then
                            If cboClickPara.Items.Contains(subFkt.subFkt) = False Then
                                cboClickPara.Items.Add(subFkt.subFkt)
                            End If
                        End If
                    Next

                ' Takes a free-typed parameter and shows the toggle stored as the third ClickEvent
                ' part.
                Case "SetPLCBit"
                    cboClickPara.Visible = True
                    cboClickPara.DroppedDown = False
                    cboClickPara.DropDownStyle = ComboBoxStyle.Simple
                    btnTastRast.Visible = True
                ' These actions need no parameter, so the box stays hidden.
                Case "Query"

                Case "ShowHelp"
                    cboClickPara.Visible = True
                    cboClickPara.DropDownStyle = ComboBoxStyle.Simple
                    cboClickPara.DroppedDown = False

                Case "ShowTeileverfolgung"
                    cboClickPara.Visible = True
                    cboClickPara.DropDownStyle = ComboBoxStyle.Simple
                    cboClickPara.DroppedDown = False

                Case "Maschdat"
                Case Else
                    ' Entries from the function list are offered as their toString form, for
                    ' example "Load~2~data~x". The Contains check keeps each entry once, although
                    ' the outer loop repeats the inner one for each form in colForm.
                    If cboClick.Text.StartsWith("System-") Then
                        cboClickPara.Visible = True
                        cboClickPara.DroppedDown = True
                        cboClickPara.DropDownStyle = ComboBoxStyle.DropDownList
                        For Each frm In colForm
                            For Each subFkt In colSubFkt
                                If subFkt.fkt = cboClick.Text Then
                                    If cboClickPara.Items.Contains(subFkt.ToString) = False Then
                                        cboClickPara.Items.Add(subFkt.ToString)
                                    End If
                                End If
                            Next
                        Next
                    End If
            End Select
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The picture shows the toggle state; OK stores the state as 1 or 0.
    ''' </summary>
    Private Sub btnTastRast_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTastRast.CheckedChanged
        Try
            If btnTastRast.Checked Then
                btnTastRast.Image = My.Resources.Tastend
            Else
                btnTastRast.Image = My.Resources.Rastend
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The toggle is flipped by hand on each click.
    ''' </summary>
    Private Sub btnTastRast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTastRast.Click
        Try
            btnTastRast.Checked = Not btnTastRast.Checked
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The database target is picked through frmGetMDBConnect, which gets the same row. The box
    ''' then shows the dialog's mdb value, which OK compares and stores.
    ''' </summary>
    Private Sub txtMDBWriteText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMDBWriteText.Click
        Try
            Dim frmMdb As New frmGetMDBConnect

            frmMdb.r = r

            frmMdb.ShowDialog()
            txtMDBWriteText.Text = frmMdb.mdb
        Catch ex As Exception
        End Try

    End Sub

    Private Sub txtMDBWriteText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMDBWriteText.KeyDown
        ' Marking every key as handled routes typing through the same dialog as a click.
        e.Handled = True
        Try

            Dim frmMdb As New frmGetMDBConnect

            frmMdb.r = r

            frmMdb.ShowDialog()
            txtMDBWriteText.Text = frmMdb.mdb
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the stored translation of the original text for the chosen language, or clears the
    ''' field when there is no text or language.
    ''' </summary>
    Private Sub cboLanguage_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboLanguage.SelectedIndexChanged
        Try
            If Me.cboLanguage.Text <> "" Then
                If cText <> "" Then
                    txtTranslate.Text = cApp.getLanguageResStr(cText, clsResourceKeys.dynamicText.ToString("", cText), Me.cboLanguage.Text)
                Else
                    txtTranslate.Text = ""
                End If
            Else
                txtTranslate.Text = ""
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnSetTranslation_Click(sender As System.Object, e As System.EventArgs) Handles btnSetTranslation.Click
        Try
            If Me.cboLanguage.Text <> "" Then
                ' Only a language from cApp's list is written to.
                If cApp.getCurrendLangStrings.Contains(Me.cboLanguage.Text) Then
                    If Me.txtTranslate.Text <> "" Then
                        If cText <> "" Then
                            cApp.setLanguageResStr(Me.txtTranslate.Text, clsResourceKeys.dynamicText.ToString("", cText), Me.cboLanguage.Text)
                        Else
                            ' A control without an original text first gets its typed text
                            ' registered under German. That text then becomes the key for the
                            ' translation and becomes cText, so later lookups find it.
                            If Me.txtText.Text <> "" Then
                                cText = Me.txtText.Text
                                cApp.setLanguageResStr(cText, clsResourceKeys.dynamicText.ToString("", cText), "German")
                                cApp.setLanguageResStr(Me.txtTranslate.Text, clsResourceKeys.dynamicText.ToString("", cText), Me.cboLanguage.Text)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
