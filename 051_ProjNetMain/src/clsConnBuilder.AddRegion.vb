' Brings one configuration region online at a time. addRegion checks the region's on/off switch
' and records the region so it is set up only once. It then prepares the forms, helper objects,
' menu and user functions the region needs, and loads the region's data connections through
' addConn where it has any. After loading, it rebuilds colFlex, the lookup of connections by
' upper-cased area name, merging Maschdat, Maschkonst and SPSHand entries that share an area and
' prefixing clashing names with their file name. Every path returns colConns, taken from colData
' on entry, and most failures are swallowed or reported through cLog.msgBoxComm so later steps
' still run.
Imports System.IO

Partial Public Class clsConnBuilder

    Function addRegion(ByVal Region As enumRegion) As Collection
        Dim e As String
        Dim colConns As Collection = colData
        Dim menuItem As ToolStripMenuItem = Nothing

        ' A switch value of 0 disables the region, and the function returns before recording it in
        ' colInstRegion, so a later call made after the switch is turned on still sets the region
        ' up.
        Select Case Region
            Case enumRegion.Maschdat
                If flagMaschdatOnOff = 0 Then Return colConns
            Case enumRegion.Maschkonst
                If flagMaschKonstOnOff = 0 Then Return colConns
            Case enumRegion.SPSFehler
                ' msgRows is cleared even when the SPS fault region is switched off, because the
                ' flag check comes after it.
                msgRows = Nothing
                If flagSPSFehlerOnOff = 0 Then Return colConns
            Case enumRegion.SPSHand
                If flagSPSHandOnOff = 0 Then Return colConns
            Case enumRegion.SPSTexte
                If flagSPSTexteOnOff = 0 Then Return colConns
            Case enumRegion.Watch
                If flagSPSWatchOnOff = 0 Then Return colConns
            Case enumRegion.Anlagenstatus
                If flagAnlagenStatusOnOff = 0 Then Return colConns
            Case enumRegion.AchsHand
                If flagAchshandOnOff = 0 Then Return colConns
            Case enumRegion.NCIKanal
                If flagNCIKanalOnOff = 0 Then Return colConns
            Case enumRegion.Teileverfolgung
                If flagTeileverfolgungOnOff = 0 Then Return colConns
        End Select

        Try
            ' colInstRegion is keyed by the region's name, so each region is set up at most once
            ' and a repeated call returns here. If the check or the Add throws, the exception is
            ' swallowed and setup continues.
            If colInstRegion.Contains(Region.ToString) = False Then
                colInstRegion.Add(Region, Region.ToString)
            Else
                Return colConns
            End If
        Catch ex As Exception

        End Try

        Try
            ' loadForm runs on every first-time region setup, and any error it raises is ignored.
            fMain.loadForm()
        Catch ex As Exception

        End Try

        Try
            ' The CNC menu flag is only set when the shell executable exists in the CNC folder
            ' below the application path; it is never cleared here.
            e = appPath() & "\CNC\Beckhoff.App.Shell.Core.exe"
            If File.Exists(e) Then
                flagMnuCNC = True
            End If
        Catch ex As Exception

        End Try
        Try
            ' These five user functions are registered on every first-time region setup that gets
            ' this far, not just once.
            res.addUserFkt("Application", "ShutDown")
            res.addUserFkt("Maschine", "Show")
            res.addUserFkt("Language", "Show")
            res.addUserFkt("Logdatei", "Show")
            res.addUserFkt("Login", "Show")
            ' AchsHand, NCIKanal, Anlagenstatus and Teileverfolgung only create their forms and
            ' user functions and then return. They load no connections, skip the colFlex rebuild
            ' and do not call fMain.reInit.
            Select Case Region
                Case enumRegion.SPSFehler
                    If cErrorList Is Nothing Then cErrorList = New clsErrorList(Me)
                    If fErrList Is Nothing Then fErrList = New frmErrorList()
                    ' menuItem is set only for the SPSFehler, SPSHand, Watch, Maschdat and
                    ' Maschkonst cases, and further down it is read only for SPSFehler.
                    menuItem = fMain.mnuSPSError
                    menuItem.DropDownItems.Clear()
                    res.addUserFkt("SPS-Fehler", "Show")
                    flagMnuSPSError = True
                Case enumRegion.SPSHand
                    If cHand Is Nothing Then cHand = New clsSPSHand(fMain.grid1)
                    menuItem = fMain.mnuSPSHand
                    menuItem.DropDownItems.Clear()
                    res.addUserFkt("SPS-Hand", "Show")
                    res.addUserFkt("SPS-HandTree", "Show")
                    flagMnuSPSHand = True
                Case enumRegion.Watch
                    If fWatchTree Is Nothing Then fWatchTree = New frmWatchTree()
                    menuItem = fMain.mnuWatch
                    menuItem.DropDownItems.Clear()
                    res.addUserFkt("WatchTree", "Show")
                    flagMnuWatch = True
                Case enumRegion.Maschdat
                    If cWriteMaschdat Is Nothing Then cWriteMaschdat = New clsWriteMaschdat
                    menuItem = fMain.mnuMaschdat
                    menuItem.DropDownItems.Clear()
                    res.addUserFkt("Maschdat", "Show")
                    flagMnuMaschdat = True
                Case enumRegion.Maschkonst
                    If cWriteMaschdat Is Nothing Then cWriteMaschdat = New clsWriteMaschdat
                    menuItem = fMain.mnuMaschkonst
                    menuItem.DropDownItems.Clear()
                    res.addUserFkt("Maschkonst", "Show")
                    flagMnuMaschkonst = True
                Case enumRegion.AchsHand
                    If fAchshand Is Nothing Then fAchshand = New frmAchshand
                    flagMnuAchsHand = True
                    res.addUserFkt("Achs-Hand", "Show")
                    ' When the NCI channel is switched on and its form does not exist yet,
                    ' AchsHand sets it up through a recursive addRegion call. That call runs the
                    ' full checks for NCIKanal, including its colInstRegion entry.
                    If flagNCIKanalOnOff > 0 Then
                        If fNCIKanal Is Nothing Then
                            addRegion(enumRegion.NCIKanal)
                        End If
                    End If
                    Return colConns
                Case enumRegion.NCIKanal
                    If fNCIKanal Is Nothing Then fNCIKanal = New frmNCIKanal
                    flagMnuNCIKanal = True
                    res.addUserFkt("NCI-Kanal", "Show")
                    Return colConns
                Case enumRegion.Anlagenstatus
                    If fAnlagenstatus Is Nothing Then fAnlagenstatus = New frmAnlagenstatus()
                    flagMnuAnlagenstatus = True
                    res.addUserFkt("Anlagenstatus", "Show")
                    Return colConns
                Case enumRegion.SPSTexte
                    ' SPSTexte creates the writer object but has no menu, and falls through to
                    ' load its connections.
                    If cWriteMaschdat Is Nothing Then cWriteMaschdat = New clsWriteMaschdat
                Case enumRegion.Teileverfolgung
                    If fVerfolgung Is Nothing Then fVerfolgung = New frmVerfolgung()
                    If fVerfolgungTeil Is Nothing Then fVerfolgungTeil = New frmVerfolgungShowTeile
                    flagMnuTeileverfolgung = True
                    res.addUserFkt("Teileverfolgung", "Show")
                    res.addUserFkt("Teileverfolgung", "ShowBuffer1")
                    res.addUserFkt("Teileverfolgung", "ShowBuffer2")
                    res.addUserFkt("Teileverfolgung", "ShowBuffer3")
                    res.addUserFkt("Teileverfolgung", "ShowBuffer4")
                    res.addUserFkt("Teileverfolgung", "ShowBuffer5")
                    res.addUserFkt("Teileverfolgung", "ShowBuffer6")
                    Return colConns
            End Select

            Try
                ' addConn loads the region's connection files into colData; its return value is
                ' not used.
                addConn(Region)
                ' The fault tables fill the PLC error menu that frmEditPlcError copies; the tag is the
                ' table's key in colData.
                If Region = enumRegion.SPSFehler Then
                    ' colData also holds connections of regions loaded earlier, so only the SPS
                    ' fault connections become menu entries, each labelled with its Bereich.
                    For Each _conn As clsConn In colData
                        If _conn.region = Region Then menuItem.DropDownItems.Add(_conn.Bereich).Tag = If(_conn.msgTask, MsgTab, _conn.id)
                    Next
                End If
            Catch ex As Exception

            End Try

            Try
                ' colFlex is rebuilt from scratch over all of colData, so it covers every region
                ' loaded so far, not just the one being added. colRenamed remembers the plain keys
                ' that caused a clash.
                colFlex = New Dictionary(Of String, clsConn)
                Dim colRenamed As New Dictionary(Of String, clsConn)
                For Each _conn As clsConn In colData
                    ' SPS fault, text and watch connections are left out of colFlex entirely.
                    If _conn.region = enumRegion.SPSFehler Then
                    ElseIf _conn.region = enumRegion.SPSTexte Then
                    ElseIf _conn.region = enumRegion.Watch Then
                    Else
                        ' Maschdat, Maschkonst and SPSHand connections with the same uBereich form
                        ' a group. Each member links itself and the first matching member of each
                        ' other kind, takes over that partner's icon when it has none, and marks
                        ' the partner ignore. For example, with Maschdat AXIS1 and SPSHand AXIS1,
                        ' whichever comes first in colData claims the key AXIS1, and the other
                        ' finds the key taken and is skipped.
                        Select Case _conn.region
                            Case enumRegion.Maschdat
                                _conn.clsIdMaschdat = _conn
                                For Each _cconn As clsConn In colData
                                    Select Case _cconn.region
                                        Case enumRegion.Maschkonst
                                            If _conn.uBereich = _cconn.uBereich Then
                                                If _conn.clsIdMaschkonst Is Nothing Then
                                                    _conn.clsIdMaschkonst = _cconn
                                                    If _cconn.icon <> "" Then
                                                        If _conn.icon = "" Then
                                                            _conn.icon = _cconn.icon
                                                        End If
                                                    End If
                                                    _cconn.ignore = True
                                                End If
                                            End If
                                        Case enumRegion.SPSHand
                                            If _conn.uBereich = _cconn.uBereich Then
                                                If _conn.clsIdSPSHand Is Nothing Then
                                                    _conn.clsIdSPSHand = _cconn
                                                    If _cconn.icon <> "" Then
                                                        If _conn.icon = "" Then
                                                            _conn.icon = _cconn.icon
                                                        End If
                                                    End If
                                                    _cconn.ignore = True
                                                End If
                                            End If
                                    End Select
                                Next
                            Case enumRegion.Maschkonst
                                _conn.clsIdMaschkonst = _conn
                                For Each _cconn As clsConn In colData
                                    Select Case _cconn.region
                                        Case enumRegion.Maschdat
                                            If _conn.uBereich = _cconn.uBereich Then
                                                If _conn.clsIdMaschdat Is Nothing Then
                                                    _conn.clsIdMaschdat = _cconn
                                                    ' Maschkonst and SPSHand entries take visibleVar
                                                    ' from their Maschdat partner, while the Maschdat
                                                    ' entry's own visibleVar is never overwritten here.
                                                    _conn.visibleVar = _cconn.visibleVar
                                                    If _cconn.icon <> "" Then
                                                        If _conn.icon = "" Then
                                                            _conn.icon = _cconn.icon
                                                        End If
                                                    End If
                                                    _cconn.ignore = True
                                                End If
                                            End If
                                        Case enumRegion.SPSHand
                                            If _conn.uBereich = _cconn.uBereich Then
                                                If _conn.clsIdSPSHand Is Nothing Then
                                                    _conn.clsIdSPSHand = _cconn
                                                    If _cconn.icon <> "" Then
                                                        If _conn.icon = "" Then
                                                            _conn.icon = _cconn.icon
                                                        End If
                                                    End If
                                                    _cconn.ignore = True
                                                End If
                                            End If
                                    End Select
                                Next
                            Case enumRegion.SPSHand
                                _conn.clsIdSPSHand = _conn
                                For Each _cconn As clsConn In colData
                                    Select Case _cconn.region
                                        Case enumRegion.Maschkonst
                                            If _conn.uBereich = _cconn.uBereich Then
                                                If _conn.clsIdMaschkonst Is Nothing Then
                                                    _conn.clsIdMaschkonst = _cconn
                                                    If _cconn.icon <> "" Then
                                                        If _conn.icon = "" Then
                                                            _conn.icon = _cconn.icon
                                                        End If
                                                    End If
                                                    _cconn.ignore = True
                                                End If
                                            End If
                                        Case enumRegion.Maschdat
                                            If _conn.uBereich = _cconn.uBereich Then
                                                If _conn.clsIdMaschdat Is Nothing Then
                                                    _conn.clsIdMaschdat = _cconn
                                                    _conn.visibleVar = _cconn.visibleVar
                                                    If _cconn.icon <> "" Then
                                                        If _conn.icon = "" Then
                                                            _conn.icon = _cconn.icon
                                                        End If
                                                    End If
                                                    _cconn.ignore = True
                                                End If
                                            End If
                                    End Select
                                Next
                        End Select
                        e = _conn.uBereich
                        ' A key is free only if it is neither in colFlex nor reserved in
                        ' colRenamed.
                        If colFlex.Keys.Contains(e) = False AndAlso colRenamed.ContainsKey(e) = False Then
                            colFlex.Add(e, _conn)
                        Else
                            ' Group partners flagged ignore are skipped, so a merged group
                            ' occupies a single key instead of being renamed.
                            If _conn.ignore = True Then Continue For
                            ' On a genuine clash, both connections are renamed with their file
                            ' name as a prefix. For example, FileName "C:\d\Press.xml" with
                            ' Bereich "Axis1" becomes "Press\Axis1". The first entry is
                            ' removed and re-added under its new key. Later connections with
                            ' the same name are only renamed themselves.
                            Dim _conn1 As clsConn = Nothing
                            ' Only the first clash for a key moves the existing entry. On later
                            ' clashes TryGetValue finds the key in colRenamed and only the current
                            ' connection is renamed.
                            If colRenamed.TryGetValue(e, _conn1) = False Then
                                _conn1 = colFlex(e)
                                colRenamed.Add(e, _conn1)
                                colFlex.Remove(e)
                                e = System.IO.Path.GetFileNameWithoutExtension(_conn1.FileName) & "\" & _conn1.Bereich
                                _conn1.Bereich = e
                                ' The new key is the upper-cased form stored in uBereich.
                                ' These renames are written into the clsConn
                                ' objects in colData, so later rebuilds start from the prefixed
                                ' names.
                                _conn1.uBereich = e.ToUpper
                                If colFlex.Keys.Contains(_conn1.uBereich) = False Then
                                    colFlex.Add(_conn1.uBereich, _conn1)
                                Else
                                    ' If the prefixed name is itself taken, as with two files of
                                    ' the same name in different folders, the moved entry stays
                                    ' out of colFlex and a message is shown.
                                    cLog.msgBoxComm("Double Data Area's found! " & vbCrLf & _conn1.Bereich & vbCrLf _
                                    & _conn1.DBtable & vbCrLf & _conn.FileName & vbCrLf & _conn1.FileName)
                                End If
                            End If
                            ' The plain key stays reserved. A third connection with the
                            ' same uBereich is therefore renamed with its prefix as well.
                            e = System.IO.Path.GetFileNameWithoutExtension(_conn.FileName) & "\" & _conn.Bereich
                            _conn.Bereich = e
                            _conn.uBereich = e.ToUpper
                            If colFlex.Keys.Contains(_conn.uBereich) = False Then
                                colFlex.Add(_conn.uBereich, _conn)
                            Else
                                ' _conn1 is either the entry moved above or the one found in
                                ' colRenamed, so the message names both files involved.
                                cLog.msgBoxComm("Double  Data Area's found! " & vbCrLf & _conn.Bereich & vbCrLf _
                                & _conn.DBtable & vbCrLf & _conn.FileName & vbCrLf & _conn1.FileName)
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                ' An exception here leaves colFlex partly built. The error is shown, and reInit
                ' still runs afterwards because it has its own handler.
                cLog.msgBoxComm(ex, "Error Create Flex Collection! ", True)
            End Try

            Try
                ' reInit is called with True only after colFlex has been rebuilt, and its errors
                ' are ignored.
                fMain.reInit(True)
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Errors outside the inner handlers, such as a failing addUserFkt call or form
            ' creation, are reported here and colConns is still returned.
            cLog.msgBoxComm(ex, "Error add connection " & Region.ToString, True)
        End Try
        Return colConns
    End Function

    ''' <summary>
    ''' Loads one region's connection folder, appPath plus regionStr(Region), through addConnDir
    ''' while flagInitRegion is True. The flag is reset after the handler, so it returns to False
    ''' even when loading fails.
    ''' </summary>
    Private Function addConn(ByVal Region As enumRegion) As Long
        addConn = 1

        flagInitRegion = True
        Try
            ' notify is cleared, and a splash form is created if none exists, before any files are
            ' read.
            Me.notify = Nothing
            If splash Is Nothing Then
                splash = New frmSplash
            End If
            ' The directory structure is created only while colData is still empty, that is,
            ' before the first region's connections are loaded.
            If colData.Count = 0 Then
                createDirs(appPath, enumRegion.None)
            End If
            Call addConnDir(Region, appPath() & "\" & regionStr(Region))
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error add connection " & Region.ToString, True)
        End Try
        flagInitRegion = False
        ' The function always returns 0 here, whatever addConnDir did.
        Return 0
    End Function
End Class
