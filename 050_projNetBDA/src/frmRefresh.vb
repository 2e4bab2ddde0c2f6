''' <summary>
''' Every minute this code keeps two reason-entry forms maximized and in front, runs a maintenance
''' routine and a completion routine, and then exports one day record to Excel per tick. The
''' completion routine compares stored times against the clock. Once a time has passed, it moves
''' that time one day ahead in place and writes close, shift, log or pause signals to PLC variables
''' through cADS. Each step sits in its own Try, so a failure in one step does not stop the later
''' steps or the timer restart. State carried between ticks lives in Static locals and in the time
''' fields that this code advances.
''' </summary>
Friend Class frmRefresh
    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        ' This value is Static, so it survives between ticks and walks the day dictionary
        ' backwards, one entry per tick; -1 means start again at the last entry.
        Static aktRecord As Integer = -1
        Dim s As String = ""

        ' The routine leaves before the timer is disabled, so the timer keeps ticking at its
        ' current interval until flagMachineVersion becomes positive.
        If flagMachineVersion <= 0 Then Exit Sub
        ' The timer is disabled while the body runs, so slow PLC or file work cannot overlap the
        ' next tick; it is re-enabled at the end.
        tmrRefresh.Enabled = False

        Try
            If fgetSystemReason.Visible Then
                fgetSystemReason.WindowState = FormWindowState.Maximized
                ' The form is only pulled to the front when no resource editing is active, so an
                ' open editor is not covered.
                If Not app.isResourceEditAktiv Then
                    fgetSystemReason.BringToFront()
                    fgetSystemReason.TopLevel = True
                    If flagTopMost > 0 Then fgetSystemReason.TopMost = True
                End If
            End If
            If fgetUserReason.Visible Then
                fgetUserReason.WindowState = FormWindowState.Maximized
                If Not app.isResourceEditAktiv Then
                    fgetUserReason.BringToFront()
                    fgetUserReason.TopLevel = True
                    If flagTopMost > 0 Then fgetUserReason.TopMost = True
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            tmrWartung()
        Catch ex As Exception

        End Try

        Try
            tmrCompletition()
        Catch ex As Exception

        End Try

        Try
            If flagAutoExportToExcelOnOff > 0 Then
                If doExport = 0 Then
                    If fBDA IsNot Nothing Then
                        If fBDA.canRefresh Then
                            ' The day dictionary is filled on first use, before it is counted or
                            ' indexed below.
                            If fBDA.dicDay Is Nothing Then fBDA.initFrm(False)
                            If Not fBDA.Visible Then
                                If fBDA.dicDay.Count > 0 Then
                                    ' If the dictionary shrank since the last tick, the position
                                    ' is clamped to its last index, so the lookup below stays in
                                    ' range.
                                    If aktRecord > fBDA.dicDay.Count - 1 Then aktRecord = fBDA.dicDay.Count - 1
                                    ' For example, with 3 days the ticks use positions 2, 1 and 0;
                                    ' position 0 is decremented to -1, so the next tick restarts
                                    ' at 2.
                                    If aktRecord = -1 Then aktRecord = fBDA.dicDay.Count - 1
                                    s = fBDA.dicDay.Keys(aktRecord)
                                    Try
                                        ' When the day's workbook already exists, it is only
                                        ' copied to the network instead of being exported again.
                                        If System.IO.File.Exists(appPath & "\ExcelExport\" & s & ".xls") Then
                                            copyExportToNetware(s, False)
                                        Else
                                            fBDA.exportDayToExcel(fBDA.dicDay.Values(aktRecord))
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    ' The position moves on even when the export above failed, so
                                    ' a failing day is skipped rather than retried on every tick.
                                    aktRecord -= 1
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure outside the inner Try resets the walk, so the next tick starts again
            ' from the last entry.
            aktRecord = -1
        End Try


        ' The first tick can fire at whatever interval the timer was given elsewhere; every later
        ' tick comes 60 seconds after the previous body finished.
        tmrRefresh.Interval = 60000
        tmrRefresh.Enabled = True
    End Sub

    Public Sub tmrCompletition()
        ' A Date set to Nothing equals Date.MinValue, so the first call stores the current time
        ' below.
        Static schichtStart As Date = Nothing
        Dim secs As Int32
        Try
            ' Without a PLC connection object, none of the time checks run and no times are
            ' advanced.
            If cADS Is Nothing Then Exit Sub
        Catch ex As Exception
        End Try

        Try
            If schichtStart = Date.MinValue Then schichtStart = Now
            ' Only the day of the month is compared, so the first tick after midnight sends a
            ' close and then records the new day.
            If Now.Day <> schichtStart.Day Then
                'NUR für Abmeldungen zur Schichtende, wenn die aktiven Eintragungen übertragen sind
                cADS.WriteToPLC(".productionConfig.CloseActEntrys", True, False)
                schichtStart = Now
            End If
        Catch ex As Exception
        End Try

        Try
            ' Each closing time fires once secs is zero or more. It then moves one day ahead, for
            ' example from 14:00 today to 14:00 tomorrow. If it lies several days back, it fires
            ' on consecutive ticks until it is in the future again.
            If abschluss1 <> Date.MinValue Then
                secs = DateDiff(DateInterval.Second, abschluss1, Now)
                If secs >= 0 Then
                    abschluss1 = abschluss1.AddDays(1)
                    cADS.WriteToPLC(".productionConfig.CloseActEntrys", True, False)
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If abschluss2 <> Date.MinValue Then
                secs = DateDiff(DateInterval.Second, abschluss2, Now)
                If secs >= 0 Then
                    abschluss2 = abschluss2.AddDays(1)
                    cADS.WriteToPLC(".productionConfig.CloseActEntrys", True, False)
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If abschluss3 <> Date.MinValue Then
                secs = DateDiff(DateInterval.Second, abschluss3, Now)
                If secs >= 0 Then
                    abschluss3 = abschluss3.AddDays(1)
                    cADS.WriteToPLC(".productionConfig.CloseActEntrys", True, False)
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If abschluss4 <> Date.MinValue Then
                secs = DateDiff(DateInterval.Second, abschluss4, Now)
                If secs >= 0 Then
                    abschluss4 = abschluss4.AddDays(1)
                    cADS.WriteToPLC(".productionConfig.CloseActEntrys", True, False)
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            If schicht1 <> Date.MinValue Then
                secs = DateDiff(DateInterval.Second, schicht1, Now)
                If secs >= 0 Then
                    ' secs is reused as the buffer for the current shift number and is cleared
                    ' first, so a failed read cannot leave the seconds count in it.
                    secs = 0
                    cADS.ReadFromPLC(".productionConfig.ShiftNo", secs, False)
                    ' A nonzero result from the write is treated as failure. The time is then not
                    ' advanced, so the shift change is retried on the next tick.
                    If cADS.WriteToPLC(".productionConfig.ShiftNo", 1, False) <> 0 Then Exit Try
                    schicht1 = schicht1.AddDays(1)
                    ' If the PLC already showed this same shift number, the active entries are
                    ' also closed before logging is switched on.
                    If secs = 1 Then
                        cADS.WriteToPLC(".productionConfig.CloseActEntrys", True, False)
                    End If
                    cADS.WriteToPLC(".productionConfig.bLogOnOff", True, False)
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If schicht2 <> Date.MinValue Then
                secs = DateDiff(DateInterval.Second, schicht2, Now)
                If secs >= 0 Then
                    secs = 0
                    cADS.ReadFromPLC(".productionConfig.ShiftNo", secs, False)
                    If cADS.WriteToPLC(".productionConfig.ShiftNo", 2, False) <> 0 Then Exit Try
                    schicht2 = schicht2.AddDays(1)
                    If secs = 2 Then
                        cADS.WriteToPLC(".productionConfig.CloseActEntrys", True, False)
                    End If
                    cADS.WriteToPLC(".productionConfig.bLogOnOff", True, False)
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If schicht3 <> Date.MinValue Then
                secs = DateDiff(DateInterval.Second, schicht3, Now)
                If secs >= 0 Then
                    secs = 0
                    cADS.ReadFromPLC(".productionConfig.ShiftNo", secs, False)
                    If cADS.WriteToPLC(".productionConfig.ShiftNo", 3, False) <> 0 Then Exit Try
                    schicht3 = schicht3.AddDays(1)
                    If secs = 3 Then
                        cADS.WriteToPLC(".productionConfig.CloseActEntrys", True, False)
                    End If
                    cADS.WriteToPLC(".productionConfig.bLogOnOff", True, False)
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If schicht4 <> Date.MinValue Then
                secs = DateDiff(DateInterval.Second, schicht4, Now)
                If secs >= 0 Then
                    secs = 0
                    cADS.ReadFromPLC(".productionConfig.ShiftNo", secs, False)
                    If cADS.WriteToPLC(".productionConfig.ShiftNo", 4, False) <> 0 Then Exit Try
                    schicht4 = schicht4.AddDays(1)
                    If secs = 4 Then
                        cADS.WriteToPLC(".productionConfig.CloseActEntrys", True, False)
                    End If
                    cADS.WriteToPLC(".productionConfig.bLogOnOff", True, False)
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If schicht5 <> Date.MinValue Then
                secs = DateDiff(DateInterval.Second, schicht5, Now)
                If secs >= 0 Then
                    secs = 0
                    cADS.ReadFromPLC(".productionConfig.ShiftNo", secs, False)
                    If cADS.WriteToPLC(".productionConfig.ShiftNo", 5, False) <> 0 Then Exit Try
                    schicht5 = schicht5.AddDays(1)
                    If secs = 5 Then
                        cADS.WriteToPLC(".productionConfig.CloseActEntrys", True, False)
                    End If
                    cADS.WriteToPLC(".productionConfig.bLogOnOff", True, False)
                End If
            End If
        Catch ex As Exception
        End Try

        ' The eight pause start times and eight pause stop times are checked independently. Each
        ' time sends its own signal and moves one day ahead.
        Try
            testPauseStart(pause1)
        Catch ex As Exception
        End Try
        Try
            testPauseStart(pause2)
        Catch ex As Exception
        End Try

        Try
            testPauseStart(pause3)
        Catch ex As Exception
        End Try
        Try
            testPauseStart(pause4)
        Catch ex As Exception
        End Try
        Try
            testPauseStart(pause5)
        Catch ex As Exception
        End Try
        Try
            testPauseStart(pause6)
        Catch ex As Exception
        End Try
        Try
            testPauseStart(pause7)
        Catch ex As Exception
        End Try
        Try
            testPauseStart(pause8)
        Catch ex As Exception
        End Try


        Try
            testPauseStop(pausenDauer1)
        Catch ex As Exception
        End Try
        Try
            testPauseStop(pausenDauer2)
        Catch ex As Exception
        End Try

        Try
            testPauseStop(pausenDauer3)
        Catch ex As Exception
        End Try
        Try
            testPauseStop(pausenDauer4)
        Catch ex As Exception
        End Try
        Try
            testPauseStop(pausenDauer5)
        Catch ex As Exception
        End Try
        Try
            testPauseStop(pausenDauer6)
        Catch ex As Exception
        End Try
        Try
            testPauseStop(pausenDauer7)
        Catch ex As Exception
        End Try
        Try
            testPauseStop(pausenDauer8)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The time is passed ByRef, so the caller's field itself is advanced. The check is strictly
    ''' greater than zero, unlike the shift and closing checks, so it fires from one second after
    ''' the set time.
    ''' </summary>
    Public Sub testPauseStart(ByRef pause As Date)
        Dim secs As Integer = 0
        Try
            If pause <> Date.MinValue Then
                secs = DateDiff(DateInterval.Second, pause, Now)
                If secs > 0 Then
                    pause = pause.AddDays(1)
                    secs = 0
                    cADS.WriteToPLC(".productionConfig.PauseStart", True, False)
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' This mirrors testPauseStart but writes PauseStop. The passed field is used as a point in
    ''' time for DateDiff and is advanced by one day after firing.
    ''' </summary>
    Public Sub testPauseStop(ByRef pause As Date)
        Dim secs As Integer = 0
        Try
            If pause <> Date.MinValue Then
                secs = DateDiff(DateInterval.Second, pause, Now)
                If secs > 0 Then
                    pause = pause.AddDays(1)
                    secs = 0
                    cADS.WriteToPLC(".productionConfig.PauseStop", True, False)
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
