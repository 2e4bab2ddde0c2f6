' Handles the application's startup and later launch events: the first launch reads its
' command-line switches, while each later launch passes its arguments to the running process.
' Startup first collects the distinct arguments, with an optional /Delay wait, and resets the
' shared flags. It then walks that list three times: to read /Silent, /App and /stop; after
' creating cMS and its regions, to set feature flags and create helper objects; and lastly to open
' the production tools. StartupNextInstance reuses those shared objects and flags, creating
' missing ones and showing the requested window. UnhandledException shows any escaped error and
' writes it to the Windows event log.
Option Compare Text

Namespace My

    Partial Class MyApplication
        Private Sub MyApplication_Startup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' Holds each distinct argument once, keyed by its own text, so the later passes see no
            ' duplicates; "/Nachf" is added without a key when there is nothing else to start.
            Dim instanzen As New Collection

            Dim i, j, delay As Integer
            Dim cmd As String
            ' Stays 0 unless a /Delay argument appears; a value above 0 makes startup wait before
            ' anything else runs.
            delay = 0
            If (e.CommandLine.Count > 0) Then
                For i = 0 To e.CommandLine.Count - 1
                    cmd = e.CommandLine.Item(i)

                    ' sonderbehandlung /Delay:
                    If InStr(cmd, "/Delay", CompareMethod.Text) <> 0 Then
                        ' Bare /Delay waits 5 seconds; /Delay:30 splits into two parts, the upper
                        ' bound is 1 and 30 <= 180, so it becomes 30000 ms; /Delay:200 or
                        ' /Delay:1:2 keeps the 5000 ms default.
                        delay = 5000
                        Dim words As String() = Split(cmd, ":", , CompareMethod.Text)

                        If words.GetUpperBound(0) = 1 Then
                            If CInt(words(1)) <= 180 Then
                                delay = CInt(words(1)) * 1000
                            End If
                        End If
                        ' When /Delay is the only argument, nothing else would be collected, so
                        ' "/Nachf" is queued to start the application as a plain start would.
                        If e.CommandLine.Count = 1 Then
                            '' um appl zu starten
                            instanzen.Add("/Nachf")

                        End If

                    ElseIf Not instanzen.Contains(cmd) Then
                        ' The /Delay argument itself is never stored; every other argument is
                        ' stored once, and a repeat of it is skipped by the key check.
                        instanzen.Add(cmd, cmd)
                    End If

                Next i
            Else
                ' A start with no arguments at all queues "/Nachf" as well.
                instanzen.Add("/Nachf")

            End If


            Try
                ' Spins on the startup thread until the deadline passes, so no flag is reset and
                ' no object is created before the delay ends.
                If delay > 0 Then
                    Dim end1 As DateTime = Now.AddMilliseconds(delay)
                    Do While end1 >= Now
                        ' nichts
                    Loop
                End If
                ' All mode flags are reset here before any argument is read; the passes below only
                ' ever set them to True.
                flagApp = False
                flagSilent = False
                flagEnde = False
                flagNoLoad = False
                flagProfil = False

                flagNachF = False


                ' Prodinput  Execution Environment ,letztes Programm, lade alle anderen alleine dabei
                flagProdInput = False
                flagProdEnable = False            ' Prodenable Execution Environment
                flagReorderJob = False
                flagProdExplorer = False
                flagBDA = False
                flagBDAwithFixPausen = False

                ' wenn über die Konsole gestartet wurd, also keine Parameter übergeben, starte mit BDA
                If e.CommandLine.Count = 0 Then

                    ' With no arguments the application runs in app mode without a splash screen;
                    ' the third pass then creates cProd, and the final block does not show its
                    ' window because of flagSilent.
                    flagSilent = True
                    flagApp = True

                End If
            Catch exp As Exception

            End Try

            Try
                ' The first pass over the collected arguments. The Collection is 1-based, so the
                ' loop runs from 1 to Count.
                For i = 1 To instanzen.Count

                    cmd = instanzen.Item(i).ToString


                    ' String.Contains compares ordinally, so here only the exact spellings
                    ' "/Silent" and "/App" match, unlike the upper-cased checks in the later
                    ' passes.
                    If cmd.Contains("/Silent") Then

                        flagSilent = True
                    End If
                    If cmd.Contains("/App") Then

                        flagApp = True
                    End If
                    Try
                        ' /stop, in any case, sets flagStop and ends the whole startup at once, so
                        ' no object below is created; an error inside this check also calls stopMe
                        ' and leaves.
                        If cmd.ToLower.Contains("/stop") Then
                            flagStop = True
                            stopMe()
                            Exit Sub
                        End If

                    Catch ex5 As Exception
                        ' zuvor stehengebliebene Instanzen
                        stopMe()

                        Exit Sub
                    End Try

                Next
            Catch ex0 As Exception

            End Try
            ''''''''''''''' START
            Try
                ' cMS is created before any feature object, and initMachine runs once per region
                ' value except None.
                cMS = New clsNetMS()
                ' The machine's areas; each area's own OnOff setting decides whether it shows.
                For Each r As ProjNetMain.clsConnBuilder.enumRegion In [Enum].GetValues(GetType(ProjNetMain.clsConnBuilder.enumRegion))
                    If r <> ProjNetMain.clsConnBuilder.enumRegion.None Then cMS.initMachine(r)
                Next
            Catch ex As Exception

            End Try
            Try
                ' The second pass only sets flags and creates objects; no window is opened here.
                For i = 1 To instanzen.Count
                    cmd = instanzen.Item(i).ToString.ToUpper

                    ' Only arguments starting with a slash are read; Replace then removes every
                    ' slash, so "/BDA/Master" becomes "BDAMASTER".
                    If CStr(cmd.First) = "/" Then
                        cmd = Replace(cmd, "/", "", , , CompareMethod.Text)
                        ' Any of the four keywords enables BDA; "PAUSEFIX" and "NOPAUSEBUTTON"
                        ' both contain "PAUSE", so they reach this block and also create cBda.
                        If cmd.Contains("BDA") _
                            OrElse cmd.Contains("SHOWWARTUNG") _
                            OrElse cmd.Contains("USERREASON") _
                            OrElse cmd.Contains("PAUSE") Then
                            ' An argument such as "BDAMASTER" contains both words, so it sets
                            ' flagMasterBDA in addition to flagBDA.
                            If cmd.Contains("MASTER") Then
                                flagMasterBDA = True
                            End If
                            If IsNothing(cBda) Then cBda = New projNetBDA.clsNetBDA
                            flagBDA = True
                            If cmd.Contains("PAUSEFIX") Then
                                flagBDAwithFixPausen = True
                            End If
                            If cmd.Contains("NOPAUSEBUTTON") Then
                                flagBDAwithFixPausen = True
                            End If
                        End If
                        If cmd.Contains("PROFILEDIT") Then
                            flagProfil = True
                        End If
                        ' "SHOWNACHF" also contains "NACHF", so /ShowNachf sets this flag here
                        ' before the next pass opens its window.
                        If cmd.Contains("NACHF") Then
                            flagNachF = True
                        End If
                        ' PRODINP
                        If cmd.Contains("PRODINP") Then
                            flagProdInput = True
                        End If
                        ' PRODENABLE
                        If cmd.Contains("PRODENABLE") Then
                            flagProdEnable = True
                        End If
                        ' ReorderJob
                        If cmd.Contains("REORDERJOB") Then
                            flagReorderJob = True
                        End If
                        ' PRODEXPLORER
                        If cmd.Contains("PRODEXPLORER") Then
                            flagProdExplorer = True
                        End If

                        ' editconvertdata
                        If cmd.Contains("EDITCONVERTDATA") Then
                            flagConvData = True
                        End If

                        ' inpmaintenance
                        If cmd.Contains("INPMAINTENANCE") Then
                            ' The object is created only once; flagInpMaintenance records that the
                            ' feature was requested.
                            If IsNothing(cInpMaintenance) Then
                                cInpMaintenance = New fenbeFen.clsABInpMaintenance
                            End If
                            flagInpMaintenance = True
                        End If

                        ' web-server-almetra
                        If cmd.Contains("WEBSERVICE-ALMETRA") Then
                            If IsNothing(cWebServiceAlmetra) Then
                                cWebServiceAlmetra = New projWebServiceAlmetra.clsWebServiceAlmetra
                            End If
                            flagWebServiceAlmetra = True
                        End If
                    End If

                Next i
            Catch ex0 As Exception

            End Try
            ' The third pass opens production tools, relying on flagApp and flagSilent from the
            ' first pass.
            Try
                For i = 1 To instanzen.Count

                    cmd = instanzen.Item(i).ToString.ToUpper

                    ' Runs once per argument, but cProd is created only on the first round; the
                    ' splash text is shown on every round unless startup is silent.
                    If flagApp Then
                        Try
                            If Not flagSilent Then
                                cBuild.showSplash("Init additional tools ...")
                            End If
                            If cProd Is Nothing Then cProd = New projNetProd.clsNetProd
                            flagNachF = True
                        Catch ex22 As Exception
                            ' A failure to create the production object is reported through cBuild
                            ' instead of stopping startup.
                            cBuild.msgBoxComm(ex22)
                        End Try

                    End If
                    ' The argument is upper-cased, so /ShowNachf in any case creates cProd if
                    ' needed and opens its window maximized, even without app mode.
                    If cmd.Contains("/SHOWNACHF") Then
                        If cProd Is Nothing Then cProd = New projNetProd.clsNetProd

                        flagNachF = True
                        cProd.showNachf()
                        cProd.maximizeNachf()


                    End If

                Next i
            Catch ex0 As Exception

            End Try
            Try
                ' After all passes, app mode shows the production window once, unmaximized, and
                ' only when startup is not silent.
                If (flagApp) AndAlso Not IsNothing(cProd) Then
                    If Not flagSilent Then

                        cProd.showNachf()

                    End If
                End If
            Catch ex3 As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Runs in the already running process when the application is launched again, with the new
        ''' launch's arguments; objects and flags survive from earlier calls, so only missing
        ''' objects are created.
        ''' </summary>
        Private Sub MyApplication_StartupNextInstance(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            Try
                ' Only flagSilent and flagEnde are reset per call; flagBDA and the other feature
                ' flags keep their values from startup and earlier calls.
                flagSilent = False
                flagEnde = False
                If (e.CommandLine.Count > 0) Then
                    For i As Integer = 0 To e.CommandLine.Count - 1
                        Dim cmd As String = e.CommandLine.Item(i).ToUpper
                        If cmd.Contains("/SILENT") Then
                            flagSilent = True
                        End If
                        If cmd.Contains("/ENDE") Then
                            flagEnde = True
                        End If

                        Try
                            ' /STOP ends processing of this call at once, skipping any later
                            ' arguments and the /ENDE check; an error inside the check also stops.
                            If cmd.Contains("/STOP") Then
                                stopMe()
                                Exit Sub
                            End If
                        Catch ex5 As Exception
                            ' zuvor stehengebliebene Instanzen
                            stopMe()

                            Exit Sub
                        End Try
                        ' bda
                        If cmd.Contains("BDA") Then

                            If IsNothing(cBda) Then cBda = New projNetBDA.clsNetBDA
                            flagBDA = True
                            If frmStart.NotifyIcon1.Icon Is My.Resources.BDA Then
                                'nix nochmal anzeigen
                            Else
                                frmStart.NotifyIcon1.Icon = My.Resources.BDA
                            End If
                            ' im Master BDA loop
                            If cmd.Contains("MASTER") Then
                                ' The master view is built once on top of the shared cBda object
                                ' and reused on later calls.
                                If IsNothing(cMasterBDA) Then cMasterBDA = New projMasterBdaVisu.clsMasterBdaVisu(cBda)
                                cMasterBDA.ShowDataMenu(True)


                                e.BringToForeground = True
                            Else


                                cBda.showBDA()
                                cBda.maximizeBDA()
                                e.BringToForeground = True
                            End If


                        End If
                        ' The maintenance window opens whatever the number of arguments, creating
                        ' cBda first if needed.
                        If cmd.Contains("/SHOWWARTUNG") Then
                            If IsNothing(cBda) Then cBda = New projNetBDA.clsNetBDA

                            cBda.showWartung()
                            cBda.maximizeWartung()


                        End If
                        ' These commands act only once BDA is enabled, by this call's earlier
                        ' arguments, a previous call or the startup switches; otherwise they are
                        ' ignored.
                        If flagBDA Then
                            If cmd.Contains("/GETUSERREASON") Then
                                If IsNothing(cBda) Then cBda = New projNetBDA.clsNetBDA
                                cBda.getUserReason()

                            End If
                            If cmd.Contains("/EDITUSERREASON") Then
                                If IsNothing(cBda) Then cBda = New projNetBDA.clsNetBDA
                                cBda.editUserReason()

                            End If

                            If cmd.Contains("/PAUSESTART") Then
                                If IsNothing(cBda) Then cBda = New projNetBDA.clsNetBDA
                                cBda.PauseStart()

                            End If

                            If cmd.Contains("/PAUSESTOP") Then
                                If IsNothing(cBda) Then cBda = New projNetBDA.clsNetBDA
                                cBda.PauseStop()

                            End If
                            ' Both switches set the same flag, as in startup.
                            If cmd.Contains("PAUSEFIX") Then
                                flagBDAwithFixPausen = True

                            End If
                            If cmd.Contains("NOPAUSEBUTTON") Then
                                flagBDAwithFixPausen = True

                            End If
                        End If

                        ' prodinput
                        If cmd.Contains("PRODINP") OrElse cmd.Contains("EDITPROD") Then
                            ' "PRODINP" or "EDITPROD" opens the production data editor at once,
                            ' whatever the number of arguments.
                            If IsNothing(cProd) Then cProd = New projNetProd.clsNetProd
                            flagProdInput = True


                            cProd.editProddaten()
                            e.BringToForeground = True
                        End If


                        ' nachfst
                        If cmd.Contains("NACHF") OrElse cmd.Contains("RECUT") Then
                            ' "RECUT" is handled exactly like "NACHF".
                            If IsNothing(cProd) Then cProd = New projNetProd.clsNetProd
                            flagNachF = True
                            ' The window is shown only when this is the sole argument; with
                            ' several arguments only the object and flag are set. The blocks below
                            ' follow the same rule.
                            If (e.CommandLine.Count = 1) Then
                                cProd.showNachf()
                                cProd.maximizeNachf()
                                e.BringToForeground = True
                            End If

                        End If

                        'prodenable
                        If cmd.Contains("PRODENABLE") Then
                            If IsNothing(cProd) Then cProd = New projNetProd.clsNetProd
                            flagProdEnable = True
                            If (e.CommandLine.Count = 1) Then

                                cProd.showProddaten()
                                cProd.maximizeProddaten()

                                e.BringToForeground = True
                            End If

                        End If
                        'reorderjob
                        If cmd.Contains("REORDERJOB") Then
                            If IsNothing(cProd) Then cProd = New projNetProd.clsNetProd
                            flagReorderJob = True
                            If (e.CommandLine.Count = 1) Then
                                cProd.showReorderJob()
                                cProd.maximizeReorderJob()

                                e.BringToForeground = True
                            End If

                        End If
                        'PRODEXPLORER
                        If cmd.Contains("PRODEXPLORER") Then
                            ' The explorer object is created once and reused by later launches.
                            If IsNothing(cProdEx) Then cProdEx = New valroLix.clsProdExplorer
                            flagProdExplorer = True
                            If (e.CommandLine.Count = 1) Then

                                cProdEx.showProdExplorer(True)


                                e.BringToForeground = True
                            End If

                        End If

                        ' EditConvertData
                        If cmd.Contains("EDITCONVERTDATA") Then
                            ' Created once and reused; its menu is shown only for a single
                            ' argument.
                            If IsNothing(cEditConvData) Then cEditConvData = New dalleRiaEditConvertData.clsABEditConvertData
                            flagConvData = True
                            If (e.CommandLine.Count = 1) Then

                                cEditConvData.ShowDataMenu(True)


                                e.BringToForeground = True
                            End If

                        End If
                        'PROFIL
                        If cmd.Contains("PROFILEDIT") Then
                            ' Created once; the profile list opens only when this is the only
                            ' argument.
                            If IsNothing(cProf) Then cProf = New projNetProfil.clsNetProfil
                            flagProfil = True
                            If (e.CommandLine.Count = 1) Then
                                cProf.showProfilListe()
                                e.BringToForeground = True
                            End If

                        End If

                        ' inpmaintenance
                        If cmd.Contains("INPMAINTENANCE") Then
                            ' Uses the same shared object that startup may already have created.
                            If IsNothing(cInpMaintenance) Then
                                cInpMaintenance = New fenbeFen.clsABInpMaintenance
                            End If

                            flagInpMaintenance = True
                            If (e.CommandLine.Count = 1) Then
                                cInpMaintenance.ShowDataMenu(True)
                                e.BringToForeground = True
                            End If
                        End If

                        ' web-server-almetra
                        If cmd.Contains("WEBSERVICE-ALMETRA") Then
                            ' Shares the object startup may already have created; its menu opens
                            ' only for a single argument.
                            If IsNothing(cWebServiceAlmetra) Then
                                cWebServiceAlmetra = New projWebServiceAlmetra.clsWebServiceAlmetra
                            End If

                            flagWebServiceAlmetra = True
                            If (e.CommandLine.Count = 1) Then
                                cWebServiceAlmetra.ShowDataMenu(True)
                                e.BringToForeground = True
                            End If
                        End If

                    Next
                    ' /ENDE is acted on only after every argument of the call has been handled, so
                    ' the other commands in the same call run first.
                    If flagEnde Then stopMe()
                End If


            Catch ex As Exception

            End Try
        End Sub

        Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            ' Each failing step below is skipped, so a failure to create the log source does not
            ' stop the message box or the log write.
            On Error Resume Next
            Dim ex As Exception = e.Exception


            ' The text holds source, message and stack trace, one per line.
            Dim errMsg As String = ex.Source & vbNewLine & ex.Message & vbNewLine & ex.StackTrace

            ' Only the first inner exception is added; ex is replaced, so deeper inner exceptions
            ' are not included.
            If ex.InnerException IsNot Nothing Then

                ex = ex.InnerException
                errMsg &= vbNewLine & "InnerException" & vbNewLine & ex.Source & vbNewLine & ex.Message & vbNewLine & ex.StackTrace
            End If

            MsgBox(errMsg)

            ' The event source is named after the application title and registered in the
            ' Application log on first use; creating a source requires administrative rights.
            If Not EventLog.SourceExists(My.Application.Info.Title) Then
                EventLog.CreateEventSource(My.Application.Info.Title, "Application")
            End If

            ' Written as an Error entry with event ID 0 and category 0.
            EventLog.WriteEntry(My.Application.Info.Title, errMsg, EventLogEntryType.Error, 0, 0)
        End Sub
    End Class

End Namespace
