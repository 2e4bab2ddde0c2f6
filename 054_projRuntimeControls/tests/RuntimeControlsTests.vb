''' <summary>
''' The jobs of the constructed screens, each on its own screen, reached through the menus that the
''' screens and 051's resource editor (addKonstructionMenus) give an administrator.
''' </summary>
Public Class RuntimeControlsTests

    <Fact>
    Public Sub InsertsMovesResizesAndDeletesAControl()
        ' Controls are found on the screen returned here, and the parent of control 1 owns the
        ' context menu with the insert and move-mode entries used below.
        Dim frm As Form = Zeige("Anlage")
        Dim pic As Control = Element(frm, "1").Parent
        Punkt(pic.ContextMenuStrip.Items, "mnuInsLabel").PerformClick()
        ' The new label is expected under ID 2, and its row in the stored screen records the type
        ' name Label.
        Dim neu As Control = Element(frm, "2")
        Assert.Equal("Label", Zeile("Anlage", "2").<CtrlTypName>.Value)
        ' inserting switches the move mode on: drag it by its middle ...
        Dim links As Integer = neu.Left, oben As Integer = neu.Top
        ' A move with no button pressed first puts the pointer at (30,12), well inside the control
        ' and away from its edges, so the following press starts a move and not a resize.
        Ereignis(neu, "OnMouseMove", Maus(MouseButtons.None, 30, 12))
        Ereignis(neu, "OnMouseDown", Maus(MouseButtons.Left, 30, 12))
        Ereignis(neu, "OnMouseMove", Maus(MouseButtons.Left, 60, 22))
        Ereignis(neu, "OnMouseUp", Maus(MouseButtons.Left, 60, 22))
        ' Dragging from (30,12) to (60,22) shifts the control by the difference, 30 px right and
        ' 10 px down.
        Assert.Equal(links + 30, neu.Left)
        Assert.Equal(oben + 10, neu.Top)
        ' ... and by its right edge
        Ereignis(neu, "OnMouseMove", Maus(MouseButtons.None, neu.Width - 2, 12))
        ' A grab 2 px inside the right edge resizes instead: the pointer ends at x=100, so the new
        ' width is 100 plus those 2 px, 102.
        Ereignis(neu, "OnMouseDown", Maus(MouseButtons.Left, neu.Width - 2, 12))
        Ereignis(neu, "OnMouseMove", Maus(MouseButtons.Left, 100, 12))
        Ereignis(neu, "OnMouseUp", Maus(MouseButtons.Left, 100, 12))
        Assert.Equal(102, neu.Width)
        ' saved with the screen when the move mode ends
        Punkt(pic.ContextMenuStrip.Items, "mnuVerschiebungOnOff").PerformClick()
        ' Only a lower bound is checked, because the row holds the width divided by the screen's
        ' scale factor (see the corner test), not the pixel width.
        Assert.True(CInt(Zeile("Anlage", "2").<Width>.Value) > 70)
        ' delete: the confirmation is answered with OK
        Punkt(pic.ContextMenuStrip.Items, "mnuVerschiebungOnOff").PerformClick()
        ' The move mode is switched on again before the delete is chosen from the control's own
        ' context menu.
        Kontext(neu, "mnuCtrlDelete")
        ' The confirmation text is expected to start with the control's name and ID.
        Assert.Contains(Meldungen, Function(t) t.StartsWith("Delete Control myLabel 2"))
        ' The delete keeps the row and sets its Visible field to -1.
        Assert.Equal("-1", Zeile("Anlage", "2").<Visible>.Value)
    End Sub

    <Fact>
    Public Sub EditsPropertiesAndPlcVariableOfAControl()
        Dim frm As Form = Zeige("Edit")
        Dim lbl As Control = Element(frm, "1")
        ' The PLC symbol already holds the text before the dialog binds the label to it, so the
        ' label can only show it by reading the symbol.
        sps.WriteSymbol(".Meldung", "Tuer offen", False)
        ' The handler fills the property dialog as it opens: a new name and the PLC read symbol,
        ' then OK.
        Dialoge("frmEditProp") = Sub(d)
                                     d.Controls.Find("txtName", True)(0).Text = "lblMeldung"
                                     d.Controls.Find("txtPLCReadText", True)(0).Text = ".Meldung"
                                     Ereignis(d.Controls.Find("btnOK", True)(0), "OnClick", EventArgs.Empty)
                                 End Sub
        Kontext(lbl, "mnuCtrlSetProp")
        ' The label's text arrives from the PLC asynchronously, so it is polled, and the current
        ' text serves as the failure message.
        Assert.True(WarteAuf(Function() lbl.Text = "Tuer offen"), lbl.Text)
        ' Both values edited in the dialog must also reach the stored row.
        Assert.Equal(".Meldung", Zeile("Edit", "1").<PLCReadText>.Value)
        Assert.Equal("lblMeldung", Zeile("Edit", "1").<Name>.Value)
    End Sub

    <Fact>
    Public Sub PicksTheDatabaseSourceOfATextBox()
        Dim frm As Form = Zeige("Edit")
        Dim txt As Control = Element(frm, "2")
        ' its source: Visu.mdb, table Texte, column Wert of the line with ID 1 ("Eins"; line 2 is "Zwei")
        Assert.True(WarteAuf(Function() txt.Text = "Eins"), txt.Text)
        ' property dialog, a click into the database field opens the picker: line 2 is chosen
        Dim tabellen As String() = Nothing, zeilen As String() = Nothing
        Dialoge("frmGetMDBConnect") = Sub(d)
                                          tabellen = CType(d.Controls.Find("cboTable", True)(0), ComboBox).Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
                                          Dim cbo = CType(d.Controls.Find("cboLine", True)(0), ComboBox)
                                          zeilen = cbo.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
                                          cbo.Text = "2"
                                          Ereignis(d.Controls.Find("btnOK", True)(0), "OnClick", EventArgs.Empty)
                                      End Sub
        ' A click into the database field opens the picker from inside the property dialog, and
        ' the picker's handler runs before this OK closes the property dialog.
        Dialoge("frmEditProp") = Sub(d)
                                     Ereignis(d.Controls.Find("txtMDBWriteText", True)(0), "OnClick", EventArgs.Empty)
                                     Ereignis(d.Controls.Find("btnOK", True)(0), "OnClick", EventArgs.Empty)
                                 End Sub
        Kontext(txt, "mnuCtrlSetProp")
        ' The offered table name is upper case, although the SQL below names it Texte.
        Assert.Contains("TEXTE", tabellen)
        Assert.Equal({"1", "2"}, zeilen)
        Assert.True(WarteAuf(Function() txt.Text = "Zwei"), txt.Text)
        ' Only the tail is checked: table, key column, key value and value column, each after a #.
        Assert.EndsWith("#TEXTE#ID#2#Wert", Zeile("Edit", "2").<MDBWriteText>.Value)
        ' what is typed into the box goes to that line, although the box's own read of it is still open
        txt.Text = "Drei"
        ' The Visu.mdb file is opened with the SQLite driver, so the write is checked in the
        ' database itself and not through the control.
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(appPath, "System", "Visu.mdb"))
            c.Open()
            Assert.Equal("Drei", CStr(New Mono.Data.Sqlite.SqliteCommand("SELECT Wert FROM Texte WHERE ID = 2", c).ExecuteScalar()))
        End Using
    End Sub

    <Fact>
    Public Sub FunctionKeyBarRunsTheActionOfItsKey()
        Dim frm As Form = Zeige("Fkt")
        Dim pic As Control = Element(frm, "1").Parent
        ' Inserting the function-key bar sets FktButton to 1 in the screen's base settings.
        Punkt(pic.ContextMenuStrip.Items, "mnuInsFktButton").PerformClick()
        Assert.Equal("1", Xcon("Fkt").Root.<CtrlSettingBase>.<FktButton>.Value)
        Dim f12 As Control = Element(frm, "btnF12")
        Assert.Equal("Ende", f12.Text)
        ' F12 runs its default action DynForm#Ende: the screen ends
        Ereignis(frm, "OnKeyDown", New KeyEventArgs(Keys.F12))
        ' The screen closes asynchronously, so its visibility is polled.
        Assert.True(WarteAuf(Function() Not frm.Visible))
    End Sub

    <Fact>
    Public Sub ListsTheControlsOfTheScreen()
        Dim frm As Form = Zeige("Demo")
        Dim pic As Control = Element(frm, "1").Parent
        Dim namen As String() = Nothing
        ' The list dialog's handler reads the Name column from the grid's DataView and then closes
        ' the dialog with mnuEnde. The grid is typed Object, so DataSource is bound late.
        Dialoge("frmRuntimeControlsList") = Sub(d)
                                                Dim grid As Object = d.Controls.Find("grid", True)(0)
                                                namen = CType(grid.DataSource, DataView).Cast(Of DataRowView)().Select(Function(r) CStr(r("Name"))).ToArray()
                                                Punkt(d.Controls.OfType(Of MenuStrip)().First().Items, "mnuEnde").PerformClick()
                                            End Sub
        Punkt(pic.ContextMenuStrip.Items, "mnuSettingListe").PerformClick()
        ' The Demo screen is expected to list exactly one control.
        Assert.Equal({"lblStatus"}, namen)
    End Sub

    <Fact>
    Public Sub PlcCreatesAnObjectAndCallsItsMethod()
        Start()
        ' Aufrufe is reached through the type, so the counter is reset before the PLC triggers the
        ' call.
        Zaehler.Aufrufe = 0
        ' The object is named by its namespace-qualified type, and the method name is written
        ' before the Create trigger is raised.
        sps.WriteSymbol(".HMIShowForm.CreateObject.ObjectName", "projRuntimeControlsTests.Zaehler", False)
        sps.WriteSymbol(".HMIShowForm.CreateObject.MethodName", "Zaehle", False)
        sps.WriteSymbol(".HMIShowForm.CreateObject.Create", True, False)
        Assert.True(WarteAuf(Function() Zaehler.Aufrufe = 1), String.Join(" // ", Meldungen))
        ' the trigger is reset
        Assert.False(SpsBit(".HMIShowForm.CreateObject.Create"))
    End Sub

    Private Shared Function Zeile(screen As String, id As String) As XElement
        ' The first CtrlSetting element whose ID matches is returned. First throws when none
        ' matches, which fails the calling test.
        Return Xcon(screen).Root.Elements("CtrlSetting").First(Function(z) z.<ID>.Value = id)
    End Function

    <Fact>
    Public Sub ResizesAControlByEachCornerAndStoresWhatItShows()
        Dim frm As Form = Zeige("Demo")
        Dim lbl As Control = Element(frm, "1")
        Dim pic As Control = lbl.Parent
        Dim basis As XElement = Xcon("Demo").Root.<CtrlSettingBase>.First()
        ' X and Y scale the stored base size to the picture box's current size. With a 800 px box
        ' and XBase 400, X is 2, and a 100 px wide label is stored as 50.
        Dim X As Double = pic.Width / CDbl(basis.<XBase>.Value), Y As Double = pic.Height / CDbl(basis.<YBase>.Value)
        Punkt(pic.ContextMenuStrip.Items, "mnuVerschiebungOnOff").PerformClick()
        ' top left, top right, bottom left, bottom right: grabbed 1 px inside, dragged 20 px out sideways, 10 px up or down
        For Each ecke As Drawing.Point In {New Drawing.Point(0, 0), New Drawing.Point(1, 0), New Drawing.Point(0, 1), New Drawing.Point(1, 1)}
            ' ecke encodes the corner, X=1 for right and Y=1 for bottom, and gegenueber is the
            ' diagonally opposite corner, which must not move.
            Dim gegenueber As New Drawing.Point(If(ecke.X = 1, lbl.Left, lbl.Right), If(ecke.Y = 1, lbl.Top, lbl.Bottom))
            ' The grab point lies 1 px inside the chosen corner, for example (Width-1, Height-1)
            ' for the bottom right.
            Dim griffX As Integer = If(ecke.X = 1, lbl.Width - 1, 1), griffY As Integer = If(ecke.Y = 1, lbl.Height - 1, 1)
            Ereignis(lbl, "OnMouseMove", Maus(MouseButtons.None, griffX, griffY))
            Ereignis(lbl, "OnMouseDown", Maus(MouseButtons.Left, griffX, griffY))
            ' The target lies 20 px beyond the corner horizontally and 10 px vertically, in
            ' control coordinates taken before the drag. For the top left it is (-20,-10).
            Dim zuX As Integer = If(ecke.X = 1, lbl.Width + 20, -20), zuY As Integer = If(ecke.Y = 1, lbl.Height + 10, -10)
            ' The target is converted to parent coordinates now, while the control has not moved
            ' yet.
            Dim zeiger As New Drawing.Point(lbl.Left + zuX, lbl.Top + zuY)
            Ereignis(lbl, "OnMouseMove", Maus(MouseButtons.Left, zuX, zuY))
            Ereignis(lbl, "OnMouseUp", Maus(MouseButtons.Left, zuX, zuY))
            ' the grabbed corner follows the pointer, the opposite one stays, and the row holds what the screen shows
            Assert.Equal(zeiger, New Drawing.Point(If(ecke.X = 1, lbl.Right, lbl.Left), If(ecke.Y = 1, lbl.Bottom, lbl.Top)))
            ' Checking the opposite corner catches a drag that moved the whole control instead of
            ' resizing it.
            Assert.Equal(gegenueber, New Drawing.Point(If(ecke.X = 1, lbl.Left, lbl.Right), If(ecke.Y = 1, lbl.Top, lbl.Bottom)))
            ' crow is reached late-bound through CObj, and it holds the control's DataRow.
            Dim r As DataRow = CObj(lbl).crow
            ' After every corner, the row must hold each pixel value divided by its factor and
            ' rounded by CLng.
            Assert.Equal({CLng(lbl.Left / X), CLng(lbl.Top / Y), CLng(lbl.Width / X), CLng(lbl.Height / Y)},
                         {CLng(r("XPos")), CLng(r("YPos")), CLng(r("Width")), CLng(r("Height"))})
        Next
        ' The move mode is switched off again at the end.
        Punkt(pic.ContextMenuStrip.Items, "mnuVerschiebungOnOff").PerformClick()
    End Sub

    <Fact>
    Public Sub CancelKeepsTheSizeAfterTheDefaultSizeToggle()
        Dim frm As Form = Zeige("Demo")
        Dim lbl As Control = Element(frm, "1")
        Dim zeile As DataRow = CObj(lbl).crow
        ' The width is kept as text before the dialog opens.
        Dim breite As String = CStr(zeile("Width"))
        ' The default-size button changes the size inside the dialog, then Cancel must leave the
        ' row's width as it was.
        Dialoge("frmEditProp") = Sub(d)
                                     Ereignis(d.Controls.Find("btnDefPicSize", True)(0), "OnClick", EventArgs.Empty)
                                     Ereignis(d.Controls.Find("btnCancel", True)(0), "OnClick", EventArgs.Empty)
                                 End Sub
        Kontext(lbl, "mnuCtrlSetProp")
        Assert.Equal(breite, CStr(zeile("Width")))
    End Sub

    <Fact>
    Public Sub KeepsIdAndAdsTargetOfAControlWithALargeId()
        Dim frm As Form = Zeige("Fkt")
        Dim lbl As Control = Element(frm, "1")
        Dim zeile As DataRow = CObj(lbl).crow
        ' An ID of 40000 and an ADS target with a # suffix are written straight into the row.
        zeile("ID") = "40000"
        zeile("ADS") = "5.6.7.8.1.1#852"
        ' Confirming the dialog unchanged must keep both values exactly.
        Dialoge("frmEditProp") = Sub(d) Ereignis(d.Controls.Find("btnOK", True)(0), "OnClick", EventArgs.Empty)
        Kontext(lbl, "mnuCtrlSetProp")
        Assert.Equal("5.6.7.8.1.1#852", CStr(zeile("ADS")))
        Assert.Equal("40000", CStr(zeile("ID")))
    End Sub

    <Fact>
    Public Sub InsertedEllipseKeepsTheFillItShows()
        Start()
        ' a new screen, named in the input box of the administrator's menu
        Dialoge("Form") = Sub(d)
                              d.Controls.OfType(Of TextBox)().First().Text = "Kreis"
                              d.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                          End Sub
        ' The menu text starts with a space and has to match exactly.
        Menue.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = " Insert new Form").PerformClick()
        Dim frm As Form = Nothing
        ' The new screen opens asynchronously, so the open forms are polled for a visible one
        ' named Kreis.
        Assert.True(WarteAuf(Function()
                                 frm = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = "Kreis" AndAlso f.Visible)
                                 Return frm IsNot Nothing
                             End Function))
        ' The drawing surface is the first PictureBox inside the first child of panPic.
        Dim pic As Control = frm.Controls.Find("panPic", True)(0).Controls(0).Controls.OfType(Of PictureBox)().First()
        Punkt(pic.ContextMenuStrip.Items, "mnuInsEllipse").PerformClick()
        Dim kreis As Control = Element(frm, "1")
        ' white as shown, also in the stored screen
        Assert.Equal(CStr(Drawing.Color.White.ToArgb), Zeile("Kreis", "1").<BackColor>.Value)
        ' The control is rendered and its centre pixel sampled, so the fill actually drawn is
        ' checked and not only the property.
        Using bmp As New Drawing.Bitmap(kreis.Width, kreis.Height)
            kreis.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, kreis.Width, kreis.Height))
            Assert.Equal(Drawing.Color.White.ToArgb, bmp.GetPixel(kreis.Width \ 2, kreis.Height \ 2).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub WritesATextWithQuotesToTheDatabase()
        Dim frm As Form = Zeige("Edit")
        Dim txt As Control = Element(frm, "2")
        ' Field 3 of the #-split source is the key value, for example 2 in prefix#TEXTE#ID#2#Wert.
        Dim id As String = Zeile("Edit", "2").<MDBWriteText>.Value.Split("#"c)(3)
        ' The text holds both a double quote (doubled in the VB literal) and an apostrophe, so the
        ' write must survive both SQL quote characters.
        txt.Text = "Rohr 3/4"" d'Acier"
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(appPath, "System", "Visu.mdb"))
            c.Open()
            Assert.Equal("Rohr 3/4"" d'Acier", CStr(New Mono.Data.Sqlite.SqliteCommand("SELECT Wert FROM Texte WHERE ID = " & id, c).ExecuteScalar()))
        End Using
    End Sub

    <Fact>
    Public Sub PlcShowsAScreenAfterAScreenWasAdded()
        Dim frm As Form = Zeige("Demo")
        ' Demo is hidden first, so the Visible check at the end shows that the PLC brought it
        ' back.
        frm.Hide()
        ' the administrator's "Insert new Form": the name is typed into the input box
        Dialoge("Form") = Sub(d)
                              d.Controls.OfType(Of TextBox)().First().Text = "Neu"
                              ' This handler closes the input box by setting DialogResult instead
                              ' of clicking OK.
                              d.DialogResult = DialogResult.OK
                          End Sub
        Menue.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = " Insert new Form").PerformClick()
        Assert.True(WarteAuf(Function() Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Name = "Neu" AndAlso f.Visible)))
        ' the PLC asks for a screen that was there before
        sps.WriteSymbol(".HMIShowForm.Demo.Show", True, False)
        ' The screen is shown asynchronously after the PLC bit is set, so its visibility is
        ' polled.
        Assert.True(WarteAuf(Function() frm.Visible))
    End Sub
End Class
