' Loads a form's control layout from an XML file into a three-table DataSet, builds runtime
' controls on picAnlage from it, shifts positions for zoom, and saves and tears the layout down
' again. loadDataSetSetting releases the previous layout, reads or creates the tables, copies the
' base row into the fields xBase, yBase, myTop, myLeft, myHeight and myWidth, sizes the form,
' creates controls, then calls resizePic and reConnect. setZoom changes tCtrl positions and
' xBase/yBase, which resizePic then uses. frmEnde saves when flagSave is set, disposes the
' controls, and may reload the base form through loadDataSetSetting.
Imports System.Threading
Imports projRuntimeControls.modControls
Imports System.IO
Partial Friend Class clsHandleRuntimeControls
	''' <summary>
	''' Declared WithEvents, so any handler bound with Handles tmr.Tick follows each new Timer that
	''' loadDataSetSetting assigns here.
	''' </summary>
	Private WithEvents tmr As System.Windows.Forms.Timer

	''' <summary>
	''' Rebuilds the whole layout for formName; ds is ByRef, so the caller's variable receives the
	''' new DataSet, and frmEnde passes the class field so that save later writes the reloaded set.
	''' </summary>
	Private Sub loadDataSetSetting(ByRef ds As DataSet, ByVal formName As String, ByVal loadSubForm As Boolean)
        ' Static locals in an instance method are kept per instance, so only the first call on an
        ' object skips the teardown below.
        Static init As Boolean = True

        flagInit = True
        Try
            picAnlage.Visible = False
        Catch ex As Exception

        End Try

        '<< start marker clear Controls and Collection if init not first time
        Try
            ' Later calls remove and dispose the controls of the previous layout before a new one
            ' is built on the same picAnlage.
            If Not init Then

                picAnlage.Controls.Clear()

                Try
                    ' A control that throws on Dispose ends this loop, but the collection is still
                    ' cleared after the catch.
                    For Each x As Control In colControlConnect
                        x.Dispose()
                    Next
                Catch ex As Exception

                End Try
                colControlConnect.Clear()

                ' reset PLC Variable ActiveSubForm for this Form 
                If Me.settingName <> "" Then
                    ' Runs before getSettingsName, so it uses the settingName held from the
                    ' previous load.
                    cAdsCtrl.close(Me.settingName)
                End If
            End If

        Catch ex As Exception

        End Try
        '>> end marker clear Controls and Collection if init not first time

        getSettingsName(formName, loadSubForm)

        '<< start marker Set PLC Variable ActiveSubForm for this Form 
        Try
            cAdsCtrl.cAds.WriteToPLC(".ActiveDynForm", Me.frmName, True)

        Catch ex As Exception

        End Try

        '>> end marker Set PLC Variable ActiveSubForm for this Form 

        '<< start marker Load Control Settings from File

        Try
            Dim dt As DataTable
            Dim col(0) As DataColumn
            Dim dbName As String
            dbName = Me.dbName

            ' A fresh DataSet on each call, so no rows from an earlier form remain.
            ds = New DataSet("CtrlSetting")

            ' With no file the set starts empty, and the code below builds every table and column
            ' from scratch.
            If File.Exists(dbName) Then
                ds.ReadXml(dbName)
            End If

            ' Tables and columns are added only when missing, so an older file gains new columns
            ' while its values are kept; added columns have no explicit type, so values are stored
            ' as text.
            If Not ds.Tables.Contains("CtrlSetting") Then
                dt = ds.Tables.Add("CtrlSetting")
            Else
                dt = ds.Tables("CtrlSetting")
            End If
            If Not dt.Columns.Contains("ID") Then
                dt.Columns.Add("ID")
            End If
            Dim c As DataColumn = dt.Columns("ID")
            ' If the file holds duplicate IDs, setting the key throws. The rest of this block is
            ' then skipped, and tCtrl, tFkt and rBase are cleared.
            If Not dt.PrimaryKey.Contains(c) Then
                col(0) = dt.Columns("ID")
                dt.PrimaryKey = col
            End If

            If Not dt.Columns.Contains("Name") Then
                dt.Columns.Add("Name")
            End If
            If Not dt.Columns.Contains("CtrlTypName") Then
                dt.Columns.Add("CtrlTypName")
            End If
            If Not dt.Columns.Contains("Visible") Then
                dt.Columns.Add("Visible")
            End If

            If Not dt.Columns.Contains("XPos") Then
                dt.Columns.Add("XPos")
            End If
            If Not dt.Columns.Contains("YPos") Then
                dt.Columns.Add("YPos")
            End If
            If Not dt.Columns.Contains("Width") Then
                dt.Columns.Add("Width")
            End If
            If Not dt.Columns.Contains("Height") Then
                dt.Columns.Add("Height")
            End If
            If Not dt.Columns.Contains("Picture") Then
                dt.Columns.Add("Picture")
            End If
            If Not dt.Columns.Contains("Erklaerung") Then
                dt.Columns.Add("Erklaerung")
            End If

            If Not dt.Columns.Contains("Column") Then
                dt.Columns.Add("Column")
            End If
            If Not dt.Columns.Contains("Text") Then
                dt.Columns.Add("Text")
            End If
            If Not dt.Columns.Contains("BackColor") Then
                dt.Columns.Add("BackColor")
            End If
            If Not dt.Columns.Contains("ForeColor") Then
                dt.Columns.Add("ForeColor")
            End If
            If Not dt.Columns.Contains("Font") Then
                dt.Columns.Add("Font")
            End If
            If Not dt.Columns.Contains("ClickEvent") Then
                dt.Columns.Add("ClickEvent")
            End If
            If Not dt.Columns.Contains("PLCBackColor") Then
                dt.Columns.Add("PLCBackColor")
            End If
            If Not dt.Columns.Contains("PLCBorderColor") Then
                dt.Columns.Add("PLCBorderColor")
            End If
            If Not dt.Columns.Contains("PLCReadText") Then
                dt.Columns.Add("PLCReadText")
            End If
            If Not dt.Columns.Contains("PLCWriteText") Then
                dt.Columns.Add("PLCWriteText")
            End If
            If Not dt.Columns.Contains("PLCReadValue") Then
                dt.Columns.Add("PLCReadValue")
            End If
            If Not dt.Columns.Contains("PLCWriteValue") Then
                dt.Columns.Add("PLCWriteValue")
            End If
            If Not dt.Columns.Contains("PLCPicture") Then
                dt.Columns.Add("PLCPicture")
            End If
            If Not dt.Columns.Contains("PLCVisible") Then
                dt.Columns.Add("PLCVisible")
            End If

            If Not dt.Columns.Contains("MDBWriteText") Then
                dt.Columns.Add("MDBWriteText")
            End If

            If Not dt.Columns.Contains("ADS") Then
                dt.Columns.Add("ADS")
            End If
            If Not dt.Columns.Contains("Container") Then
                dt.Columns.Add("Container")
            End If

            ' Table Fkt Button
            If Not ds.Tables.Contains("FktButton") Then
                dt = ds.Tables.Add("FktButton")
            Else
                dt = ds.Tables("FktButton")
            End If
            If Not dt.Columns.Contains("ID") Then
                dt.Columns.Add("ID")
            End If
            ' The FktButton table gets the same ID key as CtrlSetting.
            c = dt.Columns("ID")
            If Not dt.PrimaryKey.Contains(c) Then
                col(0) = dt.Columns("ID")
                dt.PrimaryKey = col
            End If
            If Not dt.Columns.Contains("Picture") Then
                dt.Columns.Add("Picture")
            End If
            If Not dt.Columns.Contains("Text") Then
                dt.Columns.Add("Text")
            End If
            If Not dt.Columns.Contains("BackColor") Then
                dt.Columns.Add("BackColor")
            End If
            If Not dt.Columns.Contains("ForeColor") Then
                dt.Columns.Add("ForeColor")
            End If
            If Not dt.Columns.Contains("ClickEvent") Then
                dt.Columns.Add("ClickEvent")
            End If

            If Not dt.Columns.Contains("PLCBackColor") Then
                dt.Columns.Add("PLCBackColor")
            End If
            If Not dt.Columns.Contains("PLCReadText") Then
                dt.Columns.Add("PLCReadText")
            End If


            ' Table Base Konfig
            If Not ds.Tables.Contains("CtrlSettingBase") Then
                dt = ds.Tables.Add("CtrlSettingBase")
            Else
                dt = ds.Tables("CtrlSettingBase")
            End If
            If Not dt.Columns.Contains("Anlagenbild") Then
                dt.Columns.Add("Anlagenbild")
            End If
            If Not dt.Columns.Contains("XBase") Then
                dt.Columns.Add("XBase")
            End If
            If Not dt.Columns.Contains("YBase") Then
                dt.Columns.Add("YBase")
            End If
            If Not dt.Columns.Contains("MyTop") Then
                dt.Columns.Add("MyTop")
            End If
            If Not dt.Columns.Contains("MyLeft") Then
                dt.Columns.Add("MyLeft")
            End If
            If Not dt.Columns.Contains("MyHeight") Then
                dt.Columns.Add("MyHeight")
            End If
            If Not dt.Columns.Contains("MyWidth") Then
                dt.Columns.Add("MyWidth")
            End If
            If Not dt.Columns.Contains("FktButton") Then
                dt.Columns.Add("FktButton")
            End If
            If Not dt.Columns.Contains("PLCBase") Then
                dt.Columns.Add("PLCBase")
            End If
            If Not dt.Columns.Contains("ADS") Then
                dt.Columns.Add("ADS")
            End If
            If Not dt.Columns.Contains("PLCFormRequest") Then
                dt.Columns.Add("PLCFormRequest")
            End If
            If Not dt.Columns.Contains("PLCFormResponse") Then
                dt.Columns.Add("PLCFormResponse")
            End If


            ' Link Data Tables
            Try
                tCtrl = ds.Tables("CtrlSetting")
            Catch ex As Exception
            End Try

            Try
                tFkt = ds.Tables("FktButton")
            Catch ex As Exception
            End Try

            ' Create or open Base Row
            Try
                dt = ds.Tables("CtrlSettingBase")
                ' With no base row yet, defaults come from the current picture box and form
                ' bounds, for example a 800x600 picAnlage gives XBase 800 and YBase 600.
                If dt.Rows.Count = 0 Then   ' Kein Eintrag vorhanden
                    rBase = dt.NewRow
                    dt.Rows.Add(rBase)

                    Try
                        Try
                            ' Releases the previous image before clearing it, because a new file
                            ' starts with no Anlagenbild.
                            picAnlage.Image.Dispose()
                        Catch ex As Exception
                        End Try
                        picAnlage.Image = Nothing
                        rBase("Anlagenbild") = ""
                        xBase = picAnlage.Width
                        yBase = picAnlage.Height
                        rBase("XBase") = xBase
                        rBase("YBase") = yBase

                        ' Without frmMain the four bounds keep whatever values the fields already
                        ' had.
                        If Not frmMain Is Nothing Then
                            myWidth = frmMain.Width
                            myHeight = frmMain.Height
                            myTop = frmMain.Top
                            myLeft = frmMain.Left
                        End If
                        rBase("MyTop") = myTop
                        rBase("MyLeft") = myLeft
                        rBase("MyHeight") = myHeight
                        rBase("MyWidth") = myWidth

                        ' Marks the set as changed so frmEnde writes the new base row to dbName.
                        flagSave = True
                    Catch ex As Exception
                    End Try

                Else
                    ' Only the first base row is read; any further rows are ignored.
                    rBase = ds.Tables("CtrlSettingBase").Rows(0)
                End If

            Catch ex As Exception
            End Try


        Catch ex As Exception
            ' With these cleared, the later blocks fail inside their own Try: the picture stays,
            ' flagFktButton becomes False, cAdsProp gets empty names and no controls are created.
            tCtrl = Nothing
            tFkt = Nothing
            rBase = Nothing
        End Try
        '>> end marker Load Control Settings from File

        '<< statr marker Load Picture for Anlage
        Try
            Dim pp As String
            ' The stored name is taken relative to appPathPicture; an empty cell that cannot be
            ' converted throws, and the picture is left unchanged.
            pp = rBase("Anlagenbild")
            If pp <> "" Then
                ' The new image is assigned before the old one is disposed, so if FromFile throws
                ' the old image stays in place.
                Dim oldImage As Image = picAnlage.Image
                picAnlage.Image = Image.FromFile(appPathPicture & "\" & pp)
                If Not oldImage Is Nothing Then
                    oldImage.Dispose()
                End If
            Else
                If Not picAnlage.Image Is Nothing Then
                    picAnlage.Image.Dispose()
                    picAnlage.Image = Nothing
                End If
            End If
        Catch ex As Exception

        End Try
        '>> end marker Load Picture for Anlage

        '<< start marker Load XBase YBase MyLeft MyTop
        Try
            ' Stored text is converted on assignment; the first value that fails to convert ends
            ' the block, and the fields after it keep their previous values.
            xBase = rBase("XBase")
            yBase = rBase("YBase")
            myTop = rBase("MyTop")
            myLeft = rBase("MyLeft")
            myHeight = rBase("MyHeight")
            myWidth = rBase("MyWidth")

        Catch ex As Exception
        End Try
        '>> end marker Load XBase YBase MyLeft MyTop

        '<< start marker Load ADS Name
        Try
            Dim adsname As String
            Dim cadsname As String

            adsname = ""
            cadsname = ""

            ' Each name is read separately, so a missing ADS value does not stop PLCBase from
            ' being read, and either one falls back to "".
            Try
                adsname = rBase("ADS")
            Catch ex As Exception
            End Try

            Try
                cadsname = rBase("PLCBase")
            Catch ex As Exception
            End Try
            cAdsProp.add("", adsname, cadsname)
        Catch ex As Exception
            cAdsProp.add("", "", "")
        End Try
        '>> end marker Load ADS Name

        '<<start marker resize Form
        Try
            ' Runs after the base values are loaded, so the stored window bounds are clamped to
            ' the screen before being applied.
            setFormSize()
        Catch ex As Exception
        End Try
        '>> end marker resize Form

        '<< set Base Flag showFKTButton
        Try
            Dim showFKT As String
            ' CBool accepts text such as "True", "False" or a number ("1" gives True); other text
            ' throws and the catch sets False.
            showFKT = rBase("FktButton").ToString
            If showFKT <> "" Then
                flagFktButton = CBool(showFKT)
            Else
                flagFktButton = False
            End If
        Catch ex As Exception
            flagFktButton = False
        End Try
        '>> end marker set Base Flag showFKTButton

        '<< start marker showFKT Panel oder Button am Anlagenende
        Try
            ' With function buttons the panel is 80 high and the end button is hidden; without
            ' them the panel collapses to 0.
            If flagFktButton Then
                If Not panFkt Is Nothing Then
                    panFkt.Height = 80
                End If
                btnEnde.Visible = False
            Else
                If Not panFkt Is Nothing Then
                    panFkt.Height = 0
                End If
                ' When flagSurpressFktButton is set, the end button is shown only for a subform
                ' load.
                If flagSurpressFktButton Then
                    btnEnde.Visible = False
                    Try
                        If loadSubForm Then
                            btnEnde.Visible = True
                            btnEnde.BringToFront()
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    btnEnde.Visible = True

                    btnEnde.BringToFront()
                End If
            End If
        Catch ex As Exception
        End Try
        '>> end marker showFKT Panel oder Button am Anlagenende

        '<<make Connectto Fkt
        Try
            ' The old cFkt is always closed first, so a form without function buttons does not
            ' keep the previous form's handler.
            If Not cFkt Is Nothing Then
                cFkt.close()
                cFkt = Nothing
            End If

            If flagFktButton Then
                If Not frmMain Is Nothing Then
                    If Not panFkt Is Nothing Then
                        If cFkt Is Nothing Then
                            ' Built only when frmMain and panFkt exist, and it receives tFkt and
                            ' the current settingName.
                            cFkt = New clsFktButton(Me, frmMain, panFkt, tFkt, settingName, flagFktButton)    'connect Fkt Button
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        '>>make Connectto Fkt

        ' calc new Controls
        '<< start marker Controls Create ==> table Fkt => Objekt Collection
        Try
            Dim flagRepeat As Boolean
            flagRepeat = False
            ' Visible decides each row: above 0 creates a control through insNewCtrl, 0 keeps the
            ' row without a control, and -1 marks it for removal; for values 1, -1, 0 only the
            ' first row gets a control and only the second is removed.
            For Each r As Object In tCtrl.Rows
                Dim i As Short
                ' ID and Visible are compared and converted as numbers; a row whose values fail to
                ' convert ends both loops through the outer catch.
                If r("ID") > 0 Then
                    i = r("Visible")
                    If i = -1 Then
                        flagRepeat = True
                    End If
                    If i > 0 Then
                        Dim typName As String
                        Try
                            typName = r("CtrlTypName")
                        Catch ex As Exception
                            typName = ""
                        End Try
                        insNewCtrl(typName, r)

                    End If
                End If
            Next

' Removing a row breaks the running For Each, so after each removal the scan restarts from the
' first row; Exit While is reached only when a full pass finds no -1 row.
repeat:
            While flagRepeat
                For Each r As Object In tCtrl.Rows
                    If r("ID") > 0 Then
                        Dim i As Short
                        i = r("Visible")
                        If i = -1 Then
                            tCtrl.Rows.Remove(r)
                            GoTo repeat
                        End If
                    End If
                Next
                Exit While
            End While
        Catch ex As Exception
        End Try
        '>> end marker Controls Create ==> table Fkt => Objekt Collection

        flagInit = False

        '<< start marker Resize and Reconnect Data
        Try
            ' Called after flagInit is cleared and all controls exist, so resizePic and reConnect
            ' work on the finished layout.
            resizePic(Me.picAnlage, Me.panAnlage, True)
        Catch ex As Exception
        End Try
        Try
            reConnect()
        Catch ex As Exception
        End Try
        '>> end marker Resize and Reconnect Data


        Try
            ' The previous timer is stopped and disposed before a 1000 ms replacement is started,
            ' so only one timer runs per instance.
            If Not tmr Is Nothing Then
                tmr.Stop()
                tmr.Dispose()
            End If
            tmr = New System.Windows.Forms.Timer
            tmr.Interval = 1000
            tmr.Enabled = True
        Catch ex As Exception
        End Try

        '<< mark visible of PictureBox
        Try
            picAnlage.Visible = True
        Catch ex As Exception

        End Try
        ' Set last, so every later call on this object runs the teardown at the start.
        init = False
        '>> end  mark visible of PictureBox

    End Sub

    ''' <summary>
    ''' Subtracts diff from every positive XPos and YPos in tCtrl and from xBase and yBase, then
    ''' calls resizePic; with diff 10, XPos 120 becomes 110 and xBase 800 becomes 790.
    ''' </summary>
    Public Sub setZoom(ByVal diff As Long)
        Dim screenX As Double
        Dim pictureX As Double
        Dim oldDiffX As Double
        Dim oldDiffY As Double

        Dim reX As Double
        Dim reY As Double

        Try

            screenX = picAnlage.Width
            reX = screenX / xBase
            oldDiffX = diff
            pictureX = picAnlage.Height
            reY = pictureX / yBase
            oldDiffY = diff

        Catch ex As Exception

        End Try

        Dim r As DataRow
        Dim wert As Double

        Try
            For Each r In tCtrl.Rows

                Try
                    wert = r("XPos")
                Catch ex As Exception
                    wert = 0
                End Try
                ' Positions of 0 or below are left as they are, and an unreadable value is written
                ' back as 0.
                If wert > 0 Then

                    Try
                        wert -= oldDiffX
                    Catch ex As Exception
                        wert = 0
                    End Try

                End If
                ' Every row is written back as Int64, including rows whose position was not
                ' changed.
                r("XPos") = Convert.ToInt64(wert)

                Try
                    wert = r("YPos")
                Catch ex As Exception
                    wert = 0
                End Try
                If wert > 0 Then
                    Try
                        wert -= oldDiffY
                    Catch ex As Exception
                        wert = 0
                    End Try

                End If
                r("YPos") = Convert.ToInt64(wert)
            Next
        Catch ex As Exception

        End Try

        Try
            ' The base size changes by the same amount as the positions, and resizePic then works
            ' from the new xBase and yBase.
            xBase -= diff
            yBase -= diff
        Catch ex As Exception

        End Try

        Try
            resizePic(picAnlage, panAnlage, True)
            picAnlage.Refresh()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' schritt is not used; each call shifts by 10.
    ''' </summary>
    Public Sub zoomPlus(Optional ByVal schritt As Long = 0)
        Try
            setZoom(10)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only a call with schritt 0 (the default) shifts, by -10, which moves positions and the base
    ''' size up by 10.
    ''' </summary>
    Public Sub zoomMinus(Optional ByVal schritt As Long = 0)
        If schritt = 0 Then
            setZoom(-10)
        End If
    End Sub


    ''' <summary>
    ''' Writes all three tables to dbName. Does nothing while Disabled. A write error is shown to
    ''' the user.
    ''' </summary>
    Friend Sub save()
        Try
            If Disabled Then
                Return
            End If
        Catch ex As Exception

        End Try

        Try

            ' Writes whichever DataSet the class field ds holds at this point.
            ds.WriteXml(dbName)
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Ends the current form: it signals the close to the PLC, stores pending changes, releases
    ''' controls, and then hides the form or returns to the base form.
    ''' </summary>
    Public Sub frmEnde()
        Try
        Catch ex As Exception

        End Try

        Try
            If Not th Is Nothing Then
                th.Abort()
                th = Nothing
            End If
        Catch ex As Exception

        End Try

        ' set ADS Var PLCFormResponse to false if exist
        Try
            ' Only forms with frmMain write the close signal; a configured PLCFormResponse
            ' variable takes priority over the ".HMIShowForm.<frmName>.Visible" default.
            If Not frmMain Is Nothing Then

                Dim sr As String
                sr = ""
                Try
                    sr = rBase("PLCFormResponse").ToString
                Catch ex As Exception
                End Try
                If sr <> "" Then
                    cAdsCtrl.cAds.WriteToPLC(sr, False, False)
                Else
                    cAdsCtrl.cAds.WriteToPLC(".HMIShowForm." & frmName & ".Visible", False, False)
                End If
            End If
        Catch ex As Exception
        End Try

        Try 'release Keys control not used KIS hit ENTER
            releaseTast()
        Catch ex As Exception

        End Try

        Try
            ' Each flag is cleared before its action, so the step runs once even if the action
            ' throws.
            If flagResize Then
                flagResize = False
                setBase(0)
            End If
        Catch ex As Exception

        End Try

        Try
            ' Saving happens before the controls are disposed and before any reload replaces ds.
            If flagSave Then
                flagSave = False
                save()
            End If
        Catch ex As Exception

        End Try


        Try
            ' The same teardown as at the start of loadDataSetSetting, done here so a closed form
            ' does not keep its controls.
            picAnlage.Controls.Clear()
        Catch ex As Exception

        End Try

        Try
            For Each x As Control In colControlConnect
                x.Dispose()
            Next
            colControlConnect.Clear()
        Catch ex As Exception

        End Try

        ' reset PLC Variable ActiveSubForm for this Form 
        Try
            If Me.settingName <> "" Then
                cAdsCtrl.close(Me.settingName)
            End If
        Catch ex As Exception

        End Try

        Try
            ' When flagAppEnde is set the form is neither hidden nor reloaded.
            If Not flagAppEnde Then

                Try
                    If Not frmMain Is Nothing Then
                        frmMain.Visible = False
                        If Not cForm Is Nothing Then
                            cForm.FormEnde()
                        End If
                    Else
                        ' Without frmMain the shared picture box is reloaded with the base form's
                        ' layout unless the base form itself is closing.
                        If baseFormName <> frmName Then
                            loadDataSetSetting(ds, baseFormName, False)
                        End If

                    End If
                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Moves and shrinks the stored bounds so the window fits the working area of
    ''' Screen.AllScreens(0), then applies them to frmMain.
    ''' </summary>
    Public Sub setFormSize()

        Try

            Dim scr As Screen = Screen.AllScreens(0)
            If myLeft < 0 Then
                myLeft = 0
            End If
            ' Too far right shifts the window left: in a 1920 wide area, left 1500 and width 600
            ' become left 1320; a width of 2000 gives left -80, so left becomes 0 and width 1920.
            If myLeft + myWidth > scr.WorkingArea.Width Then
                myLeft = scr.WorkingArea.Width - myWidth
                If myLeft < 0 Then
                    myLeft = 0
                    myWidth = scr.WorkingArea.Width
                End If

            End If
            If myTop < 0 Then
                myTop = 0
            End If
            ' Height and top follow the same rule as width and left.
            If myTop + myHeight > scr.WorkingArea.Height Then
                myTop = scr.WorkingArea.Height - myHeight
                If myTop < 0 Then
                    myTop = 0
                    myHeight = scr.WorkingArea.Height
                End If
            End If

        Catch ex As Exception

        End Try

        Try

            ' Only the fields are clamped; rBase keeps its stored values.
            If Not frmMain Is Nothing Then
                frmMain.Left = myLeft
                frmMain.Top = myTop
                frmMain.Height = myHeight
                frmMain.Width = myWidth
            End If

        Catch ex As Exception

        End Try

    End Sub


End Class
