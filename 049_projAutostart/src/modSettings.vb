' Loads the Autostart settings into module-level fields that other code reads. On the first call
' it creates the settings object cs. If only Nachfertigung.xse exists, it first copies that file
' to Autostart.xse and renames the root element. It then reads each key, resolves directory values
' against appPath, and converts retention days and thresholds to numbers, falling back to 0 when
' conversion throws. It appends a line to settingInfo for each retention period above zero.
' runSettingjobs depends on the termin fields that getSettings fills, so getSettings has to run
' first.
Imports System.IO

Module modSettings
    Friend testDatabaseSize As Integer = 0
    Friend zyklischerRestartEveryHour As Integer = 0
    Friend testMemInUse As Integer = 0
    Friend testZeroPaged As Long = 0
    Friend restartZeroPaged As Boolean = False
    Friend memZeroPaged As String = ""
    Friend memInUse As String = ""
    Friend sCountdown As String = ""
    Friend sWorkingSet As String = ""
    Friend fileSizeMDB As String = ""
    Friend runningTime As String = ""
    Friend userMsgZyklusTime As Integer = 0
    Friend statusMsgZyklusTime As Integer = 0
    Friend writeStatusToRegistry As Integer = 0
    Friend logWorkingSet As Long = 0
    Friend cs As clsMySettings = Nothing
    Friend flagRegValue5 As Integer = 0
    Friend cadPath As String
    Friend cadExtension As String
    Friend prodBakNCDir As String
    Friend terminNCDaten As Integer
    Friend terminCADImages As Integer
    Friend terminProgBak As Integer
    Friend terminEVBak As Integer
    Friend prodFile As String
    Friend prodDir As String
    Friend prodBakDir As String
    Friend avDir As String

    Friend Sub getSettings(ByVal appPath As String, ByRef settingInfo As String)
        ' Cleared first so that an early return hands back an empty string rather than the
        ' caller's old text.
        settingInfo = ""
        Dim s As String
        Try
            ' cs is created only once, so later calls reuse the settings object from the first
            ' call even if they pass a different appPath.
            If cs Is Nothing Then
                ' Without a System folder, the sub returns before reading any key, and every field
                ' keeps its current value.
                If Directory.Exists(appPath & "\System") = False Then
                    Return
                End If
                If Not File.Exists(appPath & "\System\Autostart.xse") Then
                    If File.Exists(appPath & "\System\Nachfertigung.xse") Then
                        File.Copy(appPath & "\System\Nachfertigung.xse", appPath & "\System\Autostart.xse")
                        Dim sb As New System.Text.StringBuilder
                        sb.Append(File.ReadAllText(appPath & "\System\Autostart.xse"))
                        ' The three replacements cover the opening tag, the opening tag with
                        ' attributes, and the closing tag, so "<Nachfertigung a=..>" becomes
                        ' "<Autostart a=..>".
                        sb.Replace("<Nachfertigung>", "<Autostart>")
                        sb.Replace("<Nachfertigung ", "<Autostart ")
                        sb.Replace("</Nachfertigung>", "</Autostart>")
                        File.WriteAllText(appPath & "\System\Autostart.xse", sb.ToString)
                    End If
                End If
                cs = New clsMySettings("Autostart", appPath)
            End If
        Catch ex As Exception
            ' If creating cs fails, the sub returns silently and nothing is loaded.
            Return
        End Try

        '********************************************
        '********************************************
        '********************************************
        Try  'ProduktionsDaten Dir de Produktionsdateien
            s = cs.add("ProduktionsDatenDir", "Prod")
            ' The default gives the same path as the general rule that follows, which runs next
            ' and sets prodDir again.
            If s = "Prod" Then
                prodDir = appPath & "\" & "Prod"
            End If
            ' A value without a drive colon is taken as relative to appPath, e.g. "Prod" becomes
            ' appPath\Prod, while "D:\Prod" and a share "\\srv\Prod" are kept as they are.
            If InStr(s, ":") = 0 AndAlso Not s.StartsWith("\\") Then
                prodDir = appPath & "\" & s
            Else
                prodDir = s
            End If
        Catch ex As Exception
        End Try
        Try
            If Directory.Exists(prodDir) = False Then
                ' Failures, for example an unreachable share, are swallowed so that the remaining
                ' settings still load.
                MkDir(prodDir)
            End If
        Catch ex As Exception
        End Try

        '****************************************
        'BackupDir de Sicherung nach Fertigungen
        s = cs.add("ProduktionsDatenDirBackup", "Server\Prog.bak")
        ' As with the production folder, the relative-path rule below sets prodBakDir again, so
        ' the default ends up as appPath\Server\Prog.bak.
        If s = "Server\Prog.bak" Then
            prodBakDir = appPath & "\" & "Server\Prog.bak"
        End If
        If InStr(s, ":") = 0 AndAlso Not s.StartsWith("\\") Then
            prodBakDir = appPath & "\" & s
        Else
            prodBakDir = s
        End If

        '******************************************************
        'Termin (Tage) zu loeschender Sicherungen aus Settings
        Try
            s = cs.add("TermintageDeleteProgBak", "0")
            ' Text that isn't a number, such as "abc", throws here and yields 0, which turns off
            ' backup cleanup in runSettingjobs.
            terminProgBak = Convert.ToInt32(s)
        Catch ex As Exception
            terminProgBak = 0
        End Try
        Try
            ' terminEVBak is not read from the settings; while it is still 0 it gets 370 days.
            If terminEVBak = 0 Then
                terminEVBak = 370
            End If

        Catch ex As Exception
        End Try


        Try
            If Directory.Exists(prodBakDir) = False Then
                ' A missing backup folder forces the period to 0, so runSettingjobs never tries to
                ' delete from it.
                terminProgBak = 0
            End If
        Catch ex As Exception
        End Try
        Try
            If terminProgBak > 0 Then
                ' The appPath prefix is shown as "applPath\". With appPath "C:\App", the folder
                ' "C:\App\Server\Prog.bak" appears as "applPath\Server\Prog.bak".
                settingInfo &= "- Termin Prog.Bak (Tage): " & terminProgBak & "  " & prodBakDir.Replace(appPath & "\", "applPath\") & """" & vbCrLf
            End If
        Catch ex As Exception
        End Try
        Try
            'Pfad zu den NCDaten
            prodBakNCDir = appPath & "\NCDaten"
            'Pfad zu den NCDaten aus settings
            s = cs.add("NC-DatenServerDir", "NCDaten")
            ' An empty value leaves the appPath\NCDaten default set just above.
            If s = "" Then Exit Try
            If s.StartsWith("\") Then
                ' Only a single leading backslash is stripped, so "\NCDaten" becomes "NCDaten" and
                ' is treated as relative, while a share "\\srv\NC" stays intact.
                If Not s.StartsWith("\\") Then s = s.Substring(1)
            End If
            prodBakNCDir = s
            If InStr(prodBakNCDir, ":") = 0 AndAlso Not prodBakNCDir.StartsWith("\\") Then
                prodBakNCDir = appPath & "\" & prodBakNCDir
            End If

        Catch ex As Exception
        End Try

        Try
            'Termin zu loeschender(alter) NCDaten aus Setting verrechnen in Tage
            s = cs.add("TermintageDeleteNCDaten", "0")
            ' A failed conversion yields 0, which keeps killOldNCFiles from running.
            terminNCDaten = Convert.ToInt32(s)
        Catch ex As Exception
            terminNCDaten = 0
        End Try
        Try
            If terminNCDaten > 0 Then
                settingInfo &= "- Termin NC-Daten (Tage): " & terminNCDaten & "  " & prodBakNCDir.Replace(appPath & "\", "applPath\") & """" & vbCrLf
            End If
        Catch ex As Exception
        End Try

        Try
            'Pfad zu den CAD-Zeichnungen
            cadPath = appPath & "\prod\images"
            'Pfad zu den CAD-Zeichnungen aus settings
            s = cs.add("CAD-PrintPath", "prod\images")
            ' An empty value keeps the appPath\prod\images default.
            If s = "" Then Exit Try
            If s.StartsWith("\") Then
                If Not s.StartsWith("\\") Then s = s.Substring(1)
            End If
            cadPath = s
            ' Here a "\\" anywhere in the value, not only at its start, keeps the path unchanged;
            ' "prod\images" becomes appPath\prod\images.
            If InStr(cadPath, ":") = 0 Then
                If InStr(cadPath, "\\") = 0 Then
                    cadPath = appPath & "\" & cadPath
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            'Termin zu loeschender(alter) CAD-Zeichnungen aus Setting verrechnen in Tage
            s = cs.add("TermintageDeleteCADImages", "0")
            ' A value of 0 or a failed conversion turns off the removal of old CAD images.
            terminCADImages = Convert.ToInt32(s)
        Catch ex As Exception
            terminCADImages = 0
        End Try
        Try
            If terminCADImages > 0 Then
                settingInfo &= "- Termin CAD-Daten (Tage): " & terminCADImages & "  " & cadPath.Replace(appPath & "\", "applPath\") & """" & vbCrLf
            End If
        Catch ex As Exception
        End Try
        '**********************************************************************
        Try
            s = cs.add("TestDatabaseSize(MB)", "500")
            ' The units are given in the key names; on a conversion failure each of these
            ' thresholds falls back to 0.
            testDatabaseSize = Convert.ToInt32(s)
        Catch ex As Exception
            testDatabaseSize = 0
        End Try

        Try
            s = cs.add("ZyklischerRestart(Std)", "24")
            zyklischerRestartEveryHour = Convert.ToInt32(s)
        Catch ex As Exception
            zyklischerRestartEveryHour = 0
        End Try

        Try
            s = cs.add("TestMemoryBytesInUse(%)", "95")
            testMemInUse = Convert.ToInt32(s)
        Catch ex As Exception
            testMemInUse = 0
        End Try
        Try
            restartZeroPaged = False
            s = cs.add("TestMemoryBytesZeroPaged(Bytes)", "200")
            testZeroPaged = Convert.ToInt64(s)
            ' The sign chooses the mode. "-200" gives testZeroPaged 200 with restartZeroPaged
            ' False, "200" gives 200 with True, and unreadable text gives 0 with False.
            If testZeroPaged < 0 Then
                testZeroPaged = Math.Abs(testZeroPaged)
                restartZeroPaged = False
            Else
                restartZeroPaged = True
            End If
        Catch ex As Exception
            testZeroPaged = 0
            restartZeroPaged = False
        End Try

        Try
            s = cs.add("UserMsgZyklusTime(Min)", "0")
            userMsgZyklusTime = Convert.ToInt32(s)
        Catch ex As Exception
            userMsgZyklusTime = 0
        End Try
        Try
            s = cs.add("StatusMsgZyklusTime(Min)", "5")
            statusMsgZyklusTime = Convert.ToInt32(s)
        Catch ex As Exception
            statusMsgZyklusTime = 0
        End Try
        Try
            s = cs.add("WriteStatusToRegistryOnOff", "1")
            writeStatusToRegistry = Convert.ToInt32(s)
        Catch ex As Exception
            writeStatusToRegistry = 0
        End Try
        Try
            s = cs.add("MsgDialogType", "0")
            ' The "MsgDialogType" key is stored in flagRegValue5.
            flagRegValue5 = Convert.ToInt32(s)
        Catch ex As Exception
            flagRegValue5 = 0
        End Try
        Try
            'Working set log if program use more as .... MB
            s = cs.add("LogWorkingSet(MB)", "300")
            logWorkingSet = Convert.ToInt32(s)
            If logWorkingSet > 0 Then
                ' Only positive values are scaled, so 300 becomes 307200, while 0 or a negative
                ' value is left unchanged.
                logWorkingSet *= 1024
            End If
        Catch ex As Exception
            logWorkingSet = 0
        End Try
        Try
            ' Save and Reorganize run once, after every key has been passed to cs.add; their
            ' failures are ignored.
            cs.Save(False)
            cs.Reorganize()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each cleanup runs only when its day count is above zero. All four calls share one Try, so an
    ''' exception in one skips the ones after it.
    ''' </summary>
    Friend Sub runSettingjobs(ByVal appPath As String, ByVal fProg As String)
        Try
            'Alte CAD-Daten im prod\images loeschen
            If terminCADImages > 0 Then
                killOldImageFiles()
            End If

            'Alte NCDaten loeschen
            If terminNCDaten > 0 Then
                ' fProg is passed only to the NC data cleanup.
                killOldNCFiles(fProg)
            End If

            'Alte Sicherungen prog.bak\... löschen
            If terminProgBak > 0 Then
                killOldBakFiles()
            End If

            'Alte EV-Sicherungen löschen
            If terminEVBak > 0 Then
                killOldEVFiles()
            End If

        Catch ex As Exception
        End Try

    End Sub

End Module
