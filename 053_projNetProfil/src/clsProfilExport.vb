' Exports profile data held in in-memory DataSets as XML under a Datei root element, either by
' writing to a file or by returning single fragments built from grid selections. The file writers
' share one pattern: check the source and target profiles, read any existing file and strip its
' closing root tag so new content is appended, rebuild the class-level StringBuilder, add
' Profildaten blocks, add cFormel's formula XML, close the root and write the file back.
' writeBearbToFile calls writeBearbeitung once for each machining row, and writeKopfToFile adds
' header, steel and colour blocks. Depending on the export flags, each value's stored formula is
' copied to the target profile, recalculated for it, or both. writeUTF reloads a finished file
' through XmlDocument and saves it again.
Imports projProfilDXFVisu
Imports ProjNetBase.modHelper
Imports projNetSlide
Imports System.Windows.Forms
Imports System.Xml
Imports projStyleIcons

Friend Class clsProfilExport

#Region "declarations:"
    ''' <summary>
    ''' Output buffer shared by the file writers. Each write…ToFile method replaces it with a new
    ''' builder before building, and writeBearbeitung appends its element to whatever builder is
    ''' current. writeBearbeitung therefore only produces file output when it runs inside one of
    ''' those writers.
    ''' </summary>
    Dim xml As System.Text.StringBuilder
