' Holds the application's shared resource state and runs the built-in commands behind user
' function buttons. callSystemFunc receives a clsFormRes.evUserFktArgs by reference, branches on
' fktName and then subFktName, and sets e.handled for the commands it carries out; it catches
' every error itself. genCellLangStrings walks a folder of Access databases, and some specially
' named subfolders, and passes every text in their language columns through the shared res object.
' The Help command uses getHelpFileName to swap a help file for a language-specific file beside it
' when one exists. Every resStr call in this module is preceded by setting res.resName, because
' that name is shared state on the single res instance.
Imports System.Data.OleDb

Module modResource

    Friend res As clsResource
    Friend resDataSet As DataSet
    Friend dicFrmRes As Dictionary(Of String, clsFormRes)
    Friend dicSetRes As Dictionary(Of String, clsMySettings)
    Friend connRes As OleDbConnection
    Friend adapRes As OleDbDataAdapter
    Friend colUserFktName As Collection
    Friend lastActiveForm As Form
    Friend prevActiveForm As Form
    Friend delWindowsId As String = ""
    Friend colLangStr As New Collection
    Friend hideSplitter As Boolean = False

    Structure userFktData
        'Kontext 1 Kurzbezeichnung
        Dim FuncName As String
        'Kontext 2 Kurzbezeichnung
        Dim SubFuncName As String
        'Kontext zur Anzeige 1 2 3
        Dim FuncStr As String
        Dim Path As String
        Dim Param As String
        Dim DefIcon As projStyleIcons.StyleIcons.DefIconNames

    End Structure


    ''' <summary>
    ''' Each path starts with a backslash so it can be appended to a folder path without a
    ''' separator; the last constant is the shared base name without an extension.
    ''' </summary>
    Friend Const ConstDefLangDB As String = "\System\LanguageStrings.mdb"
    Friend Const ConstDefLangLDB As String = "\System\LanguageStrings.ldb"
    Friend Const ConstDefLangDBN As String = "\System\LanguageStrings"

    ''' <summary>
    ''' FormExit, unknown commands and unknown System sub-commands leave e.handled unchanged, so the
    ''' caller can still act on them. Any exception from a branch without its own handler is
    ''' swallowed by the outer Try.
    ''' </summary>
    Friend Sub callSystemFunc(ByRef e As clsFormRes.evUserFktArgs)
        Try
            Select Case e.fktName
                Case "System"
                    Try
                        Select Case e.subFktName
                            ' Grid navigation and printing are forwarded unchanged to the form
                            ' resource object that raised the event, and this branch does not set
                            ' e.handled itself.
                            Case "GridMovePageDown", "GridMovePageUp", "GridMoveNext", "GridMovePrevius", _
                                    "GridMoveFirst", "GridMoveLast", "GridPrint"

                                e.cFormRes.doGridFunc(e)


                            Case "ActivateSoftKeyboard"
                                ' Only switches the global touch flag on; nothing here switches it
                                ' off again.
                                flagOnlyTouch = True
                            Case Else

                        End Select
                    Catch Exp As Exception

                    End Try
                Case "PageDown"
                    ' SendKeys sends the key to whatever has focus in the active application, not
                    ' specifically to e.ctrl.
                    SendKeys.Send("{PGDN}")
                    e.handled = True
                Case "PageUp"
                    SendKeys.Send("{PGUP}")
                    e.handled = True
                Case "FormExit"
                Case "Help"
                    '-Help
                    Dim pathHlp As String = e.path
                    ' A path counts as absolute when it contains a drive colon or a double
                    ' backslash anywhere. Otherwise it is taken as relative to appPath, e.g.
                    ' Help\manual.chm becomes appPath\Help\manual.chm.
                    If Not (e.path.Contains(":")) Then
                        If Not (e.path.Contains("\\")) Then
                            pathHlp = appPath & "\" & e.path
                        End If
                    End If
                    ' The empty check uses e.path rather than pathHlp, because pathHlp already
                    ' carries the appPath prefix and is never empty.
                    If e.path <> "" Then
                        If System.IO.File.Exists(pathHlp) Then
                            ' The base file must exist before getHelpFileName looks for a language
                            ' variant of it; if no variant exists, the base file is used.
                            pathHlp = getHelpFileName(pathHlp)
                            Try
                                System.Diagnostics.Process.Start(pathHlp, e.parameter)
                            Catch Exp As Exception
                                ' A start failure is reported, but the command still counts as
                                ' handled.
                                cLog.msgBoxComm("Error start Process: " & pathHlp & " Parameter: " & e.parameter)
                            End Try
                        Else
                            res.resName = "System"
                            cLog.msgBoxComm(res.resStr("File not found !") & vbNewLine & pathHlp, True)
                        End If

                    End If
                    e.handled = True
                Case "Shell"

                    ' Created objects are cached in colObj under the upper-cased path, so a later
                    ' request for the same name, in any letter case, reuses that instance instead
                    ' of creating another.
                    If e.subFktName = "ShowCOMObject" Then
                        Try

                            Dim ctrlInstance As Object
                            If colObj.Contains(e.path.ToUpper) Then
                                ctrlInstance = colObj.Item(e.path.ToUpper)
                            Else
                                ' CreateObject creates a COM object from the class name in e.path.
                                ' If it throws, nothing is added to the cache and the Catch at the
                                ' end of this block reports the error.
                                ctrlInstance = CreateObject(e.path)
                                colObj.Add(ctrlInstance, e.path.ToUpper)
                            End If

                            If Not ctrlInstance Is Nothing Then
                                ' An empty parameter calls the object's show method. Otherwise the
                                ' parameter names a method without arguments that CallByName calls
                                ' late-bound, e.g. parameter Refresh calls ctrlInstance.Refresh().
                                If e.parameter = "" Then
                                    Try
                                        ctrlInstance.show()
                                    Catch ex As Exception
                                        Call cLog.msgBoxComm("Error showUserCtrl method show not implemented:" & e.path)
                                    End Try
                                Else
                                    Try
                                        CallByName(ctrlInstance, e.parameter, CallType.Method)
                                    Catch ex As Exception
                                        Call cLog.msgBoxComm("Error showUserCtrl method " & e.parameter & _
                                                             " not implemented:" & e.path)
                                    End Try
                                End If
                            Else
                                cLog.msgBoxComm("Error Create Object :" & e.path)
                            End If
                        Catch ex As Exception
                            cLog.msgBoxComm(ex, "Error Create Object :" & e.path, True)
                        End Try
                        e.handled = True
                    End If

                    ' Follows the same creation, caching and call rules as ShowCOMObject and
                    ' shares the colObj cache, so both commands reach one instance for the same
                    ' path.
                    If e.subFktName = "ShowUserCtrl" Then
                        Try

                            Dim ctrlInstance As Object
                            If colObj.Contains(e.path.ToUpper) Then
                                ctrlInstance = colObj.Item(e.path.ToUpper)
                            Else
                                ctrlInstance = CreateObject(e.path)
                                colObj.Add(ctrlInstance, e.path.ToUpper)
                            End If

                            If Not ctrlInstance Is Nothing Then
                                If e.parameter = "" Then
                                    Try
                                        ctrlInstance.show()
                                    Catch ex As Exception
                                        Call cLog.msgBoxComm("Error showUserCtrl method show not implemented:" & e.path)
                                    End Try
                                Else
                                    Try
                                        CallByName(ctrlInstance, e.parameter, CallType.Method)
                                    Catch ex As Exception
                                        Call cLog.msgBoxComm("Error showUserCtrl method " & e.parameter & _
                                                             " not implemented:" & e.path)
                                    End Try
                                End If
                            Else
                                cLog.msgBoxComm("Error Create Object :" & e.path)
                            End If
                        Catch ex As Exception
                            cLog.msgBoxComm(ex, "Error Create Object :" & e.path, True)
                        End Try
                        e.handled = True
                    End If
                    ' SetCalledObject hooked the button's Click; a key press clicks its button.
                    If e.subFktName = "SetCalledObject" AndAlso Not e.mouseClick AndAlso e.ctrl IsNot Nothing Then
                        ' If ctrl is not a Button, CType throws; the outer Try swallows the error
                        ' and e.handled stays unset.
                        CType(e.ctrl, Button).PerformClick()
                        e.handled = True
                    End If
                    ' CallFile resolves its path the same way Help does, but starts the file as
                    ' given without looking for a language variant.
                    If e.subFktName = "CallFile" Then

                        Dim pathCmd As String = e.path
                        If Not (pathCmd.Contains(":")) Then
                            If Not (pathCmd.Contains("\\")) Then
                                pathCmd = appPath & "\" & pathCmd
                            End If
                        End If
                        If pathCmd <> "" Then
                            If System.IO.File.Exists(pathCmd) Then
                                Try
                                    Call System.Diagnostics.Process.Start(pathCmd, e.parameter)
                                Catch ex As Exception
                                    cLog.msgBoxComm("Error start Process: " & pathCmd & " Parameter: " & e.parameter)
                                End Try
                            Else
                                res.resName = "System"
                                cLog.msgBoxComm(res.resStr("File not found !") & vbNewLine & pathCmd, True)
                            End If
                        End If
                        e.handled = True
                    End If
                    If e.subFktName = "CallUrl" Then

                        ' The target is path and parameter joined directly, e.g. path base?id= and
                        ' parameter 42 give base?id=42. Process.Start hands it to the handler
                        ' registered with the shell.
                        Dim pathUrl As String = e.path & e.parameter

                        If pathUrl <> "" Then
                            Try
                                Call System.Diagnostics.Process.Start(pathUrl)
                            Catch ex As Exception
                                cLog.msgBoxComm("Error start Process: " & pathUrl)
                            End Try
                        End If
                        e.handled = True
                    End If
                    If e.subFktName = "EditMDB" Then
                        ' Static keeps the last viewer between calls, so the previous one is
                        ' closed before a new one is created, and at most one viewer opened by
                        ' this command stays open.
                        Static gk As frmAccessData
                        If e.path <> "" Then

                            Dim dbpath As String = e.path

                            If Not (dbpath.Contains(":")) Then
                                If Not (dbpath.Contains("\\")) Then
                                    dbpath = appPath & "\" & dbpath
                                End If
                            End If
                            Try

                                If Not gk Is Nothing Then
                                    gk.Close()
                                End If
                                gk = Nothing
                            Catch ex As Exception

                            End Try

                            ' Val reads the parameter, which is then narrowed to Short: 3 gives 3,
                            ' and text without leading digits gives 0. A value beyond the Short
                            ' range, such as 70000, makes CShort throw and falls back to 1.
                            If e.parameter = "" Then
                                gk = New frmAccessData(dbpath, 1)
                            Else
                                Try
                                    gk = New frmAccessData(dbpath, CShort(Val(e.parameter)))
                                Catch Exp As Exception
                                    gk = New frmAccessData(dbpath, 1)
                                End Try
                            End If
                            gk.showStorage()
                        End If
                        e.handled = True
                    End If
                Case "ShowDynForm"
                    ' subFktName carries the form name. Errors are reported and e.handled is
                    ' set.
                    Try
                        ' createFormConstr runs on every request, before cConstr is used.
                        Call createFormConstr()
                        Call cConstr.showConstrForm(e.subFktName)
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error show form :" & e.subFktName, True)
                    End Try
                    e.handled = True
                Case Else

            End Select
        Catch Exp As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Scans the .mdb files directly inside path, then recurses into specially named subfolders
    ''' under their own resource name. bereich gives that name, and doIt forces the scan of path
    ''' even when flagMDBSupportOnOff is 1 or lower.
    ''' </summary>
    Friend Sub genCellLangStrings(ByVal path As String, Optional ByVal doIt As Boolean = False, _
                                  Optional ByVal bereich As String = "")
        Dim dbPath() As String, dir As String
        Try
            If flagMDBSupportOnOff > 1 Or doIt Then
                'Access DB
                dbPath = System.IO.Directory.GetFiles(path)
                For Each dir In dbPath
                    If UCase(System.IO.Path.GetExtension(dir)) = ".MDB" Then
                        '4.7.14 Create a dataset
                        Dim resDataSet As DataSet = New DataSet("dataentry")
                        resDataSet.Tables.Clear()
                        ' Open a connection to the database
                        Dim conn As New OleDbConnection()
                        conn.ConnectionString = getConnString(dir)
                        Dim ssql = ""
                        Try
                            conn.Open()
                            Dim adap As OleDbDataAdapter
                            ' GetTables returns one row per table with a TABLE_NAME column. Each
                            ' table name is put in brackets in the query so that names containing
                            ' spaces still work.
                            Dim rows = GetTables(conn)

                            If Not rows Is Nothing Then
                                If rows.Rows.Count > 0 Then
                                    For Each row As DataRow In rows.Rows
                                        Try
                                            Dim tableName = row("TABLE_NAME").ToString
                                            ssql = "Select * from [" & tableName & "]"
                                            adap = New OleDbDataAdapter(ssql, conn)
                                            adap.AcceptChangesDuringUpdate = True
                                            adap.AcceptChangesDuringFill = True
                                            Try
                                                ' FillSchema loads only the column structure and any
                                                ' failure is ignored. If no table was created, the
                                                ' next line throws and the inner Try skips this
                                                ' table.
                                                adap.FillSchema(resDataSet, SchemaType.Source, tableName)
                                            Catch ex As Exception
                                            End Try
                                            For Each co As DataColumn In resDataSet.Tables(tableName).Columns
                                                If isLangColumn(co.ColumnName) Then
                                                    ' Rows are loaded only once a language column is
                                                    ' found, and Fill runs again for each further
                                                    ' language column in the same table.
                                                    adap.Fill(resDataSet, tableName)
                                                    Dim z As String

                                                    For Each datrow As DataRow In resDataSet.Tables(tableName).Rows
                                                        z = datrow(co.ColumnName).ToString
                                                        If z <> "" Then
                                                            ' Texts are filed under the given bereich, or else
                                                            ' under System plus the table name, e.g. table Units
                                                            ' gives the resource name System Units.
                                                            If bereich <> "" Then
                                                                res.resName = bereich
                                                            Else
                                                                res.resName = "System " & tableName
                                                            End If
                                                            ' Each non-empty cell text goes to resStr with the
                                                            ' cellText key; empty cells are skipped.
                                                            z = res.resStr(z, clsResourceKeys.cellText)
                                                        End If
                                                    Next datrow
                                                End If

                                            Next co
                                        Catch Exp As Exception

                                        End Try
                                    Next row
                                End If
                            End If
                        Catch Exp As Exception
                        Finally
                            ' Disposing in Finally closes the connection whether the table loop
                            ' finished or threw.
                            conn.Dispose()
                        End Try
                    End If

                Next dir
            End If
        Catch Exp As Exception
        End Try
        ' This part runs whatever the flags above were, so subfolders are searched even when the
        ' .mdb files of path itself were skipped.
        Dim d As String = ""
        Try
            Dim dd As String()
            dd = System.IO.Directory.GetDirectories(path)
            If dd.Count <> 0 Then
                For Each d In dd
                    Dim dUp As String = d.ToUpper

                    ' Names are compared in upper case with a leading backslash, so only a whole
                    ' last folder name matches, e.g. ...\MaschDat matches but ...\OldMaschDat does
                    ' not.
                    If dUp.EndsWith("\MASCHDAT") Then
                        If flagMaschdatOnOff > 0 Then
                            If flagMDBSupportOnOff > 1 Then
                                ' These folders pass doIt as False, so their own .mdb files are
                                ' scanned only when flagMDBSupportOnOff is above 1, the same
                                ' condition checked here. Matching subfolders inside them are
                                ' searched as well.
                                genCellLangStrings(d, False, "Maschdat")
                            End If
                        End If
                    End If
                    If dUp.EndsWith("\MASCHKONST") Then
                        If flagMaschKonstOnOff > 0 Then
                            If flagMDBSupportOnOff > 1 Then
                                genCellLangStrings(d, False, "MaschKonst")
                            End If
                        End If
                    End If

                    If dUp.EndsWith("\SPS-HAND") Then
                        If flagSPSHandOnOff > 0 Then
                            If flagMDBSupportOnOff > 1 Then
                                genCellLangStrings(d, False, "PLCManual")
                            End If
                        End If
                    End If
                    If dUp.EndsWith("\SPS-FEHLER") Then
                        If flagSPSFehlerOnOff > 0 Then
                            If flagMDBSupportOnOff > 1 Then
                                genCellLangStrings(d, False, "PLCError")
                            End If
                        End If
                    End If
                    If dUp.EndsWith("\PROFIL") Then
                        If flagProfilOnOff > 0 Then
                            ' Profile data is the only folder that passes doIt as True. With
                            ' flagMDBSupportOnOff 1 and flagProfilOnOff 1, the root .mdb files are
                            ' skipped but PROFIL is still scanned.
                            If flagMDBSupportOnOff > 0 Or flagProfilOnOff > 1 Then
                                genCellLangStrings(d, True, "Profildaten")
                            End If
                        End If
                    End If
                Next
            End If
        Catch Exp As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Returns file unchanged unless a language-specific variant exists in the same folder; any
    ''' failure along the way leaves the original name as the result.
    ''' </summary>
    Friend Function getHelpFileName(ByVal file As String) As String
        Dim baseFile As String = file
        Dim pfad As String = ""
        Dim name As String = ""
        Dim ext As String = ""
        Try
            ' A drive colon as the second character, or a leading double backslash, marks an
            ' absolute path; anything else gets the appPath prefix. A string shorter than two
            ' characters throws here, and the original name is kept.
            If file.Substring(1, 1) = ":" Then
            ElseIf file.StartsWith("\\") Then
            Else
                file = appPath & "\" & file
            End If
            pfad = System.IO.Path.GetDirectoryName(file)
            ext = System.IO.Path.GetExtension(file)
            name = System.IO.Path.GetFileNameWithoutExtension(file).ToUpper
            ' Removes an existing language suffix built from an enum name without its first three
            ' characters. For example, MANUAL-GERMAN with LG_German keeps 13 - 9 + 2 = 4
            ' characters... keeps 6 characters, giving MANUAL. The name is upper-cased first, so
            ' the match ignores letter case.
            For Each l As String In [Enum].GetNames(GetType(clsConnBuilder.enumLanguageID))
                If name.EndsWith("-" & l.ToUpper.Substring(3)) Then
                    name = name.Substring(0, name.Length - l.Length + 2)
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Try
            ' German and the zero value keep the base file. For any other language, the suffix
            ' built from aktLanguage is tried first and then aktLanguageStr, and the first file
            ' found is used.
            If aktLanguage <> clsConnBuilder.enumLanguageID.LG_German And CBool(aktLanguage) Then
                Dim tmp As String = pfad & "\" & name & "-" & aktLanguage & ext
                If System.IO.File.Exists(tmp) Then
                    baseFile = tmp
                Else
                    tmp = pfad & "\" & name & "-" & aktLanguageStr & ext
                    If System.IO.File.Exists(tmp) Then
                        baseFile = tmp
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        Return baseFile

    End Function

End Module
