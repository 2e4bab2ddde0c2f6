' Keeps settings and project data between sessions. Settings_schreiben writes shared Variablen
' fields and Form1 control states as key;value lines to Data\Settings.safe and autosaves DataSet2
' as XML. Settings_laden reads those lines back by key, works out the compartment and cart
' numbers, restores the autosave, fills the bar list and then offers to reopen the last project
' through _loadLast. SetSpeichern and SetLaden let the user pick a project XML under Projekte for
' DataSet1, and each DataSet1 load fills missing order values from the row IDs. The key strings
' written here must match the Case labels in the loader, which ignores any key it does not know.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.IO
Module SpeichernLaden

	'Set schreiben-----------------------------
	Public Sub Settings_schreiben()

        Dim Pfad As String = Variablen.AppPath & "\Data\"

        ' The folder is created first because opening a FileStream in a missing directory throws.
        If Not System.IO.Directory.Exists(Variablen.AppPath & "\Data") Then
            Call System.IO.Directory.CreateDirectory(Variablen.AppPath & "\Data")
        End If

        ' Open a file for output.
        Dim fstream As New System.IO.FileStream(Pfad & "Settings.safe", System.IO.FileMode.Create)
        ' The stream uses FileMode.Create, which truncates an existing Settings.safe, so every key
        ' has to be written on each save or it is gone at the next load.
        Dim Satzaufbau As New System.IO.StreamWriter(fstream)


        ' Values must not contain a semicolon, because the loader splits each line on ';' and
        ' keeps only the second field.
        Satzaufbau.WriteLine("PfadDatenbank" & ";" & Variablen.PfadDatenbank)
        Satzaufbau.WriteLine("PfadDatensatz" & ";" & Variablen.PfadDatensatz)
        Satzaufbau.WriteLine("Pfad_Dataset" & ";" & Variablen.Pfad_Dataset)
        Satzaufbau.WriteLine("Pfad_AT" & ";" & Variablen.ATName)
        Satzaufbau.WriteLine("Barcode" & ";" & CStr(Variablen._Barcode))
        ' CStr on a CheckState gives its numeric value, so Checked is stored as "1" and read back
        ' through CInt.
        Satzaufbau.WriteLine("chkdateinameprofilname" & ";" & CStr(Form1.chkdateinameprofilname.CheckState))
        Satzaufbau.WriteLine("txtMaxFächer" & ";" & CStr(Form1.txtMaxFächer.Text))
        Satzaufbau.WriteLine("Winkel_ID" & ";" & CStr(Variablen.Winkel_ID))
        Satzaufbau.WriteLine("mnuIntermec" & ";" & CStr(Form1.mnuIntermec.CheckState))
        Satzaufbau.WriteLine("mnuBluhmauto" & ";" & CStr(Form1.mnuBluhmauto.CheckState))
        Satzaufbau.WriteLine("mnuLaser" & ";" & CStr(Form1.mnuLaser.CheckState))
        Satzaufbau.WriteLine("mnuSatoauto" & ";" & CStr(Form1.mnuSatoauto.CheckState))
        Satzaufbau.WriteLine("mnuSatoPuffer" & ";" & CStr(Form1.mnuSatoPuffer.CheckState))
        Satzaufbau.WriteLine("mnuOhneDrucker" & ";" & CStr(Form1.mnuOhneDrucker.CheckState))
        Satzaufbau.WriteLine("mnuZebraPuffer" & ";" & CStr(Form1.mnuZebraPuffer.CheckState))
        Satzaufbau.WriteLine("mnuZebraAutomatisch" & ";" & CStr(Form1.mnuZebraAutomatisch.CheckState))
        Satzaufbau.WriteLine("mnuToshiba" & ";" & CStr(Form1.mnuToshiba.CheckState))
        Satzaufbau.WriteLine("SortHauptfach" & ";" & CStr(Variablen._SortHauptfach))
        Satzaufbau.WriteLine("SortNebenfach" & ";" & CStr(Variablen._SortNebenfach))
        Satzaufbau.WriteLine("SortWagen" & ";" & CStr(Variablen._SortWagen))
        Satzaufbau.WriteLine("mnuFachNummerntyp1" & ";" & CStr(Form1.chkNummernTyp1.CheckState))
        Satzaufbau.WriteLine("mnuFachNummerntyp11" & ";" & CStr(Form1.chkNummernTyp11.CheckState))
        Satzaufbau.WriteLine("XML2Prod" & ";" & CStr(Form1.XML2ProdToolStripMenuItem.CheckState))
        Satzaufbau.WriteLine("PfadProd" & ";" & CStr(Variablen.PfadProd))


        ' Closing the writer flushes the buffered lines and closes the underlying FileStream.
        Satzaufbau.Close()

        ' Validate commits a pending edit in the focused control, so it reaches DataSet2 before
        ' the XML is written.
        Form1.Validate()
        Form1.DataSet2.WriteXml(Pfad & "\dataset2.xml")
        ' After the autosave, all rows are marked unchanged, so later edits are tracked from this
        ' point.
        Form1.DataSet2.AcceptChanges()

    End Sub

    'Set laden------------------------------------------------------
    Public Sub Settings_laden()

        Dim Pfad As String = Variablen.AppPath & "\Data\"
        ' Settings.safe must already exist, because ReadAllLines throws on a missing file and
        ' nothing here checks for it.
        Dim text() As String = IO.File.ReadAllLines(Pfad & "Settings.safe")
        Dim Zeile As SortiererFach
        Dim Daten() As String

        For i As Integer = 0 To text.Count - 1

            ' A line with no ';' gives a one-element array, so Daten(1) would throw for any
            ' recognised key on such a line.
            Daten = text(i).Split(";")
            ' Lines are handled in file order, and unknown keys fall through without effect.
            Select Case Daten(0)
                Case "PfadDatenbank" : Variablen.PfadDatenbank = Daten(1)
                Case "PfadDatensatz" : Variablen.PfadDatensatz = Daten(1)
                Case "Pfad_Dataset" : Variablen.Pfad_Dataset = Daten(1)
                Case "Pfad_AT" : Variablen.ATName = Daten(1)
                Case "Barcode" : Variablen._Barcode = CInt(Daten(1))
                Case "chkdateinameprofilname" : Form1.chkdateinameprofilname.CheckState = CInt(Daten(1))
                Case "txtMaxFächer" : Form1.txtMaxFächer.Text = Daten(1)
                Case "SortHauptfach" : Variablen._SortHauptfach = CInt(Daten(1))
                Case "SortNebenfach" : Variablen._SortNebenfach = CInt(Daten(1))
                Case "SortWagen" : Variablen._SortWagen = CInt(Daten(1))
                    ' This value is overwritten after the loop by Zeile.WagenNr().
                    Form1.txtWagenNr.Text = Variablen._SortWagen
                Case "mnuIntermec" : Form1.mnuIntermec.CheckState = CInt(Daten(1))
                Case "mnuBluhmauto" : Form1.mnuBluhmauto.CheckState = CInt(Daten(1))
                Case "mnuLaser" : Form1.mnuLaser.CheckState = CInt(Daten(1))
                Case "mnuSatoauto" : Form1.mnuSatoauto.CheckState = CInt(Daten(1))
                Case "mnuSatoPuffer" : Form1.mnuSatoPuffer.CheckState = CInt(Daten(1))
                Case "mnuOhneDrucker" : Form1.mnuOhneDrucker.CheckState = CInt(Daten(1))
                Case "mnuZebraPuffer" : Form1.mnuZebraPuffer.CheckState = CInt(Daten(1))
                Case "mnuZebraAutomatisch" : Form1.mnuZebraAutomatisch.CheckState = CInt(Daten(1))
                Case "mnuToshiba" : Form1.mnuToshiba.CheckState = CInt(Daten(1))
                Case "Winkel_ID"
                    ' OnCut_Changed and OffCut_Changed in both branches run at the point this line
                    ' is reached, so they see only the settings loaded from earlier lines.
                    Variablen.Winkel_ID = CShort(Daten(1))

                    ' Any stored value other than 1 falls into Winkel mode and is reset to 0. For
                    ' example, a stored 2 becomes 0 with the grey "Winkel" button.
                    If Variablen.Winkel_ID = 1 Then
                        Form1.cmdWinkel_ID.Text = "ID"
                        Form1.cmdWinkel_ID.BackColor = Color.FromArgb(255, 128, 0)
                        Variablen.Winkel_ID = 1
                        Form1.OnCut_Changed()
                        Form1.OffCut_Changed()
                    Else
                        Form1.cmdWinkel_ID.Text = "Winkel"
                        Form1.cmdWinkel_ID.BackColor = Color.LightGray
                        Variablen.Winkel_ID = 0
                        Form1.OnCut_Changed()
                        Form1.OffCut_Changed()
                    End If

                Case "mnuFachNummerntyp1" : Form1.chkNummernTyp1.CheckState = CInt(Daten(1))
                Case "mnuFachNummerntyp11" : Form1.chkNummernTyp11.CheckState = CInt(Daten(1))
                Case "XML2Prod" : Form1.XML2ProdToolStripMenuItem.CheckState = CInt(Daten(1))
                Case "PfadProd" : Variablen.PfadProd = Daten(1)

            End Select

        Next

        'Fachnummer berechnen
        Zeile = New SortiererFach
        ' The numbers are computed after the loop, so they use the fully loaded settings rather
        ' than a partial set.
        Form1.txtFachNr.Text = Zeile.Fachnummer()
        Form1.txtWagenNr.Text = Zeile.WagenNr()

        ' LETZTES AUTOSAVE prüfen und laden-------------------------
        If System.IO.File.Exists(Pfad & "\dataset2.xml") Then

            ' Clearing first makes the autosaved rows replace the current ones instead of being
            ' merged into them.
            Form1.DataSet2.Clear()
            Form1.DataSet2.ReadXml(Pfad & "\dataset2.xml")
            Form1.DataSet2.AcceptChanges()
        End If

        'Stabliste füllen
        For i As Integer = 0 To Form1.DataSet2.Stabdaten.Rows.Count - 1
            ' Deleted rows are skipped because reading a field of a deleted DataRow throws.
            If Form1.DataSet2.Stabdaten(i).RowState <> DataRowState.Deleted Then
                Form1.lststabeinfügen.Items.Add(Form1.DataSet2.Stabdaten(i).Profilname)
            End If
        Next

        ' The last-project prompt runs at the end, once Pfad_Dataset has been restored from the
        ' settings.
        _loadLast()

    End Sub

    'Set speichern------------------------------------------
    Public Function SetSpeichern() As Boolean

        'Namen vergeben
        Dim myfs As New SaveFileDialog
        ' The dialog starts with the current data set name as its suggested file name.
        myfs.FileName = Variablen.Current_DataSet

        myfs.InitialDirectory = Variablen.AppPath & "\Projekte\"
        myfs.Filter = "xml|*.xml"


        ' If the user cancels, nothing is written and False is returned.
        If myfs.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The chosen path is remembered in Pfad_Dataset, which Settings_schreiben saves and
            ' _loadLast offers at the next start.
            Variablen.Pfad_Dataset = myfs.FileName

            Form1.Validate()
            Form1.DataSet1.WriteXml(myfs.FileName)
            Form1.Text = System.IO.Path.GetFileNameWithoutExtension(myfs.FileName)

            ' Rows are marked unchanged once they are on disk.
            Form1.DataSet1.AcceptChanges()

            Return True
        Else
            Return False
        End If

    End Function

    'Set laden---------------------------------------------------
    Public Sub SetLaden()

        Dim myfs As New OpenFileDialog

        myfs.InitialDirectory = Variablen.AppPath & "\Projekte\"
        myfs.Filter = "xml|*.xml"

        ' Cancelling returns before Clear, so the open data set stays untouched.
        If myfs.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        'Setdaten u. Teiledaten leeren
        Call Form1.DataSet1.Clear()

        ' If the file is missing, DataSet1 has already been cleared, so the user continues with an
        ' empty set.
        If IO.File.Exists(myfs.FileName) Then

            ' Here Current_DataSet holds the full path, whereas _loadLast stores only the file
            ' name without extension.
            Variablen.Current_DataSet = myfs.FileName

            Form1.DataSet1.ReadXml(myfs.FileName)
            Form1.Text = System.IO.Path.GetFileNameWithoutExtension(myfs.FileName)

            Form1.DataSet1.AcceptChanges()

            'InCase Order Nothing => Standart
            'STABDATEN
            For Each Datenzeile As DataSet1.StabdatenRow In Form1.DataSet1.Stabdaten
                With Datenzeile
                    ' Rows loaded without an order take their ID as the order. For example, StabID
                    ' 7 gets StabOrder 7. Because this runs after AcceptChanges, those rows end up
                    ' marked Modified.
                    If .IsStabOrderNull = True Then
                        .StabOrder = .StabID
                    End If
                End With
            Next

            'TEILEDATEN 
            For Each Datenzeile As DataSet1.TeiledatenRow In Form1.DataSet1.Teiledaten
                With Datenzeile
                    ' The same fallback applies to parts, where TeilOrder is set from TeilID.
                    If .IsTeilOrderNull = True Then
                        .TeilOrder = .TeilID
                    End If
                End With
            Next

        Else
            MsgBox("Leider (noch) kein DatenFile vorhanden" & vbNewLine & "Sie können aber trotzdem fortfahren, und eines anlegen.")
        End If

    End Sub

    'Set laden---------------------------------------------------
    Private Sub _loadLast()

        'LETZTEN SET LADEN

        If IO.File.Exists(Variablen.Pfad_Dataset) Then

            ' The user is asked only when the remembered path still points to an existing file.
            Dim ergebnis As DialogResult = MessageBox.Show("Soll das letzte Dataset geladen werden?", "", MessageBoxButtons.YesNo)
            If ergebnis = DialogResult.Yes Then

                ' Only the file name without extension is kept here.
                Variablen.Current_DataSet = System.IO.Path.GetFileNameWithoutExtension(Variablen.Pfad_Dataset)

                Form1.DataSet1.ReadXml(Variablen.Pfad_Dataset)
                Form1.Text = System.IO.Path.GetFileNameWithoutExtension(Variablen.Pfad_Dataset)

                ' The loaded rows are marked unchanged before the order fallback below, so only
                ' rows given a default order show up as Modified.
                Form1.DataSet1.AcceptChanges()

                'InCase Order Nothing => Standart
                'STABDATEN
                For Each Datenzeile As DataSet1.StabdatenRow In Form1.DataSet1.Stabdaten
                    With Datenzeile
                        If .IsStabOrderNull = True Then
                            .StabOrder = .StabID
                        End If
                    End With
                Next
                'TEILEDATEN
                For Each Datenzeile As DataSet1.TeiledatenRow In Form1.DataSet1.Teiledaten
                    With Datenzeile
                        ' Parts without a TeilOrder get their TeilID, the same as in SetLaden.
                        If .IsTeilOrderNull = True Then
                            .TeilOrder = .TeilID
                        End If
                    End With
                Next

            End If
        End If

    End Sub

End Module
