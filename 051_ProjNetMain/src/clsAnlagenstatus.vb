' Shows a live status table of plant sections read from a PLC. A background thread (or, failing
' that, a timer tick) polls a list of PLC variable names over clsADS and fills the working DataSet
' DS. It then marshals doUpdate onto the form's thread, and copyDs mirrors DS into dsGrid, which
' the grid binds to through dataSource. The name list colPlc is rebuilt by init from
' clsMySettings, and both init and the reader hold a SyncLock on colPlc, so the list never changes
' in the middle of a pass. Polling only does work while run is True and the form is visible.
Option Strict Off
Option Explicit On
Friend Class clsAnlagenstatus
    ''' <summary>
    ''' Fallback poller; only created in the constructor when th is Nothing, and each tick runs a
    ''' single pass of readVal on the UI thread.
    ''' </summary>
    Private WithEvents tmrUpdate As Timer
    Private WithEvents resSet As clsMySettings
    ''' <summary>
    ''' Reader thread running readVal in an endless loop; many branches in readVal test th to choose
    ''' between looping (thread mode) and a single pass (timer mode).
    ''' </summary>
    Private th As Threading.Thread
    Private cAds As clsADS
    ''' <summary>
    ''' Working table written by readVal; the grid never binds to it directly.
    ''' </summary>
    Dim DS As DataSet
    ''' <summary>
    ''' Schema copy of DS that the grid binds to; filled only by copyDs, so the grid never sees rows
    ''' while the reader is changing them.
    ''' </summary>
    Dim dsGrid As DataSet
    Dim adsErr As Boolean
    Dim frmA As frmAnlagenstatus
    ''' <summary>
    ''' Ordered PLC variable prefixes, one per grid row; also used as the lock object shared by init
    ''' and readVal.
    ''' </summary>
    Dim colPlc As New Collection
    Friend PlcAnlagenStatus As String
    Friend maxAnlagenTeile As Short
    ''' <summary>
    ''' Sized 0..3, but init only fills and reads indexes 0 to 2, one per configured section.
    ''' </summary>
    Friend maxStation(3) As Short
    Friend txtStation(3) As String
    ''' <summary>
    ''' Section whose .Aktiv flag init sets True; always in 0..2 after a successful init.
    ''' </summary>
    Friend aktStation As Short
    Friend PlcMaxStationen(3) As String
    ''' <summary>
    ''' Starts False and is only set from outside after New returns, so the reader thread idles in
    ''' 500 ms sleeps until a caller sets it.
    ''' </summary>
    Friend run As Boolean = False
    ''' <summary>
    ''' Spinner character cycled by readVal on every pass (| / - \) and passed to the form as a
    ''' liveness indicator.
    ''' </summary>
    Friend prop As String = "|"
    Friend msgGrPos As String = ""

    ''' <summary>
    ''' Bound to doUpdate in the constructor and handed to frmA.Invoke so the grid refresh runs on
    ''' the form's thread.
    ''' </summary>
    Dim myCallbackInvoke As CallbackInvoke

    ''' <summary>
    ''' Runs on the form's thread through Invoke; any exception from the form is swallowed so the
    ''' reader thread keeps going.
    ''' </summary>
    Friend Sub doUpdate()
        Try
            frmA.refreshGrid(prop)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Makes dsGrid row-for-row equal to DS: it resizes first, then copies each row's values by
    ''' position.
    ''' </summary>
    Friend Sub copyDs()
        Dim dtr As DataRow
        Dim i As Integer
        Dim dtSource As DataTable = DS.Tables(0)
        Dim dtDest As DataTable = dsGrid.Tables(0)
        Try
            ' Grows dsGrid with empty rows at the end; for example, 2 rows against a source of 5
            ' adds 3.
            Do While dtDest.Rows.Count < dtSource.Rows.Count
                dtr = dtDest.NewRow
                dtDest.Rows.Add(dtr)
            Loop
            ' Shrinks by removing from the front; order does not matter because every remaining
            ' row is overwritten by index below.
            Do While dtDest.Rows.Count > dtSource.Rows.Count
                dtDest.Rows.Remove(dtDest.Rows(0))
            Loop
        Catch ex As Exception
        End Try
        ' Copies whole rows through ItemArray, so column order must match; it does because dsGrid
        ' is a Clone of DS.
        Try
            If dtSource.Rows.Count > 0 Then
                For i = 0 To dtSource.Rows.Count - 1
                    dtDest.Rows(i).ItemArray = dtSource.Rows(i).ItemArray
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing if dsGrid or its table is missing, for example when createDb failed.
    ''' </summary>
    Public Function dataSource() As DataView
        Try
            Return dsGrid.Tables(0).DefaultView
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Always returns an empty string, so binding uses the DataView's table directly.
    ''' </summary>
    Public Function dataMember() As String
        Dim functionReturnValue As String = ""
        Try
            functionReturnValue = ""
        Catch ex As Exception
        End Try
        Return functionReturnValue
    End Function
    ''' <summary>
    ''' Setup order matters: the callback and tables must exist before the reader thread starts, and
    ''' in office mode the method returns before any PLC connection or init, leaving colPlc empty.
    ''' </summary>
    Sub New(ByVal frm As frmAnlagenstatus)
        Dim arrStat() As Boolean
        ReDim arrStat(0)
        adsErr = False
        Try
            myCallbackInvoke = AddressOf doUpdate
        Catch ex As Exception

        End Try
        Try
            frmA = frm

            createDb()
        Catch ex As Exception

        End Try
        Try
            resSet = New clsMySettings("Anlagenstatus")
        Catch ex As Exception

        End Try
        Try

            ' The thread is created in every mode but started only outside office mode; an
            ' unstarted th still makes readVal's th tests take the thread branch.
            th = New Threading.Thread(AddressOf readVal)
            th.IsBackground = True
            If office = False Then
                th.Start()
            End If
            If th Is Nothing Then
                tmrUpdate = New Timer
                tmrUpdate.Interval = 2000
                tmrUpdate.Enabled = True
            End If
        Catch ex As Exception

        End Try
        ' In office mode no clsADS is created, so every later cAds use depends on this branch not
        ' being taken.
        If office = True Then
            Exit Sub
        End If
        Try
            cAds = New clsADS("", 0, "AnlagenStatus", False)
        Catch ex As Exception
        End Try
        Try
            init()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reloads all settings, rebuilds colPlc and returns True on success; station selects which
    ''' section's stations are listed when a global status variable is configured.
    ''' </summary>
    Friend Function init(Optional ByVal station As Short = 0) As Boolean
        Dim i As Short
        Dim ok As Boolean = False
        ' Held for the whole rebuild so readVal never iterates a half-filled colPlc.
        SyncLock colPlc
        Try
            Dim s As String
            Dim lngHand As Long = 0
            colPlc.Clear()
            ' resSet.add returns the stored value, or the given default when the key is absent;
            ' strings go into Short fields through Option Strict Off conversion, which throws on
            ' non-numeric text and is caught below.
            s = resSet.add("PLCVarGlobalAnlagenteile", "")
            PlcAnlagenStatus = s
            s = resSet.add("PLCVarMaxStationenAnlage1", "")
            PlcMaxStationen(0) = s
            s = resSet.add("PLCVarMaxStationenAnlage2", "")
            PlcMaxStationen(1) = s
            s = resSet.add("PLCVarMaxStationenAnlage3", "")
            PlcMaxStationen(2) = s
            s = resSet.add("MaxAnlagenteile", "3")
            maxAnlagenTeile = s
            s = resSet.add("MaxStationenAnlage1", "3")
            maxStation(0) = s
            s = resSet.add("BezeichnungAnlage1", "Anlage 1")
            ' Section captions are passed through the "System" resource set before display.
            res.resName = "System"
            s = res.resStr(s)
            txtStation(0) = s
            s = resSet.add("MaxStationenAnlage2", "3")
            maxStation(1) = s
            s = resSet.add("BezeichnungAnlage2", "Anlage 2")
            res.resName = "System"
            s = res.resStr(s)
            txtStation(1) = s
            s = resSet.add("MaxStationenAnlage3", "3")
            maxStation(2) = s
            s = resSet.add("BezeichnungAnlage3", "Anlage 3")
            res.resName = "System"
            s = res.resStr(s)
            txtStation(2) = s
            s = resSet.add("PLCVarAnlage1", "")
            ' Only non-empty names are kept, so colPlc holds 0 to 12 entries in the order
            ' PLCVarAnlage1..12.
            If s <> "" Then colPlc.Add(s)
            s = resSet.add("PLCVarAnlage2", "")
            If s <> "" Then colPlc.Add(s)
            s = resSet.add("PLCVarAnlage3", "")
            If s <> "" Then colPlc.Add(s)
            s = resSet.add("PLCVarAnlage4", "")
            If s <> "" Then colPlc.Add(s)
            s = resSet.add("PLCVarAnlage5", "")
            If s <> "" Then colPlc.Add(s)
            s = resSet.add("PLCVarAnlage6", "")
            If s <> "" Then colPlc.Add(s)
            s = resSet.add("PLCVarAnlage7", "")
            If s <> "" Then colPlc.Add(s)
            s = resSet.add("PLCVarAnlage8", "")
            If s <> "" Then colPlc.Add(s)
            s = resSet.add("PLCVarAnlage9", "")
            If s <> "" Then colPlc.Add(s)
            s = resSet.add("PLCVarAnlage10", "")
            If s <> "" Then colPlc.Add(s)
            s = resSet.add("PLCVarAnlage11", "")
            If s <> "" Then colPlc.Add(s)
            s = resSet.add("PLCVarAnlage12", "")
            If s <> "" Then colPlc.Add(s)

            msgGrPos = resSet.add("MsgGrPos", "")
            ' In office mode the settings are still loaded and the result is True, but no PLC
            ' access happens.
            If office = True Then
                ok = True
                Exit Try
            End If
            ' With a global status variable, the per-section names read above are discarded and
            ' replaced by generated station names.
            If PlcAnlagenStatus <> "" Then
                colPlc.Clear()
                ' Only the upper bound is clamped; a negative station makes maxStation(station)
                ' throw, which is logged below and returns False.
                If station > 2 Then station = 2
                aktStation = station
                If maxStation(station) > 0 Then
                    ' Generates one entry per station; for example, with prefix P, station 1 and
                    ' maxStation(1)=3 this gives P[2].Stat[1], P[2].Stat[2] and P[2].Stat[3].
                    For i = 0 To maxStation(station) - 1
                        colPlc.Add(PlcAnlagenStatus & "[" & (station + 1).ToString & "].Stat[" & (i + 1).ToString & "]")
                    Next
                End If
                ' Marks exactly one section as active: with maxAnlagenTeile=3 and aktStation=1,
                ' P[2].Aktiv gets True and P[1] and P[3] get False; a failed write only skips that
                ' section.
                If maxAnlagenTeile > 0 Then
                    For i = 0 To maxAnlagenTeile - 1
                        Try
                            If i = aktStation Then
                                cAds.WriteToPLC(PlcAnlagenStatus & "[" & (i + 1).ToString & "].Aktiv", True, False)
                            Else
                                cAds.WriteToPLC(PlcAnlagenStatus & "[" & (i + 1).ToString & "].Aktiv", False, False)
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                End If

                ok = True
            Else
                ' Without a global status variable, the station count for section 1 is read from
                ' the PLC into i and used to trim the configured list; if this setting is empty,
                ' ok stays False even though colPlc was filled.
                If PlcMaxStationen(0) <> "" Then
                    ' A return of 0 is treated as success, the same convention readVal uses.
                    lngHand = cAds.ReadFromPLC(PlcMaxStationen(0), i, True)
                    If lngHand = 0 Then
                        ' The Collection is 1-based, so Remove(Count) drops the last entry; 5
                        ' names with a PLC count of 3 removes entries 5 and 4. A count of 0 keeps
                        ' the whole list.
                        If i > 0 Then
                            Do While colPlc.Count > i
                                colPlc.Remove(colPlc.Count)
                            Loop
                        End If
                        ok = True
                    Else
                        ok = False
                    End If
                End If

            End If
        Catch ex As Exception
            ' Errors here are reported to the user and the method returns False.
            cLog.msgBoxComm(ex, "Error Init Anlagenstatus ", True)
        End Try
        End SyncLock
        Return ok
    End Function
    ''' <summary>
    ''' Aborts the reader before closing the connection, so no read starts on a closed clsADS; each
    ''' step is guarded separately so a failure does not skip the rest.
    ''' </summary>
    Public Sub close()
        Try
            If tmrUpdate IsNot Nothing Then
                tmrUpdate.Stop()
                tmrUpdate = Nothing
            End If
        Catch ex As Exception
        End Try
        Try
            If th IsNot Nothing Then
                th.Abort()
                th = Nothing
            End If
        Catch ex As Exception
        End Try
        Try
            If cAds IsNot Nothing Then
                cAds.close()
                cAds = Nothing
            End If
        Catch ex As Exception
        End Try
        Try
            DS.Clear()
        Catch ex As Exception
        End Try
        Try
            dsGrid.Clear()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Builds the shared schema: ID is Integer and every other column uses the default String type,
    ''' so the color columns hold ARGB integers as text.
    ''' </summary>
    Private Sub createDb()
        Dim dc As DataColumn
        Dim dc1(0) As DataColumn
        Dim dt As DataTable
        DS = New DataSet("DataSet")
        dt = New DataTable("Table")
        dc = New DataColumn("ID", GetType(Integer))
        dc1(0) = dc
        dt.Columns.Add(dc)
        dc = New DataColumn("PLC")
        dt.Columns.Add(dc)
        dc = New DataColumn("Zustand")
        dt.Columns.Add(dc)
        dc = New DataColumn("GrPos")
        dt.Columns.Add(dc)
        dc = New DataColumn("Auto")
        dt.Columns.Add(dc)
        dc = New DataColumn("Stop")
        dt.Columns.Add(dc)
        dc = New DataColumn("Err")
        dt.Columns.Add(dc)
        dc = New DataColumn("Fehler")
        dt.Columns.Add(dc)
        dc = New DataColumn("StepEinAus")
        dt.Columns.Add(dc)
        dc = New DataColumn("StepWeiter")
        dt.Columns.Add(dc)
        dc = New DataColumn("StepText")
        dt.Columns.Add(dc)
        DS.Tables.Add(dt)
        dsGrid = New DataSet
        ' Clone copies only the schema, so dsGrid starts empty and gets rows only through copyDs.
        dsGrid = DS.Clone

    End Sub
    ''' <summary>
    ''' Timer-mode driver that runs only while the form is visible and outside office mode.
    ''' </summary>
    Private Sub tmrUpdate_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrUpdate.Tick
        ' Static flag that guards against re-entry, so a slow readVal pass does not overlap the
        ' next tick.
        Static x As Boolean = 0
        Try

            If frmA.Visible = False Then Exit Sub
        Catch ex As Exception
        End Try
        If office = True Then Exit Sub
        If x = True Then Exit Sub
        x = True
        Try
            readVal()
            frmA.setCaption(prop)

        Catch ex As Exception


        End Try
        x = False
    End Sub
    ''' <summary>
    ''' One loop iteration is one polling pass; in thread mode it repeats after 200 ms (500 ms while
    ''' idle), and in timer mode it exits after one pass or at the first idle check.
    ''' </summary>
    Private Sub readVal()
        Do Until 1 = 2
            Try
                Select Case prop
                    Case "|"
                        prop = "/"
                    Case "/"
                        prop = "-"
                    Case "-"
                        prop = "\"
                    Case "\"
                        prop = "|"
                    Case Else
                        prop = "|"
                End Select
            Catch ex As Exception
            End Try
            Try
                ' While idle the spinner still advances every 500 ms, but no PLC reads happen.
                If run = False Then
                    If th IsNot Nothing Then
                        System.Threading.Thread.Sleep(500)
                        Continue Do
                    Else
                        Exit Do
                    End If
                End If
            Catch ex As Exception

            End Try

            Try

                If frmA.Visible = False Then
                    If th IsNot Nothing Then
                        System.Threading.Thread.Sleep(500)
                        Continue Do
                    Else
                        Exit Do
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                Dim a As String
                Dim i As Integer
                Dim dtr As DataRow
                Dim plc As String
                Dim dtSource As DataTable = DS.Tables(0)
                i = 0
                SyncLock colPlc
                Try
                    ' Resizes DS to one row per colPlc entry, adding rows at the end and removing
                    ' from the front, like copyDs.
                    i = colPlc.Count
                    Do While dtSource.Rows.Count < i
                        dtr = dtSource.NewRow
                        dtSource.Rows.Add(dtr)
                    Loop
                    Do While dtSource.Rows.Count > i
                        dtSource.Rows.Remove(dtSource.Rows(0))
                    Loop
                Catch ex As Exception
                End Try
                Try
                    i = 0
                    For Each plc In colPlc
                        dtr = dtSource.Rows(i)
                        ' Rows are overwritten by position with a 1-based ID, so row i always
                        ' matches the i-th name in colPlc.
                        dtr.Item("ID") = i + 1
                        a = ""
                        dtr.Item("PLC") = plc
                        Dim lngHand As Long

                        Try
                            lngHand = -1
                            ' Only this read checks isRunning; with the connection down, the state
                            ' text shows the error message and the later reads are still
                            ' attempted.
                            If cAds.isRunning = True Then
                                lngHand = cAds.ReadFromPLC(plc & ".ZustandText", a, False)
                            End If
                            ' A nonzero return from ReadFromPLC is a failed read; successful text
                            ' is passed through readLoc before display.
                            If lngHand <> 0 Then
                                a = "Error Reading values!"
                            Else
                                a = readLoc(a)
                            End If
                            dtr.Item("Zustand") = a
                        Catch ex As Exception
                            Try
                                a = "Error Reading values!" & vbCrLf & ex.ToString
                                dtr.Item("Zustand") = a
                            Catch ex1 As Exception

                            End Try
                        End Try
                        ' Each color read below uses the same pattern: the PLC ARGB value on
                        ' success, a fixed default color on a nonzero return, and Goldenrod when
                        ' an exception is thrown.
                        Dim aF As Integer = 0
                        Try
                            lngHand = cAds.ReadFromPLC(plc & ".colorStopFehler", aF, False)
                            If lngHand = 0 Then
                                dtr.Item("Err") = aF
                            Else
                                dtr.Item("Err") = System.Drawing.Color.White.ToArgb
                            End If
                        Catch ex As Exception
                            Try
                                dtr.Item("Err") = System.Drawing.Color.Goldenrod.ToArgb
                            Catch ex1 As Exception

                            End Try
                        End Try
                        Try
                            ' readLoc runs even on a failed read, but its result is stored only
                            ' when the return is 0; otherwise the cell shows "Err".
                            lngHand = cAds.ReadFromPLC(plc & ".stopFehler", a, False)
                            a = readLoc(a)
                            If lngHand = 0 Then
                                dtr.Item("Fehler") = a
                            Else
                                dtr.Item("Fehler") = "Err"
                            End If
                        Catch ex As Exception
                            Try
                                dtr.Item("Fehler") = ex.ToString
                            Catch ex1 As Exception

                            End Try
                        End Try
                        Try
                            lngHand = cAds.ReadFromPLC(plc & ".stepText", a, False)
                            a = readLoc(a)
                            If lngHand = 0 Then
                                dtr.Item("StepText") = a
                            Else
                                dtr.Item("StepText") = "Err"
                            End If
                        Catch ex As Exception
                            Try
                                dtr.Item("StepText") = ex.ToString
                            Catch ex1 As Exception

                            End Try
                        End Try
                        Try
                            lngHand = cAds.ReadFromPLC(plc & ".colorStartGrpos", aF, False)
                            If lngHand = 0 Then
                                dtr.Item("GrPos") = aF
                            Else
                                dtr.Item("GrPos") = System.Drawing.Color.Green.ToArgb
                            End If
                        Catch ex As Exception
                            Try
                                dtr.Item("GrPos") = System.Drawing.Color.Goldenrod.ToArgb
                            Catch ex1 As Exception

                            End Try
                        End Try
                        Try
                            lngHand = cAds.ReadFromPLC(plc & ".colorStartAutom", aF, False)
                            If lngHand = 0 Then
                                dtr.Item("Auto") = aF
                            Else
                                dtr.Item("Auto") = System.Drawing.Color.DarkBlue.ToArgb
                            End If
                        Catch ex As Exception
                            Try
                                dtr.Item("Auto") = System.Drawing.Color.Goldenrod.ToArgb
                            Catch ex1 As Exception

                            End Try
                        End Try
                        Try
                            lngHand = cAds.ReadFromPLC(plc & ".colorStopAutom", aF, False)
                            If lngHand = 0 Then
                                dtr.Item("Stop") = aF
                            Else
                                dtr.Item("Stop") = System.Drawing.Color.DarkRed.ToArgb
                            End If
                        Catch ex As Exception
                            Try
                                dtr.Item("Stop") = System.Drawing.Color.Goldenrod.ToArgb
                            Catch ex1 As Exception

                            End Try
                        End Try
                        Try
                            lngHand = cAds.ReadFromPLC(plc & ".colorStepEinAus", aF, False)
                            If lngHand = 0 Then
                                dtr.Item("StepEinAus") = aF
                            Else
                                dtr.Item("StepEinAus") = System.Drawing.Color.Magenta.ToArgb
                            End If
                        Catch ex As Exception
                            Try
                                dtr.Item("StepEinAus") = System.Drawing.Color.Goldenrod.ToArgb
                            Catch ex1 As Exception

                            End Try
                        End Try
                        Try
                            lngHand = cAds.ReadFromPLC(plc & ".colorStepWeiter", aF, False)
                            If lngHand = 0 Then
                                dtr.Item("StepWeiter") = aF
                            Else
                                dtr.Item("StepWeiter") = System.Drawing.Color.Magenta.ToArgb
                            End If
                        Catch ex As Exception
                            Try
                                dtr.Item("StepWeiter") = System.Drawing.Color.Goldenrod.ToArgb
                            Catch ex1 As Exception

                            End Try
                        End Try
                        i = i + 1
                    Next plc
                Catch ex As Exception

                End Try
                End SyncLock
            Catch ex As Exception
                If th Is Nothing Then cLog.msgBoxComm(ex, "Error reading status values !", True)
            End Try
            Try
                If (th IsNot Nothing) Then
                    If frmA IsNot Nothing Then
                        ' Invoke blocks until doUpdate finishes on the form's thread, so the next
                        ' pass cannot start during a grid refresh.
                        If frmA.InvokeRequired Then frmA.Invoke(myCallbackInvoke)
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                If (th IsNot Nothing) Then
                    System.Threading.Thread.Sleep(200)
                    Continue Do
                End If
            Catch ex As Exception
                Exit Do
            End Try
            ' Reached only in timer mode (th is Nothing), which makes readVal a single pass per
            ' tick.
            Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' Saving settings reloads everything with the default station 0, so the active section falls
    ''' back to the first one.
    ''' </summary>
    Private Sub resSet_SettingsSaved() Handles resSet.SettingsSaved
        Try
            init()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes True to each listed name plus the suffix; for example, suffix .X on P[2].Stat[1]
    ''' writes P[2].Stat[1].X. An exception stops the writes for the remaining entries.
    ''' </summary>
    Public Sub setBits(ByVal plc As String)
        Dim s As String
        Try
            For Each s In colPlc
                cAds.WriteToPLC(s & plc, True, False)
            Next s
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Parameterless delegate that matches doUpdate, used for the cross-thread Invoke.
    ''' </summary>
    Friend Delegate Sub CallbackInvoke()

End Class
