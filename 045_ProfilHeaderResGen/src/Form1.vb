''' <summary>
''' Hosts a ten-tab editor for profile header data, where tab page n shows grid n of the shared
''' profildaten object: page 0 is the full list and pages 1 to 9 hold subsets. Data comes in through
''' the open-file handlers. They fill info_actualFile and pass it to get_Resourcedata, which reads
''' either CSV files or an Access database, chosen by the dialog's filter index. Buttons and
''' context-menu items then edit the grid of the currently selected tab: user-rights bitmask,
''' background colour, copying between pages, deleting, sorting and numbering. show_SideChangedState
''' marks changed pages with an asterisk. write_Resourcefiles writes every grid back as CSV files
''' under a resource folder and can then rebuild the database queries.
''' </summary>
Public Class Form1
    ' Struktur des aktuellen geöffnete Profils
    Dim info_actualFile As clsGlobalStructs.actual_Fileinfo
    ' Objekt für Bearbeitung der Profildaten aus Access - Datenbank
    ' bzw. csv-Datei
    Dim profildaten As New clsResourceGrid()

    ''' <summary>
    ''' Adds grid n of profildaten to tab page n, so tab index and grid index stay equal; every
    ''' other handler relies on this by indexing ResDataGridView with tctrl_Kopfdaten.SelectedIndex.
    ''' The bound 9 must match the number of grids profildaten provides and the 1-to-9 loops used
    ''' throughout the form.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iTabCtrl As Integer = 0
        ' Erzeuge vorerst 10 Tabseiten am Tab-Control ...
        For iTabCtrl = 0 To 9
            If iTabCtrl = 0 Then
                ' Page 0 is labelled "(All)". Its grid is the one written to
                ' DB-Profilkopfdaten0.csv, and only its changed state triggers the database query
                ' prompt in write_Resourcefiles.
                tctrl_Kopfdaten.TabPages.Add("Seite: " & CStr(iTabCtrl) & " (All)")
            Else
                tctrl_Kopfdaten.TabPages.Add("Seite: " & CStr(iTabCtrl))
            End If
            ' Am jeder Tabseite soll ein Grid zu sehen seins
            tctrl_Kopfdaten.TabPages(iTabCtrl).Controls.Add(profildaten.ResDataGridView(iTabCtrl))
            ' Für jede Tabseite  Kontextmenu zuweisen
            tctrl_Kopfdaten.TabPages(iTabCtrl).ContextMenuStrip = Me.ContextMenuStrip_TabPages

        Next
        ToolTip1.SetToolTip(btn_ResourcefileWrite, "Erzeuge Resourcedateien")
        ToolTip1.SetToolTip( _
            btn_WriteToSelected, "Übernehme Einstellungsvorgaben in ausgewählte Zeilen")
        ToolTip1.SetToolTip(btn_DeselectAll, "Alles abwählen")
        ToolTip1.SetToolTip(btn_ClearAllData, "Lösche alle Einstellungvorgaben auf Seiten ...")
        ToolTip1.SetToolTip(btn_BGColor, "Wähle Hintergrundfarbe für ausgewählte Zeilen")
        ToolTip1.SetToolTip(chk_SetBGColor, "Übernehme auch die Hintergrundfarbe")
        ToolTip1.SetToolTip(chk_UserRights, "Setze Benutzerfreigaben")
        ToolTip1.SetToolTip(btn_ResourcefileGet, "Wähle Basisdatei für Kopfdatenkonfiguration")
    End Sub
    ' Größenanpassung Elemente
    Private Sub Form1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Dim pt_TextBox As Point = New Point

        ' The X position of lbl_RecourceFile serves as the margin unit for the whole layout.
        ' Example: form width 1000, button width 100 and margin 12 give a text box 1000 - 100 - 48
        ' = 852 wide, and the button is placed one margin to its right, one pixel higher.
        txt_ResourcefileName.Width = Me.Width - btn_ResourcefileGet.Width - 4 * lbl_RecourceFile.Location.X
        btn_ResourcefileGet.Location = New Point(txt_ResourcefileName.Location.X + txt_ResourcefileName.Width + lbl_RecourceFile.Location.X, txt_ResourcefileName.Location.Y - 1)

        ' The status label takes the width left beside the progress bar.
        ToolStripStatusLabel1.Width = Me.Width - 27 - ToolStripProgressBar1.Width
        ' Right-aligns the settings group so that its right edge sits one margin left of the file
        ' button's X position.
        grp_SelectData.Location = New Point(btn_ResourcefileGet.Location.X - lbl_RecourceFile.Location.X - grp_SelectData.Width, grp_SelectData.Location.Y)
        ' The group stretches down to the space kept free for the write button and the status
        ' strip.
        grp_SelectData.Height = Me.Height - ToolStripStatusLabel1.Height - btn_ResourcefileWrite.Height - 20 - grp_SelectData.Location.Y

        btn_ResourcefileWrite.Width = btn_ResourcefileGet.Width
        ' The write button gets the file button's width and X, and its bottom edge lines up with
        ' the bottom of the settings group.
        btn_ResourcefileWrite.Location = New Point(btn_ResourcefileGet.Location.X, grp_SelectData.Location.Y + grp_SelectData.Height - btn_ResourcefileWrite.Height)
        tctrl_Kopfdaten.Location = New Point(txt_ResourcefileName.Location.X, grp_SelectData.Location.Y)
        ' The tab control spans from the text box's left edge to one margin before the settings
        ' group, with the same height as the group.
        tctrl_Kopfdaten.Width = (grp_SelectData.Location.X - tctrl_Kopfdaten.Location.X) - lbl_RecourceFile.Location.X

        tctrl_Kopfdaten.Height = grp_SelectData.Height
        Dim iTabCtrl As Integer = 0
        ' Sizes all ten grids, including those on hidden tabs, so each tab shows a fitting grid
        ' when it is selected. Each grid sits at (10,10) inside its page and is 30 pixels narrower
        ' and 45 pixels lower than the tab control.
        For iTabCtrl = 0 To 9
            profildaten.ResDataGridView(iTabCtrl).Location = New Point(10, 10)
            profildaten.ResDataGridView(iTabCtrl).Width = tctrl_Kopfdaten.Width - 30
            profildaten.ResDataGridView(iTabCtrl).Height = tctrl_Kopfdaten.Height - 45
        Next
    End Sub
    ' Get_Resourcedata
    '###############################
    ' Liest die Gridinhalt aus entweder Access-Datenbank 
    ' oder csv-dateien auf Basis der Stammdaten 
    ' Eingangsdaten:
    '       Kopfdaten des ausgewählten Profils
    Private Sub get_Resourcedata(ByVal fileinfo As clsGlobalStructs.actual_Fileinfo)
        ' Chooses the source by fileinfo.loadSelection: 1 reads the CSV files of a resource
        ' folder, and any other value reads the Access database at fileinfo.fullPath. The progress
        ' bar is reset to its neutral scale at the end in both branches.
        Dim strResult As String
        Dim i_Err As Integer
        Dim strArr As String()
        Dim i_cnt_Page As Integer
        Dim i_cnt_Token As Integer
        With profildaten
            ' Clears with index 0 first. The "Alles" menu action makes the same call after
            ' confirming that every page, page 0 included, is to be cleared.
            .ClearGrids(0)
            ' The values match the filter index of the open dialog: 1 is the CSV filter and 2 the
            ' .mdb filter.
            If fileinfo.loadSelection = 1 Then
                ' Kopfdaten aus den bestehenden CSV-Dateien ausegeben

                ' Vorgabe für Fortschrittanzeige/Kommentar vorbereiten
                Me.set_ProgressbarData(20, 1)
                ' Step count on this path: 1 here, 9 in the first loop, 1 after it and 9 in the
                ' second loop, 20 in all, which equals the maximum just set.
                Me.ToolStripProgressBar1.PerformStep()
                If Strings.Right(fileinfo.path, 4).ToLower <> "user" Then
                    ' Der Pfad muss die Resourcedaten enthalten
                    fileinfo.path = fileinfo.path + "\user"
                End If

                ' Lese DB-Profilkopfdaten0.csv
                i_Err = .Read_CSVDataToGrid(fileinfo.path + "\DB-Profilkopfdaten0.csv", 0)
                ' Reads page files 1 to 9, named DB-ProfilKopfdaten<n>-0.csv, each into grid n.
                ' The return codes of these reads are not checked, so a page without a file does
                ' not stop loading.
                For i_cnt_Page = 1 To 9
                    ' Lese DB-ProfilKopfdaten<i_cnt_Page>-0.csv
                    Me.ToolStripProgressBar1.PerformStep()
                    .Read_CSVDataToGrid(fileinfo.path + "\DB-ProfilKopfdaten" & CStr(i_cnt_Page) + "-0.csv", i_cnt_Page)
                Next
                Me.ToolStripProgressBar1.PerformStep()

                strArr = Strings.Split(fileinfo.path, "\")
                strResult = ""
                For i_cnt_Token = 0 To strArr.GetUpperBound(0) - 1
                    If i_cnt_Token > 0 Then
                        strResult = strResult + "\"
                    End If
                    strResult = strResult + strArr(i_cnt_Token)
                Next
                ' Second pass over the same ten grids, this time with the files from the parent
                ' folder.
                .Read_CSVDataToGrid(strResult + "\DB-Profilkopfdaten0.csv", 0)
                For i_cnt_Page = 1 To 9
                    Me.ToolStripProgressBar1.PerformStep()
                    ' Lese DB-Profilkopfdaten<i_cnt_Page>-0.csv
                    .Read_CSVDataToGrid(strResult + "\DB-ProfilKopfdaten" & CStr(i_cnt_Page) + "-0.csv", i_cnt_Page)
                Next

                ' The status names only the file picked in the dialog, not the folders actually
                ' read.
                Me.ToolStripStatusLabel1.Text = "Datei: " & System.IO.Path.GetFileName(fileinfo.fullPath) & " wurde geladen"
            Else
                ' Kopfdaten aus den Access-Datenbank auslesen
                Me.set_ProgressbarData(200, 1)
                ' The reader gets the progress bar itself and steps it on the scale of 200 set
                ' above. A return of 0 means success; otherwise its ErrorEx carries the message
                ' shown.
                If profildaten.Read_MDBDataToGrid(fileinfo.fullPath, Me.ToolStripProgressBar1.ProgressBar) = 0 Then
                    Me.ToolStripStatusLabel1.Text = "Datenbank: " & System.IO.Path.GetFileName(fileinfo.fullPath) & " wurde geladen"
                Else
                    MessageBox.Show(.ErrorEx.Message, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
            ' Vorgabe für Fortschrittanzeige/Kommentar auf Ursprung zurückstellen
            Me.set_ProgressbarData(20, 1)
        End With
    End Sub

    '  Write_Resourcefiles
    '###################################
    Private Sub write_Resourcefiles()
        ' One row structure is reused for every row and page. The format loops set Name,
        ' UserRights, Order and Backcolor from cells 0 to 2 and the row style, and the caption
        ' loops set Name and Caption from cells 0 and 3. Fields a loop does not set keep the value
        ' left by the previous row.
        Dim struct_DataRow As clsResourceGrid.ResKopfdaten = New clsResourceGrid.ResKopfdaten()

        ' Without a loaded source (empty fullPath) nothing is written and no dialog opens.
        If Len(info_actualFile.fullPath) > 0 Then
            Dim i_rowcnt As Integer
            Dim i_Err As Integer
            Dim str_DefaultPathToResource As String
            ' The same SaveFileDialog is reused further down for picking the database, with a new
            ' title, name and filter.
            Dim writeToMDB As SaveFileDialog = New SaveFileDialog()
            With writeToMDB
                ' First write data to csv-file
                ' ############################
                .Title = "Erstelle Resourcedaten für Profilkopfdatenseiten"
                .InitialDirectory = info_actualFile.path
                ' For CSV-loaded data the dialog proposes the file that was opened; otherwise it
                ' proposes the standard page-0 file name.
                If info_actualFile.loadSelection = 1 Then
                    .FileName = info_actualFile.fileName
                Else
                    .FileName = "DB-Profilkopfdaten0.csv"
                End If
                ' The filter matches only the exact name DB-Profilkopfdaten0.csv. Only the folder
                ' of the chosen file is used below, since all written file names are fixed.
                .Filter = "Profilkopfdaten |DB-Profilkopfdaten0.csv"
                .FilterIndex = 1
                .RestoreDirectory = True

                If (.ShowDialog() = DialogResult.OK) Then
                    ' Scale 24: 1 + 9 + 1 + 9 steps for the CSV writing, plus up to 2 more in the
                    ' database step.
                    Me.set_ProgressbarData(24, 1)
                    If .FileName.Length > 0 Then
                        ' Zielpfad und gleichzeit Resourcedefaultpfad aufbereiten
                        str_DefaultPathToResource = System.IO.Path.GetDirectoryName(.FileName)
                        ' Derives the resource root from the chosen folder. "...\Resource\User"
                        ' loses five characters and becomes "...\Resource". "...\Profil" loses
                        ' seven characters ("\Profil") and gets "\Resource" appended. Any other
                        ' folder is itself the root. Format files then go to <root>\User and
                        ' caption files to <root>.
                        If Strings.Right(str_DefaultPathToResource, 4).ToLower = "user" Then
                            ' .../user.../: Resourcepfad abziehen
                            str_DefaultPathToResource = Strings.Left(str_DefaultPathToResource, str_DefaultPathToResource.Length - 5)
                        ElseIf Strings.Right(str_DefaultPathToResource, 6).ToLower = "profil" Then
                            str_DefaultPathToResource = Strings.Left(str_DefaultPathToResource, str_DefaultPathToResource.Length - 7)
                            str_DefaultPathToResource = str_DefaultPathToResource + "\Resource"
                        End If

                        ' Makes sure <root> and <root>\User both exist before any writer call.
                        ' Directory.CreateDirectory also creates missing parent folders and does
                        ' nothing for folders that already exist.
                        If Not System.IO.Directory.Exists(str_DefaultPathToResource) Then
                            ' if root-path not exists, create it with user-subdir
                            System.IO.Directory.CreateDirectory(str_DefaultPathToResource)
                            System.IO.Directory.CreateDirectory(str_DefaultPathToResource + "\User")
                        ElseIf Not System.IO.Directory.Exists(str_DefaultPathToResource + "\User") Then
                            ' if fullpath not exists, create it
                            System.IO.Directory.CreateDirectory(str_DefaultPathToResource + "\User")
                        End If
                        Dim i_pageCNo As Integer
                        Dim i_pageCaptionNo As Integer
                        With profildaten
                            ' Page 0 is written even when it has no rows. Write_FormatGridData is
                            ' called with the file path first, and only if it returns 0 is
                            ' Write_ColKopfdaten called once per row with the same path.
                            i_Err = .Write_FormatGridData(str_DefaultPathToResource + "\User\DB-Profilkopfdaten0.csv")
                            Me.ToolStripProgressBar1.PerformStep()

                            If i_Err = 0 Then
                                For i_rowcnt = 0 To .ResDataGridView(0).Rows.Count - 1
                                    struct_DataRow.Name = CStr(.ResDataGridView(0).Rows(i_rowcnt).Cells(0).Value)
                                    struct_DataRow.UserRights = CStr(.ResDataGridView(0).Rows(i_rowcnt).Cells(1).Value)
                                    ' CInt throws on a non-numeric order cell. The exception
                                    ' leaves this method and is caught by the calling click
                                    ' handler, which resets the progress bar and shows the
                                    ' message.
                                    struct_DataRow.Order = CInt(.ResDataGridView(0).Rows(i_rowcnt).Cells(2).Value)
                                    struct_DataRow.Backcolor = .ResDataGridView(0).Rows(i_rowcnt).DefaultCellStyle.BackColor
                                    i_Err = .Write_ColKopfdaten(str_DefaultPathToResource + "\User\DB-Profilkopfdaten0.csv", struct_DataRow)
                                Next
                            End If
                            ' Pages 1 to 9 are written only when they hold rows. For an empty page
                            ' its file path goes to Delete_CSVFiles instead, so get_Resourcedata
                            ' will not find an older file for that page.
                            For i_pageCNo = 1 To 9
                                Me.ToolStripProgressBar1.PerformStep()
                                If .ResDataGridView(i_pageCNo).Rows.Count > 0 Then
                                    i_Err = .Write_FormatGridData(str_DefaultPathToResource + "\User\DB-ProfilKopfdaten" & CStr(i_pageCNo) & "-0.csv")

                                    If i_Err = 0 Then

                                        For i_rowcnt = 0 To .ResDataGridView(i_pageCNo).Rows.Count - 1
                                            struct_DataRow.Name = CStr(.ResDataGridView(i_pageCNo).Rows(i_rowcnt).Cells(0).Value)
                                            struct_DataRow.UserRights = CStr(.ResDataGridView(i_pageCNo).Rows(i_rowcnt).Cells(1).Value)
                                            struct_DataRow.Order = CInt(.ResDataGridView(i_pageCNo).Rows(i_rowcnt).Cells(2).Value)
                                            struct_DataRow.Backcolor = .ResDataGridView(i_pageCNo).Rows(i_rowcnt).DefaultCellStyle.BackColor
                                            i_Err = .Write_ColKopfdaten(str_DefaultPathToResource + "\User\DB-ProfilKopfdaten" & CStr(i_pageCNo) & "-0.csv", struct_DataRow)
                                        Next
                                    End If
                                Else
                                    .Delete_CSVFiles(str_DefaultPathToResource + "\User\DB-ProfilKopfdaten" & CStr(i_pageCNo) & "-0.csv")
                                End If
                            Next
                            Me.ToolStripProgressBar1.PerformStep()
                            ' Second phase: captions from cell 3 go into <root> itself, under the
                            ' same file names as the format files. As before, page 0 is written in
                            ' any case and pages 1 to 9 only when they hold rows.
                            i_Err = .Write_CaptionGridData(str_DefaultPathToResource + "\DB-Profilkopfdaten0.csv", 0)
                            If i_Err = 0 Then
                                For i_rowcnt = 0 To .ResDataGridView(0).Rows.Count - 1
                                    struct_DataRow.Name = CStr(.ResDataGridView(0).Rows(i_rowcnt).Cells(0).Value)
                                    struct_DataRow.Caption = CStr(.ResDataGridView(0).Rows(i_rowcnt).Cells(3).Value)
                                    i_Err = .Write_CaptionColKopfdaten(str_DefaultPathToResource + "\DB-Profilkopfdaten0.csv", struct_DataRow)
                                Next
                            End If
                            For i_pageCaptionNo = 1 To 9
                                Me.ToolStripProgressBar1.PerformStep()
                                If .ResDataGridView(i_pageCaptionNo).Rows.Count > 0 Then
                                    i_Err = .Write_CaptionGridData(str_DefaultPathToResource + "\DB-ProfilKopfdaten" & CStr(i_pageCaptionNo) & "-0.csv", i_pageCaptionNo)

                                    If i_Err = 0 Then

                                        For i_rowcnt = 0 To .ResDataGridView(i_pageCaptionNo).Rows.Count - 1
                                            struct_DataRow.Name = CStr(.ResDataGridView(i_pageCaptionNo).Rows(i_rowcnt).Cells(0).Value)
                                            struct_DataRow.Caption = CStr(.ResDataGridView(i_pageCaptionNo).Rows(i_rowcnt).Cells(3).Value)
                                            i_Err = .Write_CaptionColKopfdaten(str_DefaultPathToResource + "\DB-ProfilKopfdaten" & CStr(i_pageCaptionNo) & "-0.csv", struct_DataRow)
                                        Next
                                    End If
                                Else
                                    .Delete_CSVFiles(str_DefaultPathToResource + "\DB-ProfilKopfdaten" & CStr(i_pageCaptionNo) & "-0.csv")
                                End If
                            Next
                            ' Only a change on page 0 leads to the offer to rebuild the database
                            ' queries; changes limited to pages 1 to 9 never do.
                            If .ResDataOnPageChanged(0) Then
                                Me.ToolStripProgressBar1.PerformStep()
                                If MessageBox.Show("Die Datenbankabfragen für die Kopfdatenseiten müssen neu erstellt werden" & vbCrLf & vbCrLf _
                                                 & "Sollen die Abfragen jetzt erstellt werden?" & vbCrLf & vbCrLf _
                                                 & "!! Die Dankenbank muss zu den geladenen Resourcen passen !!" & vbCrLf, _
                                                 "Datenbankänderungen ... ", _
                                                  MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                    writeToMDB.Title = "Profildatenbank wählen"
                                    writeToMDB.InitialDirectory = info_actualFile.path
                                    ' loadSelection 2 means the data came from a database, so that
                                    ' file is proposed; otherwise a standard database name is
                                    ' suggested.
                                    If info_actualFile.loadSelection = 2 Then
                                        writeToMDB.FileName = info_actualFile.fileName
                                    Else
                                        writeToMDB.FileName = "Profildatenbank.mdb"
                                    End If
                                    writeToMDB.Filter = "Profildatenbank |profildatenbank.mdb"
                                    writeToMDB.FilterIndex = 1
                                    writeToMDB.RestoreDirectory = True

                                    If (writeToMDB.ShowDialog() = DialogResult.OK) Then
                                        Me.ToolStripProgressBar1.PerformStep()
                                        If writeToMDB.FileName.Length > 0 Then
                                            ' Zielpfad und gleichzeit Resourcedefaultpfad aufbereiten
                                            str_DefaultPathToResource = System.IO.Path.GetDirectoryName(writeToMDB.FileName)
                                            ' A non-zero result shows ErrorEx. i_Err is not
                                            ' updated by this call, so the final status does not
                                            ' reflect it.
                                            If .Write_MDBProfilkopfQuerys(writeToMDB.FileName) <> 0 Then
                                                MessageBox.Show(.ErrorEx.Message)
                                            End If
                                        End If
                                    End If
                                    ' Runs whenever the user answered Yes, even if the database
                                    ' dialog was cancelled. It clears the page-0 changed flag and
                                    ' refreshes the asterisks of pages 1 to 9.
                                    .ClearChangedState(0)
                                    Me.show_SideChangedState(0)
                                End If
                            End If
                        End With
                        ' Vorgabe für Fortschrittanzeige/Kommentar auf Ursprung zurückstellen
                        Me.set_ProgressbarData(20, 1)
                        ' i_Err holds only the code of the last writer call. 0 reports success,
                        ' any value below 1000 (negatives included) reports a write error, and
                        ' 1000 or more leaves the status label unchanged.
                        If i_Err = 0 Then
                            ' GetFileName keeps only the text after the last backslash, so the
                            ' label reads "Datei: DB-Profilkopfdaten*.csv wurde geschrieben"
                            ' without any folder.
                            Me.ToolStripStatusLabel1.Text = "Datei: " & System.IO.Path.GetFileName(str_DefaultPathToResource & "\DB-Profilkopfdaten*.csv wurde geschrieben")
                        ElseIf i_Err < 1000 Then
                            ' The error text names the loaded source file, not the file whose
                            ' write returned the error.
                            Me.ToolStripStatusLabel1.Text = "Schreibfehler: " & info_actualFile.fullPath
                        End If
                    End If
                End If
            End With
        End If
    End Sub
    ' *** Button-Event  btn_DeselectAll_Click
    ' *************************************
    ' 3.06.2016: Hebt die Markierung der selektierten Zeilen auf aktuell geöffneter
    '            Tabseite auf
    Private Sub btn_DeselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DeselectAll.Click
        ' Any exception is ignored here, for example when SelectedIndex is -1 and no grid matches.
        Try
            profildaten.ResDataGridView(tctrl_Kopfdaten.SelectedIndex).ClearSelection()
        Catch ex As Exception
        End Try
    End Sub

    ' *** Change-Event  
    '                 chk_UserRights_SelectedIndexChanged
    ' *************************************
    ' 31.05.2016: Rechtevergabe auf aktuell ausgewählten Index anwenden
    '             Wenn Index = 0: alle anderen Anhängselindizees in Checkliste abschalten
    Private Sub chk_UserRights_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_UserRights.SelectedIndexChanged
        Dim i_cnt As Integer
        ' Item 0 excludes the others: selecting it unchecks items 1 onward, and selecting any
        ' other item unchecks item 0. Example: items 1 and 2 checked, user selects item 0; items 1
        ' and 2 are cleared and then item 0 is toggled.
        If chk_UserRights.SelectedIndex = 0 Then
            For i_cnt = 1 To chk_UserRights.Items.Count - 1
                chk_UserRights.SetItemChecked(i_cnt, False)
            Next
        Else
            chk_UserRights.SetItemChecked(0, False)
        End If
        ' Flips the check state of the selected item after the exclusivity rule above has been
        ' applied.
        chk_UserRights.SetItemChecked(chk_UserRights.SelectedIndex, Not chk_UserRights.GetItemChecked(chk_UserRights.SelectedIndex))
    End Sub
    Private Sub btn_WriteToSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_WriteToSelected.Click
        Try
            ' Acts only when rows are selected on the current tab; otherwise shows a hint that
            ' Ctrl+click selects several rows.
            If profildaten.ResDataGridView(tctrl_Kopfdaten.SelectedIndex).SelectedRows.Count > 0 Then
                '  Übernahme der Userrights in Spalte 1
                Dim cnt As Integer
                Dim bg_color As Color
                Dim userRightValue As Integer = -1
                ' Builds the rights value from the checked items. It is -1 when nothing is
                ' checked, 0 when only item 0 is checked, and otherwise the sum of 2^(index-1).
                ' Example: items 1 and 3 give 1 + 4 = 5. writeToResourcen reads -1 as "clear the
                ' rights cell".
                For cnt = 0 To chk_UserRights.Items.Count - 1
                    If chk_UserRights.GetItemChecked(cnt) Then
                        If userRightValue < 0 Then
                            userRightValue = 0
                        End If
                        If cnt > 0 Then
                            ' The ^ operator yields a Double; the sum is converted back to Integer
                            ' on assignment.
                            userRightValue += 2 ^ (cnt - 1)
                        End If
                    End If
                Next
                ' Color.Empty tells writeToResourcen to leave the row background unchanged.
                bg_color = Color.Empty
                If chk_SetBGColor.Checked Then
                    bg_color = btn_BGColor.BackColor
                End If
                ' The return value is ignored because writeToResourcen already shows its own error
                ' message.
                writeToResourcen(tctrl_Kopfdaten.SelectedIndex, userRightValue, bg_color)
            Else
                Dim str_Output As String = "Bitte Zeilen auswählen" & vbCrLf
                str_Output = str_Output & "Mehrfachauswahl mit Strg+Auswahl" & vbCrLf & vbCrLf
                MessageBox.Show(str_Output, "Hinweis", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btn_BGColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_BGColor.Click
        Try
            Dim setBgColor As New ColorDialog()
            If setBgColor.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The chosen colour is stored only as the button's BackColor.
                ' btn_WriteToSelected_Click reads it from there when chk_SetBGColor is checked.
                btn_BGColor.BackColor = setBgColor.Color
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub set_ProgressbarData(ByVal max As Integer, ByVal steps As Integer)
        ' Resets the bar to 0 and sets the scale. Callers pass (20, 1) as the neutral state after
        ' each operation.
        Me.ToolStripProgressBar1.Value = 0
        Me.ToolStripProgressBar1.Maximum = max
        Me.ToolStripProgressBar1.Step = steps
    End Sub
    ' ##############################
    '   Name: show_SideChangedState
    '   Datum: 16.06.2016
    '   Parameter: 
    '       trg: Seite der zu ändernden Profilkopfdaten (> 0)
    '            wenn <= 0 dann alle ändern
    '   Funktion: Sterndarstellung für geänderte Datenfelder
    '             Darstellung neben der Tabseite als Sternchen
    Private Sub show_SideChangedState(ByVal trg As Integer)
        ' trg > 0 updates one tab, and any other value updates tabs 1 to 9; page 0 never gets an
        ' asterisk. Removing "*" first keeps repeated calls from stacking marks: "Seite: 3*" stays
        ' "Seite: 3*", not "Seite: 3**".
        If trg > 0 Then
            Me.tctrl_Kopfdaten.TabPages(trg).Text = Me.tctrl_Kopfdaten.TabPages(trg).Text.Replace("*", "")
            If profildaten.ResDataOnPageChanged(trg) Then
                ' Mit Sternchen als Symbol 'geändert' versehen
                Me.tctrl_Kopfdaten.TabPages(trg).Text = Me.tctrl_Kopfdaten.TabPages(trg).Text & "*"
            End If
        Else
            Dim cnt As Integer
            For cnt = 1 To 9
                Me.tctrl_Kopfdaten.TabPages(cnt).Text = Me.tctrl_Kopfdaten.TabPages(cnt).Text.Replace("*", "")
                If profildaten.ResDataOnPageChanged(cnt) Then
                    ' Mit Sternchen als Symbol 'geändert' versehen
                    Me.tctrl_Kopfdaten.TabPages(cnt).Text = Me.tctrl_Kopfdaten.TabPages(cnt).Text & "*"
                End If
            Next
        End If
    End Sub

    '  writeToResourcen
    '  Funktion: Übernehme die gewählten Daten in die Resourcenvorgabe
    '  in Abhängigkeit der Farbwahl und der Falgfeldes
    '###################################
    Public Function writeToResourcen(ByVal pageNo As Integer, userRights As Integer, bgColor As Color) As Integer
        ' pageNo:   Seitennummer aktuell
        ' UserRights: < 0 --> Einstellungvorgabe löschen, sonst vorgeben
        ' bgColor:    Color.Empty --> keine Hintergrundfarbe vorgeben, sonst Hintergrundfarbe vorgeben
        Dim i_Err As Integer = 0
        ' Returns 0 when every selected row was updated, or 1 after showing the exception message.
        ' Only the selected rows of pageNo are changed.
        Dim ii As Integer
        Dim iSel As Integer
        Try
            For ii = 0 To Me.profildaten.ResDataGridView(pageNo).SelectedRows.Count - 1
                iSel = Me.profildaten.ResDataGridView(pageNo).SelectedRows(ii).Index
                If bgColor <> Color.Empty Then
                    profildaten.ResDataGridView(pageNo).Rows(iSel).DefaultCellStyle.BackColor = bgColor
                End If
                If userRights >= 0 Then
                    ' Rows named PROFILHERSTELLER, PROFILNAME or BEZEICHNUNG (any case) get an
                    ' empty rights cell whatever rights were chosen. An empty name cell raises an
                    ' exception, which the Catch below reports.
                    If profildaten.ResDataGridView(pageNo).Rows(iSel).Cells(0).Value.ToString.ToUpper = "PROFILHERSTELLER" _
                    Or profildaten.ResDataGridView(pageNo).Rows(iSel).Cells(0).Value.ToString.ToUpper = "PROFILNAME" _
                    Or profildaten.ResDataGridView(pageNo).Rows(iSel).Cells(0).Value.ToString.ToUpper = "BEZEICHNUNG" Then
                        profildaten.ResDataGridView(pageNo).Rows(iSel).Cells(1).Value = ""
                    Else
                        profildaten.ResDataGridView(pageNo).Rows(iSel).Cells(1).Value = userRights.ToString()
                    End If
                Else
                    ' A negative value (no item checked) clears the rights cell of each selected
                    ' row.
                    profildaten.ResDataGridView(pageNo).Rows(iSel).Cells(1).Value = ""
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            i_Err = 1
        End Try
        ' Rows changed before an exception keep their new values; the function does not roll them
        ' back.
        writeToResourcen = i_Err
    End Function

    Private Sub btn_ClearAllData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ClearAllData.Click
        Try
            Dim cleartext As String
            ' With rows selected only those rows are reset, otherwise every row of the current
            ' page. The same choice is passed to ClearColumns as its first argument.
            If profildaten.ResDataGridView(tctrl_Kopfdaten.SelectedIndex).SelectedRows.Count > 0 Then
                cleartext = "Alle Einstellugsvorgaben in ausgewählten Zeilen rücksetzen ?"
            Else
                cleartext = "Die Einstellungsvorgaben in allen Zeilen löschen?"
            End If

            ' Button2 makes "No" the default answer of the confirmation.
            If MessageBox.Show(cleartext, "Vorgaben löschen", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0) = System.Windows.Forms.DialogResult.Yes Then
                If profildaten.ClearColumns(profildaten.ResDataGridView(tctrl_Kopfdaten.SelectedIndex).SelectedRows.Count > 0, tctrl_Kopfdaten.SelectedIndex) = 0 Then
                    ToolStripStatusLabel1.Text = "Einstellungsvorgaben gelöscht ..."
                Else
                    ToolStripStatusLabel1.Text = profildaten.ErrorEx.Message
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    '***   copyFromPageToPage
    '*********************************
    ' ermittle die selektierten Zeilen und übernimm sie in die 
    ' Einstellungsvorgaben der Zielseite
    Private Sub copyFromPageToPage(ByVal src As Integer, ByVal trg As Integer)
        ' The "selected rows only" flag comes from the currently shown tab, which every caller
        ' also passes as src. On success only the target tab's asterisk is refreshed.
        If profildaten.CopyFromGridToGrid(profildaten.ResDataGridView(tctrl_Kopfdaten.SelectedIndex).SelectedRows.Count > 0, src, trg) <> 0 Then
            MessageBox.Show(profildaten.ErrorEx.Message)
        Else
            ToolStripStatusLabel1.Text = "Einstellungsvorgaben von Seite " & CStr(src) & " zu Seite " & CStr(trg) & " kopiert !"
            Me.show_SideChangedState(trg)
        End If
    End Sub
    '*** Content-Menu setzt die Daten in andere Seiten ein
    '   einzeln oder alle
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        ' Menu items 2 to 10 copy to pages 1 to 9. Copying onto the page that is shown is skipped.
        If tctrl_Kopfdaten.SelectedIndex <> 1 Then
            copyFromPageToPage(tctrl_Kopfdaten.SelectedIndex, 1)
        End If
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        If tctrl_Kopfdaten.SelectedIndex <> 2 Then
            copyFromPageToPage(tctrl_Kopfdaten.SelectedIndex, 2)
        End If
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        If tctrl_Kopfdaten.SelectedIndex <> 3 Then
            copyFromPageToPage(tctrl_Kopfdaten.SelectedIndex, 3)
        End If
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        If tctrl_Kopfdaten.SelectedIndex <> 4 Then
            copyFromPageToPage(tctrl_Kopfdaten.SelectedIndex, 4)
        End If
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        If tctrl_Kopfdaten.SelectedIndex <> 5 Then
            copyFromPageToPage(tctrl_Kopfdaten.SelectedIndex, 5)
        End If
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        If tctrl_Kopfdaten.SelectedIndex <> 6 Then
            copyFromPageToPage(tctrl_Kopfdaten.SelectedIndex, 6)
        End If
    End Sub

    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        If tctrl_Kopfdaten.SelectedIndex <> 7 Then
            copyFromPageToPage(tctrl_Kopfdaten.SelectedIndex, 7)
        End If
    End Sub

    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        If tctrl_Kopfdaten.SelectedIndex <> 8 Then
            copyFromPageToPage(tctrl_Kopfdaten.SelectedIndex, 8)
        End If
    End Sub

    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        If tctrl_Kopfdaten.SelectedIndex <> 9 Then
            copyFromPageToPage(tctrl_Kopfdaten.SelectedIndex, 9)
        End If
    End Sub

    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click
        Dim cnt As Integer
        ' Copies to every page from 1 to 9 except the shown one; page 0 is never a target. Each
        ' copy shows its own status or error.
        For cnt = 1 To 9
            If tctrl_Kopfdaten.SelectedIndex <> cnt Then
                copyFromPageToPage(tctrl_Kopfdaten.SelectedIndex, cnt)
            End If
        Next
    End Sub
    Private Sub EntferneVonSeiteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EntferneVonSeiteToolStripMenuItem.Click
        ' Removing is not offered for page 0. The Opening handler hides this item there, and this
        ' guard covers it as well.
        If tctrl_Kopfdaten.SelectedIndex > 0 Then
            Dim cleartext As String
            If profildaten.ResDataGridView(tctrl_Kopfdaten.SelectedIndex).SelectedRows.Count > 0 Then
                cleartext = "Alle ausgewählten Parameter von Seite " & CStr(tctrl_Kopfdaten.SelectedIndex) & " löschen?"
            Else
                cleartext = "Alle Parameter von Seite " & CStr(tctrl_Kopfdaten.SelectedIndex) & " löschen?"
            End If

            If MessageBox.Show(cleartext, "Parameter löschen", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0) = System.Windows.Forms.DialogResult.Yes Then
                ' The asterisk of the page is refreshed whether or not DeleteRowsFromGrid returned
                ' 0.
                If profildaten.DeleteRowsFromGrid(profildaten.ResDataGridView(tctrl_Kopfdaten.SelectedIndex).SelectedRows.Count > 0, tctrl_Kopfdaten.SelectedIndex) = 0 Then
                    ToolStripStatusLabel1.Text = "Parameter von Seite " & CStr(tctrl_Kopfdaten.SelectedIndex) & " gelöscht ..."
                Else
                    ToolStripStatusLabel1.Text = profildaten.ErrorEx.Message
                End If
                Me.show_SideChangedState(tctrl_Kopfdaten.SelectedIndex)
            End If
        End If
    End Sub

    Private Sub ParameterGrundlegendAbwählenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParameterGrundlegendAbwählenToolStripMenuItem.Click
        ' Needs a selection. DeselectRowsInGrid runs first, then an optional DeleteRowsFromGrid on
        ' the same rows. The status mentions the deletion only when that call returns 0.
        If profildaten.ResDataGridView(tctrl_Kopfdaten.SelectedIndex).SelectedRows.Count > 0 Then
            If MessageBox.Show("Parameter für Maschine grundsätzlich abwählen?", "Parameter abwählen", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0) = System.Windows.Forms.DialogResult.Yes Then
                If profildaten.DeselectRowsInGrid(profildaten.ResDataGridView(tctrl_Kopfdaten.SelectedIndex).SelectedRows.Count > 0, tctrl_Kopfdaten.SelectedIndex) = 0 Then
                    Dim statustext As String = "Parameter abgewählt "
                    If MessageBox.Show("Parameter auch von Seite löschen?", "Parameter löschen", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0) = System.Windows.Forms.DialogResult.Yes Then
                        If profildaten.DeleteRowsFromGrid(profildaten.ResDataGridView(tctrl_Kopfdaten.SelectedIndex).SelectedRows.Count > 0, tctrl_Kopfdaten.SelectedIndex) = 0 Then
                            statustext = statustext & " / Parameter von Seite " & CStr(tctrl_Kopfdaten.SelectedIndex) & " gelöscht ..."
                        End If
                    End If
                    ToolStripStatusLabel1.Text = statustext
                Else
                    ToolStripStatusLabel1.Text = profildaten.ErrorEx.Message
                End If
            End If
        End If
    End Sub

    Private Sub NurDieseSeiteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NurDieseSeiteToolStripMenuItem.Click
        ' Column 2 is the order column, the one written as Order; the page is sorted by its
        ' numeric value.
        If profildaten.SortGridByNummericCol(2, tctrl_Kopfdaten.SelectedIndex) = 0 Then
            ToolStripStatusLabel1.Text = "Parameter von Seite " & CStr(tctrl_Kopfdaten.SelectedIndex) & " sortiert ..."
        Else
            ToolStripStatusLabel1.Text = profildaten.ErrorEx.Message
        End If
    End Sub

    Private Sub AlleSeitenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlleSeitenToolStripMenuItem.Click
        Dim cnt As Integer
        ' Sorts all ten pages and ignores their return codes. Passing cnt = 0 to
        ' show_SideChangedState refreshes pages 1 to 9 at once, and later passes refresh each page
        ' again.
        For cnt = 0 To 9
            profildaten.SortGridByNummericCol(2, cnt)
            Me.show_SideChangedState(cnt)
        Next
    End Sub

    Private Sub ContextMenuStrip_TabPages_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip_TabPages.Opening
        Try
            ' Hides the remove entry while page 0 is shown, matching the guard in its click
            ' handler.
            If tctrl_Kopfdaten.SelectedIndex = 0 Then
                Me.EntferneVonSeiteToolStripMenuItem.Visible = False
            Else
                Me.EntferneVonSeiteToolStripMenuItem.Visible = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub AllesAbwählenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllesAbwählenToolStripMenuItem.Click
        ' Clears the selection only on the grid of the shown tab.
        Me.profildaten.ResDataGridView(tctrl_Kopfdaten.SelectedIndex).ClearSelection()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub VersionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersionToolStripMenuItem.Click
        ' Opens the about box non-modally through its default form instance.
        AboutBox_Appl.Show()
    End Sub

    Private Sub AlleAuswählenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlleAuswählenToolStripMenuItem.Click
        ' Selects every row of the shown page, so actions that ask for "selected rows only" then
        ' cover all of its rows.
        profildaten.ResDataGridView(tctrl_Kopfdaten.SelectedIndex).SelectAll()

    End Sub

    Private Sub ResourcedatenSchreibenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResourcedatenSchreibenToolStripMenuItem.Click
        Try
            ' Exceptions from writing, such as a non-numeric order cell or a failed folder
            ' creation, end here. The progress bar is reset and the message is shown.
            write_Resourcefiles()
        Catch ex As Exception
            Me.set_ProgressbarData(20, 1)
            MessageBox.Show(ex.Message, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub btn_ResourcefileGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ResourcefileGet.Click
        Dim ofdSearchfile As New OpenFileDialog()

        ' Without a loaded source the dialog starts in the application folder; otherwise it starts
        ' in the folder of the last source.
        If Len(info_actualFile.fullPath) = 0 Or IsNothing(info_actualFile) Then
            info_actualFile.path = Application.StartupPath
        End If
        ofdSearchfile.InitialDirectory = info_actualFile.path
        ofdSearchfile.Filter = "Profilkopfdaten |DB-Profilkopfdaten0.csv" & "|" & _
        "Profildatenbank |*.mdb"
        ofdSearchfile.FilterIndex = 1
        ofdSearchfile.RestoreDirectory = True
        If (ofdSearchfile.ShowDialog() = DialogResult.OK) Then
            txt_ResourcefileName.Text = ofdSearchfile.FileName
            info_actualFile.fullPath = ofdSearchfile.FileName
            info_actualFile.path = System.IO.Path.GetDirectoryName(ofdSearchfile.FileName)
            info_actualFile.fileName = System.IO.Path.GetFileName(ofdSearchfile.FileName)
            ' The chosen filter index becomes loadSelection: 1 for the CSV filter and 2 for the
            ' .mdb filter, and get_Resourcedata uses it to pick the reader.
            info_actualFile.loadSelection = ofdSearchfile.FilterIndex
            get_Resourcedata(info_actualFile)
            ' After loading, the asterisks of pages 1 to 9 are refreshed from the grids' changed
            ' state.
            Me.show_SideChangedState(0)
        End If
    End Sub

    Private Sub ProfillisteAusDatenbankLesenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfillisteAusDatenbankLesenToolStripMenuItem.Click
        Dim ofdSearchfile As New OpenFileDialog()

        If Len(info_actualFile.fullPath) = 0 Or IsNothing(info_actualFile) Then
            info_actualFile.path = Application.StartupPath
        End If
        ofdSearchfile.InitialDirectory = info_actualFile.path
        ofdSearchfile.Filter = "Profildatenbank |*.mdb"
        ofdSearchfile.FilterIndex = 1
        ofdSearchfile.RestoreDirectory = True
        If (ofdSearchfile.ShowDialog() = DialogResult.OK) Then
            txt_ResourcefileName.Text = ofdSearchfile.FileName
            info_actualFile.fullPath = ofdSearchfile.FileName
            info_actualFile.path = System.IO.Path.GetDirectoryName(ofdSearchfile.FileName)
            info_actualFile.fileName = System.IO.Path.GetFileName(ofdSearchfile.FileName)
            ' This entry offers only .mdb files, so the source type is set to 2 directly instead
            ' of coming from the filter index.
            info_actualFile.loadSelection = CStr(2)
            get_Resourcedata(info_actualFile)
            Me.show_SideChangedState(0)
        End If
    End Sub


    Private Sub ResourcedatenAusCSVDateiLesenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResourcedatenAusCSVDateiLesenToolStripMenuItem.Click
        Dim ofdSearchfile As New OpenFileDialog()

        If Len(info_actualFile.fullPath) = 0 Or IsNothing(info_actualFile) Then
            info_actualFile.path = Application.StartupPath
        End If
        ofdSearchfile.InitialDirectory = info_actualFile.path
        ofdSearchfile.Filter = "Profilkopfdaten |DB-Profilkopfdaten0.csv"
        ofdSearchfile.FilterIndex = 1
        ofdSearchfile.RestoreDirectory = True
        If (ofdSearchfile.ShowDialog() = DialogResult.OK) Then
            txt_ResourcefileName.Text = ofdSearchfile.FileName
            info_actualFile.fullPath = ofdSearchfile.FileName
            info_actualFile.path = System.IO.Path.GetDirectoryName(ofdSearchfile.FileName)
            info_actualFile.fileName = System.IO.Path.GetFileName(ofdSearchfile.FileName)
            ' This entry offers only the CSV file, so the source type is set to 1, the CSV branch
            ' of get_Resourcedata.
            info_actualFile.loadSelection = CStr(1)
            get_Resourcedata(info_actualFile)
            Me.show_SideChangedState(0)
        End If

    End Sub

    Private Sub btn_ResourcefileWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ResourcefileWrite.Click
        Try
            ' Same error handling as the menu entry for writing: the progress bar is reset and the
            ' message is shown.
            write_Resourcefiles()
        Catch ex As Exception
            Me.set_ProgressbarData(20, 1)
            MessageBox.Show(ex.Message, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub AktuelleSeiteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AktuelleSeiteToolStripMenuItem.Click
        ' Page 0 cannot be cleared alone; index 0 is used only for the "Alles" action below.
        If tctrl_Kopfdaten.SelectedIndex > 0 Then
            If MessageBox.Show("Seite " & CStr(tctrl_Kopfdaten.SelectedIndex) & " vollständig löschen?", "Seite löschen", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0) = System.Windows.Forms.DialogResult.Yes Then
                profildaten.ClearGrids(tctrl_Kopfdaten.SelectedIndex)
                Me.show_SideChangedState(tctrl_Kopfdaten.SelectedIndex)
            End If
        End If

    End Sub

    Private Sub AllesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllesToolStripMenuItem.Click
        If MessageBox.Show("Alle Seiten, auch Seite '0' vollständig löschen?", "Alle Seiten löschen", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0) = System.Windows.Forms.DialogResult.Yes Then
            ' The same call get_Resourcedata makes before each load; the prompt describes it as
            ' clearing every page, page 0 included.
            profildaten.ClearGrids(0)
            Me.show_SideChangedState(0)
        End If
    End Sub

    Private Sub SetzeNummerierungToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetzeNummerierungToolStripMenuItem.Click
        If MessageBox.Show("Fortlaufende Nummerierung wie Parametervorgabereihenfolge setzen?", "Autonummerierung setzen", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0) = System.Windows.Forms.DialogResult.Yes Then
            ' Renumbers only the shown page. The confirmation uses "No" as its default answer.
            profildaten.ResetAllOrdernumbers(tctrl_Kopfdaten.SelectedIndex)
        End If
    End Sub
End Class
