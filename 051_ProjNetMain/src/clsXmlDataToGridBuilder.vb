' Checks an FTP server for a newer copy of the running executable or of projNetMain.dll by
' downloading each into a local Setup.Net staging folder and comparing last-write times, which
' downloadFile sets from the server's own timestamp via getFtpFileTime. If either copy is newer
' and the user confirms, it lists the server's DLL folder, downloads every file whose name
' contains a dot, and writes and starts a batch file. The batch waits for this process to exit,
' copies the staged files over the installation and restarts the program. A second module builds
' dotted, indexed variable names from XML nodes by walking their ancestors, caches them in grid
' cell user data, and writes a watch file for a PLC symbol the user enters.
Imports System.Xml
Imports C1.Win.C1FlexGrid

Module modUpdate


    ''' <summary>
    ''' Holds a file name from the server's DLL listing together with its server timestamp; these
    ''' are queued in flist and downloaded after the user confirms.
    ''' </summary>
    Friend Class clsFtpData
        Public file As String
        Public dt As Date

        Public Sub New(ByVal file As String, ByVal dt As Date)
            Me.dt = dt
            Me.file = file
        End Sub

    End Class
    ''' <summary>
    ''' frm only serves as owner for clsProgress and may be Nothing. There are two ways out: on
    ''' success, Exit Sub after the batch is started and the application is told to exit; on every
    ''' abort, a jump to Cleanup, which closes the progress window.
    ''' </summary>
    Friend Sub softwareUpdate(ByVal frm As Form)
        Dim client As System.Net.WebClient = Nothing
        Dim prog As clsProgress = Nothing
        ' Credentials start with the first entry of a fixed sequence; each failed first download
        ' moves to the next entry and jumps back to Retry.
        Dim user As String = "Pelmenex"
        Dim pass As String = "<FTP_PASSWORD_1>"
        Dim ftp As String = "ftp://203.0.113.10"

        ' Retry re-runs the whole Try block, so the progress window from the previous attempt is
        ' closed first and a new WebClient receives the current credentials.
        Retry:
        Try
            Dim ftpdir As String = "/Download/Setup.Net/"
            Dim locdir As String = Application.StartupPath & "\" & "Setup.Net\"
            Dim file As String = ""

            Dim appstr As IO.Stream

            Dim flist As New Collection
            Dim res As Microsoft.VisualBasic.MsgBoxResult

            Dim q As String
            Dim newer As Boolean = False
            Dim dix As Integer = 0

            If Not prog Is Nothing Then
                prog.close()
                prog = Nothing
            End If
            If Not frm Is Nothing Then
                prog = New clsProgress(frm)
            Else
                prog = New clsProgress(Nothing)
            End If

            prog.text = "Check program update!"
            prog.MaxValue = 10

            client = New System.Net.WebClient()
            client.Credentials = New Net.NetworkCredential(user, pass)

            If Not IO.Directory.Exists(locdir) Then
                IO.Directory.CreateDirectory(locdir)
            End If

            'aktuelle app downloaden
            file = IO.Path.GetFileName(Application.ExecutablePath)
            prog.text = "Check program update!"

            ' msg False suppresses downloadFile's error box, because a failure here only means the
            ' next account is tried; once the last account fails, the user is told and nothing is
            ' changed.
            If Not downloadFile(client, ftp & ftpdir & file, locdir & file, False) Then
                If user = "Pelmenex" Then
                    user = "LANNORIX"
                    pass = "<FTP_PASSWORD_2>"
                    GoTo Retry
                ElseIf user = "LANNORIX" Then
                    user = "Talmefen"
                    pass = "<FTP_PASSWORD_3>"
                    GoTo Retry
                ElseIf user = "Talmefen" Then
                    user = "Solvaren"
                    pass = "<FTP_PASSWORD_4>"
                    GoTo Retry
                Else
                    MsgBox("This Application can't be updated from here!", MsgBoxStyle.SystemModal)
                    GoTo Cleanup
                End If

            End If
            prog.text = "Check program update!"
            ' The result is not checked; a failed config download shows an error box but the
            ' update goes on.
            Call downloadFile(client, ftp & ftpdir & file & ".config", locdir & file & ".config")

            Dim f1, f2 As String
            f1 = locdir & file
            f2 = Application.StartupPath & "\" & file
            ' downloadFile stamped the staged file with the server time, so a positive difference
            ' in seconds means the server copy changed after the installed one, e.g. server
            ' 10:00:05 against local 10:00:00 gives 5, so newer.
            If IO.File.Exists(f1) Then
                Dim t1 As Date = IO.File.GetLastWriteTime(f1)
                Dim t2 As Date = IO.File.GetLastWriteTime(f2)
                Dim dtm As Long = DateAndTime.DateDiff(DateInterval.Second, t2, t1)
                If dtm > 0 Then
                    newer = True
                End If
            Else
                MsgBox("Update not found!", MsgBoxStyle.SystemModal)
                GoTo Cleanup
            End If

            'version prüfen
            If Not newer Then
                ' The DLL is compared only when the executable is not newer; either one being
                ' newer leads to the update prompt.
                Try
                    If Not IO.Directory.Exists(locdir & "DLL") Then
                        IO.Directory.CreateDirectory(locdir & "DLL")
                    End If
                    file = "dll\projNetMain.dll"
                    downloadFile(client, ftp & ftpdir & "dll/projNetMain.dll", locdir & file)

                    Dim fn1, fn2 As String
                    fn1 = locdir & file
                    fn2 = Application.StartupPath & "\" & file
                    If IO.File.Exists(fn1) Then
                        Dim t1 As Date = IO.File.GetLastWriteTime(fn1)
                        Dim t2 As Date = IO.File.GetLastWriteTime(fn2)
                        Dim dtm As Long = DateAndTime.DateDiff(DateInterval.Second, t2, t1)
                        If dtm > 0 Then
                            newer = True
                        End If
                    Else
                        MsgBox("DLL Update not found!", MsgBoxStyle.SystemModal)
                        GoTo Cleanup
                    End If
                Catch ex As Exception
                    MsgBox("Error update Application!" & vbCrLf & ex.ToString, MsgBoxStyle.SystemModal)
                    GoTo Cleanup
                End Try
                If Not newer Then
                    MsgBox("Application is up to date!", MsgBoxStyle.SystemModal)
                    GoTo Cleanup

                End If
            End If
            ' update?
            res = MsgBox("Start Update?", MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal, "Update")
            If res = MsgBoxResult.Cancel Then
                GoTo Cleanup
            End If
            'start update
            Dim dirReq As Net.FtpWebRequest = Net.WebRequest.Create(ftp & ftpdir & "DLL")
            ' ListDirectory returns bare names, so each name's timestamp is fetched with a
            ' separate request below.
            dirReq.Method = Net.WebRequestMethods.Ftp.ListDirectory
            dirReq.Credentials = client.Credentials
            Dim dirReqResponse As Net.FtpWebResponse = dirReq.GetResponse()
            dix = 0

            Dim dlst As New IO.StreamReader(dirReqResponse.GetResponseStream())
            Dim ff As String
            Dim ftp_dt As Date
            Do Until dlst.EndOfStream
                ff = ""
                ' A failed lookup in getFtpFileTime returns Nothing, i.e. Date.MinValue, which the
                ' check below treats as missing information.
                ftp_dt = Nothing
                Try
                    ff = dlst.ReadLine
                    ftp_dt = getFtpFileTime(ftp & ftpdir & "DLL/" & ff, client.Credentials)
                    prog.text = "Copy program!"
                Catch ex As Exception
                    MsgBox("Error Read Update:" & ex.ToString, MsgBoxStyle.SystemModal)
                    dlst.Close()
                    dirReqResponse.Close()
                    GoTo Cleanup
                End Try
                ' An empty line aborts the update, and so does a dotted name without a valid
                ' timestamp; names without a dot pass the check but are not queued.
                If ff <> "" And (ftp_dt <> Date.MinValue Or Not ff.Contains(".")) Then

                    If ff.Contains(".") Then
                        flist.Add(New clsFtpData(ff, ftp_dt))
                        dix = dix + 1
                    Else
                    End If
                Else
                    MsgBox("Error read file info! " & ff & "/" & ftp_dt, MsgBoxStyle.SystemModal)
                    dlst.Close()
                    dirReqResponse.Close()
                    GoTo Cleanup
                End If
            Loop
            dlst.Close()
            dirReqResponse.Close()

            ' dix counts only queued files, so a listing with nothing but undotted names ends
            ' here.
            If dix = 0 Then
                MsgBox("No DLL's found!", MsgBoxStyle.SystemModal)
                GoTo Cleanup
            End If


            file = IO.Path.GetFileName(Application.ExecutablePath)
            appstr = Nothing
            ' The stream is opened and closed at once only to confirm the executable is still
            ' reachable before the DLLs are fetched; a thrown error ends in the outer Catch.
            appstr = client.OpenRead(ftp & ftpdir & file)

            If appstr Is Nothing Then
                MsgBox("Application " & file & " not found!", MsgBoxStyle.SystemModal)
                GoTo Cleanup
            End If
            appstr.Close()


            If Not IO.Directory.Exists(locdir & "DLL") Then
                IO.Directory.CreateDirectory(locdir & "DLL")
            End If

            ' The first failed download aborts to Cleanup, which leaves the files already fetched
            ' in the staging folder.
            For Each item As clsFtpData In flist
                Try
                    prog.text = "Copy program!"
                    If Not downloadFile(client, ftp & ftpdir & "DLL\" & item.file, locdir & "DLL\" & item.file) Then
                        GoTo Cleanup
                    End If
                Catch ex As Exception
                    MsgBox("Error downloading DLL=" & item.file & "!" & vbCrLf & ex.ToString, MsgBoxStyle.SystemModal)
                    GoTo Cleanup
                End Try
            Next


            file = IO.Path.GetFileName(Application.ExecutablePath)
            prog.text = "Copy program!"

            Try
                f1 = locdir & file
                f2 = Application.StartupPath & "\" & file

                ' The script loops on tasklist until no process with this executable's name
                ' remains, waits 4 seconds, copies the exe, its config and the DLL folder over the
                ' installation, deletes the staged DLL folder, then starts the program again.
                q = "ECHO ON" & vbCrLf
                q = q + "ECHO Wait while closing running application" & vbCrLf
                q = q + "ECHO OFF" & vbCrLf
                q = q + ":test" & vbCrLf
                q = q + "tasklist /FI ""IMAGENAME eq " & file & """ | find /I """ & file & """ > nul" & vbCrLf
                q = q + "IF %ERRORLEVEL% equ 0 goto test" & vbCrLf
                q = q + "echo Program " & f2 & " closed!" & vbCrLf
                q = q + "TIMEOUT /T 4" & vbCrLf

                ' /V verifies each copy and /C continues past copy errors.
                q = q + "Xcopy """ & f1 & """ """ & f2 & """ /V /C" & vbCrLf
                q = q + "Xcopy """ & f1 & ".config"" """ & f2 & ".config"" /V /C /Y" & vbCrLf
                q = q + "Xcopy """ & locdir & "dll\*.*"" """ & Application.StartupPath & "\dll\*.*"" /V /C /Y" & vbCrLf
                q = q + "RMDIR """ & locdir & "dll"" /S /Q" & vbCrLf
                q = q + "cd  """ & Application.StartupPath & """" & vbCrLf
                q = q + """" & f2 & """" & vbCrLf
                q = q + "PAUSE" & vbCrLf

                IO.File.WriteAllText(locdir & "update.bat", q)
                ' The batch starts while this process is still running; its tasklist loop only
                ' moves on once the Application.Exit below has taken effect.
                Process.Start(locdir & "update.bat")
                Try
                    If Not prog Is Nothing Then
                        prog.close()
                        prog = Nothing

                    End If
                Catch ex As Exception

                End Try

                Try
                    ' Errors here are ignored so that Application.Exit is still reached.
                    cBuild.raiseApplicationEnd()
                Catch ex As Exception

                End Try
                Try
                    Application.Exit()

                Catch ex As Exception

                End Try
                Exit Sub
            Catch ex As Exception
                MsgBox("Error update Application!" & vbCrLf & ex.ToString, MsgBoxStyle.SystemModal)
            End Try

        Catch ex As Exception
            MsgBox("Error update Application!" & vbCrLf & ex.ToString, MsgBoxStyle.SystemModal)
        End Try
' Every abort path and every error box end here; only the successful launch of the batch skips
' this point via Exit Sub.
Cleanup:
        Try
            If Not prog Is Nothing Then
                prog.close()
                prog = Nothing

            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns True only when the download and all three timestamp writes succeed; the server
    ''' timestamp is copied onto the local file so that later comparisons with the installed files
    ''' use server time. On any exception it returns False, and shows an error box only if msg is
    ''' True.
    ''' </summary>
    Private Function downloadFile(ByVal wc As System.Net.WebClient, ByVal quelle As String, ByVal dest As String, Optional ByVal msg As Boolean = True) As Boolean
        downloadFile = False
        Dim dt2 As Date = Nothing
        Try
            wc.DownloadFile(quelle, dest)
            dt2 = getFtpFileTime(quelle, wc.Credentials)
            IO.File.SetLastAccessTime(dest, dt2)
            IO.File.SetLastWriteTime(dest, dt2)
            IO.File.SetCreationTime(dest, dt2)
            downloadFile = True
        Catch ex As Exception
            If msg Then MsgBox("Error downloading DLL=" & quelle & "/" & dest & "!" & vbCrLf & ex.ToString, MsgBoxStyle.SystemModal)
            Exit Function
        End Try

    End Function
    ''' <summary>
    ''' Sends an FTP timestamp (MDTM) request; any failure is swallowed and the result stays Nothing
    ''' (Date.MinValue), so callers must test for that value instead of catching an error.
    ''' </summary>
    Private Function getFtpFileTime(ByVal adr As String, ByVal Credentials As System.Net.ICredentials) As Date
        getFtpFileTime = Nothing
        Try
            Dim req As Net.FtpWebRequest = Net.WebRequest.Create(adr)
            req.Method = Net.WebRequestMethods.Ftp.GetDateTimestamp
            req.Credentials = Credentials
            Dim response As Net.FtpWebResponse = req.GetResponse()
            getFtpFileTime = response.LastModified
            response.Close()
        Catch ex As Exception

        End Try
    End Function
End Module

Module modWatch


    ''' <summary>
    ''' Only rows from TopRow to BottomRow are processed. For each cell carrying clsRowNodeData, the
    ''' name is computed once, cached in plc and written back into the user data, then shown as the
    ''' cell text. The function always returns 1.
    ''' </summary>
    Friend Function updateFlexValues(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid) As Long
        updateFlexValues = 1

        Dim row, topRow, bottomRow As Integer
        Dim col As C1.Win.C1FlexGrid.Column
        Dim nodeData As clsRowNodeData
        Dim varname As String

        topRow = flex.TopRow
        bottomRow = flex.BottomRow

        For row = topRow To bottomRow

            For Each col In flex.Cols
                nodeData = flex.GetUserData(row, col.Index)
                If Not nodeData Is Nothing Then
                    varname = nodeData.plc
                    If varname = "" Then
                        varname = modWatch.getVarName(nodeData.node)
                        nodeData.plc = varname
                        flex.SetUserData(row, col.Index, nodeData)
                    End If
                    flex.Rows(row).Item(col.Index) = varname
                End If
            Next
        Next
    End Function
    ''' <summary>
    ''' Builds a name such as Main.Arr[1][3] by walking ParentNode up to the document; varType
    ''' receives the start node's VarType attribute. root True drops the start node's own name.
    ''' Because of On Error Resume Next, a failing statement is skipped and the name built so far is
    ''' returned.
    ''' </summary>
    Friend Function getVarName(ByVal s As Xml.XmlNode, Optional ByRef varType As String = "", Optional ByVal root As Boolean = False) As String
        getVarName = ""
        On Error Resume Next

        Dim varName As String = ""
        Dim n As XmlNode
        Dim a As XmlNode
        Dim child As XmlNode
        Dim wert As String

        If Not s Is Nothing Then
            Err.Clear()
            ' The clone is shallow, so the attribute queries see only this node's own attributes
            ' and never its children.
            n = s.CloneNode(False)
            varType = ""
            a = n.SelectSingleNode("@VarType")
            If Not a Is Nothing Then
                varType = a.Value
            End If
            wert = ""
            a = n.SelectSingleNode("@index")
            If Not a Is Nothing Then
                wert = a.Value
            End If
            If wert <> "" Then
                wert = "[" & wert & "]"
            End If
            ' A start node that is not an element, such as a text node, adds nothing to the name.
            If n.NodeType = XmlNodeType.Element Then
                varName = n.Name & wert & varName
            Else
                varName = ""
            End If
            If root Then varName = ""
            Do While Not s Is Nothing
                child = n
                s = s.ParentNode
                If Not s Is Nothing Then

                    n = s.CloneNode(False)
                    If n.Name <> "" Then

                        If n.NodeType = XmlNodeType.Element Then
                            ' dataentry ancestors and any non-element ancestors, such as the
                            ' document node, add no segment.
                            If n.Name <> "dataentry" Then
                                wert = ""
                                a = n.SelectSingleNode("@index")
                                If Not a Is Nothing Then
                                    wert = a.Value
                                End If
                                If wert <> "" Then
                                    wert = "[" & wert & "]"
                                End If
                                ' A Global. ancestor adds only a leading dot.
                                If n.Name = "Global." Then
                                    varName = "." & varName
                                Else
                                    If varName <> "" Then
                                        Dim doAap As Boolean = False
                                        If wert <> "" Then
                                            ' When parent and child share a name (ignoring case)
                                            ' and both carry an index, the parent's index is put
                                            ' in front of the child's index instead of adding a
                                            ' segment: child Arr[3] under Arr with index 1 gives
                                            ' Arr + [1] + Substring(3) = Arr[1][3].
                                            If child.Name.ToUpper = n.Name.ToUpper Then
                                                Dim ax As XmlNode
                                                ax = child.CloneNode(False)
                                                a = ax.SelectSingleNode("@index")
                                                If Not a Is Nothing Then
                                                    doAap = True
                                                End If
                                            End If
                                        End If
                                        If doAap Then
                                            wert = ""
                                            a = n.SelectSingleNode("@index")
                                            If Not a Is Nothing Then
                                                wert = a.Value
                                            End If
                                            If wert <> "" Then
                                                wert = "[" & wert & "]"
                                            End If
                                            varName = n.Name & wert & varName.Substring(n.Name.Length)
                                        Else
                                            ' Otherwise the ancestor becomes a new dotted segment,
                                            ' e.g. Main plus Arr[3] gives Main.Arr[3].
                                            varName = n.Name & wert & "." & varName
                                        End If
                                    Else
                                        ' With nothing collected yet, for example when root is
                                        ' True, the ancestor becomes the first segment without a
                                        ' dot.
                                        varName = n.Name & wert
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            Loop
        End If

        getVarName = varName

    End Function
    ''' <summary>
    ''' Empty input or Cancel returns without writing anything. The symbol file goes to
    ''' appPath\Watch\&lt;symbol&gt;.xml, and only a result of 0 from writeSymbolToFile sets
    ''' watchFname; any other result shows the path. The return value is 1 on every path, including
    ''' err_Renamed.
    ''' </summary>
    Friend Function createWatchData(Optional ByRef watchFname As String = "") As Long
        On Error GoTo err_Renamed
        createWatchData = 1

        Dim adr As String
        Dim fn As String
        Dim res As Long

        adr = InputBox("PLC Symbol:")
        If adr = "" Then
            Exit Function
        End If
        fn = appPath & "\Watch\" & adr & ".xml"
        res = cAds.writeSymbolToFile(adr, fn, "")
        If res = 0 Then
            watchFname = fn
        Else
            MsgBox(fn, MsgBoxStyle.Exclamation)
        End If

        Exit Function
err_Renamed:

    End Function

End Module
