' Checks clsTpyParser against a copy of plc.tpy in a temp folder that belongs to one test
' instance. The tests cover the XML lists the parser writes, the merge of old values, the message
' task it generates and the dialogs it opens. Each parser comes from NewParser, which gathers
' every message the parser raises into messages, so a failed assert can show them and a test can
' require none. Dialogs that block the call under test are answered by WhenShown. It starts a
' forms timer before the call, polls the open forms and acts on the matching one. xUnit makes a
' new instance for each test, so the constructor and Dispose wrap each test in its own folder.
Imports projTpyParser

Public Class TpyParserTests
    Implements IDisposable

    Private ReadOnly appPath As String
    Private ReadOnly tpy As String
    Private ReadOnly messages As New List(Of String)

    Public Sub New()
        ' The GUID in "N" format is 32 hex digits without dashes, so each instance gets a folder
        ' of its own.
        appPath = Path.Combine(Path.GetTempPath(), "tpyparser_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(appPath)
        tpy = Path.Combine(appPath, "plc.tpy")
        ' Tests write into this copy, and one rewrites it, so the plc.tpy beside the test assembly
        ' stays as shipped.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.tpy"), tpy)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Any failure to delete is swallowed, so cleanup cannot fail a test.
        Try
            Directory.Delete(appPath, True)
        Catch ex As Exception
        End Try
    End Sub

    Private Function NewParser() As clsTpyParser
        Dim p As New clsTpyParser
        ' With fireMsgBox set, the tests take the parser's messages from msgBoxEvent instead of
        ' expecting them on screen.
        p.fireMsgBox = True
        ' Backups land under the temp folder; ScanTpy_KeepsValuesOfThePreviousList finds the old
        ' list under appPath\XML\TPY-Propertys.
        p.backupRootPath = appPath
        ' All parsers of one instance share this list, so a test sees the messages of every parser
        ' it created.
        AddHandler p.msgBoxEvent, Sub(m) messages.Add(m)
        Return p
    End Function

    ''' <summary>Runs act on the UI thread once a form with this name (or caption) shows.</summary>
    Private Function WhenShown(formName As String, act As Action(Of Form)) As Timer
        ' A forms timer ticks on the UI thread only while messages are pumped, which the modal
        ' dialog of the blocking call does.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 ' ToArray takes a snapshot, because act may close a form and
                                 ' change OpenForms during the loop.
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                     ' A form matches by Name or caption; Visible makes sure a
                                     ' button click reaches a dialog that is already shown.
                                     If (f.Name = formName Or f.Text = formName) AndAlso f.Visible Then
                                         ' The timer stops before act, so a tick during act's own
                                         ' message pumping cannot run it a second time.
                                         tmr.Stop()
                                         act(f)
                                         Exit For
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        ' Callers ignore the timer; it stops itself at the first match, and it keeps polling if no
        ' form ever matches.
        Return tmr
    End Function

    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        ' Find searches nested controls too; (0) throws when the name is missing, which fails the
        ' test.
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub ScanTpy_WritesTagXmlUnderAppPath()
        Dim ret = NewParser().scanTpy(tpy, "MDATA", appPath & "\Maschdat")

        ' A return of 0 is success; on failure, the collected parser messages become the assert
        ' text.
        Assert.True(ret = 0, String.Join(" / ", messages))
        Dim doc As New XmlDocument
        doc.Load(Path.Combine(appPath, "Maschdat", "MDATA.xml"))
        Dim speed As XmlNode = doc.SelectSingleNode("/dataentry/MAIN/Axis1/Speed")
        Assert.NotNull(speed)
        ' A freshly scanned list starts Speed at 0.
        Assert.Equal("0", speed.InnerText)
        Assert.Equal("Single", speed.Attributes("VARTYPE").Value)
        Assert.Equal("Speed of axis", speed.Attributes("DEFTEXT").Value)
        ' PRESET "Speed#UNIT#rpm" on the type reaches the member as an attribute.
        Assert.Equal("rpm", speed.Attributes("UNIT").Value)
        Assert.Equal("Boolean", doc.SelectSingleNode("/dataentry/MAIN/Axis1/Enable/@VARTYPE").Value)
        ' bAlarm belongs to the MSG list (see ScanTpyMsg_GeneratesMessageTask), so the MDATA list
        ' must not contain it.
        Assert.Null(doc.SelectSingleNode("//bAlarm"))
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub ScanTpy_KeepsValuesOfThePreviousList()
        Directory.CreateDirectory(Path.Combine(appPath, "Maschdat"))
        ' Speed 42.5 stands in an older MDATA.xml where the scan will write, as a user value the
        ' scan must keep.
        File.WriteAllText(Path.Combine(appPath, "Maschdat", "MDATA.xml"),
            "<dataentry><MAIN><Axis1><Speed>42.5</Speed><Enable>1</Enable></Axis1></MAIN></dataentry>")

        Assert.Equal(0L, NewParser().scanTpy(tpy, "MDATA", appPath & "\Maschdat"))

        Dim doc As New XmlDocument
        doc.Load(Path.Combine(appPath, "Maschdat", "MDATA.xml"))
        ' The old value survives while UNIT comes from the new scan, so the merge keeps values and
        ' still takes the attributes.
        Assert.Equal("42.5", doc.SelectSingleNode("/dataentry/MAIN/Axis1/Speed").InnerText)
        Assert.Equal("rpm", doc.SelectSingleNode("/dataentry/MAIN/Axis1/Speed/@UNIT").Value)
        ' The old list was kept in the backup folder.
        Assert.Single(Directory.GetFiles(Path.Combine(appPath, "XML", "TPY-Propertys"), "MDATA.xml", SearchOption.AllDirectories).Where(Function(f) f.Contains("Bak")))
    End Sub

    <Fact>
    Public Sub MergeTpyFiles_CarriesOldValuesIntoNewFile()
        Dim newFile = Path.Combine(appPath, "new.xml")
        Dim oldFile = Path.Combine(appPath, "old.xml")
        File.WriteAllText(newFile, "<dataentry><MAIN><a>0</a><b>0</b></MAIN></dataentry>")
        ' a=7 must carry over, empty b must not replace 0, and gone must not come back because the
        ' new file lacks it.
        File.WriteAllText(oldFile, "<dataentry><MAIN><a>7</a><b></b><gone>3</gone></MAIN></dataentry>")

        Assert.Equal(0L, NewParser().mergeTpyFiles(newFile, oldFile))

        Dim doc As New XmlDocument
        doc.Load(newFile)
        Assert.Equal("7", doc.SelectSingleNode("/dataentry/MAIN/a").InnerText)
        Assert.Equal("0", doc.SelectSingleNode("/dataentry/MAIN/b").InnerText)
        Assert.Null(doc.SelectSingleNode("//gone"))
    End Sub

    <Fact>
    Public Sub ScanTpyMsg_GeneratesMessageTask()
        ' Besides MSG.xml in SPS-Fehler, the MSG scan writes plc-MSG.exp and plc-MSG.cmd beside
        ' the tpy.
        Dim ret = NewParser().scanTpy(tpy, "MSG", appPath & "\SPS-Fehler")

        Assert.True(ret = 0, String.Join(" / ", messages))
        Dim doc As New XmlDocument
        doc.Load(Path.Combine(appPath, "SPS-Fehler", "MSG.xml"))
        Dim alarm As XmlNode = doc.SelectSingleNode("/dataentry/MAIN/bAlarm")
        Assert.Equal("1", alarm.Attributes("MSGID").Value)
        Assert.Equal("3", alarm.Attributes("PRIOR").Value)
        ' TwinCAT 2: the collector program goes into an export file plus an import command file.
        Dim exp = File.ReadAllText(Path.Combine(appPath, "plc-MSG.exp"))
        Assert.Contains("IF MAIN.bAlarm = TRUE THEN", exp)
        Assert.Contains("collect_msg_current_array[collect_msg_cur_index] := 1;", exp)
        Assert.Contains("OR 2#1000;", exp)
        Assert.Contains("project import", File.ReadAllText(Path.Combine(appPath, "plc-MSG.cmd")))
    End Sub

    <Fact>
    Public Sub DeleteMsgTask_WritesEmptyTaskUntilConfirmed()
        Dim tpe = Path.Combine(appPath, "plc.tpe")
        Dim duringDialog As String = Nothing
        ' The handler is registered first, because deleteMsgTask blocks until the dialog is
        ' answered; the tpe is read while the dialog is still up.
        WhenShown("frmMsgBox", Sub(f)
                               duringDialog = File.ReadAllText(tpe)
                               Ctl(Of Button)(f, "btnOk").PerformClick()
                           End Sub)

        NewParser().deleteMsgTask(tpy)

        ' While the dialog is open, the tpe holds a task whose ST body is only ";"; after OK the
        ' file is gone.
        Assert.Contains("<ST>;</ST>", duringDialog)
        Assert.False(File.Exists(tpe))
    End Sub

    <Fact>
    Public Sub ShowFormTpyScan_CancelScansNothing()
        WhenShown("frmParser", Sub(f) Ctl(Of Button)(f, "btnCancel").PerformClick())

        ' Cancel makes showFormTpyScan return 1, and no scan runs, so no Maschdat folder appears.
        Assert.Equal(1L, NewParser().showFormTpyScan(tpy, appPath))
        Assert.False(Directory.Exists(Path.Combine(appPath, "Maschdat")))
    End Sub

    <Fact>
    Public Sub ScanTpy_FindsSymbolsHoldingTheTypeAsMemberWhenTheTypeIsAlsoExtended()
        ' ST_AXIS carries MDATA; ST_AXIS_EX is built on it and ST_MACHINE holds it as a member.
        File.WriteAllText(tpy, File.ReadAllText(tpy).Replace("  </DataTypes>",
            "<DataType><Name Decoration=""16#0002"">ST_AXIS_EX</Name><BitSize>64</BitSize><Type Decoration=""16#0001"">ST_AXIS</Type></DataType>" &
            "<DataType><Name Decoration=""16#0003"">ST_MACHINE</Name><BitSize>64</BitSize><SubItem><Name>Axis</Name><Type Decoration=""16#0001"">ST_AXIS</Type><BitSize>64</BitSize><BitOffs>0</BitOffs></SubItem></DataType>" &
            "</DataTypes>").Replace("  </Symbols>",
            "<Symbol><Name>MAIN.Machine</Name><Type Decoration=""16#0003"">ST_MACHINE</Type><IGroup>16448</IGroup><IOffset>16</IOffset><BitSize>64</BitSize></Symbol></Symbols>"))

        ' The patched tpy adds ST_AXIS_EX derived from ST_AXIS, and ST_MACHINE with an ST_AXIS
        ' member reached through the symbol MAIN.Machine.
        Assert.Equal(0L, NewParser().scanTpy(tpy, "MDATA", appPath & "\Maschdat"))

        Dim doc As New XmlDocument
        doc.Load(Path.Combine(appPath, "Maschdat", "MDATA.xml"))
        Assert.NotNull(doc.SelectSingleNode("/dataentry/MAIN/Axis1/Speed"))
        ' Speed must appear under both paths even though ST_AXIS is also the base of ST_AXIS_EX.
        Assert.NotNull(doc.SelectSingleNode("/dataentry/MAIN/Machine/Axis/Speed"))
    End Sub
End Class
