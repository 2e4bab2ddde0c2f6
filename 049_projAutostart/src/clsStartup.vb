' Keeps an ordered list of programs and batch files to launch, loaded from and saved to a
' Startup.xml file under the application folder, and runs that list together with database
' maintenance steps. init works in two passes: with runAutostart False it rebuilds colStartup and
' the maintenance switches from the XML, and with runAutostart True it reads the same XML again
' and starts processes, runs Autostart.bat, and performs the deletion and compression steps;
' runStartup always calls the two passes in that order. Each entry is a clsData object whose XML
' text is at once its key in colStartup, its row in the list box and its line in the file, so list
' row n is collection item n+1. The stop and restart paths find running programs by file name and
' ask them to close, moving on to Kill after repeated tries, while Close asks once. State shared
' between calls lives in fields such as firstTime, restart and delTage, and in shared values such
' as res, countCopyMdbData and colCopyJob.
Option Explicit On
Option Strict On
Imports System.IO
Imports System.Xml

''' <summary>
''' Holds the configured start-up entries and the flags for the maintenance steps. An instance is
''' built with the application folder and is then driven by runStartup, runRestart, runStop, the
''' list-editing methods and Close.
''' </summary>
Class clsStartup

    ''' <summary>
    ''' init matches Typ attribute text against these member names with Enum.Parse, and ToString
    ''' writes the same names back, so renaming a member stops existing Startup.xml entries from
    ''' loading. Any member other than none is launched when its entry has a non-empty File. save
    ''' writes autoInstall, compressProgMdb and delTage with an empty File, so those entries take
    ''' the switch branch instead.
    ''' </summary>
    <Flags()> Enum enumStartUpTyp
        ''' <summary>
        ''' Fallback when the Typ attribute is missing or is not a member name. Entries of this type
        ''' are neither stored in colStartup nor run.
        ''' </summary>
        none = 0
        installCab = 1
        installExe = 2
        repairMdb = 3
        startExe = 4
        startBat = 5
        autoInstall = 6
        compressProgMdb = 7
        delTage = 8
    End Enum
    ''' <summary>
    ''' One start-up entry. Its ToString output serves as the collection key, the list-box text and
    ''' the saved XML line, so two entries whose fields are all equal count as a single entry.
    ''' </summary>
    Private Class clsData
        Friend typ As enumStartUpTyp
        Friend fname As String
        Friend parameter As String
        Friend checkRunning As Boolean
        Friend restartOff As Boolean

        ''' <summary>
        ''' A path under cStartup.appPath is stored in relative form with a leading '#', and the
        ''' comparison ignores case. For example, with appPath C:\App, the path C:\app\Bin\x.exe
        ''' becomes #Bin\x.exe. init, testProcessesRunning and killProcessesRunning expand the '#'
        ''' back to appPath plus a backslash. When cStartup is Nothing, or when a path is Nothing
        ''' and ToUpper throws, the values are kept as given.
        ''' </summary>
        Sub New(ByVal typ As enumStartUpTyp, ByVal fname As String, ByVal parameter As String, ByVal checkRunning As Boolean, ByVal restartOff As Boolean)
            Try
                If Not cStartup Is Nothing Then
                    ' The appended backslash keeps a sibling folder such as C:\AppOld from
                    ' matching C:\App. The Remove call then cuts appPath's length plus one
                    ' character.
                    If fname.ToUpper().StartsWith(cStartup.appPath.ToUpper() + "\") Then
                        fname = fname.Remove(0, cStartup.appPath.Length + 1)
                        fname = "#" + fname
                    End If
                    If parameter.ToUpper().StartsWith(cStartup.appPath.ToUpper() + "\") Then
                        parameter = parameter.Remove(0, cStartup.appPath.Length + 1)
                        parameter = "#" + parameter
                    End If
                End If
            Catch ex As Exception

            End Try
            ' This step is in its own Try, so the fields are still set when the path rewriting
            ' above failed.
            Try
                Me.typ = typ
                Me.fname = fname
                Me.parameter = parameter
                Me.checkRunning = checkRunning
                Me.restartOff = restartOff
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Builds the element that save writes. SecurityElement.Escape turns characters such as
        ''' &amp; and quotes into XML entities. The two Booleans become 1 or 0, which CBool reads
        ''' back as True and False in init. Because this text is the collection key, changing a
        ''' field of a stored entry leaves the entry under its old key.
        ''' </summary>
        Function ToString() As String
            Dim ret As String = ""
            Try
                Dim i As Integer = 0
                If checkRunning Then i = 1
                Dim j As Integer = 0
                If restartOff Then j = 1
                ret = "<StartUp Typ=" & Chr(34) & typ.ToString & Chr(34) & " File=" & Chr(34) & System.Security.SecurityElement.Escape(fname) & Chr(34) & " Parameter=" & Chr(34) & System.Security.SecurityElement.Escape(parameter) & Chr(34) & " CheckRunning=" & Chr(34) & i & Chr(34) & " RestartOff=" & Chr(34) & j & Chr(34) & "/>"
            Catch ex As Exception

            End Try
            Return ret
        End Function

    End Class

    ''' <summary>
    ''' Expected without a trailing backslash, because every path built from it appends one.
    ''' </summary>
    Friend appPath As String
    ''' <summary>
    ''' Ordered, 1-based VB Collection of clsData, keyed by each entry's ToString text. Each
    ''' configuration pass in init replaces it with a new Collection.
    ''' </summary>
    Friend colStartup As Collection
    ''' <summary>
    ''' Startup.xml inside the System subfolder when that folder exists, otherwise directly in
    ''' appPath. The constructor chooses it once.
    ''' </summary>
    Friend cnfFile As String
    Friend lst As ListBox
    ''' <summary>
    ''' The configuration pass of init sets these two switches from the matching entries, and save
    ''' writes them back as switch entries.
    ''' </summary>
    Friend autoinstall As Boolean = False
    Friend compressProgMdb As Boolean = False
    ''' <summary>
    ''' Taken from the root Active attribute. When the attribute is missing or cannot be converted,
    ''' init uses True. When it is False, the run pass starts nothing.
    ''' </summary>
    Friend startupOnOff As Boolean = False
    ''' <summary>
    ''' The constructor sets these three database paths. Each stays '' when its file did not exist
    ''' at that time, and Close skips a path left as ''.
    ''' </summary>
    Friend fProg As String
    Friend fStorage As String
    Friend fProductionLog As String

    ''' <summary>
    ''' Stays True until the first run pass of init completes. It limits setFastStart and the
    ''' Autostart.bat run to that first run. The delTage and compressProgMdb steps also run later
    ''' whenever restart is set.
    ''' </summary>
    Friend firstTime As Boolean = True
    ''' <summary>
    ''' Set only while runStartup runs. It picks the restart log text and lets the maintenance steps
    ''' run again after the first run.
    ''' </summary>
    Friend restart As Boolean = False
    ''' <summary>
    ''' Limits read from the DelTage attribute in the form 'delTage#delFertig'; for example, '30#7'
    ''' gives 30 and 7. A value of 0 skips the matching deletion, and save writes the entry when
    ''' either value is above 0.
    ''' </summary>
    Friend delTage As Integer = 0
    Friend delFertig As Integer = 0
    Friend settingInfo As String
    ''' <summary>
    ''' Makes Close act only once, whichever branch it takes.
    ''' </summary>
    Private isClosed As Boolean = False
    ''' <summary>
    ''' When True, Close only writes a log line and leaves the started programs running.
    ''' </summary>
    Friend unloadIt As Boolean = False

    ''' <summary>
    ''' The order of the steps matters. The message and resource helpers come first, because later
    ''' steps log or read text through them. appPath and cnfFile must be set before init reads the
    ''' configuration, and the database files are looked up last. Each step has its own Try, so one
    ''' failing step does not stop the rest.
    ''' </summary>
    Sub New(ByVal appPath As String)
        Try
            If cMsg Is Nothing Then cMsg = New clsMsg()
        Catch ex As Exception
        End Try
        Try
            If res Is Nothing Then res = New clsResource(appPath)
        Catch ex As Exception
        End Try
        Try
            ' If res could not be created, res is Nothing here, so this call throws and is
            ' skipped.
            res.loadResourceDB()
        Catch ex As Exception
        End Try
        Try
            Dim str As String
            ' These pairs give each key a default text through resStr and an English text through
            ' setLanguageResStr for LG_English. Their return values go into str and are discarded.
            ' Only the four lookups after them are kept, in sDays, sRunning, sFreeZero and
            ' sMemUse, and res.Save() is called once after all of them.
            str = res.resStr("Möchten Sie alle Applikationen stoppen?", clsResourceKeys.applText.ToString("StopAppl"))
            str = res.resStr("Möchten Sie alle Applikationen neu starten?", clsResourceKeys.applText.ToString("RestartAppl"))
            str = res.resStr("Die Datenbank sollte komprimiert werden!" & vbCrLf & "Wollen Sie neu starten?", clsResourceKeys.applText.ToString("DatabaseLimit"))
            str = res.resStr("Die Datenbank sollte komprimiert werden!!", clsResourceKeys.applText.ToString("DatabaseLimitHint"))
            str = res.resStr("Bitte starten Sie den Rechner neu!", clsResourceKeys.applText.ToString("RestartYourComputer"))

            str = res.setLanguageResStr("Will you stop all application?", clsResourceKeys.applText.ToString("StopAppl"), res.getLangStr(clsConnBuilder.enumLanguageID.LG_English))
            str = res.setLanguageResStr("Will you restart all application?", clsResourceKeys.applText.ToString("RestartAppl"), res.getLangStr(clsConnBuilder.enumLanguageID.LG_English))
            str = res.setLanguageResStr("The database should be compressed!" & vbCrLf & "Will you restart all application?", clsResourceKeys.applText.ToString("DatabaseLimit"), res.getLangStr(clsConnBuilder.enumLanguageID.LG_English))
            str = res.setLanguageResStr("Please restart your Computer!", clsResourceKeys.applText.ToString("RestartYourComputer"), res.getLangStr(clsConnBuilder.enumLanguageID.LG_English))

            str = res.resStr("Error's found in ", clsResourceKeys.applText.ToString("ErrFound"))
            str = res.resStr("Please reload Job ", clsResourceKeys.applText.ToString("ReloadJob"))

            str = res.resStr("Tag(e)", clsResourceKeys.applText.ToString("Days"))
            str = res.resStr("aktiv", clsResourceKeys.applText.ToString("running"))
            str = res.resStr("durchgehend frei", clsResourceKeys.applText.ToString("FreeZero"))
            str = res.resStr("% Speicher belegt", clsResourceKeys.applText.ToString("MemoryInUse"))

            str = res.setLanguageResStr("Day(s)", clsResourceKeys.applText.ToString("Days"), res.getLangStr(clsConnBuilder.enumLanguageID.LG_English))
            str = res.setLanguageResStr("running", clsResourceKeys.applText.ToString("running"), res.getLangStr(clsConnBuilder.enumLanguageID.LG_English))
            str = res.setLanguageResStr("Free & Zero Paged", clsResourceKeys.applText.ToString("FreeZero"), res.getLangStr(clsConnBuilder.enumLanguageID.LG_English))
            str = res.setLanguageResStr("% Memory in use", clsResourceKeys.applText.ToString("MemoryInUse"), res.getLangStr(clsConnBuilder.enumLanguageID.LG_English))

            sDays = res.resStr("Day(s)", clsResourceKeys.applText.ToString("Days"))
            sRunning = res.resStr("running", clsResourceKeys.applText.ToString("running"))
            sFreeZero = res.resStr("Free & Zero Paged", clsResourceKeys.applText.ToString("FreeZero"))
            sMemUse = res.resStr("% Memory in use", clsResourceKeys.applText.ToString("MemoryInUse"))

            res.Save()
        Catch ex As Exception
        End Try
        Try
            msgboxComm("***>>>> Load projAutostart.exe... Path " & appPath, False)
        Catch ex As Exception
        End Try
        Try

            ' The presence of a System subfolder decides where Startup.xml lives. For example,
            ' C:\App with a System folder gives C:\App\System\Startup.xml.
            If Directory.Exists(appPath + "\System") Then
                cnfFile = appPath & "\System\Startup.xml"
            Else
                cnfFile = appPath & "\Startup.xml"
            End If
            Me.appPath = appPath

            ' Loads the configuration only. Without the runAutostart argument, nothing is started
            ' here.
            init()
        Catch ex As Exception

        End Try
        Try
            ' The three databases are always looked for under System, regardless of where
            ' Startup.xml was found. The file size is appended only to the log line of each file
            ' that was found.
            fProg = appPath + "\System\prog.mdb"
            If Not System.IO.File.Exists(fProg) Then
                fProg = ""
            Else
                msgboxComm("   => Found " & fProg & getFileSizeStr(fProg), False)
            End If
            fStorage = appPath + "\System\Storage.mdb"
            If Not System.IO.File.Exists(fStorage) Then
                fStorage = ""
            Else
                msgboxComm("   => Found " & fStorage & getFileSizeStr(fStorage), False)
            End If
            fProductionLog = appPath + "\System\ProductionLog.mdb"
            If Not System.IO.File.Exists(fProductionLog) Then
                fProductionLog = ""
            Else
                msgboxComm("   => Found " & fProductionLog & getFileSizeStr(fProductionLog), False)
            End If

        Catch ex As Exception
        End Try
        Try
            closeStatusForm()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes settingInfo for appPath through getSettings. The same call also runs on every
    ''' configuration pass of init and after every save.
    ''' </summary>
    Friend Sub getInfoSettings()
        Try
            getSettings(appPath, settingInfo)
        Catch ex As Exception
        End Try
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Works in two modes chosen by runAutostart. With False, it clears colStartup and the switch
    ''' fields, refreshes settingInfo, and rebuilds them from Startup.xml. With True, it reads the
    ''' file again and acts on each entry in file order, using fields set by an earlier False call,
    ''' such as delTage, delFertig and colStartup. A missing or unloadable Startup.xml leaves the
    ''' list empty and nothing to run.
    ''' </summary>
    Private Sub init(Optional ByVal runAutostart As Boolean = False)
        Dim typ As enumStartUpTyp
        Dim fname As String
        Dim parameter As String
        Dim checkRunning As Boolean
        Dim restartOff As Boolean
        Dim cl As clsData
        ' Per-entry values parsed from the DelTage attribute. Only the delTage switch entry uses
        ' them, and only in the configuration pass.
        Dim days As Integer = 0
        Dim fertigDays As Integer = 0
        ' Used for two things: the Autostart.bat path tried in the autoInstall case, and the
        ' running-program names that testProcessesRunning writes for the maintenance messages.
        Dim accessData As String = ""
        ' A Static local keeps its value between calls on this instance, so the first-load message
        ' is written only once.
        Static firstLoad As Boolean = True
        Try
            days = 0
            fertigDays = 0
            accessData = ""
            If runAutostart Then
                showStatus(("Running startup!"), True)
                If firstTime Then
                    msgboxComm("===> Start Autostart-Processes firsttime...!", False)
                    Try
                        ' Runs only on the very first run pass of this instance, before any entry
                        ' is started.
                        setFastStart()
                    Catch ex As Exception

                    End Try
                Else
                    If restart Then
                        msgboxComm("=> Start Autostart-Processes (restart)...!", False)
                    Else
                        msgboxComm("=> Start Autostart-Processes...!", False)
                    End If

                End If
            Else
                If firstTime Then
                    If firstLoad Then
                        firstLoad = False
                        msgboxComm("===> Load Autostart-Configuration firsttime...!", False)
                    End If
                Else
                End If
            End If
            ' The configuration pass resets everything derived from the file, so entries removed
            ' from Startup.xml do not survive a reload.
            If Not runAutostart Then
                colStartup = New Collection
                autoinstall = False
                compressProgMdb = False
                delTage = 0
                delFertig = 0
                Try
                    getSettings(appPath, settingInfo)
                Catch ex As Exception

                End Try

            End If
            If File.Exists(cnfFile) Then
                Dim xmlDoc As New XmlDocument()     '   XmlDoc
                xmlDoc.Load(cnfFile)
                Try
                    ' CBool accepts the '1' or '0' that save writes, and also 'True' or 'False'.
                    ' For a missing attribute, SelectSingleNode returns Nothing, so InnerText
                    ' throws and the default of True applies.
                    startupOnOff = CBool(xmlDoc.ChildNodes(0).SelectSingleNode("@Active").InnerText)
                Catch ex As Exception
                    startupOnOff = True
                End Try
                If runAutostart Then
                    ' A disabled list stops the run pass before any entry, switch entries
                    ' included, is processed. The configuration pass still loads everything, so
                    ' the list can still be edited.
                    If Not startupOnOff Then
                        msgboxComm("=> Autostart is disabled...!", False)
                        Try
                            closeStatusForm()
                        Catch ex As Exception
                        End Try
                        Return
                    End If
                End If
                ' Every child of the root counts as an entry, whatever its element name. Each
                ' attribute is read in its own Try, so a missing or bad attribute falls back to
                ' its default without losing the rest of the entry.
                For Each node As XmlNode In xmlDoc.ChildNodes(0).ChildNodes
                    Try
                        Dim typStr As String = node.SelectSingleNode("@Typ").InnerText
                        ' Enum.Parse accepts an exact, case-sensitive member name such as
                        ' 'startExe', or numeric text such as '4'. Any other text makes the type
                        ' none.
                        typ = CType([Enum].Parse(GetType(enumStartUpTyp), typStr), enumStartUpTyp)
                    Catch ex As Exception
                        typ = enumStartUpTyp.none
                    End Try
                    Try
                        fname = node.SelectSingleNode("@File").InnerText
                    Catch ex As Exception
                        fname = ""
                    End Try
                    Try
                        parameter = node.SelectSingleNode("@Parameter").InnerText
                    Catch ex As Exception
                        parameter = ""
                    End Try
                    Try
                        checkRunning = CBool(node.SelectSingleNode("@CheckRunning").InnerText)
                    Catch ex As Exception
                        checkRunning = False
                    End Try
                    Try
                        restartOff = CBool(node.SelectSingleNode("@RestartOff").InnerText)
                    Catch ex As Exception
                        restartOff = False
                    End Try
                    Dim dazu As String
                    Try
                        dazu = node.SelectSingleNode("@DelTage").InnerText
                        ' DelTage holds two numbers joined by '#'. '30#7' gives days 30 and
                        ' fertigDays 7, '30' gives 30 and 0, and any parts after the second are
                        ' ignored. Non-numeric text or a missing attribute makes CInt or InnerText
                        ' throw, which sets both to 0.
                        Dim ds() As String = dazu.Split(CType("#", Char))
                        Select Case ds.GetLength(0)
                            Case 0
                                days = 0
                                fertigDays = 0
                            Case 1
                                days = CInt(ds(0))
                                fertigDays = 0
                            Case 2
                                days = CInt(ds(0))
                                fertigDays = CInt(ds(1))
                            Case Else
                                days = CInt(ds(0))
                                fertigDays = CInt(ds(1))
                        End Select

                    Catch ex As Exception
                        days = 0
                        fertigDays = 0
                    End Try
                    ' Any type other than none with a non-empty File is treated as a program to
                    ' start. The switch entries that save writes have File='', so they reach the
                    ' Select below.
                    If CBool(typ) And fname <> "" Then
                        If Not runAutostart Then
                            cl = New clsData(typ, fname, parameter, checkRunning, restartOff)
                            ' Removing an identical key first means a line repeated in the file
                            ' leaves one entry, placed where its last copy appears.
                            If colStartup.Contains(cl.ToString()) Then
                                colStartup.Remove(cl.ToString())
                            End If
                            colStartup.Add(cl, cl.ToString())
                        End If
                        Try

                            If runAutostart Then

                                ' Expands the relative '#' form: with appPath C:\App, '#Bin\x.exe'
                                ' becomes C:\App\Bin\x.exe. The parameter is expanded the same
                                ' way.
                                If fname.StartsWith("#") Then
                                    fname = appPath & "\" & fname.Substring(1)
                                End If
                                If parameter.StartsWith("#") Then
                                    parameter = appPath & "\" & parameter.Substring(1)
                                End If
                                ' The missing file is only logged here. StartProcess checks again,
                                ' then logs and returns without starting.
                                If Not File.Exists(fname) Then
                                    msgboxComm("!**** Error StartUp File not found! " & "  " & fname, True)
                                End If

                                ' With checkRunning, an entry is skipped when any process with the
                                ' same base name is already running, whatever its folder. Without
                                ' checkRunning, another copy is started on every run pass.
                                If checkRunning Then
                                    If Not isRunningProcess(fname) Then
                                        StartProcess(fname, parameter)
                                    End If
                                Else
                                    StartProcess(fname, parameter)
                                End If

                            End If
                        Catch ex As Exception
                        End Try
                    Else
                        Select Case typ
                            Case enumStartUpTyp.autoInstall
                                If runAutostart Then
                                    If firstTime Then
                                        Try
                                            ' Looks for Autostart.bat in appPath, then in System,
                                            ' then in Shell, and runs the first one found. The run
                                            ' waits for the batch to finish before the next entry
                                            ' is processed. The Shell path is tried without an
                                            ' existence check, and StartProcessWait logs it as not
                                            ' found when it is absent.
                                            accessData = appPath & "\Autostart.bat"
                                            If File.Exists(accessData) Then
                                                If Not isRunningProcess(accessData) Then
                                                    StartProcessWait(accessData, "")
                                                End If
                                            Else
                                                accessData = appPath & "\System\Autostart.bat"
                                                If File.Exists(accessData) Then
                                                    If Not isRunningProcess(accessData) Then
                                                        StartProcessWait(accessData, "")
                                                    End If
                                                Else
                                                    accessData = appPath & "\Shell\Autostart.bat"
                                                    If Not isRunningProcess(accessData) Then
                                                        StartProcessWait(accessData, "")
                                                    End If
                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Else
                                    autoinstall = True
                                End If
                            Case enumStartUpTyp.delTage
                                If runAutostart Then
                                    ' Maintenance runs on the first run pass or during a restart;
                                    ' a later plain runStartup skips it.
                                    If firstTime Or restart Then
                                        Try
                                            ' Resets the per-run copy counter and job list, which
                                            ' the compressProgMdb step reads later in the same
                                            ' run.
                                            countCopyMdbData = 0
                                            colCopyJob.Clear()
                                        Catch ex As Exception
                                        End Try

                                        ' testProcessesRunning also fills accessData with the
                                        ' names of the running entries, for the message in the
                                        ' Else branch.
                                        If Not testProcessesRunning(accessData) Then    ' nur wenn MDB nicht von Prozessen gebraucht wird!!
                                            runSettingjobs(appPath, fProg)
                                            Try
                                                ' copyMdbData is cleared so that a non-empty value
                                                ' after testProgMdb comes from this call. In that
                                                ' case the data is copied, the copy is counted in
                                                ' countCopyMdbData, and the events are exported.
                                                copyMdbData = ""
                                                testProgMdb(fProg, False)
                                                If copyMdbData <> "" Then
                                                    copyMDB(fProg, copyMdbData)
                                                    countCopyMdbData += 1S
                                                    Try
                                                        exportEvents()
                                                    Catch ex As Exception

                                                    End Try
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            ' Both limits come from the configuration pass, and 0
                                            ' skips the matching calls. For example, an entry of
                                            ' '0#5' runs only delProgFertig on prog.mdb.
                                            If delTage > 0 Then
                                                delTermin(delTage, fProg, "LosNamen", "LosName", "LadeDatum", True)
                                                delTermin(delTage, fProg, "Druckdaten", "LosName", "LadeDatum", False)

                                                delTermin(delTage, fStorage, "JoData", "JobName", "LoadDate", True)

                                                delProductionLog(fProductionLog)
                                            End If
                                            If delFertig > 0 Then
                                                delProgFertig(delFertig, fProg)
                                            End If
                                        Else
                                            msgboxComm("!**** Error Start projAutostart.exe... Prevent from delTermin while processes running...! " & accessData, False)
                                        End If
                                    End If
                                Else
                                    ' In the configuration pass the limits are only remembered;
                                    ' nothing is deleted until the run pass.
                                    delTage = days
                                    delFertig = fertigDays
                                End If
                            Case enumStartUpTyp.compressProgMdb
                                If runAutostart Then
                                    ' Same first-run-or-restart rule and the same running-program
                                    ' guard as the delTage step.
                                    If firstTime Or restart Then
                                        If Not testProcessesRunning(accessData) Then
                                            Try
                                                copyMdbData = ""
                                                compressMDB(fProg)
                                            Catch : End Try
                                            Try
                                                testProgMdb(fProg, False)
                                            Catch : End Try
                                            Try
                                                ' When the delTage step already made a copy in this
                                                ' run, countCopyMdbData is nonzero and the copy is
                                                ' not repeated here. save writes delTage before
                                                ' compressProgMdb, so files written by save run the
                                                ' two steps in that order.
                                                If countCopyMdbData <> 0 Then
                                                    copyMdbData = ""
                                                End If
                                                ' After a copy, prog.mdb is compressed and tested
                                                ' once more before the events are exported.
                                                If copyMdbData <> "" Then
                                                    copyMDB(fProg, copyMdbData)
                                                    compressMDB(fProg)
                                                    testProgMdb(fProg, False)
                                                    Try
                                                        exportEvents()
                                                    Catch ex As Exception

                                                    End Try
                                                End If
                                            Catch : End Try

                                            Try
                                                compressMDB(fStorage)
                                            Catch : End Try
                                            Try
                                                compressMDB(fProductionLog)
                                            Catch : End Try

                                            Try
                                                ' Builds one message listing every colCopyJob entry
                                                ' that has no '#'. Entries containing '#' are left
                                                ' out of the list, but they still cause the message
                                                ' to appear.
                                                If colCopyJob.Count > 0 Then
                                                    Dim msg As String = ""
                                                    msg = msg & res.resStr("Error's found in ", clsResourceKeys.applText.ToString("ErrFound")) & Path.GetFileName(fProg) & vbCrLf
                                                    msg = msg & res.resStr("Please reload Job ", clsResourceKeys.applText.ToString("ReloadJob")) & vbCrLf
                                                    For Each s As String In colCopyJob
                                                        If Not s.Contains("#") Then
                                                            msg = msg & "   " & s & vbCrLf
                                                        End If
                                                    Next
                                                    msgboxComm(msg, True)
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        Else
                                            msgboxComm("!**** Start projAutostart.exe... Prevent from compression while processes running...! " & accessData, False)
                                        End If
                                    End If
                                Else
                                    ' In the configuration pass the switch is only remembered, so
                                    ' that save writes it back.
                                    compressProgMdb = True
                                End If

                            Case Else

                        End Select
                    End If
                Next
            End If

        Catch ex As Exception
        End Try
        ' firstTime is cleared only here, after a run pass, so the first-time actions happen on
        ' the first run even after several configuration loads. A run that stops early because
        ' Active is 0 returns before this point and leaves firstTime True.
        Try
            If runAutostart Then
                If firstTime Then
                    firstTime = False
                    msgboxComm("===> End Autostart-Processes firsttime...!", False)
                Else
                    If restart Then
                        msgboxComm("=> End Autostart-Processes (restart)...!", False)
                    Else
                        msgboxComm("=> End Autostart-Processes ...!", False)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            closeStatusForm()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the program of any colStartup entry is running, checked by base name. pro
    ''' receives the names, each preceded by a space, for example ' a.exe b.exe'. Unlike
    ''' killProcessesRunning, it also checks entries with restartOff.
    ''' </summary>
    Private Function testProcessesRunning(ByRef pro As String) As Boolean
        Dim processesRunning As Boolean = False
        pro = ""
        Try
            For Each cl As clsData In colStartup
                Try
                    Dim fname As String = cl.fname
                    If fname.StartsWith("#") Then
                        fname = appPath & "\" & fname.Substring(1)
                    End If
                    If fname <> "" Then
                        If isRunningProcess(fname) Then
                            processesRunning = True
                            pro = pro & " " & Path.GetFileName(fname)
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception
        End Try
        Return processesRunning
    End Function
    ''' <summary>
    ''' Asks an OK/Cancel question unless msg is False, stops the programs, then reloads and runs
    ''' the configuration with restart set, so the maintenance steps run again. The start-up runs
    ''' even when some programs could not be stopped. The result is True only when every program
    ''' stopped, and False on Cancel.
    ''' </summary>
    Public Function runRestart(Optional ByVal msg As Boolean = True) As Boolean
        Dim ret As Boolean = False
        Try
            Dim msgBoxErg As MsgBoxResult = MsgBoxResult.Ok
            If msg Then
                Dim msgStr As String = ""
                msgStr = res.resStr("Möchten Sie alle Applikationen neu starten?", clsResourceKeys.applText.ToString("RestartAppl"))
                msgBoxErg = MsgBox(msgStr, MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
            End If
            Try
                If msgBoxErg = MsgBoxResult.Ok Then

                    Dim pro As String = ""
                    msgboxComm("=> Restart Processes ...!", False)
                    If killProcessesRunning(pro) Then
                        runStartup(True)
                        ret = True
                    Else
                        runStartup(True)
                        msgboxComm("Sorry ... Process(es) " & pro & " could not be stopped!", True)
                    End If

                    closeStatusForm()

                End If

            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Uses the same confirmation and stop as runRestart but starts nothing again. The result is
    ''' True only when killProcessesRunning reports that nothing is left running.
    ''' </summary>
    Public Function runStop(Optional ByVal msg As Boolean = True) As Boolean
        Dim ret As Boolean = False
        Try
            Dim msgBoxErg As MsgBoxResult = MsgBoxResult.Ok
            If msg Then
                Dim msgStr As String = ""
                msgStr = res.resStr("Möchten Sie alle Applikationen stoppen?", clsResourceKeys.applText.ToString("StopAppl"))
                msgBoxErg = MsgBox(msgStr, MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
            End If
            Try
                If msgBoxErg = MsgBoxResult.Ok Then

                    Dim pro As String = ""
                    msgboxComm("=> Stop Processes ...!", False)
                    If killProcessesRunning(pro) Then
                        ret = True
                    Else
                        msgboxComm("Sorry ... Process(es) " & pro & " could not be stopped!", True)
                    End If
                    Try
                        closeStatusForm()
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Repeats passes over colStartup, skipping restartOff entries, and over a fixed list of server
    ''' programs until a pass finds none of them running. Passes 1 to 10 ask for a normal close, and
    ''' passes 11 to 20 kill. pro is rebuilt on each pass, so it is '' and the result True as soon
    ''' as a pass finds nothing. After 20 passes that still find programs, the result is False.
    ''' </summary>
    Private Function killProcessesRunning(ByRef pro As String) As Boolean
        '   check until files ar not used, if used kill process
        Dim colProcess As New Collection
        Dim file As String
        Dim cntr As Short = 0
        Dim proName As String = ""
        Dim forceKill As Boolean = False
        ' A local flag, separate from the field. For colStartup entries it is true on the first
        ' pass and on every forced pass, so the '/Stop' request and the stop log line are not
        ' repeated on each normal retry.
        Dim firstTime As Boolean = True
        killProcessesRunning = False
        Do
            pro = ""
            Try
                For Each cl As clsData In colStartup
                    Try
                        file = cl.fname
                        If file.StartsWith("#") Then
                            file = appPath & "\" & file.Substring(1)
                        End If
                        If file <> "" Then
                            If Not cl.restartOff Then
                                If isRunningProcess(file) Then
                                    showStatus("Kill Process!  " & file, True)
                                    If killRunningProcess(file, forceKill, firstTime) Then
                                        proName = Path.GetFileName(file)
                                        If Not pro.Contains(proName) Then
                                            pro = pro & " " & proName
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next

            Catch ex As Exception
            End Try

            Try
                ' These names are checked on every pass in addition to colStartup, always with
                ' first=True, so their stop line is logged on each pass.
                colProcess.Add("projServerManager.exe")
                colProcess.Add("projServerAccess.exe")
                colProcess.Add("projServerQUAMEVEX.exe")
                colProcess.Add("projServerPrint.exe")
                colProcess.Add("projServerProd.exe")
                colProcess.Add("projServerProdStat.exe")
                colProcess.Add("projServerProfildat.exe")
                colProcess.Add("projServerSocket.exe")
                colProcess.Add("projServerStahlQUAMEVEX.exe")
                colProcess.Add("projServerXMLProd.exe")
            Catch ex As Exception
            End Try

            Try
                For Each file In colProcess
                    If isRunningProcess((file)) Then
                        showStatus("Kill Process!  " & file, True)
                        If killRunningProcess(file, forceKill, True) Then
                            proName = Path.GetFileName(file)
                            If Not pro.Contains(proName) Then
                                pro = pro & " " & proName
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            Try

                ' Each pass that found a program is followed by a one-second pause. At 10 passes
                ' the loop switches to Kill, and at 20 it gives up.
                If pro <> "" Then
                    firstTime = False
                    System.Threading.Thread.Sleep(1000)
                    cntr = CShort(cntr + 1S)
                    If cntr < 10 Then
                        ' nextProcess sits just before Loop, so the jump starts the next pass.
                        ' Exit Do is reached when nothing was found or all 20 passes are used.
                        GoTo nextProcess
                    ElseIf cntr < 20 Then
                        forceKill = True
                        firstTime = True
                        GoTo nextProcess
                    End If
                End If
            Catch ex As Exception
            End Try

            Exit Do
nextProcess:
        Loop
        If pro = "" Then
            killProcessesRunning = True
        Else
            killProcessesRunning = False
        End If
    End Function
    ''' <summary>
    ''' A single pass used by Close. It asks every colStartup program, restartOff ones included, and
    ''' a longer fixed list to close their main window, with no retry and no kill. The result is
    ''' True only when none of them was running.
    ''' </summary>
    Private Function closeProcessesRunning(ByRef pro As String) As Boolean
        '   check until files ar not used, if used close process
        Dim colProcess As New Collection
        Dim file As String
        Dim cntr As Short = 0
        Dim proName As String = ""
        Dim forceKill As Boolean = False
        Dim firstTime As Boolean = True
        closeProcessesRunning = False
        pro = ""
        Try
            For Each cl As clsData In colStartup
                Try
                    file = cl.fname
                    If file.StartsWith("#") Then
                        file = appPath & "\" & file.Substring(1)
                    End If
                    If file <> "" Then
                        If isRunningProcess(file) Then
                            If closeRunningProcess(file) Then
                                proName = Path.GetFileName(file)
                                If Not pro.Contains(proName) Then
                                    pro = pro & " " & proName
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception
        End Try

        Try
            colProcess.Add("projServerManager.exe")
            colProcess.Add("projServerAccess.exe")
            colProcess.Add("projServerQUAMEVEX.exe")
            colProcess.Add("projServerPrint.exe")
            colProcess.Add("projServerProd.exe")
            colProcess.Add("projServerProdStat.exe")
            colProcess.Add("projServerProfildat.exe")
            colProcess.Add("projServerSocket.exe")
            colProcess.Add("projServerStahlQUAMEVEX.exe")
            colProcess.Add("projServerXMLProd.exe")
            colProcess.Add("projFileServer.exe")
            colProcess.Add("projXMLServer.exe")
            colProcess.Add("projServerBAZDaten.exe")
            colProcess.Add("projServerCopyData.exe")
            colProcess.Add("projServerfeedback.exe")

            colProcess.Add("projnetwritebab.exe")
            colProcess.Add("projnetprintlabel.exe")
            colProcess.Add("projnetwriteprofil.exe")
            colProcess.Add("projnetxmlloader.exe")
        Catch ex As Exception
        End Try

        Try
            For Each file In colProcess
                If isRunningProcess((file)) Then
                    If closeRunningProcess(file) Then
                        proName = Path.GetFileName(file)
                        If Not pro.Contains(proName) Then
                            pro = pro & " " & proName
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        If pro = "" Then
            closeProcessesRunning = True
        Else
            closeProcessesRunning = False
        End If
    End Function
    ''' <summary>
    ''' Always loads the configuration before running it, so a changed Startup.xml takes effect.
    ''' restart is held True only for the duration of these two calls.
    ''' </summary>
    Public Sub runStartup(Optional ByVal restartApps As Boolean = False)
        restart = restartApps
        Try
            init(False)
        Catch ex As Exception

        End Try
        Try
            init(True)
        Catch ex As Exception

        End Try
        restart = False
    End Sub
    ''' <summary>
    ''' Adds an entry, or replaces one with identical text. A zielIndex above 0 inserts the entry
    ''' before that 1-based position, so 1 puts it first, while 0 or -1 appends it. Because a
    ''' duplicate is removed first, the positions after it shift down by one before the insert.
    ''' </summary>
    Public Sub add(ByVal typ As enumStartUpTyp, ByVal file As String, ByVal parameter As String, ByVal checkRunning As Boolean, ByVal restartOff As Boolean, Optional ByVal zielIndex As Integer = -1)
        Try
            Dim cl As New clsData(typ, file, parameter, checkRunning, restartOff)
            If colStartup.Contains(cl.ToString()) Then
                colStartup.Remove(cl.ToString())
            End If
            If zielIndex > 0 Then
                colStartup.Add(cl, cl.ToString(), zielIndex)

            Else
                colStartup.Add(cl, cl.ToString())

            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Writes the switch entries first, in a fixed order (autoInstall, delTage, compressProgMdb),
    ''' then every entry in list order. Because init runs entries in file order, this order decides
    ''' the run order. The switch entries carry empty CheckRunning and RestartOff values, which
    ''' CBool cannot convert, so init reads them as False. settingInfo is refreshed afterwards.
    ''' </summary>
    Public Sub save()
        Try
            Dim str As New System.Text.StringBuilder
            Dim id As Integer = 0
            Dim active As Integer = 0
            If startupOnOff Then active = 1
            str.AppendLine("<StartUpFunctions Active=" & Chr(34) & active & Chr(34) & ">")
            Try
                If autoinstall Then
                    str.AppendLine("<StartUp Typ=" & Chr(34) & enumStartUpTyp.autoInstall.ToString() & Chr(34) & " File=" & Chr(34) & Chr(34) & " Parameter=" & Chr(34) & Chr(34) & " CheckRunning=" & Chr(34) & Chr(34) & " RestartOff=" & Chr(34) & Chr(34) & " />")
                End If
                If delTage > 0 Or delFertig > 0 Then
                    ' The limits are joined as 'delTage#delFertig'; for example, 30 and 0 give
                    ' '30#0', which init splits back.
                    str.AppendLine("<StartUp Typ=" & Chr(34) & enumStartUpTyp.delTage.ToString() & Chr(34) & " DelTage=" & Chr(34) & delTage.ToString() & "#" & delFertig.ToString() & Chr(34) & " File=" & Chr(34) & Chr(34) & " Parameter=" & Chr(34) & Chr(34) & " CheckRunning=" & Chr(34) & Chr(34) & " RestartOff=" & Chr(34) & Chr(34) & " />")
                End If
                If compressProgMdb Then
                    str.AppendLine("<StartUp Typ=" & Chr(34) & enumStartUpTyp.compressProgMdb.ToString() & Chr(34) & " File=" & Chr(34) & Chr(34) & " Parameter=" & Chr(34) & Chr(34) & " CheckRunning=" & Chr(34) & Chr(34) & " RestartOff=" & Chr(34) & Chr(34) & " />")
                End If
            Catch ex As Exception
            End Try
            Dim cLine As clsData
            For Each cLine In colStartup
                id = id + 1
                str.AppendLine(cLine.ToString())
            Next
            str.AppendLine("</StartUpFunctions>")

            ' Written aside first, so a failed write keeps the old list.
            File.WriteAllText(cnfFile & ".tmp", str.ToString())
            If File.Exists(cnfFile) Then
                File.Delete(cnfFile)
            End If
            File.Move(cnfFile & ".tmp", cnfFile)

        Catch ex As Exception
            msgboxComm("!**** Error Save StartUp File :" & ex.Message & vbCrLf & "===>> " & cnfFile, True)
        End Try
        Try
            Try
                getSettings(appPath, settingInfo)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Shows each entry's XML text in collection order, so list row n is collection item n+1.
    ''' insStartup, moveStartup and delStartup rely on that mapping.
    ''' </summary>
    Public Sub fillLst(ByVal lst As ListBox)
        Try
            lst.Items.Clear()
        Catch ex As Exception
        End Try
        Try
            Dim cl As clsData

            For Each cl In colStartup
                lst.Items.Add(cl.ToString())
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends a new entry from the parameter dialog and refreshes the list. On any error the list
    ''' is still refreshed, so it matches colStartup.
    ''' </summary>
    Friend Sub addStartup(ByVal lst As ListBox)
        Try
            If getStartup() Then
                fillLst(lst)
            End If

        Catch ex As Exception
            Try
                fillLst(lst)
            Catch ex2 As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Inserts the new entry before the selected row. Row 0 gives zielindex 1, which is the first
    ''' position.
    ''' </summary>
    Friend Sub insStartup(ByVal lst As ListBox)
        Try
            If lst.SelectedIndex < 0 Then
                Exit Sub
            End If
            If getStartup(lst.SelectedIndex + 1) Then
                fillLst(lst)
            End If

        Catch ex As Exception
            Try
                fillLst(lst)
            Catch ex2 As Exception
            End Try
        End Try
    End Sub
    Friend Sub moveStartup(ByVal lst As ListBox)
        Try
            If lst.SelectedIndex < 0 Then
                Exit Sub
            End If
            Dim cl As clsData
            cl = CType(colStartup(lst.SelectedIndex + 1), clsData)
            If Not cl Is Nothing Then
                Dim str As String
                str = InputBox("Move to Line (" & lst.SelectedIndex + 1 & "):", "Actual in Line: " & (lst.SelectedIndex + 1).ToString(), "", -1, -1)
                If str <> "" Then
                    Dim i As Integer = CInt(str)
                    If i > 0 Then
                        colStartup.Remove(cl.ToString())
                        If i > colStartup.Count Then
                            colStartup.Add(cl, cl.ToString())
                        Else
                            colStartup.Add(cl, cl.ToString(), i)
                        End If
                        fillLst(lst)
                    End If
                End If
            End If

        Catch ex As Exception
            Try
                fillLst(lst)
            Catch ex2 As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Removes the selected entry after a Yes/No question. The entry is looked up by row index and
    ''' removed by its key.
    ''' </summary>
    Friend Sub delStartup(ByVal lst As ListBox)
        Try
            If lst.SelectedIndex < 0 Then
                Exit Sub
            End If
            Dim cl As clsData
            cl = CType(colStartup(lst.SelectedIndex + 1), clsData)
            If Not cl Is Nothing Then
                If MsgBox("Delete Startupentry in selected line", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Actual in Line: " & (lst.SelectedIndex + 1).ToString()) = MsgBoxResult.Yes Then
                    colStartup.Remove(cl.ToString())
                    fillLst(lst)
                End If
            End If

        Catch ex As Exception
            Try
                fillLst(lst)
            Catch ex2 As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Shows the parameter dialog and adds its file as startExe or startBat, chosen by extension
    ''' without regard to case. Other extensions, an empty file or a cancelled dialog add nothing
    ''' and return False. zielindex is passed on unchanged to add.
    ''' </summary>
    Private Function getStartup(Optional ByVal zielindex As Integer = -1) As Boolean
        getStartup = False
        Try
            Using frmStrParameter As New frmStartupParameter
            frmStrParameter.ShowDialog()
            If frmStrParameter.ok Then
                Try
                    If frmStrParameter.file <> "" Then
                        If Path.GetExtension(frmStrParameter.file).ToUpper() = ".EXE" Then
                            add(enumStartUpTyp.startExe, frmStrParameter.file, frmStrParameter.para, frmStrParameter.checkRunning, frmStrParameter.restartOff, zielindex)
                            getStartup = True
                        End If
                        If Path.GetExtension(frmStrParameter.file).ToUpper() = ".BAT" Then
                            add(enumStartUpTyp.startBat, frmStrParameter.file, frmStrParameter.para, frmStrParameter.checkRunning, frmStrParameter.restartOff, zielindex)
                            getStartup = True
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
            End Using
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Matches only by the file name without its extension, so C:\A\tool.exe and D:\B\tool.exe both
    ''' count as 'tool'. The result is True when at least one such process exists, and False on any
    ''' error.
    ''' </summary>
    Friend Function isRunningProcess(ByVal file As String) As Boolean
        isRunningProcess = False
        Try
            Dim aProcess As Process
            Dim pName As String = Path.GetFileNameWithoutExtension(file)
            Dim Processes() As Process = Process.GetProcessesByName(pName)
            For Each aProcess In Processes
                isRunningProcess = True
            Next
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Acts on every process with the file's base name. With force it calls Kill. Otherwise it asks
    ''' the main window to close, and for the listed names on a first call it also runs the program
    ''' itself with '/Stop' through EndProcess. Returns True when any matching process was found,
    ''' whether or not that process ended.
    ''' </summary>
    Friend Function killRunningProcess(ByVal file As String, Optional ByVal force As Boolean = False, Optional ByVal first As Boolean = True) As Boolean
        killRunningProcess = False
        Try
            Dim aProcess As Process
            Dim pName As String = Path.GetFileNameWithoutExtension(file)
            Dim Processes() As Process = Process.GetProcessesByName(pName)
            For Each aProcess In Processes
                killRunningProcess = True
                Try
                    If force Then
                        If first Then
                            msgboxComm("=> Kill Process :" & file, False)
                        End If
                        aProcess.Kill()
                    Else
                        If first Then
                            If pName.ToUpper.StartsWith("PROG") Or pName.ToUpper = "PROJSHOWMASCHDAT" Or pName.ToUpper = "PROJNETPRINTLABEL" Or pName.ToUpper = "PROJNETXMLLOADER" Or pName.ToUpper = "PROJNETWRITEPROFIL" Or pName.ToUpper = "PROJNETWRITEBAB" Or pName.ToUpper = "PROJANLAGE" Or pName.ToUpper = "PROJPBZ" Or pName.ToUpper = "PROJVERTEILANLAGE" Then
                                EndProcess(file, "/Stop")
                            Else
                                msgboxComm("=> Stop Process :" & file, False)
                            End If
                        End If
                        aProcess.CloseMainWindow()
                        ' Process.Close frees this Process object's resources; it does not end the
                        ' program.
                        aProcess.Close()
                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Works like the non-forced branch of killRunningProcess, without the '/Stop' request. The
    ''' result is True when a matching process existed.
    ''' </summary>
    Private Function closeRunningProcess(ByVal file As String) As Boolean
        closeRunningProcess = False
        Try
            Dim aProcess As Process
            Dim pName As String = Path.GetFileNameWithoutExtension(file)
            Dim Processes() As Process = Process.GetProcessesByName(pName)
            For Each aProcess In Processes
                closeRunningProcess = True
                Try
                    msgboxComm("=> Close Process :" & file, False)
                    aProcess.CloseMainWindow()
                    aProcess.Close()
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Starts the file with its own folder as working directory, so relative paths in the started
    ''' program resolve there, and returns without waiting. A missing file is only logged.
    ''' ErrorDialog lets the system show its error dialog if the start fails, in addition to the
    ''' logged exception.
    ''' </summary>
    Public Sub StartProcess(ByVal path As String, ByVal arg As String)
        Try
            If Not System.IO.File.Exists(path) Then
                msgboxComm("!**** Error Start Process... File not found: " + path, False)
                Exit Sub
            End If
        Catch : End Try
        Try
            Dim procStartInfo As New System.Diagnostics.ProcessStartInfo
            procStartInfo.FileName = path
            procStartInfo.Arguments = arg
            procStartInfo.ErrorDialog = True
            procStartInfo.WorkingDirectory = System.IO.Path.GetDirectoryName(path)
            System.Diagnostics.Process.Start(procStartInfo)
            msgboxComm("=> Start Process :" & path & "  " & arg, False)
            showStatus("Start process: " & path & "  " & arg, True)

        Catch ex As Exception
            msgboxComm("!**** Error Start Process :" & ex.ToString & vbCrLf & "===>> " & path & "  " + arg, True)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same start mechanism as StartProcess to launch another instance of the program with
    ''' arg, such as the '/Stop' that killRunningProcess passes.
    ''' </summary>
    Public Sub EndProcess(ByVal path As String, ByVal arg As String)
        Try
            If Not System.IO.File.Exists(path) Then
                msgboxComm("!**** Error end Process... File not found: " + path + " " + arg, False)
                Exit Sub
            End If
        Catch : End Try
        Try
            Dim procStartInfo As New System.Diagnostics.ProcessStartInfo
            procStartInfo.FileName = path
            procStartInfo.Arguments = arg
            procStartInfo.ErrorDialog = True
            procStartInfo.WorkingDirectory = System.IO.Path.GetDirectoryName(path)
            System.Diagnostics.Process.Start(procStartInfo)
            msgboxComm("=> End Process :" & path & "  " & arg, False)
            showStatus("End process: " & path & "  " & arg, True)

        Catch ex As Exception
            msgboxComm("!**** Error End Process :" & ex.ToString & vbCrLf & "===>> " & path & "  " + arg, True)
        End Try
    End Sub
    ''' <summary>
    ''' Starts the file hidden and blocks the calling thread until it exits. init uses it for
    ''' Autostart.bat, so the entries after it start only once the batch has finished.
    ''' </summary>
    Public Sub StartProcessWait(ByVal path As String, ByVal arg As String)
        Try
            If Not System.IO.File.Exists(path) Then
                msgboxComm("!**** Error Start Process... File not found: " + path, False)
                Exit Sub
            End If
        Catch : End Try
        Try
            Dim eProc As New System.Diagnostics.Process()
            eProc.StartInfo.FileName = path
            eProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            ' The second assignment replaces the first, so the window is hidden.
            eProc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            eProc.StartInfo.WorkingDirectory = System.IO.Path.GetDirectoryName(path)
            eProc.StartInfo.Arguments = arg
            eProc.StartInfo.ErrorDialog = True
            eProc.StartInfo.CreateNoWindow = True
            eProc.Start()
            msgboxComm("=> Start Process :" & path, False)
            showStatus("Start process: " & path, True)
            eProc.WaitForExit()
            eProc.Close()
        Catch ex As Exception
            msgboxComm("!**** Error Start Process (Wait):" & ex.ToString & vbCrLf & "===>> " & path + "  " & arg, True)
        End Try
    End Sub
    ''' <summary>
    ''' res.close is called on every call, but the rest runs only once, guarded by isClosed. With
    ''' unloadIt only a log line is written. Otherwise the started programs are asked to close, and
    ''' after a fixed four-second pause checkLDB runs for each database that was found at
    ''' construction.
    ''' </summary>
    Friend Sub Close(Optional ByVal reason As String = "")
        Try
            res.close()
        Catch ex As Exception
        End Try
        Try
            If unloadIt Then
                If Not isClosed Then
                    isClosed = True
                    msgboxComm("****>>>> Unload projAutostart.exe!   " & reason, False)
                End If
            Else
                If Not isClosed Then
                    isClosed = True
                    Dim pro As String = ""
                    closeProcessesRunning(pro)
                    ' The fixed pause gives closing programs time to exit before the databases are
                    ' checked.
                    Threading.Thread.Sleep(4000)
                    If fProg <> "" Then
                        checkLDB(fProg)
                    End If
                    If fStorage <> "" Then
                        checkLDB(fStorage)
                    End If
                    If fProductionLog <> "" Then
                        checkLDB(fProductionLog)
                    End If
                    msgboxComm("****>>>> Close Autostart ...! " & reason, False)
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Calls setKeyRegistry with 'FastStart' and 1 for four names. init calls it only on the first
    ''' run pass.
    ''' </summary>
    Friend Sub setFastStart()
        Try
            setKeyRegistry("FTB", "FastStart", 1)
            setKeyRegistry("BAZ", "FastStart", 1)
            setKeyRegistry("PBX", "FastStart", 1)
            setKeyRegistry("SC6xx", "FastStart", 1)
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Writes a trace line of the start-up list editing to the console, with the time of day.
    ''' </summary>
    Friend Sub debugToConsole(ByVal text As String)
        Try
            ' The format 'HH:mm:ss.fff' gives a 24-hour stamp to the millisecond, such as
            ' 14:03:07.250, so close lines can be told apart.
            Console.WriteLine(Format(Now, "HH:mm:ss.fff") & " " & text)
        Catch ex As Exception
        End Try
    End Sub

End Class
