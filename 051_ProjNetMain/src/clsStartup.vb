''' <summary>
''' Keeps an ordered list of programs and batch files to launch at startup, stored as
''' System\Startup.xml under the application path, and launches them. The constructor reads the file
''' into colStartup and the autoinstall and compressProgMdb flags, then, if the root's Active
''' attribute is on, reads the file again in start mode to launch each entry. The list-box methods
''' edit colStartup by position, taking the list box's 0-based SelectedIndex plus one as the
''' collection's 1-based index, and refill the list after each change. save writes the flags and
''' entries back in the same format init reads.
''' </summary>
Class clsStartup

    ''' <summary>
    ''' One startup entry; its ToString line is both the XML that save writes and the key of the
    ''' entry in colStartup, so two entries with equal type, file, parameter and flag can't coexist.
    ''' </summary>
    Private Class clsData

        Friend typ As enumStartUpTyp
        Friend fname As String
        Friend parameter As String
        Friend checkRunning As Boolean

        Public Sub New(typ As enumStartUpTyp, fname As String, parameter As String, checkRunning As Boolean)
            Try
                ' Paths under appPath are stored relative with a leading "#", compared without
                ' regard to case. The +1 also drops the separator, so with appPath "C:\App",
                ' "C:\App\bin\x.exe" becomes "#bin\x.exe"; "C:\App2\x.exe" stays as it is.
                Dim n As Integer = cStartUp.appPath.Length
                If fname.ToUpper.StartsWith(cStartUp.appPath.ToUpper) AndAlso fname.Length > n AndAlso "\/".Contains(fname.Chars(n)) Then
                    fname = fname.Remove(0, cStartUp.appPath.Length + 1)
                    fname = "#" & fname
                End If
                If parameter.ToUpper.StartsWith(cStartUp.appPath.ToUpper) AndAlso parameter.Length > n AndAlso "\/".Contains(parameter.Chars(n)) Then
                    parameter = parameter.Remove(0, cStartUp.appPath.Length + 1)
                    parameter = "#" & parameter
                End If
            Catch ex As Exception

            End Try

            Try
                Me.typ = typ
                Me.fname = fname
                Me.parameter = parameter
                Me.checkRunning = checkRunning
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Escape turns characters such as ampersands, angle brackets and quotes into entities so
        ''' the attribute stays valid XML, and CheckRunning is written as 1 or 0, which CBool in
        ''' init reads back as True or False.
        ''' </summary>
        Public Overloads Function ToString() As String
            ToString = ""
            Try
                Dim checkRun As Integer = 0
                If checkRunning = True Then checkRun = 1
                ToString = "<StartUp Typ=""" & typ.ToString & """ File=""" & Security.SecurityElement.Escape(fname) & """ Parameter=""" & Security.SecurityElement.Escape(parameter) & """ CheckRunning=""" & checkRun & """ />"
            Catch ex As Exception
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Member names are written with ToString and read back with Enum.Parse, so renaming a member
    ''' turns existing entries of that type into none, which init then skips.
    ''' </summary>
    <Flags()>
    Enum enumStartUpTyp
        none
        installCab
        installExe
        repairMdb
        startExe
        startBat
        autoInstall
        compressProgMdb
    End Enum


    Friend appPath As String
    ''' <summary>
    ''' 1-based VB Collection keyed by clsData.ToString; its order is the order shown in the list
    ''' box, saved to the file and used for launching.
    ''' </summary>
    Friend colStartup As Collection
    Friend cnfFile As String
    Friend lst As ListBox
    ''' <summary>
    ''' These flags come from nodes of those types whose File is empty; a node of such a type with a
    ''' non-empty File is handled as a normal entry and launched instead.
    ''' </summary>
    Friend autoinstall As Boolean = False
    Friend compressProgMdb As Boolean = False


    ''' <summary>
    ''' Read from the root's Active attribute; a missing or unreadable attribute counts as True, and
    ''' save writes it back as 1 or 0.
    ''' </summary>
    Friend active As Boolean = False
    ''' <summary>
    ''' Full path of System\prog.mdb, or empty when that file does not exist.
    ''' </summary>
    Friend fProg As String

    ''' <summary>
    ''' Initialisiert die Eigenschaften
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(appPath As String)
        Try
            Me.appPath = appPath
            init()
        Catch ex As Exception

        End Try

        ' fProg is set after the first init but before start mode, because start mode passes it to
        ' compressProg.
        Try
            fProg = appPath & "\System\prog.mdb"
            If Not IO.File.Exists(fProg) Then fProg = ""
        Catch ex As Exception

        End Try

        Try
            If active = True Then init(True)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Without start it rebuilds colStartup and the flags from the file; with start it leaves
    ''' colStartup alone and launches each entry the file holds, so edits not yet saved are not
    ''' launched.
    ''' </summary>
    Sub init(Optional start As Boolean = False)
        Try
            If start = False Then colStartup = New Collection
            Dim typ As enumStartUpTyp
            Dim fname As String
            Dim parameter As String
            Dim checkRunning As Boolean
            cnfFile = appPath & "\System\Startup.xml"
            If IO.File.Exists(cnfFile) = True Then
                Dim x As New Xml.XmlDocument
                ' With no resolver, Load does not fetch external resources such as DTDs that the
                ' document refers to.
                x.XmlResolver = Nothing
                x.Load(cnfFile)

                Try
                    ' save writes no XML declaration, so the first child is the StartUpFunctions
                    ' root element.
                    Dim act = CBool(x.ChildNodes.Item(0).SelectSingleNode("@Active").InnerText)
                    active = act
                Catch ex As Exception
                    active = True
                End Try

                ' A missing attribute makes SelectSingleNode return Nothing and InnerText throw,
                ' so each attribute falls back to none, empty or False on its own.
                For Each xNode As Xml.XmlNode In x.ChildNodes.Item(0).ChildNodes
                    Try
                        Dim k As String = xNode.SelectSingleNode("@Typ").InnerText
                        typ = CType([Enum].Parse(GetType(enumStartUpTyp), k), enumStartUpTyp)
                    Catch ex As Exception
                        typ = enumStartUpTyp.none
                    End Try

                    Try
                        fname = xNode.SelectSingleNode("@File").InnerText
                    Catch ex As Exception
                        fname = ""
                    End Try

                    Try
                        parameter = xNode.SelectSingleNode("@Parameter").InnerText
                    Catch ex As Exception
                        parameter = ""
                    End Try

                    Try
                        checkRunning = CBool(xNode.SelectSingleNode("@CheckRunning").InnerText)
                    Catch ex As Exception
                        checkRunning = False
                    End Try

                    If typ <> enumStartUpTyp.none And fname <> "" Then
                        If start = False Then
                            Dim data As New clsData(typ, fname, parameter, checkRunning)
                            ' A duplicate line replaces the earlier one and moves to the end of
                            ' the list.
                            If colStartup.Contains(data.ToString) Then colStartup.Remove(data.ToString)
                            colStartup.Add(data, data.ToString)
                        End If
                        Try
                            If start Then
                                ' Relative "#" paths are made absolute again, e.g. "#bin\x.exe"
                                ' with appPath "C:\App" becomes "C:\App\bin\x.exe".
                                If fname.StartsWith("#") Then fname = appPath & "\" & fname.Substring(1)
                                If parameter.StartsWith("#") Then parameter = appPath & "\" & parameter.Substring(1)

                                If checkRunning = True Then
                                    If Not isRunningProcess(fname) Then
                                        Process.Start(fname, parameter)
                                    End If
                                Else
                                    ' A failing start is caught inside the loop, so the following
                                    ' entries are still launched.
                                    Process.Start(fname, parameter)
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Else
                        ' Only entries without a file reach here; in start mode autoInstall does
                        ' nothing, while compressProgMdb runs compressProg even when fProg is
                        ' empty.
                        Select Case typ
                            Case enumStartUpTyp.autoInstall
                                If start Then
                                Else
                                    autoinstall = True
                                End If
                            Case enumStartUpTyp.compressProgMdb
                                If start Then
                                    compressProg(appPath, fProg)
                                Else
                                    compressProgMdb = True
                                End If
                        End Select
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Launches whatever the saved file holds, whether or not active is set.
    ''' </summary>
    Sub runStartup()
        Try
            init(True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' zielIndex is the 1-based position to insert before; 0 or -1 appends, and an equal entry
    ''' already in the list is removed first.
    ''' </summary>
    Public Sub add(typ As enumStartUpTyp, file As String, parameter As String, checkRunning As Boolean, Optional zielIndex As Integer = -1)
        Try
            Dim data As New clsData(typ, file, parameter, checkRunning)
            If colStartup.Contains(data.ToString) Then colStartup.Remove(data.ToString)
            If zielIndex > 0 Then
                colStartup.Add(data, data.ToString, zielIndex)
            Else
                colStartup.Add(data, data.ToString)
            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Flag entries go first with empty File, so init reads them back as flags; their empty
    ''' CheckRunning fails CBool and reads back as False.
    ''' </summary>
    Public Sub save()
        Try
            Dim txt As New System.Text.StringBuilder
            Dim count As Integer = 0
            If active = True Then count = 1
            txt.AppendLine("<StartUpFunctions Active=""" & count & """>")

            Try
                If autoinstall = True Then txt.AppendLine("<StartUp Typ=""" & clsStartup.enumStartUpTyp.autoInstall.ToString & """ File=""" & """ Parameter=""" & """ CheckRunning=""" & """ />")
                If compressProgMdb = True Then txt.AppendLine("<StartUp Typ=""" & clsStartup.enumStartUpTyp.compressProgMdb.ToString & """ File=""" & """ Parameter=""" & """ CheckRunning=""" & """ />")
            Catch ex As Exception

            End Try

            ' Entries are written in collection order, which becomes the launch order.
            For Each data As clsData In colStartup
                count += 1
                txt.AppendLine(data.ToString)
            Next

            txt.AppendLine("</StartUpFunctions>")

            ' Written aside first, so a failed write keeps the old list.
            IO.File.WriteAllText(cnfFile & ".tmp", txt.ToString)
            If IO.File.Exists(cnfFile) Then IO.File.Delete(cnfFile)
            IO.File.Move(cnfFile & ".tmp", cnfFile)

        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error Save StartUp File: " & cnfFile, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rows mirror colStartup in order, so row i of the list box is collection item i + 1, which
    ''' insStartup, moveStartup and delStartup rely on.
    ''' </summary>
    Public Sub fillLst(lst As ListBox)
        Try
            lst.Items.Clear()
        Catch ex As Exception

        End Try
        Try
            For Each data As clsData In colStartup
                lst.Items.Add(data.ToString)
            Next

        Catch ex As Exception

        End Try
    End Sub

    Friend Sub addStartup(lst As ListBox)
        Try
            If getStartup() Then fillLst(lst)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Inserting before item SelectedIndex + 1 puts the new entry in the selected row: with row 2
    ''' (0-based) selected, it becomes the third entry and the old one moves down.
    ''' </summary>
    Friend Sub insStartup(lst As ListBox)
        Try
            If lst.SelectedIndex < 0 Then Exit Sub
            If getStartup(lst.SelectedIndex + 1) Then fillLst(lst)
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub moveStartup(lst As ListBox)
        Try
            If lst.SelectedIndex < 0 Then Exit Sub
            Dim data As clsData = colStartup.Item(lst.SelectedIndex + 1)
            If data IsNot Nothing Then
                ' The title also shows the current line; an empty answer, which InputBox also
                ' returns on cancel, leaves the list unchanged.
                Dim newIndex As String = InputBox("Move to Line (" & lst.SelectedIndex + 1 & "):", (lst.SelectedIndex + 1).ToString, "")
                If newIndex <> "" Then
                    ' Non-numeric input throws and is swallowed. newI counts positions after the
                    ' entry has been removed, so moving entry 2 of 5 to 4 leaves it fourth; a line
                    ' past the others puts it last.
                    Dim newI As Integer = CInt(newIndex)
                    If newI > 0 Then
                        colStartup.Remove(data.ToString)
                        ' Add's Before argument must name an existing position, so a line beyond
                        ' the remaining entries appends instead.
                        If newI > colStartup.Count Then
                            colStartup.Add(data, data.ToString)
                        Else
                            colStartup.Add(data, data.ToString, newI)
                        End If
                        fillLst(lst)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The entry is found by its row, then removed by its key, which is the same clsData line.
    ''' </summary>
    Friend Sub delStartup(lst As ListBox)
        Try
            If lst.SelectedIndex < 0 Then Exit Sub
            Dim data As clsData = colStartup.Item(lst.SelectedIndex + 1)
            If data IsNot Nothing Then
                colStartup.Remove(data.ToString)
                fillLst(lst)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the parameter dialog and adds the chosen file as startExe or startBat by its
    ''' extension, in any case; other extensions add nothing and return False, so the caller does
    ''' not refill the list.
    ''' </summary>
    Private Function getStartup(Optional zielindex As Integer = -1) As Boolean
        getStartup = False
        Try
            Using frmP As New frmStartupParameter
            frmP.ShowDialog()
            If frmP.ok Then
                Try
                    If frmP.file <> "" Then
                        If IO.Path.GetExtension(frmP.file).ToUpper = ".EXE" Then
                            add(enumStartUpTyp.startExe, frmP.file, frmP.para, frmP.checkRunning, zielindex)
                            getStartup = True
                        End If
                        If IO.Path.GetExtension(frmP.file).ToUpper = ".BAT" Then
                            add(enumStartUpTyp.startBat, frmP.file, frmP.para, frmP.checkRunning, zielindex)
                            getStartup = True
                        End If


                    End If
                Catch ex As Exception

                End Try
            End If
            End Using

        Catch ex As Exception

        End Try

        Try
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Compares only the file name without extension, so "C:\App\x.exe" counts as running when any
    ''' process named "x" exists, from any folder.
    ''' </summary>
    Friend Function isRunningProcess(file As String) As Boolean
        isRunningProcess = False
        Try
            Dim p As Process
            Dim filename As String = IO.Path.GetFileNameWithoutExtension(file)
            Dim pa() As Process = Process.GetProcessesByName(filename)
            For Each p In pa
                isRunningProcess = True
            Next
        Catch ex As Exception

        End Try
    End Function


End Class
