' Builds an XML cutting-data file from the bars selected in Form1's grid, listing each bar's parts
' with their steel inserts, tool operations and optional label text. Generate_Datensatz writes the
' XML by hand with string concatenation. It walks the selected bars, then the parts of each bar in
' TeilOrder, then the Stahldaten and Bearbeitungen rows whose TeilID matches the part. Steel
' pieces with selection 1 or 2 are gathered in the module-level dataset_3 during that pass and are
' then packed into raw steel bars in a second section. Etikett_erstellen turns a printer template
' into AktuellesEtikett by substituting the shared ersetzen slots, so those slots must be filled
' before each call.
Imports System.IO

Module Datensatz

    ''' <summary>
    ''' Label text for the current part, built by Etikett_erstellen and written straight afterwards.
    ''' It is reset to empty on each build, so a missing template yields an empty label block.
    ''' </summary>
    Private AktuellesEtikett As String
    ''' <summary>
    ''' Steel pieces collected during the part pass. Rows keep their insertion order, and the
    ''' steel-bar packing depends on that order.
    ''' </summary>
    Private WithEvents dataset_3 As New DataSet3()
    ''' <summary>
    ''' Set when any part has steel selection 1 or 2, and decides whether the StahlOptidaten section
    ''' is written.
    ''' </summary>
    Private Stahl_vorhanden As Boolean = False

  
    Public Sub Generate_Datensatz()
        If _CopyValid = False Then
            MessageBox.Show("Diese Kopie ist nicht registriert." & vbCrLf & _
                            "Es wird kein Datensatz erstellt.")
            Return
        End If

        ' With an empty grid the method returns silently and no file is created.
        If Form1.dgvStabdaten.RowCount = 0 Then Return

        Stahl_vorhanden = False
        Try
            dataset_3.Clear()
        Catch ex As Exception
        End Try

        Dim Pfad As String, dateiname As String
        ' Production mode adds an unpadded time stamp to the name, e.g. 9:05:07 gives
        ' "Name_9-5-7.xml", and falls back to PfadDatensatz when PfadProd is empty. Otherwise the
        ' plain name is used, so repeated runs replace the same file.
        If Form1.XML2ProdToolStripMenuItem.Checked Then
            Pfad = PfadProd
            dateiname = Form1.txtDateiname.Text + "_" + Date.Now.Hour.ToString + "-" + Date.Now.Minute.ToString + "-" + Date.Now.Second.ToString + ".xml"
            If Pfad = String.Empty Then
                Pfad = PfadDatensatz
            End If
        Else
            Pfad = PfadDatensatz
            dateiname = Form1.txtDateiname.Text + ".xml"
        End If


        ' FileMode.Create truncates any existing file of that name. The Finally block closes the
        ' writer, and with it this stream, even when writing throws.
        Dim Ausgabe_Stream As New FileStream(Path.Combine(Pfad, dateiname), FileMode.Create)
        Dim Ausgabe_Datei As New StreamWriter(Ausgabe_Stream)
        Try

        ' Part and bar numbers run across the whole file, not per bar. stahlanzahl is incremented
        ' before use, so the first steel piece gets 1.
        Dim teilanzahl As Integer = 1
        Dim stabanzahl As Integer = 1
        Dim stahlanzahl As Integer = 0


        ' Supplies the FachNr and WagenNr for each part and is advanced with Count_Up after every
        ' written part.
        Dim Wagensort As New SortiererFach()

        Ausgabe_Datei.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>" + vbCrLf + _
                                "<Datei Name=""" + SecurityElement.Escape(dateiname) + """>" + vbCrLf + _
                                "<OptiZuschnittdaten>" + vbCrLf + _
                                "<Optidaten Name=""" + SecurityElement.Escape(dateiname) + """ Lauf=""" + SecurityElement.Escape(dateiname) + """>" + vbCrLf)


        ' When nothing is selected, the row of the current cell is selected so that exactly that
        ' bar is exported.
        If Form1.dgvStabdaten.SelectedRows.Count = 0 Then
            Form1.dgvStabdaten.Rows(Form1.dgvStabdaten.CurrentCell.RowIndex).Selected = True
        End If

        ' SelectedRows is walked from its last entry to its first, and StabNr follows this order.
        ' Each grid index is resolved through the binding source to reach the underlying data row.
        For i As Integer = Form1.dgvStabdaten.SelectedRows.Count - 1 To 0 Step -1
            Dim drvStabdaten As DataSet1.StabdatenRow = CType(Form1.StabdatenBindingSource.Item(Form1.dgvStabdaten.SelectedRows.Item(i).Index), DataRowView).Row

            ' The Stabdaten element stays open until all of its parts are written. Both Rohlaenge
            ' and Normlaenge carry the bar's Rohlaenge.
            Ausgabe_Datei.WriteLine("<Stabdaten" + " StabNr=""" + CStr(stabanzahl) + """ Rohlaenge=""" + CStr(drvStabdaten.Rohlaenge) + """ Normlaenge=""" + CStr(drvStabdaten.Rohlaenge) + """ " + "Laufbahn=""" + "1" + """ " + "Bezeichnung=""" + SecurityElement.Escape(drvStabdaten.Bezeichnung) + """ " + "ProfilName=""" + SecurityElement.Escape(drvStabdaten.Profilname) + """ " + "Farbe=""" + """" + " > ")
            ' Slot i of ersetzen replaces placeholder i in Etikett_erstellen: 2 is #S (bar
            ' number), 5 is #P (profile), 6 is #B (designation), 7 is #O (file name text). These
            ' four are set once per bar, and the remaining slots are set per part.
            ersetzen(2) = CStr(stabanzahl)
            ersetzen(5) = SecurityElement.Escape(drvStabdaten.Profilname)
            ersetzen(6) = SecurityElement.Escape(drvStabdaten.Bezeichnung)
            ersetzen(7) = SecurityElement.Escape(Form1.txtDateiname.Text)

            ' A new view of the whole Teiledaten table is made for each bar. Parts are matched by
            ' StabID inside the loop, so every bar scans all part rows.
            Dim drv2 As New DataView(Form1.DataSet1.Teiledaten)
            drv2.Sort = "TeilOrder ASC"

            For Each tmpRowView As Object In drv2
                Dim drvTeil As DataSet1.TeiledatenRow = CType(tmpRowView, DataRowView).Row
                ' _Barcode advances for every row visited, including parts of other bars. With 10
                ' part rows, a part at sorted position 3 gets barcode 3 on the first exported
                ' bar's scan, and the second bar's scan starts at 11.
                _Barcode += 1
                If drv2.RowStateFilter = DataViewRowState.Deleted Then Continue For
                If drvTeil.StabID = drvStabdaten.StabID Then
                    ersetzen(0) = drvTeil.Laenge
                    ersetzen(1) = teilanzahl
                    ' The label's #N slot takes the text box value, while the XML FachNr below
                    ' comes from Wagensort.
                    ersetzen(3) = Form1.txtFachNr.Text
                    If Form1.WagenNr0ToolStripMenuItem.Checked Then
                        ersetzen(4) = "0"
                    Else
                        ersetzen(4) = Form1.txtWagenNr.Text
                    End If

                    ' #D receives today's date formatted by the current culture.
                    ersetzen(8) = CStr(Date.Today)
                    ersetzen(9) = _Barcode

                    Dim tmpFach As String = Wagensort.Fachnummer()
                    ' With the index box checked, the compartment number is offset by 1000, e.g.
                    ' "7" becomes "1007". This needs a numeric Fachnummer.
                    If Form1.chkWagenIndex.Checked Then tmpFach = CInt(tmpFach) + 1000

                    ' Both branches differ only in WagenNr, a fixed "0" or Wagensort's value. The
                    ' start tag is left without ">" so that steel attributes can be appended to
                    ' it.
                    If Form1.WagenNr0ToolStripMenuItem.Checked Then
                        Ausgabe_Datei.Write("  <Teiledaten" _
                                               + " TeileNr=""" + CStr(teilanzahl) _
                                               + """ WagenNr =""0" _
                                               + """ FachNr =""" + tmpFach _
                                               + """ Bezeichnung = """" " _
                                               + " Barcode =""" + CStr(_Barcode) _
                                               + """ Kommission = """" " _
                                               + " Laenge =""" + CStr(drvTeil.Laenge) _
                                               + """ AnGehrung =""" + CStr(drvTeil.AnGehrung) _
                                               + """ AbGehrung =""" + CStr(drvTeil.AbGehrung) _
                                               + """ AngleOnCutID =""" + CStr(drvTeil.OnCutID) _
                                               + """ AngleOffCutID =""" + CStr(drvTeil.OffCutID) _
                                               + """ KappHoeheAnschnitt =""" + CStr(drvTeil.KappHoeheAnschnitt) _
                                               + """ KappHoeheAbschnitt =""" + CStr(drvTeil.KappHoeheAbschnitt) _
                                               + """")
                    Else
                        Ausgabe_Datei.Write("  <Teiledaten" _
                                              + " TeileNr=""" + CStr(teilanzahl) _
                                              + """ WagenNr =""" + Wagensort.WagenNr() _
                                              + """ FachNr =""" + tmpFach _
                                              + """ Bezeichnung = """" " _
                                              + " Barcode =""" + CStr(_Barcode) _
                                              + """ Kommission = """" " _
                                              + " Laenge =""" + CStr(drvTeil.Laenge) _
                                              + """ AnGehrung =""" + CStr(drvTeil.AnGehrung) _
                                              + """ AbGehrung =""" + CStr(drvTeil.AbGehrung) _
                                              + """ AngleOnCutID =""" + CStr(drvTeil.OnCutID) _
                                              + """ AngleOffCutID =""" + CStr(drvTeil.OffCutID) _
                                              + """ KappHoeheAnschnitt =""" + CStr(drvTeil.KappHoeheAnschnitt) _
                                              + """ KappHoeheAbschnitt =""" + CStr(drvTeil.KappHoeheAbschnitt) _
                                              + """")
                    End If

                    ' The Teiledaten start tag gets its closing ">" only from this loop. Selection
                    ' 0 closes it bare, 1 and 2 add steel attributes and record the piece for bar
                    ' packing, and 3 adds the attributes without recording.
                    For j As Integer = 0 To Form1.DataSet1.Stahldaten.Count - 1
                        If Form1.DataSet1.Stahldaten.Item(j).RowState = DataRowState.Deleted Then Continue For
                        If Form1.DataSet1.Stahldaten.Item(j).TeilID = drvTeil.TeilID Then
                            'Stahl:
                            Dim drvStahl As DataSet1.StahldatenRow = Form1.DataSet1.Stahldaten.Item(j)
                            Select Case drvStahl.Stahlanwahl
                                Case 0
                                    Ausgabe_Datei.WriteLine(">")
                                Case 1, 2
                                    Stahl_vorhanden = True

                                    ' PVCTeilenummer links the steel piece back to the TeileNr of
                                    ' its part for the StahlTeiledaten output.
                                    Dim drvstahlnew As DataSet3.StahlzuschnittRow = dataset_3.Stahlzuschnitt.NewStahlzuschnittRow
                                    stahlanzahl += 1
                                    drvstahlnew.PVCTeilenummer = teilanzahl
                                    drvstahlnew.Stahlname = drvStahl.StahlNr
                                    drvstahlnew.Stahllaenge = drvStahl.Stahllaenge
                                    drvstahlnew.Stahlanwahl = drvStahl.Stahlanwahl
                                    drvstahlnew.StahlteileNr = stahlanzahl
                                    dataset_3.Stahlzuschnitt.AddStahlzuschnittRow(drvstahlnew)

                                    ' StahlNr is written under three attribute names.
                                    ' StahlTeileNr1 matches the TeileNr that the piece gets in the
                                    ' StahlOptidaten section.
                                    Ausgabe_Datei.Write(" Stahlanwahl =""" + CStr(CInt(drvStahl.Stahlanwahl)) + """ StahlNr =""" + drvStahl.StahlNr + """ StahlNummer =""" + drvStahl.StahlNr + """ Stahlname =""" + drvStahl.StahlNr + """ Stahllaenge =""" + CStr(drvStahl.Stahllaenge) + """ Stahleinschubtiefe =""" + CStr(drvStahl.Stahleinschubtiefe) + """")
                                    Ausgabe_Datei.Write(" StahlTeileNr1 =""" + CStr(stahlanzahl) + """")
                                    Ausgabe_Datei.WriteLine(">")
                                Case 3
                                    Ausgabe_Datei.Write(" Stahlanwahl =""" + CStr(CInt(drvStahl.Stahlanwahl)) + """ StahlNr =""" + drvStahl.StahlNr + """ StahlNummer =""" + drvStahl.StahlNr + """ Stahlname =""" + drvStahl.StahlNr + """ Stahllaenge =""" + CStr(drvStahl.Stahllaenge) + """ Stahleinschubtiefe =""" + CStr(drvStahl.Stahleinschubtiefe) + """")
                                    Ausgabe_Datei.WriteLine(">")
                            End Select
                        End If

                    Next j

                    ' Tool operations of the part go into Werkzeugdaten as ProfilBearb children.
                    ' Deleted rows are skipped because reading their fields throws.
                    Ausgabe_Datei.WriteLine("    <Werkzeugdaten TeileNr= """ + CStr(teilanzahl) + """>")
                    For j As Integer = 0 To Form1.DataSet1.Bearbeitungen.Count - 1
                        If Form1.DataSet1.Bearbeitungen.Item(j).RowState = DataRowState.Deleted Then Continue For
                        If Form1.DataSet1.Bearbeitungen.Item(j).TeilID = drvTeil.TeilID Then
                            Dim drvBearbeitung As DataSet1.BearbeitungenRow = Form1.DataSet1.Bearbeitungen.Item(j)
                            Ausgabe_Datei.WriteLine("          " _
                                                   + "<ProfilBearb " _
                                                   + "BNr=""" + drvBearbeitung.QuamevexNr _
                                                   + """ XPos=""" + CStr(drvBearbeitung.XPos) _
                                                   + """ YPos=""" + CStr(drvBearbeitung.YPos) _
                                                   + """ ZPos=""" + CStr(drvBearbeitung.ZPos) _
                                                   + """ Laenge=""" + CStr(drvBearbeitung.Laenge) + """/>")
                        End If
                    Next j
                    Ausgabe_Datei.WriteLine("      </Werkzeugdaten> " + vbCrLf + "           </Teiledaten>")

                    ' Labels are written only when printing is enabled. The laser choice uses a
                    ' TintenDruckdaten element and every other choice uses Druckdaten.
                    If Form1.mnuOhneDrucker.Checked = False Then
                        Dim Druckdaten As String = "Druckdaten"
                        If Form1.mnuIntermec.Checked Then
                            Druckdaten = "Druckdaten"
                        ElseIf Form1.mnuBluhmauto.Checked Then
                            Druckdaten = "Druckdaten"
                        ElseIf Form1.mnuLaser.Checked Then
                            Druckdaten = "TintenDruckdaten"
                        ElseIf Form1.mnuSatoauto.Checked Then
                            Druckdaten = "Druckdaten"
                        ElseIf Form1.mnuSatoPuffer.Checked Then
                            Druckdaten = "Druckdaten"
                        ElseIf Form1.mnuZebraAutomatisch.Checked Then
                            Druckdaten = "Druckdaten"
                        ElseIf Form1.mnuZebraPuffer.Checked Then
                            Druckdaten = "Druckdaten"
                        End If

                        Ausgabe_Datei.WriteLine("  <Etikettendaten TeileNr= """ + CStr(teilanzahl) + """>")
                        Ausgabe_Datei.WriteLine("   <" + Druckdaten + ">")
                        ' This must run after all ersetzen slots for this part are set. The
                        ' template file is read again on every call.
                        Etikett_erstellen()
                        Ausgabe_Datei.Write(AktuellesEtikett)
                        Ausgabe_Datei.WriteLine("   </" + Druckdaten + ">")
                        Ausgabe_Datei.WriteLine("  </Etikettendaten>")
                    End If

                    ' Only parts matching the current bar are counted, so TeileNr is consecutive
                    ' across the file.
                    teilanzahl += 1

                    Wagensort.Count_Up()
                End If ' Teil gehört zum aktuellen Stab
            Next


            stabanzahl += 1
            Ausgabe_Datei.WriteLine("</Stabdaten>" + vbCrLf)
        Next

        Ausgabe_Datei.WriteLine("</Optidaten>")

        ' Stahl_vorhanden is module level and is reset at the start of each call.
        If Stahl_vorhanden Then
            ' Packs the recorded steel pieces, in recording order, into raw bars of the length
            ' chosen in cmbRohlaengeStahl.
            Ausgabe_Datei.WriteLine("<StahlOptidaten Name=""" + SecurityElement.Escape(dateiname) + """ Lauf=""" + SecurityElement.Escape(dateiname) + """>")


            Dim Stabnummer As Integer = 1
            Dim Stahlanzahl2 As Integer = 1

            Dim alterstahlstabname As String = String.Empty
            ' Usable bar length is the raw length minus 4; CInt throws on non-numeric text. The
            ' value is reset for each new bar.
            Dim übrigelänge As Integer = CInt(Form1.cmbRohlaengeStahl.Text) - 4

            ' The inner loop moves i to the last piece it placed, so the next outer pass starts a
            ' new bar at the first unplaced piece. Example with raw 6000 (5996 usable) and three
            ' 2000 pieces of one name: the first is placed (3992 left), the second is placed since
            ' 3992-2004 > 0 (1988 left), the third fails since 1988-2004 <= 0, so it opens bar 2.
            For i As Integer = 0 To dataset_3.Stahlzuschnitt.Count - 1

                Dim drvStahl As DataSet3.StahlzuschnittRow = dataset_3.Stahlzuschnitt.Item(i)
                übrigelänge = CInt(Form1.cmbRohlaengeStahl.Text) - 4
                ' A bar takes its first piece's name. Only directly following pieces with the same
                ' name can join it, and a name change ends the bar.
                alterstahlstabname = drvStahl.Stahlname

                ' Restlaenge and Restekennung are always written as 0.
                Ausgabe_Datei.WriteLine("<StahlStabdaten StabNr=""" + CStr(Stabnummer) + """ StahlName = """ + drvStahl.Stahlname + """ Rohlaenge = """ + Form1.cmbRohlaengeStahl.Text + """ ProfilName=""" + drvStahl.Stahlname + """ Bezeichnung= ""Stahl"" Restlaenge = ""0"" Restekennung=""0"" Laufbahn=""1"" >")
                For j As Integer = i To dataset_3.Stahlzuschnitt.Count - 1
                    Dim tmpStahl As DataSet3.StahlzuschnittRow = dataset_3.Stahlzuschnitt.Item(j)

                    'Ausnahme: Fuhrwerk
                    If tmpStahl.Stahlanwahl = 3 Then Continue For

                    ' After the first piece of a bar, a piece is placed only if the bar still has
                    ' a positive remainder after its length plus 4.
                    If j > i AndAlso übrigelänge - tmpStahl.Stahllaenge - 4 <= 0 Then Exit For

                    If (alterstahlstabname = tmpStahl.Stahlname) Then
                        Ausgabe_Datei.WriteLine("      <StahlTeiledaten TeileNr=""" + CStr(tmpStahl.StahlteileNr) + """ Kommission=""" + SecurityElement.Escape(Form1.txtDateiname.Text) + """ TeileLaenge=""" + CStr(tmpStahl.Stahllaenge) + """ AnGehrung=""90"" AbGehrung=""90"" Stahlanwahl=""" + CStr(CInt(tmpStahl.Stahlanwahl)) + """ PVCTeileNr=""" + CStr(tmpStahl.PVCTeilenummer) + """ />")
                    Else
                        Exit For
                    End If
                    übrigelänge = übrigelänge - CInt(tmpStahl.Stahllaenge + 4)
                    ' Assigning the outer loop variable here is what skips the pieces already
                    ' placed on this bar.
                    i = j
                Next

                Ausgabe_Datei.WriteLine("</StahlStabdaten>")
                Stabnummer += 1
            Next
            Ausgabe_Datei.WriteLine("</StahlOptidaten>")
        End If

        ' The closing tags are written only when no exception occurred earlier.
        Ausgabe_Datei.WriteLine("</OptiZuschnittdaten>")
        Ausgabe_Datei.WriteLine("</Datei>")

        Finally
            Ausgabe_Datei.Close()
        End Try
        ' An exception propagates after Finally, so the success message appears only on a complete
        ' run.
        MessageBox.Show("Der Datensatz """ & Form1.txtDateiname.Text & """" & "wurde erstellt.")

    End Sub

    ''' <summary>
    ''' Picks the template from the first checked printer menu in a fixed order. The Toshiba entry
    ''' exists only here, and with no printer checked the name "None" is looked up. A missing
    ''' template shows the error for every part, since this runs once per part.
    ''' </summary>
    Private Sub Etikett_erstellen()
        Dim EtikettPath As String = (AppPath + "\Etiketten\")
        AktuellesEtikett = ""

        Dim AktuellesEtikettenformat As String = "None"

        If Form1.mnuIntermec.Checked Then
            AktuellesEtikettenformat = "IntermecEtkProdformat.txt"
        ElseIf Form1.mnuBluhmauto.Checked Then
            AktuellesEtikettenformat = "BluhmEtkProdformat.txt"
        ElseIf Form1.mnuLaser.Checked Then
            AktuellesEtikettenformat = "LaserEtkProdformat.txt"
        ElseIf Form1.mnuSatoauto.Checked Then
            AktuellesEtikettenformat = "SatoEtkProdformat.txt"
        ElseIf Form1.mnuSatoPuffer.Checked Then
            AktuellesEtikettenformat = "SatoEtkProdformat.txt"
        ElseIf Form1.mnuZebraAutomatisch.Checked Then
            AktuellesEtikettenformat = "ZebraEtkProdformat.txt"

        ElseIf Form1.mnuZebraPuffer.Checked Then
            AktuellesEtikettenformat = "ZebraEtkProdformat.txt"
        ElseIf Form1.mnuToshiba.Checked Then
            AktuellesEtikettenformat = "ToshibaEtkProdformat.txt"
        End If


        If File.Exists(EtikettPath + AktuellesEtikettenformat) = False Then
            MessageBox.Show("Die Datei " + AktuellesEtikettenformat + " wurde nicht gefunden." + vbCrLf + "Es konnte kein Etikett erstellt werden.", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Each template line is processed separately and gets a CRLF appended, including the last
        ' one.
        Dim DatenKopf() As String = File.ReadAllLines(EtikettPath + AktuellesEtikettenformat)

        For Each tmpcode As String In DatenKopf
            Dim suche(9) As String
            suche(0) = ("#L")
            suche(1) = ("#T")
            suche(2) = ("#S")
            suche(3) = ("#N")
            suche(4) = ("#C")
            suche(5) = ("#P")
            suche(6) = ("#B")
            suche(7) = ("#O")
            suche(8) = ("#D")
            suche(9) = ("#X")

            Dim tmpstring As String = tmpcode
            For i As Integer = 0 To 9
                ' Replacements run in slot order from #L to #X on the already replaced text, so
                ' text inserted by an earlier slot can be changed by a later placeholder.
                tmpstring = tmpstring.Replace(suche(i), ersetzen(i))
            Next
            AktuellesEtikett += tmpstring + vbCrLf
        Next
    End Sub
End Module