#End Region

    ''' <summary>
    ''' Builds one self-closing element per machining row. The element name is the row's
    ''' Bezeichnung, followed by Wkz and BNr attributes, then one attribute per allowed row column,
    ''' then one attribute per parameter of the row. A non-zero wkzNr or Bnr replaces the row's
    ''' value in the written attribute only. Formula lookups still use the row's own Wkz and BNr.
    ''' </summary>
    Sub writeBearbeitung(quellProfil As String, zielProfil As String, rs As DataRow, Optional wkzNr As Long = 0, Optional Bnr As Long = 0)
        ' Because of Resume Next, a failing statement is skipped and the routine carries on.
        ' Pending errors are shown and cleared only after the parameter select and at the very
        ' end.
        On Error Resume Next

        Dim BezArbeitung As String
        Dim Feldname As String
        Dim exportWert As String = ""
        Dim val As String = ""
        If rs Is Nothing Then
            Exit Sub
        End If
        BezArbeitung = rs("Bezeichnung").ToString
        ' The Bezeichnung becomes the XML element name, and a name with a space would make
        ' malformed XML. Such a row is reported and produces no element at all.
        If InStr(BezArbeitung, " ") <> 0 Then
            app.msgBoxComm("Export Error Tool: Space not allowed! " & BezArbeitung, showExportSpaceNotAllowed)
            Err.Clear()
        Else
            BezArbeitung = "<"
            BezArbeitung = BezArbeitung & rs("Bezeichnung").ToString
            ' A zero argument means "take the row's value". For example, wkzNr = 7 writes Wkz="7"
            ' whatever the row holds in its Wkz column.
            If wkzNr = 0 Then
                BezArbeitung = BezArbeitung & " Wkz=" & Chr(34) & rs("Wkz").ToString & Chr(34)
            Else
                BezArbeitung = BezArbeitung & " Wkz=" & Chr(34) & wkzNr & Chr(34)
            End If
            If Bnr = 0 Then
                BezArbeitung = BezArbeitung & " BNr=" & Chr(34) & rs("BNr").ToString & Chr(34)
            Else
                BezArbeitung = BezArbeitung & " BNr=" & Chr(34) & Bnr & Chr(34)
            End If
            ' Column filter: names with a dot, names starting with ID, names containing
            ' BEZEICHNUNG or BESCHREIBUNG, and WKZ, BNR and UPR are skipped. Names listed in
            ' colNCProgListeFields or colNCParaNamen are skipped too, because parameters are
            ' written from their own table below. A surviving column is still written only if
            ' colBearbListeFields contains it.
            For Each col As DataColumn In rs.Table.Columns
                ' The upper-case name is used for every test below and is also the attribute name
                ' written to the file.
                Feldname = UCase(col.ColumnName)
                Dim bReadAttribute As Boolean = True
                If InStr(Feldname, ".") > 0 Then bReadAttribute = False
                If Left(Feldname, 2) = "ID" Then bReadAttribute = False
                If InStr(Feldname, "BEZEICHNUNG") > 0 Then bReadAttribute = False
                If InStr(Feldname, "BESCHREIBUNG") > 0 Then bReadAttribute = False
                If Feldname = "WKZ" Then bReadAttribute = False
                If Feldname = "BNR" Then bReadAttribute = False
                If Feldname = "UPR" Then bReadAttribute = False
                If colNCProgListeFields.Contains(Feldname) Then bReadAttribute = False
                If colNCParaNamen.Contains(Feldname) Then bReadAttribute = False
                If bReadAttribute Then
                    ' Empty cells produce no attribute.
                    If rs.Item(col.ColumnName).ToString <> "" Then
                        If InStr(Feldname, " ") = 0 Then
                            val = rs(col.ColumnName).ToString
                            ' Formula handling runs only when at least one of the two flags is set
                            ' and a formula store exists. getFormel looks the field up for the
                            ' source profile and fills para, formel and the list of profile
                            ' entries in farray. The copy and the recalculation below only happen
                            ' when it finds a formula.
                            If exportCalcFormel Or exportExpFormel Then
                                If Not cFormel Is Nothing Then
                                    Dim formel As String = ""
                                    Dim para As String = ""
                                    Dim farray As New Collection
                                    If cFormel.getFormel(rs("Bezeichnung").ToString, CLng(rs("Wkz").ToString), CLng(rs("BNr").ToString), Feldname, quellProfil, para, formel, farray) Then
                                        If exportExpFormel Then
                                            If farray.Count >= 1 Then
                                                ' If the first profile entry is a specific profile,
                                                ' the formula is stored again under the target
                                                ' profile. If it is the shared "all" entry, it is
                                                ' stored under "all" only when exportExpFormelAll is
                                                ' set; otherwise it is not copied.
                                                If CType(farray(1), clsProfilFormeln.clsProfilNamen).profil <> "all" Then
                                                    cFormel.setFormel(rs("Bezeichnung").ToString, CLng(rs("Wkz").ToString), CLng(rs("BNr").ToString), Feldname, zielProfil, para, formel, True, False)
                                                ElseIf exportExpFormelAll Then
                                                    cFormel.setFormel(rs("Bezeichnung").ToString, CLng(rs("Wkz").ToString), CLng(rs("BNr").ToString), Feldname, "all", para, formel, True, False)
                                                End If
                                            End If
                                        End If
                                        If exportCalcFormel Then
                                            Dim erg As String = ""
                                            ' calcFormel evaluates the formula for the target
                                            ' profile with the current value as input. The
                                            ' exported value is replaced only when the call
                                            ' returns True; otherwise the database value is kept.
                                            If cFormel.calcFormel(rs("Bezeichnung").ToString, CLng(rs("Wkz").ToString), CLng(rs("BNr").ToString), Feldname, zielProfil, val, erg, False) Then
                                                val = erg
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' A calculation can return an empty result, in which case the
                            ' attribute is left out.
                            If val <> "" Then
                                If colBearbListeFields.Contains(Feldname) Then
                                    ' SecurityElement.Escape replaces &, <, >, " and ' with
                                    ' entities, so the value cannot break the quoted attribute.
                                    BezArbeitung = BezArbeitung & " " & Feldname & "=" & Chr(34) & System.Security.SecurityElement.Escape(val) & Chr(34)
                                End If
                            End If
                        Else
                            ' An attribute name with a space would make malformed XML, so the
                            ' column is reported and skipped while the rest of the row continues.
                            app.msgBoxComm("Export Error Tool Attribute: Space not allowed! " & Feldname, showExportSpaceNotAllowed)
                        End If
                    End If
                End If

            Next
            ' write PARAMETERn:
            Dim idPara As Long
            ' Parameters are linked to the machining row through IDParameter. The Err check after
            ' the select reports a failed conversion or a failed select, then clears it so the
            ' rest can run.
            idPara = CLng(rs("IDParameter").ToString)
            Dim rowsPara() As DataRow
            rowsPara = dsProfPara.Tables(qProfPara).Select("IDParameter=" & idPara)
            If Err.Number <> 0 Then
                app.msgBoxComm("Export Error: " & Err.Description)
                Err.Clear()
            End If
            ' A parameter is written only if its Wert is non-empty, its name has no space,
            ' colNCParaNamen contains the name and colNCProgListeFields does not.
            If rowsPara.Count > 0 Then
                ' Holds the upper-case names already written for this row. A parameter name that
                ' appears twice within one machining row can then be reported.
                Dim colPara As New Collection
                For Each r As DataRow In rowsPara
                    Dim bReadPara = True
                    If r("Wert").ToString <> "" Then
                        exportWert = r("ParameterName").ToString
                        Feldname = exportWert.ToUpper
                        If Feldname.Contains(" ") Then
                            app.msgBoxComm("Export Error Parameter: Space not allowed! " & exportWert, showExportSpaceNotAllowed)
                            bReadPara = False
                        End If

                        If Not colNCParaNamen.Contains(Feldname) Then bReadPara = False
                        If colNCProgListeFields.Contains(Feldname) Then bReadPara = False
                        If colPara.Contains(Feldname) Then
                            app.msgBoxComm("Double Parameter (" & exportWert & ") found!")
                        End If
                        If bReadPara Then
                            val = r("Wert").ToString
                            ' The upper-case name is used both as key and as item, so the
                            ' duplicate check matches names regardless of case.
                            colPara.Add(exportWert.ToUpper, exportWert.ToUpper)
                            If exportCalcFormel Or exportExpFormel Then
                                If Not cFormel Is Nothing Then
                                    Dim formel As String = ""
                                    Dim para As String = ""
                                    Dim farray As New Collection
                                    ' Parameter formulas are stored under the parameter name
                                    ' prefixed with "@". This keeps them apart from formulas for
                                    ' row columns of the same name. Copying and recalculation
                                    ' follow the same rules as for the columns above.
                                    If cFormel.getFormel(rs("Bezeichnung").ToString, CLng(rs("Wkz").ToString), CLng(rs("BNr").ToString), "@" & exportWert, quellProfil, para, formel, farray) Then
                                        If exportExpFormel Then
                                            If farray.Count >= 1 Then
                                                If CType(farray(1), clsProfilFormeln.clsProfilNamen).profil <> "all" Then
                                                    cFormel.setFormel(rs("Bezeichnung").ToString, CLng(rs("Wkz").ToString), CLng(rs("BNr").ToString), "@" & exportWert, zielProfil, para, formel, True, False)
                                                ElseIf exportExpFormelAll Then
                                                    cFormel.setFormel(rs("Bezeichnung").ToString, CLng(rs("Wkz").ToString), CLng(rs("BNr").ToString), "@" & exportWert, "all", para, formel, True, False)
                                                End If
                                            End If
                                        End If
                                        If exportCalcFormel Then
                                            Dim erg As String = ""
                                            If cFormel.calcFormel(rs("Bezeichnung").ToString, CLng(rs("Wkz").ToString), CLng(rs("BNr").ToString), "@" & exportWert, zielProfil, val, erg, False) Then
                                                val = erg
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' Unlike the column attributes, the attribute uses the parameter name
                            ' as stored, not upper-cased.
                            BezArbeitung = BezArbeitung & " " & exportWert & "=" & Chr(34) & val & Chr(34)
                        End If
                    End If
                Next
            End If
            ' END PARAMETER
            BezArbeitung = BezArbeitung & "/>"
            ' The element is always built, and any formula copies have already been stored. The
            ' element is added to the output only when machining export is enabled.
            If exportExpBearb Then
                xml.AppendLine(BezArbeitung)
            End If
            If Err.Number <> 0 Then
                app.msgBoxComm("Export Error: " & Err.Description)
                Err.Clear()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Exports all machining rows of the source profile, or only those matching a given Wkz and
    ''' BNr, into a Profildaten block named after the target profile. The source profile supplies
    ''' the IDProfilName used to find the rows. The target profile must exist and must have a
    ''' non-empty ProfilHersteller. If the source has no machining rows, the routine returns without
    ''' writing anything.
    ''' </summary>
    Sub writeBearbToFile(owner As Form, file As String, quellProfil As String, zielProfil As String, Optional wkzNr As Long = 0, Optional Bnr As Long = 0)
        On Error Resume Next

        Dim rows() As DataRow
        Dim idProfil As Integer = 0

        ' Single quotes are doubled for the DataTable filter expression. A name such as A'B
        ' becomes the literal 'A''B'.
        rows = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & Replace(quellProfil, "'", "''") & "'")
        If rows.Count = 0 Then
            app.msgBoxComm("Profil not found! " & quellProfil, True)
            Exit Sub
        End If
        Dim rsP As DataRow
        rsP = rows(0)
        idProfil = rsP("IDProfilname")
        idProfil = rows(0)("IDProfilName")
        ' An ID of zero or less is treated the same as a missing profile.
        If idProfil <= 0 Then
            app.msgBoxComm("Profil not found! " & quellProfil, True)
            Exit Sub
        End If

        Dim rowsziel() As DataRow
        rowsziel = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & Replace(zielProfil, "'", "''") & "'")
        If rowsziel.Count = 0 Then
            app.msgBoxComm("Profil not found! " & zielProfil, True)
            Exit Sub
        End If
        Dim hersteller As String = ""
        hersteller = rowsziel(0)("ProfilHersteller").ToString
        If hersteller = "" Then
            app.msgBoxComm("ProfilHersteller not found! " & zielProfil, True)
            Exit Sub
        End If

        Dim rsBear() As DataRow
        rsBear = dsProfBearb.Tables(qProfBearb).Select("IDProfilName=" & idProfil)
        If rsBear.Count = 0 Then
            Exit Sub
        End If
        ' Clears any error left by the lookups, so the error state at the file step starts clean.
        Err.Clear()

        Dim length As Long = 0
        ' FileLen raises an error for a missing file. Under Resume Next, length then stays 0 and a
        ' new document is started, so the same code both creates and appends.
        length = FileLen(file)
        Dim xmlStr As String = ""
        If length > 0 Then
            xmlStr = IO.File.ReadAllText(file)
            ' Removing the closing root tag reopens the existing document, so the new blocks land
            ' inside the same Datei element. The closing tag is added again at the end. For
            ' example, "<Datei><Profildaten …/></Datei>" becomes "<Datei><Profildaten …/>".
            xmlStr = xmlStr.Replace("</Datei>", "")
        Else
            xmlStr = "<Datei>"
        End If
        ' A new builder is created for this export, so writeBearbeitung appends to this file's
        ' content.
        xml = New System.Text.StringBuilder
        xml.AppendLine(xmlStr)
        If exportExpBearb Then
            xml.AppendLine("<Profildaten ProfilName=" & Chr(34) & zielProfil & Chr(34) & " Profilhersteller=" & Chr(34) & hersteller & Chr(34) & ">")
        End If
        showStatus(owner, "Profil: " & zielProfil, False)
        ' With wkzNr = 0 every row is exported. Otherwise a row must match both wkzNr and Bnr. For
        ' example, wkzNr = 3 and Bnr = 0 exports only rows with Wkz 3 and BNr 0. No override is
        ' passed on, so each element keeps its row's own values.
        If wkzNr = 0 Then
            For Each rs As DataRow In rsBear
                writeBearbeitung(quellProfil, zielProfil, rs)
            Next
        Else
            For Each rs As DataRow In rsBear

                If CInt(rs("Wkz")) = wkzNr Then
                    If CInt(rs("BNr")) = Bnr Then

                        writeBearbeitung(quellProfil, zielProfil, rs)
                    End If
                End If

            Next
        End If
        If exportExpBearb Then
            xml.AppendLine("</Profildaten>")
        End If
        ' The formula XML goes after the profile block and inside the root, whatever cFormel
        ' returns for export. Blank output is skipped.
        If Not cFormel Is Nothing Then
            Dim formelXML As String = ""
            formelXML = cFormel.getExportXML(True)
            If formelXML.Trim <> "" Then
                xml.AppendLine(formelXML)
            End If
        End If

        xml.AppendLine("</Datei>")
        ' The whole rebuilt document replaces the file content.
        IO.File.WriteAllText(file, xml.ToString)
    End Sub

    ''' <summary>
    ''' Exports the source profile's header row as child elements under Profilkopf, then the steel
    ''' and colour correction blocks, all inside a Profildaten element named after the target
    ''' profile. Lookups and file handling match writeBearbToFile. Steel and colour data always come
    ''' from the source profile's ID.
    ''' </summary>
    Sub writeKopfToFile(owner As Form, file As String, quellProfil As String, zielProfil As String)
        On Error Resume Next
        Dim rows() As DataRow
        Dim idProfil As Integer = 0
        rows = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & Replace(quellProfil, "'", "''") & "'")
        If rows.Count = 0 Then
            app.msgBoxComm("Profil not found! " & quellProfil, True)
            Exit Sub
        End If
        Dim rowsziel() As DataRow
        idProfil = rows(0)("IDProfilName")
        If idProfil <= 0 Then
            app.msgBoxComm("Profil not found! " & quellProfil, True)
            Exit Sub
        End If
        rowsziel = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & Replace(zielProfil, "'", "''") & "'")
        If rowsziel.Count = 0 Then
            app.msgBoxComm("Profil not found! " & zielProfil, True)
            Exit Sub
        End If
        Dim hersteller As String = ""
        hersteller = rowsziel(0)("ProfilHersteller").ToString
        If hersteller = "" Then
            app.msgBoxComm("ProfilHersteller not found! " & zielProfil, True)
            Exit Sub
        End If
        Err.Clear()

        Dim length As Long = 0
        length = FileLen(file)
        Dim xmlStr As String = ""
        Dim val As String = ""
        If length > 0 Then
            xmlStr = IO.File.ReadAllText(file)
            xmlStr = xmlStr.Replace("</Datei>", "")
        Else
            xmlStr = "<Datei>"
        End If
        xml = New System.Text.StringBuilder
        xml.AppendLine(xmlStr)
        If exportExpBearb Then
            xml.AppendLine("<Profildaten ProfilName=" & Chr(34) & zielProfil & Chr(34) & " Profilhersteller=" & Chr(34) & hersteller & Chr(34) & ">")
            xml.AppendLine("<Profilkopf>")
        End If
        showStatus(owner, "Profil: " & zielProfil, False)

        ' Header columns come from the source profile's own row in the profile list. InStr matches
        ' anywhere in the name, so any column containing "ID" is skipped, not only names starting
        ' with it as in writeBearbeitung.
        For Each col As DataColumn In rows(0).Table.Columns
            If Not col Is Nothing Then
                Dim coltext As String = ""
                coltext = col.ColumnName
                Dim bReadAttribute As Boolean = True
                If InStr(coltext, ".") > 0 Then bReadAttribute = False
                If InStr(coltext, "ID") > 0 Then bReadAttribute = False
                If InStr(coltext, "ersteller") > 0 Then bReadAttribute = False
                If InStr(coltext, "Profilname") > 0 Then bReadAttribute = False
                If bReadAttribute Then
                    If InStr(coltext, " ") = 0 Then
                        val = rows(0).Item(coltext).ToString
                        If exportCalcFormel Or exportExpFormel Then
                            If Not cFormel Is Nothing Then
                                Dim formel As String = ""
                                Dim para As String = ""
                                ' Header formulas are stored under the module name "Kopfdatum"
                                ' with Wkz and BNr 0, because a header value has no machining row
                                ' to key on.
                                Dim modulname As String = "Kopfdatum"
                                Dim wkzNr As String = "0"
                                Dim bNr As String = "0"
                                Dim farray As New Collection
                                If cFormel.getFormel(modulname, CLng(wkzNr), CLng(bNr), coltext, quellProfil, para, formel, farray) Then
                                    If exportExpFormel Then
                                        If farray.Count >= 1 Then
                                            If CType(farray(1), clsProfilFormeln.clsProfilNamen).profil <> "all" Then
                                                cFormel.setFormel(modulname, CLng(wkzNr), CLng(bNr), coltext, zielProfil, para, formel, True, False)
                                            ElseIf exportExpFormelAll Then
                                                cFormel.setFormel(modulname, CLng(wkzNr), CLng(bNr), coltext, "all", para, formel, True, False)
                                            End If
                                        End If
                                    End If
                                    If exportCalcFormel Then
                                        Dim erg As String = ""
                                        If cFormel.calcFormel(modulname, CLng(wkzNr), CLng(bNr), coltext, zielProfil, val, erg, False) Then
                                            val = erg
                                        End If
                                    End If

                                End If
                            End If
                        End If
                        If val <> "" Then
                            ' Each header value becomes an element named after its column, with
                            ' the value escaped. A column name must therefore be a valid XML
                            ' element name, and names with spaces are rejected below.
                            val = "<" & coltext & ">" & System.Security.SecurityElement.Escape(val) & "</" & coltext & ">"
                            If exportExpBearb Then xml.AppendLine(val)
                        End If
                    Else
                        app.msgBoxComm("Export Error Header Attribute: Space not allowed! " & coltext, showExportSpaceNotAllowed)
                    End If
                End If
            End If
        Next

        ' With machining export on, the header is closed and steel and colour follow inside the
        ' same Profildaten. With it off, a Profildaten block is still opened here, so steel and
        ' colour can be exported without the header.
        If exportExpBearb Then
            xml.AppendLine("</Profilkopf>")
            If exportExpStahl Then writeStahlKopf(idProfil, xml)
            If exportExpFarbe Then writeFarbKopf(idProfil, xml)
            xml.AppendLine("</Profildaten>")

        Else
            xml.AppendLine("<Profildaten ProfilName=" & Chr(34) & zielProfil & Chr(34) & " Profilhersteller=" & Chr(34) & hersteller & Chr(34) & ">")
            If exportExpStahl Then writeStahlKopf(idProfil, xml)
            If exportExpFarbe Then writeFarbKopf(idProfil, xml)
            xml.AppendLine("</Profildaten>")
        End If

        If Not cFormel Is Nothing Then
            Dim formelXML As String = ""
            formelXML = cFormel.getExportXML(True)
            If formelXML.Trim <> "" Then
                xml.AppendLine(formelXML)
            End If
        End If

        xml.AppendLine("</Datei>")
        IO.File.WriteAllText(file, xml.ToString)
        connProf.Close()
        connProf.Open()
    End Sub
    ''' <summary>
    ''' Adds one Stahldaten element for each steel correction row of the profile with a non-empty
    ''' Stahlname. Each holds a Stahlkopf with one child element per remaining non-empty column. If
    ''' the select fails, the error is cleared and nothing is added.
    ''' </summary>
    Private Sub writeStahlKopf(idProfil As Long, xml As System.Text.StringBuilder)
        On Error Resume Next
        Dim rsS() As DataRow
        ' The empty string concatenated at the end does not change the filter. The filter is
        ' "IDProfilName=" followed by the numeric ID.
        rsS = dsStahlKorr.Tables(qStahlKorr).Select("IDProfilName=" & idProfil & "")
        If Err.Number <> 0 Then
            Err.Clear()
        Else
            If rsS.Count = 0 Then
                Exit Sub
            End If
            For Each rr As DataRow In rsS
                Dim stahlname As String = ""
                stahlname = rr("Stahlname").ToString
                If stahlname <> "" Then
                    xml.AppendLine("<Stahldaten StahlName=" & Chr(34) & stahlname & Chr(34) & ">")
                    xml.AppendLine("<Stahlkopf>")

                    For Each col As DataColumn In rr.Table.Columns
                        If Not col Is Nothing Then
                            Dim coltext As String = ""
                            coltext = col.ColumnName
                            Dim bReadAttribute As Boolean = True
                            If InStr(coltext, ".") > 0 Then bReadAttribute = False
                            If InStr(coltext, "ID") > 0 Then bReadAttribute = False
                            If InStr(coltext, "ersteller") > 0 Then bReadAttribute = False
                            If InStr(coltext, "Profilname") > 0 Then bReadAttribute = False
                            ' Stahlname is already written as the Stahldaten attribute, so columns
                            ' containing it are skipped along with the filters used for the
                            ' header.
                            If InStr(coltext, "Stahlname") > 0 Then bReadAttribute = False
                            If bReadAttribute Then
                                If InStr(coltext, " ") = 0 Then
                                    Dim val As String = ""
                                    val = rr(coltext).ToString
                                    If val <> "" Then
                                        val = "<" & coltext & ">" & System.Security.SecurityElement.Escape(val) & "</" & coltext & ">"
                                        xml.AppendLine(val)
                                    End If
                                Else
                                    app.msgBoxComm("Export Error Header Attribute: Space not allowed! " & coltext, showExportSpaceNotAllowed)
                                End If
                            End If
                        End If
                    Next
                    xml.AppendLine("</Stahlkopf>")
                    xml.AppendLine("</Stahldaten>")
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same structure as writeStahlKopf, but for colour correction rows. It uses Farbdaten and
    ''' Farbkopf elements keyed by a non-empty Farbe value.
    ''' </summary>
    Private Sub writeFarbKopf(idProfil As Long, xml As System.Text.StringBuilder)
        On Error Resume Next
        Dim rsS() As DataRow
        rsS = dsFarbKorr.Tables(qFarbKorr).Select("IDProfilName=" & idProfil & "")
        If Err.Number <> 0 Then
            Err.Clear()
        Else
            If rsS.Count = 0 Then
                Exit Sub
            End If
            For Each rr As DataRow In rsS
                Dim farbe As String = ""
                farbe = rr("Farbe").ToString
                If farbe <> "" Then
                    xml.AppendLine("<Farbdaten Farbe=" & Chr(34) & farbe & Chr(34) & ">")
                    xml.AppendLine("<Farbkopf>")

                    For Each col As DataColumn In rr.Table.Columns
                        If Not col Is Nothing Then
                            Dim coltext As String = ""
                            coltext = col.ColumnName
                            Dim bReadAttribute As Boolean = True
                            If InStr(coltext, ".") > 0 Then bReadAttribute = False
                            If InStr(coltext, "ID") > 0 Then bReadAttribute = False
                            If InStr(coltext, "ersteller") > 0 Then bReadAttribute = False
                            If InStr(coltext, "Profilname") > 0 Then bReadAttribute = False
                            If InStr(coltext, "Stahlname") > 0 Then bReadAttribute = False
                            ' Farbe is written as the element attribute, so any column containing
                            ' that text is left out of the child elements.
                            If InStr(coltext, "Farbe") > 0 Then bReadAttribute = False
                            If bReadAttribute Then
                                If InStr(coltext, " ") = 0 Then
                                    Dim val As String = ""
                                    val = rr(coltext).ToString
                                    If val <> "" Then
                                        val = "<" & coltext & ">" & System.Security.SecurityElement.Escape(val) & "</" & coltext & ">"
                                        xml.AppendLine(val)
                                    End If
                                Else
                                    app.msgBoxComm("Export Error Header Attribute: Space not allowed! " & coltext, showExportSpaceNotAllowed)
                                End If
                            End If
                        End If
                    Next
                    xml.AppendLine("</Farbkopf>")
                    xml.AppendLine("</Farbdaten>")
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes a ready-made fragment, for example one from getExportValBearbStr, inside a
    ''' Profildaten block for the target profile. The profile lookups only check both profiles and
    ''' supply the Hersteller attribute. With machining export off, only the formula XML and the
    ''' closing tag are added to the file.
    ''' </summary>
    Sub writeBearbValToFile(owner As Form, val As String, file As String, quellProfil As String, zielProfil As String)
        On Error Resume Next
        Dim rows() As DataRow
        Dim idProfil As Integer = 0

        rows = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & Replace(quellProfil, "'", "''") & "'")
        If rows.Count = 0 Then
            app.msgBoxComm("Profil not found! " & quellProfil, True)
            Exit Sub
        End If
        Dim rowsziel() As DataRow
        idProfil = rows(0)("IDProfilName")
        If idProfil <= 0 Then
            app.msgBoxComm("Profil not found! " & quellProfil, True)
            Exit Sub
        End If
        rowsziel = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & Replace(zielProfil, "'", "''") & "'")
        If rowsziel.Count = 0 Then
            app.msgBoxComm("Profil not found! " & zielProfil, True)
            Exit Sub
        End If
        Dim hersteller As String = ""
        hersteller = rowsziel(0)("ProfilHersteller").ToString
        If hersteller = "" Then
            app.msgBoxComm("ProfilHersteller not found! " & zielProfil, True)
            Exit Sub
        End If
        Err.Clear()

        Dim length As Long = 0
        length = FileLen(file)
        Dim xmlStr As String = ""
        If length > 0 Then
            xmlStr = IO.File.ReadAllText(file)
            xmlStr = xmlStr.Replace("</Datei>", "")
        Else
            xmlStr = "<Datei>"
        End If
        xml = New System.Text.StringBuilder
        xml.AppendLine(xmlStr)
        If exportExpBearb Then
            xml.AppendLine("<Profildaten ProfilName=" & Chr(34) & zielProfil & Chr(34) & " Profilhersteller=" & Chr(34) & hersteller & Chr(34) & ">")
        End If
        If exportExpBearb Then
            ' val is appended unchanged, so it must already be well-formed XML. Otherwise
            ' writeUTF's later reload of the file fails.
            xml.AppendLine(val)
        End If
        If exportExpBearb Then
            xml.AppendLine("</Profildaten>")
        End If
        showStatus(owner, "Profil: " & zielProfil, False)

        If Not cFormel Is Nothing Then
            Dim formelXML As String = ""
            formelXML = cFormel.getExportXML(True)
            If formelXML.Trim <> "" Then
                xml.AppendLine(formelXML)
            End If
        End If


        xml.AppendLine("</Datei>")
        IO.File.WriteAllText(file, xml.ToString)
    End Sub
    ''' <summary>
    ''' Like writeBearbValToFile, but wraps the fragment in Profilkopf, matching the layout
    ''' writeKopfToFile produces for header values.
    ''' </summary>
    Sub writeKopfValToFile(owner As Form, val As String, file As String, quellProfil As String, zielProfil As String)
        On Error Resume Next
        Dim rows() As DataRow
        Dim idProfil As Integer = 0

        rows = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & Replace(quellProfil, "'", "''") & "'")
        If rows.Count = 0 Then
            app.msgBoxComm("Profil not found! " & quellProfil, True)
            Exit Sub
        End If
        Dim rowsziel() As DataRow
        idProfil = rows(0)("IDProfilName")
        If idProfil <= 0 Then
            app.msgBoxComm("Profil not found! " & quellProfil, True)
            Exit Sub
        End If
        rowsziel = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & Replace(zielProfil, "'", "''") & "'")
        If rowsziel.Count = 0 Then
            app.msgBoxComm("Profil not found! " & zielProfil, True)
            Exit Sub
        End If
        Dim hersteller As String = ""
        hersteller = rowsziel(0)("ProfilHersteller").ToString
        If hersteller = "" Then
            app.msgBoxComm("ProfilHersteller not found! " & zielProfil, True)
            Exit Sub
        End If
        Err.Clear()

        Dim length As Long = 0
        length = FileLen(file)
        Dim xmlStr As String = ""
        If length > 0 Then
            xmlStr = IO.File.ReadAllText(file)
            xmlStr = xmlStr.Replace("</Datei>", "")
        Else
            xmlStr = "<Datei>"
        End If
        xml = New System.Text.StringBuilder
        xml.AppendLine(xmlStr)
        If exportExpBearb Then
            xml.AppendLine("<Profildaten ProfilName=" & Chr(34) & zielProfil & Chr(34) & " Profilhersteller=" & Chr(34) & hersteller & Chr(34) & ">")
        End If
        If exportExpBearb Then
            xml.AppendLine("<Profilkopf>")
        End If
        If exportExpBearb Then
            xml.AppendLine(val)
        End If

        'geht nicht wenn val = '<Extern ProfileTapeFileName="datei.cut"/>
        If exportExpBearb Then
            xml.AppendLine("</Profilkopf>")
        End If

        If exportExpBearb Then
            xml.AppendLine("</Profildaten>")
        End If
        showStatus(owner, "Profil: " & zielProfil, False)

        If Not cFormel Is Nothing Then
            Dim formelXML As String = ""
            formelXML = cFormel.getExportXML(True)
            If formelXML.Trim <> "" Then
                xml.AppendLine(formelXML)
            End If
        End If


        xml.AppendLine("</Datei>")
        IO.File.WriteAllText(file, xml.ToString)
    End Sub
    ''' <summary>
    ''' Appends any XML text inside the root of the given file, creating the file when it is missing
    ''' or empty. No profile lookup is done. saveFormelExport uses this to write formulas only.
    ''' </summary>
    Sub writeDataToFile(owner As Form, data As String, file As String)
        On Error Resume Next
        Dim length As Long = 0
        length = FileLen(file)
        Dim xmlStr As String = ""
        If length > 0 Then
            xmlStr = IO.File.ReadAllText(file)
            xmlStr = xmlStr.Replace("</Datei>", "")
        Else
            xmlStr = "<Datei>"
        End If
        xml = New System.Text.StringBuilder
        xml.AppendLine(xmlStr)
        xml.AppendLine(data)
        xml.AppendLine("</Datei>")
        IO.File.WriteAllText(file, xml.ToString)
    End Sub
    ''' <summary>
    ''' Reloads the finished file through XmlDocument and saves it again. XmlDocument.Save writes
    ''' UTF-8 when the document has no XML declaration. An empty file is deleted and reported. If
    ''' the content is not well-formed, LoadXml fails, the message is shown and the file stays as
    ''' written.
    ''' </summary>
    Sub writeUTF(file As String)
        Dim xmlStr As String
        Try
            Dim length As Long = FileLen(file)
            If length = 0 Then
                Kill(file)
                app.msgBoxComm("FileLength=0 Error loading " & file)
                Exit Sub
            End If
            xmlStr = IO.File.ReadAllText(file)
        Catch ex As Exception
            app.msgBoxComm(ex)
            Exit Sub
        End Try
        ' This local variable hides the class-level builder of the same name within this method.
        Dim xml As XmlDocument
        Try
            xml = New XmlDocument
            xml.LoadXml(xmlStr)
            xml.Save(file)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Returns one header element for the current cell of the header grid, named after the column's
    ''' DataField. The value goes through the same "Kopfdatum" formula copy and recalculation as
    ''' writeKopfToFile. An empty cell or any failure returns an empty string.
    ''' </summary>
    Function getExportValKopfStr(quellProfil As String, zielProfil As String, gridkopf As C1.Win.C1TrueDBGrid.C1TrueDBGrid, Optional onlyValue As Boolean = True) As String

        Dim retstr As String = ""
        Try
            Dim val As String = ""
            val = gridkopf.Item(gridkopf.Row, gridkopf.Col).ToString
            Dim ExportParaName As String = ""
            ExportParaName = gridkopf.Columns(gridkopf.Col).DataField

            If val <> "" Then
                If exportCalcFormel Or exportExpFormel Then
                    If Not cFormel Is Nothing Then
                        Dim formel As String = ""
                        Dim para As String = ""
                        Dim modulname As String = "Kopfdatum"
                        Dim wkzNr As String = "0"
                        Dim bNr As String = "0"
                        Dim farray As New Collection
                        If cFormel.getFormel(modulname, CLng(wkzNr), CLng(bNr), ExportParaName, quellProfil, para, formel, farray) Then
                            If exportExpFormel Then
                                If farray.Count >= 1 Then
                                    If CType(farray(1), clsProfilFormeln.clsProfilNamen).profil <> "all" Then
                                        Call cFormel.setFormel(modulname, CLng(wkzNr), CLng(bNr), ExportParaName, zielProfil, para, formel, True, False)
                                    ElseIf exportExpFormelAll Then
                                        Call cFormel.setFormel(modulname, CLng(wkzNr), CLng(bNr), ExportParaName, "all", para, formel, True, False)
                                    End If
                                End If
                            End If
                            If exportCalcFormel Then
                                Dim erg As String = ""
                                If cFormel.calcFormel(modulname, CLng(wkzNr), CLng(bNr), ExportParaName, zielProfil, val, erg, False) Then
                                    val = erg
                                End If
                            End If

                        End If
                    End If
                End If

                ' String columns are escaped. Any other type goes through CDbl, so a non-numeric
                ' value raises an error and the result becomes empty.
                If gridkopf.Columns(gridkopf.Col).DataType.Name = "String" Then
                    retstr = "<" & ExportParaName & ">" & System.Security.SecurityElement.Escape(val) & "</" & ExportParaName & ">"
                Else
                    retstr = "<" & ExportParaName & ">" & CDbl(val) & "</" & ExportParaName & ">"
                End If
            End If
        Catch ex As Exception
            retstr = ""
        End Try
        ' The connection is closed and reopened after each call, and errors from doing so are
        ' ignored.
        Try
            connProf.Close()
            connProf.Open()
        Catch ex As Exception
        End Try
        Return retstr
    End Function
    ''' <summary>
    ''' Returns one machining element for the current row of gridBearb, with a single attribute for
    ''' the selected column of gridVal. It uses the same formula rules as writeBearbeitung, keyed by
    ''' that row's Bezeichnung, Wkz and BNr. An empty value or any failure returns an empty string.
    ''' </summary>
    Function getExportValBearbStr(quellProfil As String, zielProfil As String, gridBearb As C1.Win.C1TrueDBGrid.C1TrueDBGrid, gridVal As C1.Win.C1TrueDBGrid.C1TrueDBGrid, Optional onlyValue As Boolean = True) As String
        Dim retstr As String = ""
        Try
            Dim val As String = ""
            ' The value is read at gridBearb's current row but gridVal's current column, so both
            ' grids must list the same rows in the same order.
            val = gridVal.Item(gridBearb.Row, gridVal.Col).ToString
            Dim ExportParaName As String = ""
            ExportParaName = gridVal.Columns(gridVal.Col).DataField

            If val <> "" Then
                If exportCalcFormel Or exportExpFormel Then
                    If Not cFormel Is Nothing Then
                        Dim formel As String = ""
                        Dim para As String = ""
                        Dim modulname As String = gridBearb.Item(gridBearb.Row, "Bezeichnung").ToString
                        Dim wkzNr As String = gridBearb.Item(gridBearb.Row, "Wkz").ToString
                        Dim bNr As String = gridBearb.Item(gridBearb.Row, "BNr").ToString
                        Dim farray As New Collection
                        If cFormel.getFormel(modulname, CLng(wkzNr), CLng(bNr), ExportParaName, quellProfil, para, formel, farray) Then
                            If exportExpFormel Then
                                If farray.Count >= 1 Then
                                    If CType(farray(1), clsProfilFormeln.clsProfilNamen).profil <> "all" Then
                                        Call cFormel.setFormel(modulname, CLng(wkzNr), CLng(bNr), ExportParaName, zielProfil, para, formel, True, False)
                                    ElseIf exportExpFormelAll Then
                                        Call cFormel.setFormel(modulname, CLng(wkzNr), CLng(bNr), ExportParaName, "all", para, formel, True, False)
                                    End If

                                End If
                            End If
                            If exportCalcFormel Then
                                Dim erg As String = ""
                                If cFormel.calcFormel(modulname, CLng(wkzNr), CLng(bNr), ExportParaName, zielProfil, val, erg, False) Then
                                    val = erg
                                End If
                            End If
                        End If
                    End If
                End If

                retstr = "<"
                retstr = retstr & gridBearb.Item(gridBearb.Row, "Bezeichnung").ToString
                ' With onlyValue False, the Bezeichnung is also repeated as an attribute next to
                ' the element name.
                If Not onlyValue Then
                    retstr = retstr & " Bezeichnung=" & Chr(34) & gridBearb.Item(gridBearb.Row, "Bezeichnung").ToString & Chr(34)
                End If

                ' CLng on the grid cells means a non-numeric Wkz or BNr raises an error, which is
                ' caught below and empties the result.
                retstr = retstr & " Wkz=" & Chr(34) & CLng(gridBearb.Item(gridBearb.Row, "Wkz")) & Chr(34)
                retstr = retstr & " BNr=" & Chr(34) & CLng(gridBearb.Item(gridBearb.Row, "BNr")) & Chr(34)
                If gridVal.Columns(gridVal.Col).DataType.Name = "String" Then
                    retstr = retstr & " " & ExportParaName & "=" & Chr(34) & System.Security.SecurityElement.Escape(val) & Chr(34)
                Else
                    retstr = retstr & " " & ExportParaName & "=" & Chr(34) & CDbl(val) & Chr(34)
                End If
                Try
                    ' Fields in the NC program list are not exported as machining attributes. This
                    ' path returns an empty string and leaves before the connection is reopened.
                    If colNCProgListeFields.Contains(ExportParaName.ToUpper) Then
                        getExportValBearbStr = ""

                        Exit Function
                    End If
                Catch ex As Exception
                End Try
                retstr = retstr & "/>"
            End If
        Catch ex As Exception
            retstr = ""
        End Try
        Try
            connProf.Close()
            connProf.Open()
        Catch ex As Exception
        End Try
        getExportValBearbStr = retstr
    End Function
    ''' <summary>
    ''' Builds the element for the selected parameter row. A non-empty zielProfil first copies or
    ''' calculates the formulas, and the element then holds the calculated value. The value must
    ''' convert with CDbl.
    ''' </summary>
    Function getExportValParamStr(quellProfil As String, zielProfil As String, gridBearb As C1.Win.C1TrueDBGrid.C1TrueDBGrid, gridVal As C1.Win.C1TrueDBGrid.C1TrueDBGrid, Optional onlyValue As Boolean = True) As String
        Dim retStr As String = ""
        Dim ExportParaName As String = ""
        Try
            Dim val As String = ""
            ' Unlike getExportValBearbStr, the value and name come from gridVal's own current row,
            ' in its Wert and ParameterName columns.
            val = gridVal.Item(gridVal.Row, "Wert").ToString
            ExportParaName = gridVal.Item(gridVal.Row, "ParameterName").ToString

            If val <> "" Then
                If zielProfil <> "" Then

                    If exportCalcFormel Or exportExpFormel Then
                        If Not cFormel Is Nothing Then
                            Dim formel As String = ""
                            Dim para As String = ""
                            Dim modulname As String = gridBearb.Item(gridBearb.Row, "Bezeichnung").ToString
                            Dim wkzNr As String = gridBearb.Item(gridBearb.Row, "Wkz").ToString
                            Dim bNr As String = gridBearb.Item(gridBearb.Row, "BNr").ToString
                            Dim farray As New Collection
                            ' Parameter formulas use the "@" prefix, matching the keys
                            ' writeBearbeitung uses for parameters.
                            If cFormel.getFormel(modulname, CLng(wkzNr), CLng(bNr), "@" & ExportParaName, quellProfil, para, formel, farray) Then
                                If exportExpFormel Then
                                    If farray.Count >= 1 Then
                                        If CType(farray(1), clsProfilFormeln.clsProfilNamen).profil <> "all" Then
                                            Call cFormel.setFormel(modulname, CLng(wkzNr), CLng(bNr), "@" & ExportParaName, zielProfil, para, formel, True, False)
                                        ElseIf exportExpFormelAll Then
                                            Call cFormel.setFormel(modulname, CLng(wkzNr), CLng(bNr), "@" & ExportParaName, "all", para, formel, True, False)
                                        End If

                                    End If
                                End If
                                If exportCalcFormel Then
                                    Dim erg As String = ""
                                    If cFormel.calcFormel(modulname, CLng(wkzNr), CLng(bNr), "@" & ExportParaName, zielProfil, val, erg, False) Then
                                        val = erg
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
                retStr = "<"
                retStr = retStr & gridBearb.Item(gridBearb.Row, "Bezeichnung").ToString
                If Not onlyValue Then
                    retStr = retStr & " Bezeichnung=" & Chr(34) & gridBearb.Item(gridBearb.Row, "Bezeichnung").ToString & Chr(34)
                End If

                retStr = retStr & " Wkz=" & Chr(34) & CLng(gridBearb.Item(gridBearb.Row, "Wkz")) & Chr(34)
                retStr = retStr & " BNr=" & Chr(34) & CLng(gridBearb.Item(gridBearb.Row, "BNr")) & Chr(34)
                ' CDbl means a non-numeric value raises an error here, and the catch then returns
                ' an empty string.
                retStr = retStr & " " & gridVal.Item(gridVal.Row, "ParameterName").ToString & "=" & Chr(34) & CDbl(val) & Chr(34)
                retStr = retStr & "/>"
            End If
        Catch ex As Exception
            retStr = ""
        End Try
        getExportValParamStr = retStr

    End Function
    ''' <summary>
    ''' Builds one machining element per gridVal row with a non-empty Wert, all for gridBearb's
    ''' current row, joined by CRLF. For example, parameters A = 1 and B = 2 on Bezeichnung X, Wkz
    ''' 3, BNr 1 give '&lt;X Wkz="3" BNr="1" A="1"/&gt;' and '&lt;X Wkz="3" BNr="1" B="2"/&gt;' on
    ''' two lines. Formulas are handled only when zielProfil is non-empty.
    ''' </summary>
    Function getExportValAllParamStr(quellProfil As String, zielProfil As String, gridBearb As C1.Win.C1TrueDBGrid.C1TrueDBGrid, gridVal As C1.Win.C1TrueDBGrid.C1TrueDBGrid, Optional onlyValue As Boolean = True) As String

        Dim retStr As String = ""
        Try
            If gridVal.RowCount > 0 Then
                Dim val As String
                Dim ExportParaName As String
                Dim loop1 As Integer

                For loop1 = 0 To gridVal.RowCount - 1
                    val = ""
                    val = gridVal.Item(loop1, "Wert").ToString
                    ExportParaName = ""
                    ExportParaName = gridVal.Item(loop1, "ParameterName").ToString

                    If val <> "" Then
                        ' With an empty target profile, no formula is copied or recalculated, and
                        ' the grid value is exported as it is.
                        If zielProfil <> "" Then
                            If exportCalcFormel Or exportExpFormel Then
                                If Not cFormel Is Nothing Then
                                    Dim formel As String = ""
                                    Dim para As String = ""
                                    Dim modulname As String = gridBearb.Item(gridBearb.Row, "Bezeichnung").ToString
                                    Dim wkzNr As String = gridBearb.Item(gridBearb.Row, "Wkz").ToString
                                    Dim bNr As String = gridBearb.Item(gridBearb.Row, "BNr").ToString
                                    Dim farray As New Collection
                                    If cFormel.getFormel(modulname, CLng(wkzNr), CLng(bNr), "@" & ExportParaName, quellProfil, para, formel, farray) Then
                                        If exportExpFormel Then
                                            If farray.Count >= 1 Then
                                                If CType(farray(1), clsProfilFormeln.clsProfilNamen).profil <> "all" Then
                                                    Call cFormel.setFormel(modulname, CLng(wkzNr), CLng(bNr), "@" & ExportParaName, zielProfil, para, formel, True, False)
                                                ElseIf exportExpFormelAll Then
                                                    Call cFormel.setFormel(modulname, CLng(wkzNr), CLng(bNr), "@" & ExportParaName, "all", para, formel, True, False)
                                                End If
                                            End If
                                        End If
                                        If exportCalcFormel Then
                                            Dim erg As String = ""
                                            If cFormel.calcFormel(modulname, CLng(wkzNr), CLng(bNr), "@" & ExportParaName, zielProfil, val, erg, False) Then
                                                val = erg
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' The separator goes only between elements, so the result neither starts
                        ' nor ends with a line break.
                        If retStr <> "" Then retStr = retStr & vbCrLf

                        retStr = retStr & "<"
                        retStr = retStr & gridBearb.Item(gridBearb.Row, "Bezeichnung").ToString
                        If Not onlyValue Then
                            retStr = retStr & " Bezeichnung=" & Chr(34) & gridBearb.Item(gridBearb.Row, "Bezeichnung").ToString & Chr(34)
                        End If

                        retStr = retStr & " Wkz=" & Chr(34) & CLng(gridBearb.Item(gridBearb.Row, "Wkz")) & Chr(34)
                        retStr = retStr & " BNr=" & Chr(34) & CLng(gridBearb.Item(gridBearb.Row, "BNr")) & Chr(34)
                        retStr = retStr & " " & gridVal.Item(loop1, "ParameterName").ToString & "=" & Chr(34) & CDbl(val) & Chr(34)
                        retStr = retStr & "/>"
                    End If
                Next
            End If
        Catch ex As Exception
            ' A failure on any row discards the elements already built and returns an empty string
            ' for all of them.
            retStr = ""
        End Try
        getExportValAllParamStr = retStr
    End Function
    ''' <summary>
    ''' Builds a Macro element for one machining row. Every grid column except Bezeichnung and
    ''' IDBearbeitung becomes an escaped attribute. A Parameter child element follows for each row
    ''' of gridViewPara belonging to that machining row. The stored "all" formulas of those
    ''' parameters are then passed on through getParaformelExport.
    ''' </summary>
    Function getExportMacroStr(row As Integer, gridBearb As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByRef gridViewPara As DataView) As String
        Dim retStr As String = ""
        Try
            Dim idBearb As Integer
            idBearb = CInt(gridBearb.Item(row, "IDBearbeitung"))

            retStr = "<Macro Name=" & Chr(34) & retStr & gridBearb.Item(row, "Bezeichnung").ToString & Chr(34) & " IDBearbeitung=" & Chr(34) & idBearb & Chr(34) & " "
            For Each col As C1.Win.C1TrueDBGrid.C1DataColumn In gridBearb.Columns
                Select Case col.DataField
                    Case "Bezeichnung"
                        Continue For
                    Case "IDBearbeitung"
                        Continue For
                End Select
                retStr = retStr & col.DataField & "=" & Chr(34) & System.Security.SecurityElement.Escape(gridBearb.Item(row, col.DataField).ToString) & Chr(34) & " "
            Next
            retStr = retStr & ">"

            Dim loop1 As Integer
            ' The filter is set on the caller's view and stays set after the call returns.
            gridViewPara.RowFilter = "IDBearbeitung=" & idBearb
            If gridViewPara.Count >= 1 Then
                ' The parameter ID column can appear under a plain or a table-qualified name,
                ' depending on the joined source. The names are tried in this order, and the last
                ' one is used even when it is absent. In that case reading it raises an error, and
                ' the catch returns an empty string.
                Dim col As String = "IDParameterName"
                If Not gridViewPara.Table.Columns.Contains(col) Then
                    col = "NC-StdParameter.IDParameterName"
                    If Not gridViewPara.Table.Columns.Contains(col) Then col = "NC-ParameterNamen.IDParameterName"
                End If
                For loop1 = 0 To gridViewPara.Count - 1
                    Dim rp = gridViewPara(loop1)
                    retStr = retStr & vbCrLf
                    retStr = retStr & "<Parameter Name=" & Chr(34) & rp("ParameterName").ToString & Chr(34) & " IDParameterName=" & Chr(34) & rp(col).ToString & Chr(34) & " "
                    For Each cp As DataColumn In gridViewPara.Table.Columns
                        Select Case cp.ColumnName
                            Case "ParameterName"
                                Continue For
                        End Select
                        ' String.Contains is case-sensitive. Columns with a dot or with "ID" in
                        ' the name are left out, since the parameter ID is already written as
                        ' IDParameterName.
                        Dim blockschreiben As Boolean = cp.ColumnName.Contains(".") Or cp.ColumnName.Contains("ID")
                        If Not blockschreiben Then
                            retStr = retStr & cp.ColumnName & "=" & Chr(34) & System.Security.SecurityElement.Escape(rp(cp.ColumnName).ToString) & Chr(34) & " "
                        End If
                    Next
                    retStr = retStr & "/>"
                Next
            End If
            retStr = retStr & vbCrLf & "</Macro>"

        Catch ex As Exception
            ' A failure while building gives an empty string, but the formula export below still
            ' runs.
            retStr = ""
        End Try

        Try
            getParaformelExport(row, gridBearb, gridViewPara)
        Catch ex As Exception
        End Try
        getExportMacroStr = retStr
    End Function
    ''' <summary>
    ''' For each parameter in the already filtered view, this looks up the formula stored for
    ''' profile "all" under the "@" name. When farray holds an entry keyed "all", it passes the
    ''' formula to getAllExport. Every error is swallowed, and the result is 0 on every path.
    ''' </summary>
    Private Function getParaformelExport(row As Integer, gridBearb As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByRef gridViewPara As DataView) As Integer
        Dim ret As Integer = 0
        Try

            ' Nothing is done without a formula store or when formula export is off.
            If cFormel Is Nothing Then Exit Function
            If Not exportExpFormel Then Exit Function
            Try
                ' Uses the grid's display text for the row. A non-numeric Wkz or BNr raises an
                ' error, which ends the loop through the inner catch.
                Dim Bezeichnung = gridBearb.Columns("Bezeichnung").CellText(row)
                Dim Wkz = CLng(gridBearb.Columns("Wkz").CellText(row))
                Dim BNr = CLng(gridBearb.Columns("BNr").CellText(row))
                Dim profil = "all"
                Dim retstr As String = ""
                If gridViewPara.Count < 1 Then Exit Function
                Dim loop1 As Integer
                For loop1 = 0 To gridViewPara.Count - 1
                    Dim rp = gridViewPara(loop1)
                    Dim feldname As String = "@" & rp("ParameterName").ToString
                    Dim formel As String = ""
                    Dim para As String = ""
                    Dim farray As New Collection
                    If cFormel.getFormel(Bezeichnung, CLng(Wkz), CLng(BNr), feldname, profil, para, formel, farray) Then
                        If farray.Contains("all") Then
                            cFormel.getAllExport(para, Bezeichnung, CLng(Wkz), CLng(BNr), feldname, profil)
                        End If
                    End If
                Next loop1
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Asks for an export file and stores the choice in exportFile as well as returning it. An
    ''' existing file prompts for overwrite, append or cancel. Overwrite deletes the file, so the
    ''' write methods start a new Datei root. Append keeps it, so they add inside its existing root.
    ''' Cancelling the dialog or the prompt returns an empty string.
    ''' </summary>
    Friend Function getExportFile(owner As Form) As String
        Dim s As String = ""
        Try
            Dim sd As New SaveFileDialog
            sd.InitialDirectory = app.importExportPath
            sd.FileName = ""
            ' Cleared first, so a cancelled dialog or prompt leaves no earlier file selected.
            exportFile = ""
            sd.Filter = "*.xml|*.xml"
            sd.AddExtension = True
            sd.AutoUpgradeEnabled = True
            ' Existing files are allowed and the built-in overwrite prompt is off, because the
            ' question below handles existing files with an extra append choice.
            sd.CheckFileExists = False
            sd.CheckPathExists = True
            sd.OverwritePrompt = False
            sd.DefaultExt = ".xml"
            sd.ValidateNames = True
            sd.ShowDialog(owner)
            If sd.FileName <> "" Then
                If IO.File.Exists(sd.FileName) Then
                    Dim qm As New frmQuestMsg
                    qm.prompt = app.resStr("Exportfile existiert!") & vbCrLf & app.resStr("Daten überschreiben?")
                    qm.title = app.resStr("Export")
                    qm.OKButtonText = app.resStr("Überschreiben")
                    qm.NOButtonText = app.resStr("Anfügen")
                    qm.CANCELButtonText = app.resStr("Abbruch")
                    qm.ShowDialog()
                    ' Both Abort and Cancel stop the export. Any other answer except Ok falls
                    ' through and keeps the file, which means append.
                    If qm.ret = MsgBoxResult.Abort Then
                        getExportFile = ""
                        exportFile = ""
                        Exit Function
                    End If
                    If qm.ret = MsgBoxResult.Cancel Then
                        getExportFile = ""
                        exportFile = ""
                        Exit Function
                    End If
                    If qm.ret = MsgBoxResult.Ok Then
                        Try
                            ' A failed delete is ignored. The file then stays and the following
                            ' writes append to it.
                            IO.File.Delete(sd.FileName)
                        Catch ex As Exception
                        End Try
                    End If
                End If
                getExportFile = sd.FileName
                exportFile = sd.FileName
                Exit Function
            End If
        Catch ex As Exception
        End Try
        Return s
    End Function
    ''' <summary>
    ''' Lets the user pick a file, writes the formula store's export XML inside its Datei root, then
    ''' reloads and saves it through writeUTF. It returns True on every path, including a cancelled
    ''' dialog or a caught error.
    ''' </summary>
    Friend Function saveFormelExport(owner As Form) As Boolean
        Dim bRet As Boolean = True
        Try

            Dim f As String = ""
            f = getExportFile(owner)
            If f <> "" Then
                Call writeDataToFile(owner, cFormel.getExportXML(True), f)
                ' Reloading through XmlDocument saves the file only if the combined content is
                ' well-formed.
                cExport.writeUTF(f)

            End If
        Catch ex As Exception
        End Try
        Return bRet

    End Function
End Class
