' Loads the project settings into module-wide variables in one pass. On the first call it creates
' the settings object and registers every key with its default; on every call it reads those keys
' back, converts them, clamps or replaces out-of-range values and stores the results. Each read
' has its own Try block with a fallback, so a bad value affects only its own variable. The order
' matters: COM probes settle the TwinCAT version and office mode before the PLC runtime code is
' normalized, and the button style is read before the values that depend on it. The manual-color
' block near the end can overwrite button settings read earlier. Finally office mode and TwinCAT
' version are made consistent and the settings are handed to writeProjectSettingsToPLC.
Option Strict Off
Option Explicit On
Imports C1.Win.C1TrueDBGrid
Imports System.IO

Partial Module modConnBuilder

    ''' <summary>
    ''' Returns a Long status. The value is set to 1 before any work and never assigned again, so
    ''' callers always receive 1, even when reads fail. Failures show up as fallback values in the
    ''' module variables, not in the return value.
    ''' </summary>
    Function initProjectSettings() As Long
        ' nrScreens holds the requested monitor number from the ScreenNr setting, and viewMon
        ' receives the working area of the first screen.
        Dim viewMon As Rectangle, nrScreens As Integer
        ' strPS is a scratch string that is reused, first for the TwinCAT3 GVL name and later for
        ' the multi-touch setting.
        Dim strPS$ = "", grdGridTemp As New C1TrueDBGrid()
        initProjectSettings = 1
        Try
            ' colObj is created only if it does not exist yet. Any exception here is swallowed, so
            ' a failure never stops the settings load.
            If colObj Is Nothing Then colObj = New Collection
        Catch ex As Exception
        End Try
        Try
            ' Defaults are registered only while projSettings is Nothing. On later calls the
            ' existing object is reused and this whole block is skipped. The settings name is the
            ' fixed prefix followed by preRes.
            If projSettings Is Nothing Then
                projSettings = New clsMySettings("ProjectSettings" & preRes)
                ' Per the trailing note, 0 means auto-detect. Further down, only 2 and 3 are kept
                ' as versions; every other value, including 0, switches to office mode with
                ' version 0.
                projSettings.add("TwinCAT-Version", "2") '0 = auto-detect
                ' An empty value makes GVLName fall back to "GVL" further down, and a single "."
                ' yields an empty GVL name.
                projSettings.add("TwinCAT3-GVL", "")  ' GVL für neue globale Variablen
                projSettings.add("ProjectName", "HMI")
                projSettings.add("ProjectDescription", " ")
                projSettings.add("ProjectNr", "0")
                projSettings.add("RegisterCallNo", "")
                projSettings.add("RegisterMailAddress", "")

                ' This runtime code is not used as stored; the Select Case further down maps it.
                ' The default 0 ends up as 801, or 851 when the TwinCAT version is 3.
                projSettings.add("PLC-Runtime", "0")
                projSettings.add("PLC-TpyFile", "")
                projSettings.add("PLC-TpyIgnoreBase", "0") ' 1 = Alternative Basisadressen einlesen

                projSettings.add("PLC-TpyScanBackupOnOff", "0")
                projSettings.add("PLC-TpyCorrectCodePageError", "1")

                projSettings.add("ADS-Debug", "0")
                ' Added at 08.12.2016
                projSettings.add("SystemEinrichtbetrieb", "0")
                ' Milliseconds are not stated here; the value read back is clamped to at least 300
                ' further down.
                projSettings.add("ADS-Refresh", "800")
                projSettings.add("ADS-AMSNetID", "")
                projSettings.add("ADS-ConnectZyklus", "1")
                projSettings.add("ScreenNr", "0")

                projSettings.add("MainFormMaximized", "0")
                projSettings.add("AchsAnzeigeFilter", "")

                projSettings.add("HelpDatei", "")
                ' Font sizes of 0 are stored as-is. The default font sizes read back are only
                ' capped above at 14.
                projSettings.add("MaxGridFontSize", "0")
                projSettings.add("MaxGridCapFontSize", "0")
                projSettings.add("FixedGridRowHeightOnOff", "0")
                ' The optional third argument passes the allowed values as descriptive text next
                ' to the default.
                projSettings.add("GridDirectionAfterEnter", "1", "1 = Right" & vbCrLf & "2 = Down")
                projSettings.add("DefaultGridFontSize", "0")
                projSettings.add("DefaultGridCapFontSize", "0")
                projSettings.add("DefaultGradientModeGrid", "4", "0 = AUS" & vbCrLf & "4 = Vertical")
                ' The grid colors default to 0 because a 0 read back is replaced by a fixed
                ' built-in color (SteelBlue, WhiteSmoke and so on) in the color section further
                ' down.
                projSettings.add("DefaultGridCaptionBackColor", "0")
                projSettings.add("DefaultGridCaptionBackColor2", "0")
                projSettings.add("DefaultGridSplitCaptionBackColor", "0")
                projSettings.add("DefaultGridSplitCaptionBackColor2", "0")
                projSettings.add("DefaultGridHeaderBackColor", "0")
                projSettings.add("DefaultGridHeaderBackColor2", "0")
                projSettings.add("DefaultGridHighlightRowColor", "0")
                projSettings.add("DefaultGridHighlightRowColor2", "0")
                projSettings.add("DefaultGridSelectedRowColor", "0")
                projSettings.add("DefaultGridSelectedRowColor2", "0")
                projSettings.add("DefaultGridSelectedCellColor", "0")
                projSettings.add("DefaultGridSelectedCellColor2", "0")
                projSettings.add("DefaultGridFilterBarColor", "0")
                projSettings.add("DefaultGridFilterBarColor2", "0")
                projSettings.add("DefaultGridAlternatingRowColor", "0")
                projSettings.add("MenuImageAboveText", "1", "0 = ImageBeforeText" & vbCrLf & "1 = ImageAboveText")
                projSettings.add("MenuImageMinSize", "0")
                projSettings.add("ContextMenuImageMinSize", "0")
                projSettings.add("FunctionLabelBackColor", "0")
                projSettings.add("FunctionLabelFontSize", "6")
                projSettings.add("FunctionButtonBackColor", "0")
                projSettings.add("FunctionButtonStyle", "0")
                projSettings.add("FunctionButtonHeight", "0")
                projSettings.add("FunctionButtonBorderColor", "0")
                projSettings.add("FunctionButtonBorderSpace", "0")
                projSettings.add("FunctionButtonTopSpace", "0")
                projSettings.add("FunctionButtonStringSpace", "10")
                projSettings.add("PopUpKeyboard", "0")
                projSettings.add("MaxMaschdatMenueEintraege", "40")
                projSettings.add("MaschdatOnOff", "1")
                projSettings.add("MaschKonstOnOff", "1")
                projSettings.add("SPSHandOnOff", "1")
                projSettings.add("SPSFehlerOnOff", "1")
                projSettings.add("SPSTexteOnOff", "1")
                projSettings.add("SPSWatchOnOff", "1")
                projSettings.add("ProfildatenOnOff", "1")
                projSettings.add("ProduktionsdatenOnOff", "1")
                projSettings.add("ReCutOnOff", "1")
                projSettings.add("EditProduktionsdatenOnOff", "0")
                projSettings.add("BDAOnOff", "1")
                projSettings.add("MDBSupportOnOff", "0")
                projSettings.add("AnlagenStatusOnOff", "1")
                projSettings.add("AchshandOnOff", "1")
                projSettings.add("NCI-OnOff", "0")
                projSettings.add("TeileverfolgungOnOff", "1")
                projSettings.add("ExtAnzeigeOnOff", "0")
                projSettings.add("ShowMsgBoxWithParent", "0")
                projSettings.add("DropDownViewOnOff", "1")
                projSettings.add("ExportErrorListOnOff", "0")
                projSettings.add("SortErrorlist", "", "Date DESC / Prior DESC / Prior ASC")
                ' Colors are stored as the decimal string of their ARGB integer; the read-back
                ' section uses the same colors as fallbacks if conversion fails.
                projSettings.add("ErrorPrior0Color", CStr(Drawing.Color.Orange.ToArgb))
                projSettings.add("ErrorPrior1Color", CStr(Drawing.Color.PeachPuff.ToArgb))
                projSettings.add("ErrorPrior2Color", CStr(Drawing.Color.Tomato.ToArgb))
                projSettings.add("ErrorPrior3Color", CStr(Drawing.Color.LightSalmon.ToArgb))
                projSettings.add("PLCManual1BackColor", CStr(Drawing.Color.Tomato.ToArgb))
                ' A 0 here triggers the one-time restyle block further down, which writes White
                ' back into this key so that the block does not run again on the next call.
                projSettings.add("PLCManual2BackColor", "0")
                projSettings.add("PLCVarMachineMenuAktiv", "")
                projSettings.add("SystemNotifyMsgBox", "1")
                projSettings.add("LogAllSymbolNotFound", "0")
                projSettings.add("EinheitsprofilMaschdat", "1")
                projSettings.add("MaschdatAutoDownloadOnOff", "1")
                projSettings.add("MaschdatTreeFontSize", "8")
                projSettings.add("MaschdatAutoDownloadOnOff", "1")
                projSettings.add("MaschdatEditOnOff", "0")
                projSettings.add("ManualTreeFontSize", "8")
                projSettings.add("ManualDataFontSize", "8")
                projSettings.add("ManualSetBitRule", "0")
                projSettings.add("WatchTreeFontSize", "8")
                projSettings.add("WatchTreeShowPlcVars", "0")
                projSettings.add("WriteUTF7LocStrings", "0")
                projSettings.add("MaxTreeDataEntrys", "20000")
                projSettings.add("MaxTableEntrys", "2000")
                projSettings.add("EarlyInit1Class", "")
                projSettings.add("EarlyInit2Class", "")
                projSettings.add("EarlyInit3Class", "")
                projSettings.add("EarlyInit1UserCtrl", "")
                projSettings.add("EarlyInit2UserCtrl", "")
                projSettings.add("EarlyInit3UserCtrl", "")
                projSettings.add("ExternApplication1Path", "", "Maschinenname1")
                projSettings.add("ExternApplication2Path", "", "Maschinenname2")
                projSettings.add("ExternApplication3Path", "", "Maschinenname3")
                projSettings.add("ExternApplication4Path", "", "Maschinenname4")
                projSettings.add("ExternApplication5Path", "", "Maschinenname5")
                ' The import/export directory is checked further down. If it is empty, equals
                ' "C:\" or does not exist, it is replaced by the Export folder under appPath.
                projSettings.add("ImportExportDir", "C: \")
                projSettings.add("MultiTouchSupportOnOff", "0")
                projSettings.add("ProxyAddress", "")
                projSettings.add("AllowColMove", "1")
                projSettings.add("AllowColSort", "0")
                projSettings.add("WrapTextCellOnOff", "0")
                projSettings.add("TranslateGermanCells", "1")
                projSettings.add("ExceptionLoggingOnOff", "0")
                ' Beim Laden der Projekteinstellungen zur Sicherheit:
                ' Einschalten.
                projSettings.add("TabStopsOnOff", "1")
            End If
            Try
                ' Both values are read in one Try, so if either read throws, both are reset to
                ' empty strings, even if the first read had succeeded.
                regCall = projSettings.Item("RegisterCallNo")
                regMail = projSettings.Item("RegisterMailAddress")
            Catch ex As Exception
                regCall = ""
                regMail = ""
            End Try
            Try
                ' Example: "" gives "GVL", "." gives an empty name, and "MyGVL" is used unchanged.
                ' An exception also gives "GVL".
                strPS = projSettings.Item("TwinCAT3-GVL")
                If strPS.Length > 0 Then
                    If strPS = "." Then
                        strPS = ""
                    End If
                    GVLName = strPS
                Else
                    GVLName = "GVL"
                End If
            Catch ex As Exception
                GVLName = "GVL"
            End Try
            Try
                ' CShort throws on non-numeric text, and the Catch turns that into 0, which the
                ' version check below treats as office mode.
                TwinCATVersion = CShort(projSettings.Item("TwinCAT-Version"))
            Catch ex As Exception
                TwinCATVersion = 0
            End Try
            Try
                ' With Option Strict Off the setting string is converted implicitly; "1" and "0"
                ' become True and False. If conversion fails, tab stops stay on.
                TabStopOnOff = projSettings.Item("TabStopsOnOff")
            Catch ex As Exception
                TabStopOnOff = True
            End Try
            Try
                Dim MinAuflsg As Int16 = 0, UpdIO As Int16 = 0
                ' MinAuflsg starts at 0. If it is still 0 after getSystemType, office mode is
                ' forced and the TwinCAT version is cleared, before any COM probing.
                getSystemType(MinAuflsg, UpdIO, False)
                If MinAuflsg = 0 Then
                    office = True
                    TwinCATVersion = 0
                End If
            Catch ex As Exception
            End Try
            Try
                ' Only versions 2 and 3 survive. Anything else, such as 0 from the steps above or
                ' a stored "4", sets office mode and version 0.
                Select Case TwinCATVersion
                    Case 2
                    Case 3
                    Case Else
                        ''wenn nicht zulässige Version -> auto-detect
                        office = True
                        TwinCATVersion = 0
                End Select
            Catch ex As Exception
            End Try
            Try
                ' For version 2 a COM class is instantiated by CLSID purely as a presence test.
                ' GetTypeFromCLSID returns a type even for unregistered classes, so it is
                ' CreateInstance that throws when the class is missing, which lands in the Catch
                ' and switches to office mode.
                If TwinCATVersion = 2 Then
                    Dim TcSysGUID As Guid = New Guid("BD19495F-332E-4175-B867-F11C00C90CA8")
                    Dim strTp As Type = Type.GetTypeFromCLSID(TcSysGUID)
                    Dim t As Object = Activator.CreateInstance(strTp)
                    ' The references are dropped right away; the object is not kept, because only
                    ' successful creation matters.
                    strTp = Nothing
                    t = Nothing
                End If
            Catch ex As Exception
                ''TwinCAT fehlt - Office-Modus wird aktiviert
                office = True
                TwinCATVersion = 0
            End Try
            Try
                ' This second probe runs only if the first one succeeded, because a failed first
                ' probe has already set the version to 0. A failure here also switches to office
                ' mode.
                If TwinCATVersion = 2 Then
                    ' Check vorgezogen 16.2.2021, da beim Start des Class-Browsers dieser Registry-Fehler
                    ' auftritt, wenn TwinCAT nicht installiert ist
                    Dim StdDefGUID As Guid = New Guid("40DD8EA3-284B-11D0-A7B0-0020AFF929F4")
                    Dim myType As Type = Type.GetTypeFromCLSID(StdDefGUID)
                    Dim myOCX As Object = Activator.CreateInstance(myType)
                    myType = Nothing
                    myOCX = Nothing
                End If
            Catch ex As Exception
                office = True
                TwinCATVersion = 0
            End Try
            Try
                ' The ADS net ID comes from the settings unless externKonfig is set and
                ' getConfigClientNetId returns a non-empty string, which then takes precedence.
                settingADSAmsNetId = projSettings("ADS-AMSNetId")
                If externKonfig Then
                    Dim strExtCn As String = getConfigClientNetId()
                    If strExtCn <> "" Then settingADSAmsNetId = strExtCn
                End If
            Catch ex As Exception
                settingADSAmsNetId = ""
            End Try
            Try
                ' Implicit conversion from the stored "1"/"0" string; if it fails, cyclic
                ' connecting stays on.
                settingConnectZyklus = projSettings.Item("ADS-ConnectZyklus")
            Catch ex As Exception
                settingConnectZyklus = True
            End Try
            Try
                ' If reading fails, 801 is used, which the Select Case below keeps as 801 or turns
                ' into 851 for version 3.
                plcRuntime = projSettings.Item("PLC-Runtime")
            Catch ex As Exception
                plcRuntime = 801
            End Try

            Try
                ' earlyInitOff is reset on every call and is set to True only by the RunModeD
                ' label and the three _NoInit labels.
                earlyInitOff = False
                ' Normalizes the stored runtime code into the 8xx range, choosing the second value
                ' when TwinCATVersion is 3. Example: stored 2 with version 3 jumps to RunMode11
                ' and yields 852; stored 12 with version 2 yields 811 with earlyInitOff True.
                ' Codes 851 to 855 are kept unchanged.
                Select Case plcRuntime
                    Case -2 '' A-Version 801 early init, PLC-Exe off (STEP7 off, TwinCAT on)
                        ' Codes -2 and -1 force office mode and version 0 here, after the COM
                        ' probes, so they override a successful probe.
                        GoTo RunModeD
                    Case -1 '' A-Version 801 early init by TC
                        GoTo RunModeA
                    Case 0 '' A-Version 801 early init
                        GoTo RunMode01
                    Case 1 '' A-Version 801 early init
                        GoTo RunMode02
                    Case 2 '' A-Version 811 early init
                        GoTo RunMode11
                    Case 3 '' A-Version 821 early init
                        GoTo RunMode21
                    Case 11 '' A-Version 801 early init, PLC-Exe off
                        GoTo RunMode01_NoInit
                    Case 12 '' A-Version 811 early init, PLC-Exe off
                        GoTo RunMode11_NoInit
                    Case 13 '' A-Version 821 early init, PLC-Exe off
                        GoTo RunMode21_NoInit
                    Case 801 '' -A-Version 801
                        GoTo RunMode801
                    Case 811 '' -A-Version 811
                        GoTo RunMode811
                    Case 821 '' -A-Version 821
                        ' 821 stays 821 under version 2 and becomes 853 under version 3. Likewise,
                        ' 831 below becomes 854 under version 3.
                        plcRuntime = 821
                        If TwinCATVersion = 3 Then
                            plcRuntime = 853
                        End If
                        GoTo RunModeDone
                    Case 831 '' -A-Version 821
                        plcRuntime = 831
                        If TwinCATVersion = 3 Then
                            plcRuntime = 854
                        End If
                        GoTo RunModeDone
                    Case 851 '' M-Version 851 Basisversion
                        plcRuntime = 851
                        GoTo RunModeDone
                    Case 852 '' NM-Version 801
                        plcRuntime = 852
                        GoTo RunModeDone
                    Case 853 '' NT-Version 801
                        plcRuntime = 853
                        GoTo RunModeDone
                    Case 854 '' NC8-Version 801
                        plcRuntime = 854
                        GoTo RunModeDone
                    Case 855 '' NC9-Version 801
                        plcRuntime = 855
                        GoTo RunModeDone
                    Case Else
                        GoTo RunModeDefault
                End Select
' Each label sets the final code and then jumps to RunModeDone, so no label falls through into the
' next one.
RunModeA:
                plcRuntime = 801
                office = True
                TwinCATVersion = 0
                GoTo RunModeDone
RunModeD:
                plcRuntime = 801
                office = True
                earlyInitOff = True
                TwinCATVersion = 0
                GoTo RunModeDone
RunMode01:
                plcRuntime = 801
                If TwinCATVersion = 3 Then
                    plcRuntime = 851
                End If
                GoTo RunModeDone
RunMode02:
                plcRuntime = 801
                If TwinCATVersion = 3 Then
                    plcRuntime = 851
                End If
                GoTo RunModeDone
RunMode11:
                plcRuntime = 811
                If TwinCATVersion = 3 Then
                    plcRuntime = 852
                End If
                GoTo RunModeDone
RunMode21:
                plcRuntime = 821
                If TwinCATVersion = 3 Then
                    plcRuntime = 853
                End If
                GoTo RunModeDone
RunMode01_NoInit:
                plcRuntime = 801
                If TwinCATVersion = 3 Then
                    plcRuntime = 851
                End If
                earlyInitOff = True
                GoTo RunModeDone
RunMode11_NoInit:
                plcRuntime = 811
                If TwinCATVersion = 3 Then
                    plcRuntime = 852
                End If
                earlyInitOff = True
                GoTo RunModeDone
RunMode21_NoInit:
                plcRuntime = 821
                If TwinCATVersion = 3 Then
                    plcRuntime = 853
                End If
                earlyInitOff = True
                GoTo RunModeDone
RunMode801:
                plcRuntime = 801
                If TwinCATVersion = 3 Then
                    plcRuntime = 851
                End If
                GoTo RunModeDone
RunMode811:
                plcRuntime = 811
                If TwinCATVersion = 3 Then
                    plcRuntime = 852
                End If
                GoTo RunModeDone
' Reached for any code not listed, such as 5 or 900, which end up as 801, or 851 under version 3.
RunModeDefault:
                plcRuntime = 801
                If TwinCATVersion = 3 Then
                    plcRuntime = 851
                End If
' Every label ends here. An exception inside the mapping leaves plcRuntime as it was read and
' skips the rest of the mapping.
RunModeDone:
            Catch ex As Exception
            End Try
            Try
                ' screenNr starts at -2 and stays there when ScreenNr is 0, negative or
                ' non-numeric.
                screenNr = -2
                Try
                    ' Val returns 0 for text that does not start with a number, so such a value
                    ' leaves screenNr at -2.
                    nrScreens = Val(projSettings.Item("ScreenNr"))
                Catch ex As Exception
                    nrScreens = 0
                End Try

                ' If this line throws, the Catch of the surrounding block is taken, so the window,
                ' axis filter and help file reads below are skipped as well.
                viewMon = Screen.AllScreens(0).WorkingArea

                If nrScreens > 0 Then
                    ' A requested monitor beyond the available count is clamped to the count.
                    ' Example: ScreenNr 3 with two monitors gives screenNr 2.
                    If Screen.AllScreens.Count >= nrScreens Then
                        screenNr = nrScreens
                    Else
                        screenNr = Screen.AllScreens.Count
                    End If
                End If
                Try
                    mainFrmMaximized = projSettings.Item("MainFormMaximized")
                Catch ex As Exception
                    mainFrmMaximized = False
                End Try
                Try
                    achsFilter = projSettings.Item("AchsAnzeigeFilter")
                Catch ex As Exception
                    achsFilter = ""
                End Try
                Try
                    helpDatei = projSettings.Item("HelpDatei")
                Catch ex As Exception
                    helpDatei = ""
                End Try
            Catch ex As Exception
            End Try
            Try
                ' CInt throws on non-numeric text, and the Catch then turns ADS debugging off.
                flagADSDebug = CInt(projSettings.Item("ADS-Debug"))
            Catch ex As Exception
                flagADSDebug = 0
            End Try
            ' Added 08.12.2016
            Try
                flagEinricht = CInt(projSettings.Item("SystemEinrichtbetrieb"))
            Catch ex As Exception
                flagEinricht = 0
            End Try
            Try
                ' Values below 300 are raised to 300. Example: "150" gives 300, "800" stays 800,
                ' and non-numeric text gives 800 through the Catch.
                connectRefresh = projSettings.Item("ADS-Refresh")
                If connectRefresh < 300 Then connectRefresh = 300
            Catch ex As Exception
                connectRefresh = 800
            End Try
            Try
                importExportPath = projSettings.Item("ImportExportDir")
                ' An empty value or exactly "C:\" is replaced by the Export folder under appPath.
                ' If the read itself throws, "C:\" is used and then goes through the existence
                ' check below.
                If importExportPath = "" Or importExportPath = "C:\" Then importExportPath = appPath & "\Export"
            Catch ex As Exception
                importExportPath = "C:\"
            End Try
            Try
                ' A directory that does not exist is replaced by appPath\Export, which is created
                ' if needed. Errors while creating it are swallowed, and the path is still set to
                ' appPath\Export.
                If Not Directory.Exists(importExportPath) Then
                    importExportPath = appPath & "\Export"
                    If Not Directory.Exists(importExportPath) Then
                        Directory.CreateDirectory(importExportPath)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                ' This read has no fallback: on failure maxGridFontSize keeps whatever value it
                ' already had.
                maxGridFontSize = projSettings.Item("MaxGridFontSize")
            Catch ex As Exception
            End Try
            Try
                fixedGridRowHeightOnOff = projSettings.Item("FixedGridRowHeightOnOff")
            Catch ex As Exception
                fixedGridRowHeightOnOff = 0
            End Try
            Try
                defaultGridFontSize = projSettings.Item("DefaultGridFontSize")
                ' Only an upper limit applies: "20" becomes 14, and 0 or negative values pass
                ' through unchanged.
                If defaultGridFontSize > 14 Then defaultGridFontSize = 14
            Catch ex As Exception
                defaultGridFontSize = 0
            End Try
            Try
                defaultGridCapFontSize = projSettings.Item("DefaultGridCapFontSize")
                If defaultGridCapFontSize > 14 Then defaultGridCapFontSize = 14
            Catch ex As Exception
                defaultGridCapFontSize = 0
            End Try
            Try
                maxGridCapFontSize = projSettings.Item("MaxGridCapFontSize")
            Catch ex As Exception
            End Try
            Try
                gradientModeGrid = projSettings.Item("DefaultGradientModeGrid")
            Catch ex As Exception
                gradientModeGrid = 4
            End Try
            Try
                gridDirectionAfterEnter = projSettings.Item("GridDirectionAfterEnter")
            Catch ex As Exception
                gridDirectionAfterEnter = 1
            End Try
            Try
                ' Each grid color follows the same pattern: a stored 0 or a failed read gives a
                ' fixed color. The partner values ending in 2 all fall back to WhiteSmoke.
                gridCaptionBackColor = projSettings.Item("DefaultGridCaptionBackColor")
                If gridCaptionBackColor = 0 Then gridCaptionBackColor = Drawing.Color.SteelBlue.ToArgb
            Catch ex As Exception
                gridCaptionBackColor = Drawing.Color.SteelBlue.ToArgb
            End Try
            Try
                gridCaptionBackColor2 = projSettings.Item("DefaultGridCaptionBackColor2")
                If gridCaptionBackColor2 = 0 Then gridCaptionBackColor2 = Drawing.Color.WhiteSmoke.ToArgb
            Catch ex As Exception
                gridCaptionBackColor2 = Drawing.Color.WhiteSmoke.ToArgb
            End Try
            Try
                gridSplitCaptionBackColor = projSettings.Item("DefaultGridSplitCaptionBackColor")
                If gridSplitCaptionBackColor = 0 Then gridSplitCaptionBackColor = Drawing.Color.SkyBlue.ToArgb
            Catch ex As Exception
                gridSplitCaptionBackColor = Drawing.Color.SkyBlue.ToArgb
            End Try
            Try
                gridSplitCaptionBackColor2 = projSettings.Item("DefaultGridSplitCaptionBackColor2")
                If gridSplitCaptionBackColor2 = 0 Then gridSplitCaptionBackColor2 = Drawing.Color.WhiteSmoke.ToArgb
            Catch ex As Exception
                gridSplitCaptionBackColor2 = Drawing.Color.WhiteSmoke.ToArgb
            End Try
            Try
                gridHeaderBackColor = projSettings.Item("DefaultGridHeaderBackColor")
                If gridHeaderBackColor = 0 Then gridHeaderBackColor = Drawing.Color.LightBlue.ToArgb
            Catch ex As Exception
                gridHeaderBackColor = Drawing.Color.LightBlue.ToArgb
            End Try
            Try
                gridHeaderBackColor2 = projSettings.Item("DefaultGridHeaderBackColor2")
                If gridHeaderBackColor2 = 0 Then gridHeaderBackColor2 = Drawing.Color.WhiteSmoke.ToArgb
            Catch ex As Exception
                gridHeaderBackColor2 = Drawing.Color.WhiteSmoke.ToArgb
            End Try
            Try
                gridHighlightRowColor = projSettings.Item("DefaultGridHighlightRowColor")
                If gridHighlightRowColor = 0 Then gridHighlightRowColor = Drawing.Color.Cyan.ToArgb
            Catch ex As Exception
                gridHighlightRowColor = Drawing.Color.Cyan.ToArgb
            End Try
            Try
                gridHighlightRowColor2 = projSettings.Item("DefaultGridHighlightRowColor2")
                If gridHighlightRowColor2 = 0 Then gridHighlightRowColor2 = Drawing.Color.WhiteSmoke.ToArgb
            Catch ex As Exception
                gridHighlightRowColor2 = Drawing.Color.WhiteSmoke.ToArgb
            End Try
            Try
                gridSelectedRowColor = projSettings.Item("DefaultGridSelectedRowColor")
                If gridSelectedRowColor = 0 Then gridSelectedRowColor = Drawing.Color.LightSkyBlue.ToArgb
            Catch ex As Exception
                gridSelectedRowColor = Drawing.Color.LightSkyBlue.ToArgb
            End Try
            Try
                gridSelectedRowColor2 = projSettings.Item("DefaultGridSelectedRowColor2")
                If gridSelectedRowColor2 = 0 Then gridSelectedRowColor2 = Drawing.Color.WhiteSmoke.ToArgb
            Catch ex As Exception
                gridSelectedRowColor2 = Drawing.Color.WhiteSmoke.ToArgb
            End Try
            Try
                gridSelectedCellColor = projSettings.Item("DefaultGridSelectedCellColor")
                If gridSelectedCellColor = 0 Then gridSelectedCellColor = Drawing.Color.LightCyan.ToArgb
            Catch ex As Exception
                gridSelectedCellColor = Drawing.Color.LightCyan.ToArgb
            End Try
            Try
                gridSelectedCellColor2 = projSettings.Item("DefaultGridSelectedCellColor2")
                If gridSelectedCellColor2 = 0 Then gridSelectedCellColor2 = Drawing.Color.WhiteSmoke.ToArgb
            Catch ex As Exception
                gridSelectedCellColor2 = Drawing.Color.WhiteSmoke.ToArgb
            End Try
            Try
                gridFilterBarColor = projSettings.Item("DefaultGridFilterBarColor")
                If gridFilterBarColor = 0 Then gridFilterBarColor = Drawing.Color.Yellow.ToArgb
            Catch ex As Exception
                gridFilterBarColor = Drawing.Color.Yellow.ToArgb
            End Try
            Try
                gridFilterBarColor2 = projSettings.Item("DefaultGridFilterBarColor2")
                If gridFilterBarColor2 = 0 Then gridFilterBarColor2 = Drawing.Color.WhiteSmoke.ToArgb
            Catch ex As Exception
                gridFilterBarColor2 = Drawing.Color.WhiteSmoke.ToArgb
            End Try
            Try
                gridAlternatingRowColor = projSettings.Item("DefaultGridAlternatingRowColor")
                If gridAlternatingRowColor = 0 Then gridAlternatingRowColor = Drawing.Color.LightCyan.ToArgb
            Catch ex As Exception
                gridAlternatingRowColor = Drawing.Color.LightCyan.ToArgb
            End Try
            Try
                ' This value may be overridden by the button style below, which is why the style
                ' is read after it.
                mnuImageAboveText = projSettings.Item("MenuImageAboveText")
            Catch ex As Exception
                mnuImageAboveText = 0
            End Try
            Try
                ' No fallback: on failure the label color keeps its previous value, and the
                ' restyle block further down may replace it anyway.
                fktLabelBackColor = projSettings.Item("FunctionLabelBackColor")
            Catch ex As Exception
            End Try
            Try
                fktButtonBackColor = projSettings.Item("FunctionButtonBackColor")
            Catch ex As Exception
                ' If the read fails, the function button color falls back to the main background
                ' color.
                fktButtonBackColor = MainBackColor.ToArgb
            End Try
            Try
                fktButtonBorderSpace = projSettings.Item("FunctionButtonBorderSpace")
            Catch ex As Exception
                fktButtonBorderSpace = 0
            End Try
            Try
                fktButtonTopSpace = projSettings.Item("FunctionButtonTopSpace")
            Catch ex As Exception
                fktButtonTopSpace = 0
            End Try
            Try
                fktButtonStringSpace = projSettings.Item("FunctionButtonStringSpace")
            Catch ex As Exception
                fktButtonStringSpace = 0
            End Try
            Try
                fktLabelFontSize = projSettings.Item("FunctionLabelFontSize")
            Catch ex As Exception
                fktLabelFontSize = 6
            End Try
            Try
                fktButtonBorderColor = projSettings.Item("FunctionButtonBorderColor")
            Catch ex As Exception
            End Try
            Try
                fktButtonStyle = projSettings.Item("FunctionButtonStyle")
                ' Button styles 3 and above force images above the text, regardless of the
                ' MenuImageAboveText setting read earlier.
                If fktButtonStyle >= 3 Then mnuImageAboveText = 1
            Catch ex As Exception
                fktButtonStyle = 0
            End Try
            Try
                menuStripImageMinSize = projSettings.Item("MenuImageMinSize")
            Catch ex As Exception
                menuStripImageMinSize = 0
            End Try
            Try
                ' A stored 0 means the size is derived from the button style: 48 for style 3 or
                ' higher, otherwise 32. This step needs fktButtonStyle from above.
                If menuStripImageMinSize = 0 Then
                    If fktButtonStyle >= 3 Then
                        menuStripImageMinSize = 48
                    Else
                        menuStripImageMinSize = 32
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                contextMenuStripImageMinSize = projSettings.Item("ContextMenuImageMinSize")
            Catch ex As Exception
                contextMenuStripImageMinSize = 0
            End Try
            Try
                ' Same rule as for the menu strip, with 32 for style 3 or higher and 24 otherwise.
                If contextMenuStripImageMinSize = 0 Then
                    If fktButtonStyle >= 3 Then
                        contextMenuStripImageMinSize = 32
                    Else
                        contextMenuStripImageMinSize = 24
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                ' Heights outside 30 to 100 are replaced by 84 when a style above 0 is set, and by
                ' 78 for style 0. Example: style 2 with 0 gives 84, and style 0 with 120 gives 78.
                fktButtonHeight = projSettings.Item("FunctionButtonHeight")
                If fktButtonStyle > 0 Then
                    If fktButtonHeight < 30 Then fktButtonHeight = 84
                    If fktButtonHeight > 100 Then fktButtonHeight = 84
                Else
                    If fktButtonHeight < 30 Then fktButtonHeight = 78
                    If fktButtonHeight > 100 Then fktButtonHeight = 78
                End If
            Catch ex As Exception
                fktButtonHeight = 84
            End Try
            Try
                ' The pop-up keyboard setting is stored in flagOnlyTouch and is off if it cannot
                ' be read.
                flagOnlyTouch = projSettings.Item("PopUpKeyboard")
            Catch ex As Exception
                flagOnlyTouch = False
            End Try

            ' Unlike its neighbours this read has no own Try. If it throws, the outer Catch is
            ' taken and every read after this point is skipped.
            plcTpyFile = projSettings.Item("PLC-TpyFile")
            Try
                ' The flags stored as "0"/"1" are converted with CInt or CBool; with CBool, "1"
                ' gives True and "0" gives False.
                flagIgnoreBase = CInt(projSettings.Item("PLC-TpyIgnoreBase"))
            Catch ex As Exception
                flagIgnoreBase = 0
            End Try
            Try
                flagCorrectCodePageError = CInt(projSettings.Item("PLC-TpyCorrectCodePageError"))
            Catch ex As Exception
                flagCorrectCodePageError = 0
            End Try
            Try
                flagTpyBackup = projSettings.Item("PLC-TpyScanBackupOnOff")
            Catch ex As Exception
                flagTpyBackup = False
            End Try
            Try
                maxMaschdatMenue = projSettings.Item("MaxMaschdatMenueEintraege")
            Catch ex As Exception
                maxMaschdatMenue = 40
            End Try
            Try
                flagMaschdatOnOff = CInt(projSettings.Item("MaschdatOnOff"))
            Catch ex As Exception
                flagMaschdatOnOff = 1
            End Try
            Try
                flagProdDatOnOff = CInt(projSettings.Item("ProduktionsdatenOnOff"))
            Catch ex As Exception
                flagProdDatOnOff = 1
            End Try
            Try
                ' The Catch fallbacks below mostly mirror the registered defaults, so a damaged
                ' value behaves like a fresh installation.
                flagAutodownload = CBool(projSettings.Item("MaschdatAutoDownloadOnOff"))
            Catch ex As Exception
                flagAutodownload = True
            End Try
            Try
                flagDropdownShow = CBool(projSettings.Item("DropDownViewOnOff"))
            Catch ex As Exception
                flagDropdownShow = True
            End Try
            Try
                flagExportErrList = CBool(projSettings.Item("ExportErrorListOnOff"))
            Catch ex As Exception
                flagExportErrList = False
            End Try
            Try
                flagAnlagenStatusOnOff = CInt(projSettings.Item("AnlagenStatusOnOff"))
            Catch ex As Exception
                flagAnlagenStatusOnOff = 1
            End Try
            Try
                flagTeileverfolgungOnOff = CInt(projSettings.Item("TeileverfolgungOnOff"))
            Catch ex As Exception
                flagTeileverfolgungOnOff = 1
            End Try
            Try
                flagAchshandOnOff = CInt(projSettings.Item("AchshandOnOff"))
            Catch ex As Exception
                flagAchshandOnOff = 1
            End Try
            Try
                flagNCIKanalOnOff = CInt(projSettings.Item("NCI-OnOff"))
            Catch ex As Exception
                flagNCIKanalOnOff = 1
            End Try
            Try
                flagMaschKonstOnOff = CInt(projSettings.Item("MaschKonstOnOff"))
            Catch ex As Exception
                flagMaschKonstOnOff = 1
            End Try
            Try
                flagSPSHandOnOff = CInt(projSettings.Item("SPSHandOnOff"))
            Catch ex As Exception
                flagSPSHandOnOff = 1
            End Try
            Try
                flagSPSFehlerOnOff = CInt(projSettings.Item("SPSFehlerOnOff"))
            Catch ex As Exception
                flagSPSFehlerOnOff = 1
            End Try
            Try
                flagSPSTexteOnOff = CInt(projSettings.Item("SPSTexteOnOff"))
            Catch ex As Exception
                flagSPSTexteOnOff = 1
            End Try
            Try
                flagSPSWatchOnOff = CInt(projSettings.Item("SPSWatchOnOff"))
            Catch ex As Exception
                flagSPSWatchOnOff = 1
            End Try
            Try
                flagProfilOnOff = CInt(projSettings.Item("ProfildatenOnOff"))
            Catch ex As Exception
                flagProfilOnOff = 1
            End Try
            Try
                ' No fallback: on failure the flag keeps its previous value.
                flagShowMsgBoxWithParent = CInt(projSettings.Item("ShowMsgBoxWithParent"))
            Catch ex As Exception
            End Try
            Try
                ' The error priority colors are read as ARGB integers, falling back to the same
                ' colors that were registered as defaults.
                errColorPrior0 = projSettings.Item("ErrorPrior0Color")
            Catch ex As Exception
                errColorPrior0 = Drawing.Color.Orange.ToArgb
            End Try
            Try
                errColorPrior1 = projSettings.Item("ErrorPrior1Color")
            Catch ex As Exception
                errColorPrior1 = Drawing.Color.PeachPuff.ToArgb
            End Try
            Try
                errColorPrior2 = projSettings.Item("ErrorPrior2Color")
            Catch ex As Exception
                errColorPrior2 = Drawing.Color.Tomato.ToArgb
            End Try
            Try
                errColorPrior3 = projSettings.Item("ErrorPrior3Color")
            Catch ex As Exception
                errColorPrior3 = Drawing.Color.LightSalmon.ToArgb
            End Try
            Try
                manualBackColor1 = projSettings.Item("PLCManual1BackColor")
            Catch ex As Exception
                manualBackColor1 = Drawing.Color.Tomato.ToArgb
            End Try
            Try
                sortErrorlist = projSettings.Item("SortErrorlist")
            Catch ex As Exception
                sortErrorlist = ""
            End Try
            Try
                ' The system notify message box is suppressed whenever the SPS error view is
                ' switched off, so flagSPSFehlerOnOff must be read before this point.
                flagSystemNotifyMsgbox = CShort(projSettings.Item("SystemNotifyMsgBox"))
                If flagSPSFehlerOnOff = 0 Then flagSystemNotifyMsgbox = 0
            Catch ex As Exception
                flagSystemNotifyMsgbox = 0
            End Try
            Try
                manualBackColor2 = projSettings.Item("PLCManual2BackColor")
                ' With the registered default 0, this block restyles the function buttons: fixed
                ' gray and white colors, style capped at 4 and height 78. It overrides values read
                ' earlier and writes them back into projSettings. Because White stored as ARGB is
                ' not 0, the block does not run again on later calls.
                If manualBackColor2 = 0 Then
                    fktButtonBackColor = Drawing.Color.LightGray.ToArgb
                    fktButtonBorderColor = Drawing.Color.White.ToArgb
                    fktLabelBackColor = Drawing.Color.DarkGray.ToArgb
                    manualBackColor2 = Drawing.Color.White.ToArgb
                    If fktButtonStyle > 4 Then fktButtonStyle = 4
                    fktButtonHeight = 78
                    projSettings.Item("FunctionButtonHeight") = CStr(78)
                    projSettings.Item("FunctionButtonBackColor") = CStr(fktButtonBackColor)
                    projSettings.Item("FunctionLabelBackColor") = CStr(fktLabelBackColor)
                    projSettings.Item("FunctionButtonBorderColor") = CStr(fktButtonBorderColor)
                    projSettings.Item("FunctionButtonStyle") = CStr(fktButtonStyle)
                    projSettings.Item("PLCManual2BackColor") = CStr(manualBackColor2)
                End If
            Catch ex As Exception
                manualBackColor2 = Drawing.Color.White.ToArgb
            End Try
            Try
                ' An empty string is the fallback when the setting cannot be read.
                plcVarMachineMenuAktiv = projSettings.Item("PLCVarMachineMenuAktiv")
            Catch ex As Exception
                plcVarMachineMenuAktiv = ""
            End Try
            Try
                flagLogAllSymbolNotFound = CBool(projSettings.Item("LogAllSymbolNotFound"))
            Catch ex As Exception
                flagLogAllSymbolNotFound = False
            End Try
            Try
                flagEinheitsprofilMaschdat = CBool(projSettings.Item("EinheitsprofilMaschdat"))
            Catch ex As Exception
                flagEinheitsprofilMaschdat = True
            End Try
            Try
                ' Tree and data font sizes all fall back to 8 points when their values cannot be
                ' read.
                treeFontSize = projSettings.Item("MaschdatTreeFontSize")
            Catch ex As Exception
                treeFontSize = 8
            End Try
            Try
                manualTreeFontSize = projSettings.Item("ManualTreeFontSize")
            Catch ex As Exception
                manualTreeFontSize = 8
            End Try
            Try
                manualDataFontSize = projSettings.Item("ManualDataFontSize")
            Catch ex As Exception
                manualDataFontSize = 8
            End Try
            Try
                manualSetBitRule = projSettings.Item("ManualSetBitRule")
            Catch ex As Exception
                manualSetBitRule = 0
            End Try
            Try
                watchTreeFontSize = projSettings.Item("WatchTreeFontSize")
            Catch ex As Exception
                watchTreeFontSize = 8
            End Try
            Try
                ' This key is not among the defaults registered above; if reading it throws, the
                ' tree level is 0.
                treeLevel = projSettings.Item("MaschdatTreeShowLevel")
            Catch ex As Exception
                treeLevel = 0
            End Try
            Try
                watchTreeShowPlcVars = CShort(projSettings.Item("WatchTreeShowPlcVars"))
            Catch ex As Exception
                watchTreeShowPlcVars = 0
            End Try
            ''Aufnahmekampagne MDB support
            Try
                ' The MDB support and Maschdat edit flags keep their stored values and become 0
                ' when they cannot be read.
                flagMDBSupportOnOff = projSettings.Item("MDBSupportOnOff")
            Catch ex As Exception
                flagMDBSupportOnOff = 0
            End Try
            Try
                flagMaschdatEditOnOff = projSettings.Item("MaschdatEditOnOff")
            Catch ex As Exception
                flagMaschdatEditOnOff = 0
            End Try
            Try
                flagUTF7Loc = projSettings.Item("WriteUTF7LocStrings")
            Catch ex As Exception
                flagUTF7Loc = 0
            End Try
            Try
                ' The tree and table limits fall back to 20000 and 2000, matching their registered
                ' defaults.
                maxTreeEntrys = projSettings.Item("MaxTreeDataEntrys")
            Catch ex As Exception
                maxTreeEntrys = 20000
            End Try
            Try
                maxTableEntrys = projSettings.Item("MaxTableEntrys")
            Catch ex As Exception
                maxTableEntrys = 2000
            End Try
            Try
                proxyAddress = projSettings.Item("ProxyAddress")
            Catch ex As Exception
                proxyAddress = ""
            End Try
            Try
                flagAllowColMove = CBool(projSettings.Item("AllowColMove", "1"))
            Catch ex As Exception
                flagAllowColMove = False
            End Try
            flagAllowColMove = False
            Try
                flagAllowColSort = CBool(projSettings.Item("AllowColSort", "0"))
            Catch ex As Exception
                flagAllowColSort = False
            End Try
            Try
                flagWrapTextCellOnOff = CBool(projSettings.Item("WrapTextCellOnOff", "0"))
            Catch ex As Exception
                flagWrapTextCellOnOff = False
            End Try
            Try
                ' The multi-touch flag is reset first. An empty setting leaves it at 0, and
                ' non-numeric text is turned into 0 by the inner Catch.
                flagMultiTouch = 0
                strPS = ""
                strPS = projSettings.Item("MultiTouchSupportOnOff")
                If strPS <> "" Then
                    Try
                        flagMultiTouch = CInt(strPS)
                    Catch ex As Exception
                        flagMultiTouch = 0
                    End Try
                End If

                ' Stores the maximum touch count reported by the touch toolkit. win8 is True when
                ' the operating system version is 6.2 or higher.
                maxTouchPoints = C1.Win.TouchToolKit.C1TouchEventProvider.MaximunTouches
                win8 = (System.Environment.OSVersion.Version >= New System.Version(6, 2))
                If maxTouchPoints = 0 Or win8 = False Then
                Else
                End If
            Catch ex As Exception
            End Try
            Try
                translateGermanCells = projSettings.Item("TranslateGermanCells")
            Catch ex As Exception
                translateGermanCells = 1
            End Try
            Try
                ' Any non-zero value turns on logging of first-chance exceptions for the whole
                ' AppDomain.
                exceptionLogging = projSettings.Item("ExceptionLoggingOnOff")
                If exceptionLogging <> 0 Then
                    ' The Static flag keeps its value across calls, so the handler is attached
                    ' only once even if the function runs repeatedly. Without it, each call would
                    ' add another subscription and every exception would be reported several
                    ' times.
                    Static rdy0 As Boolean = False
                    If rdy0 = False Then
                        AddHandler AppDomain.CurrentDomain.FirstChanceException, AddressOf FirstChanceHandler
                        rdy0 = True
                    End If
                End If
            Catch ex As Exception
                exceptionLogging = 0
            End Try
        Catch ex As Exception
            ' Reached only for exceptions outside the inner Try blocks, such as a failing
            ' constructor or the unguarded TpyFile read. It resets this subset of values; all
            ' other variables keep whatever they had at that moment.
            plcRuntime = 801
            mainFrmMaximized = False
            screenNr = 0
            achsFilter = ""
            helpDatei = ""
            maxGridFontSize = 0
            maxGridCapFontSize = 0
            fktLabelBackColor = 0
            TwinCATVersion = 0
            fixedGridRowHeightOnOff = 0
            defaultGridFontSize = 0
            defaultGridCapFontSize = 0
        End Try
        ' Ties office mode and version 0 together in both directions and turns off the system
        ' notify message box. Example: a failed COM probe sets office mode, so the message box is
        ' disabled even if the setting says 1.
        If TwinCATVersion = 0 Or office Then
            office = True
            TwinCATVersion = 0
            flagSystemNotifyMsgbox = 0
        End If
        Try
            ' Runs on every call after all values are settled; any exception from passing the
            ' settings on is ignored.
            writeProjectSettingsToPLC()
        Catch ex As Exception
        End Try
    End Function

End Module
