' Shared module holding the application's global settings, form references and database objects,
' plus helper routines used across the BDA screens. Path and file checks run on a background
' thread with a timeout, and getConnStr builds OLE DB connection strings from either a full
' provider string or an Access file path, resetting the shared flagSqlServer each time. initDBUR
' loads message and reason texts into module-level DataSets that writeLanguageTexte later writes
' to the PLC through cADS, and initLstr has to fill lstr before formatTime can label days. Grid
' helpers save edits (gridUpdate), generate adapter commands, and print a grid after dsClone swaps
' in a copy formatted as strings, while formatMinutes, formatDuration, formatTime and formatVal
' produce the cell text and HTML tooltip text that formatToolTip assembles.
Imports ProjNetMain
Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1Chart
Imports System.Windows.Forms
Imports ADODB
Imports DAO
Imports System.Threading

Module modBDA
    ''' <summary>
    ''' Prefix of the PLC variable path; writeLanguageTexte appends ".MsgTexte[id]" to it for each
    ''' resource text.
    ''' </summary>
    Friend Const plcVarConf As String = ".productionConfig"
    Friend Const constExtension As String = ".htxt"
    Friend Const constOpenVerb As String = "open"

    'colores del sistema
    Friend SystemColorsControl As System.Drawing.Color = Color.FromArgb(255, 237, 237, 237)
    Friend SystemColorsControlDark As System.Drawing.Color = Color.FromArgb(255, 211, 211, 211)
    Friend SystemColorsControlDarkDark As System.Drawing.Color = Color.FromArgb(255, 188, 188, 188)
    Friend SystemColorsControlLight As System.Drawing.Color = Color.FromArgb(255, 245, 245, 245)
    Friend SystemColorsControlLightLight As System.Drawing.Color = Color.FromArgb(255, 253, 253, 253)

    ''' <summary>
    ''' Runs CheckPathFunction on a background thread and waits at most timeout milliseconds, so a
    ''' directory lookup that hangs cannot hold the caller longer than that. The lambda captures
    ''' returnValue, so the worker's ByRef write lands in this method's variable. On timeout the
    ''' thread is aborted and False is returned unless the worker had already set the value. Any
    ''' exception here also yields False.
    ''' </summary>
    Public Function PathExists(ByVal path As String, ByVal timeout As Integer) As Boolean
        Dim returnValue As Boolean = False
        Try
            Dim pathFunctionThread As Thread = New Thread(New ThreadStart(Function() CheckPathFunction(path, returnValue)))
            ' A background thread does not keep the process alive if the lookup is still hanging
            ' when the application exits.
            pathFunctionThread.IsBackground = True
            pathFunctionThread.Start()
            Dim Success As Boolean = pathFunctionThread.Join(timeout)
            If Success Then
            Else
                pathFunctionThread.Abort()
            End If
        Catch ex As Exception
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Worker for PathExists. exists is cleared first so that a throwing Directory.Exists leaves
    ''' False, and the same value is both written through the ByRef argument and returned.
    ''' </summary>
    Public Function CheckPathFunction(file As String, ByRef exists As Boolean) As Boolean
        Try
            exists = False
            exists = IO.Directory.Exists(file)
        Catch ex As Exception
        End Try
        Return exists
    End Function

    ''' <summary>
    ''' Same timed background-thread pattern as PathExists, but checks for a file. getConnStr calls
    ''' it with connectionTimeout before it builds an Access connection string.
    ''' </summary>
    Public Function FileExists(ByVal file As String, ByVal timeout As Integer) As Boolean
        Dim returnValue As Boolean = False
        Try
            Dim pathFunctionThread As Thread = New Thread(New ThreadStart(Function() CheckFileFunction(file, returnValue)))
            pathFunctionThread.IsBackground = True
            pathFunctionThread.Start()
            Dim Success As Boolean = pathFunctionThread.Join(timeout)
            If Success Then
            Else
                pathFunctionThread.Abort()
            End If
        Catch ex As Exception
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Worker for FileExists. It behaves like CheckPathFunction but uses File.Exists, which gives
    ''' False for directories and for paths that cannot be accessed.
    ''' </summary>
    Public Function CheckFileFunction(ByVal file As String, ByRef exists As Boolean) As Boolean
        Try
            exists = False
            exists = IO.File.Exists(file)
        Catch ex As Exception
        End Try
        Return exists
    End Function

    ''' <summary>
    ''' Plain data holder for one shift, with public fields and no behavior. dayChange starts as
    ''' False, and the other fields keep their type defaults until a caller sets them.
    ''' </summary>
    Friend Class clsSchichtzeit
        Friend shiftNr As Short
        Friend anfangsUhrzeit As Date
        Friend endeUhrzeit As Date
        Friend anfang As Integer
        Friend ende As Integer
        Friend konfigAnfang As Integer   'wird nur zum konfiguarieren verwendet
        Friend konfigEnde As Integer     'wird nur zum konfiguarieren verwendet
        Friend dayChange As Boolean = False
    End Class

    'Konfig und Texte des Datenbearbeitung
    ' Konfigparameter
    Friend clsBDA As clsNetBDA
    Friend appPath As String
    Friend confMaxRow As Integer
    Friend confMaxCol As Integer
    Friend confFontSize As Long
    Friend wartungsMsgIntervall As Long
    Friend flagBDA As Integer
    Friend flagZeitbasis As Integer
    ' Zeitbasis des Taktzyklus (Setting Zeitbasis-Taktzyklus)
    Friend Enum enumZeitbasis
        automatik = 0
        produktion = 1
    End Enum
    Friend BDAMachine As String
    Friend BDAConnectionString As String
    ''' <summary>
    ''' Optional override for the user texts database in initDBUR; while empty, the default file
    ''' under appPath\System is used.
    ''' </summary>
    Friend BDAUserTexteConnectionString As String

    ''' <summary>
    ''' Milliseconds that FileExists may take when getConnStr checks a database file.
    ''' </summary>
    Friend connectionTimeout As Integer

    Friend BDAArea As String
    ''' <summary>
    ''' Cycle value used by formatToolTip, where the percentage shown is pieces * 100 * zyklusTakt /
    ''' automatic duration.
    ''' </summary>
    Friend zyklusTakt As Long
    Friend aktmPath As String
    Friend flagTopMost As Integer
    ' Config Wartung
    Friend maxAxisAutom As Integer
    Friend whereMsgId As String


    ' Schichtzeiten
    Friend abschluss1 As Date
    Friend abschluss2 As Date
    Friend abschluss3 As Date
    Friend abschluss4 As Date
    Friend schicht1 As Date
    Friend schicht2 As Date
    Friend schicht3 As Date
    Friend schicht4 As Date
    Friend schicht5 As Date
    Friend aktShift As Integer

    Friend colSchichtAddDay As Collection 'collection für je Doppelschicht wenn 2.Schicht am naechsten Tag geht,waehrend der Schichtnummer des ersten Tages
    Friend colSchichtKonfig As Collection


    Friend chartMaxColumns As Integer
    Friend chartYAxisMax As Integer
    Friend chartColumnsDistance As Integer
    Friend chartTipPicWidth As Integer
    Friend flagAutoExportToExcelOnOff As Integer
    Public ExcelExportNetwarePath As String

    Friend aktTimeShift1 As Date
    Friend pause1 As Date
    Friend pause2 As Date
    Friend pause3 As Date
    Friend pause4 As Date
    Friend pause5 As Date
    Friend pause6 As Date
    Friend pause7 As Date
    Friend pause8 As Date
    Friend pausenDauer1 As Date
    Friend pausenDauer2 As Date
    Friend pausenDauer3 As Date
    Friend pausenDauer4 As Date
    Friend pausenDauer5 As Date
    Friend pausenDauer6 As Date
    Friend pausenDauer7 As Date
    Friend pausenDauer8 As Date
    ' Pause
    Friend aktPause As Boolean
    Friend settingsPause As Boolean
    ' Tracememory für Zustand ein/ausschalten
    Friend flagDT As Integer
    Friend flagErr As Integer
    Friend flagMachineVersion As Integer       '0: alte BDA  1: New Machine Integration BDA
    Friend flagProdZahlen As String
    Friend refreshZyklus As Integer = 0
    Friend useWorker As Integer = 0

    ''' <summary>
    ''' Shared application object; the helpers here call it to show messages, look up resource
    ''' strings and fetch images.
    ''' </summary>
    Friend app As clsAppData
    Friend cADS As clsADS
    Friend appRun As Boolean

    ''' <summary>
    ''' Selects the tooltip layout in formatToolTip. True gives one summary line per row, and False
    ''' splits the row into a stop interval and an automatic interval.
    ''' </summary>
    Friend newBDA As Boolean
    Friend hasBars As Boolean

    Friend fBDA As frmBDAStart
    ' Formular Tabelle
    Friend fBDASum As frmBDASum
    Friend fExport As frmExport
    Friend fEditUserReason As frmEditUserReasons
    Friend fgetUserReason As frmGetUserReason
    Friend fgetSystemReason As frmGetSystemReason
    Friend fRefresh As frmRefresh
    Friend fInsToolNo As frmInsToolNo
    Friend fShowWartung As frmShowWartung
    Friend fShowWartungChart As frmShowWartungChart

    ' ConnectionString für alle Datenbankzugriffe zusammenstellen
    Friend Function getConnStr(ByVal fileName As String) As String
        Dim connStr As String = ""
        ' ToUpper runs outside the Try, so a Nothing fileName throws to the caller. The uppercased
        ' copy is used only for matching, and the caller's original text is what gets returned or
        ' embedded.
        Dim fileNameUpper As String = fileName.ToUpper().Trim()
        Try
            ' Reset on every call, so the flag always describes the last string built. A full
            ' provider string counts as SQL Server only when it contains both CATALOG and SQL in
            ' any letter case, for example one with "Initial Catalog=" and a provider name
            ' containing SQL.
            flagSqlServer = False
            If fileNameUpper.StartsWith("PROVIDER") Then
                connStr = fileName
                If fileNameUpper.Contains("CATALOG") Then
                    If fileNameUpper.Contains("SQL") Then flagSqlServer = True
                End If
            Else
                Try
                    ' Anything that does not start with PROVIDER is treated as an Access database
                    ' path and wrapped in a Jet 4.0 OLE DB string. A missing file, or one not
                    ' confirmed within connectionTimeout milliseconds, gives an empty string after
                    ' a message.
                    If FileExists(fileName, connectionTimeout) Then
                        connStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fileName & ";Persist Security Info=False;"
                    Else
                        app.msgBoxComm("Error DB-File not found:" & fileName)
                        connStr = ""
                    End If
                Catch ex As Exception
                    connStr = ""
                    app.msgBoxComm(ex, "Error opening DB-File:" & fileName)
                End Try
            End If
        Catch ex As Exception
            connStr = ""
            app.msgBoxComm(ex, "Error building connectionstring: ")
        End Try
        Return connStr
    End Function

    ''' <summary>
    ''' Shows the Checked or Unchecked style icon so the menu item's image matches its Checked
    ''' state. Errors such as a missing image are ignored and leave the previous image in place.
    ''' </summary>
    Public Sub showActivState(ByVal toolStripMnuItem As ToolStripMenuItem)
        Try
            If toolStripMnuItem.Checked Then
                toolStripMnuItem.Image = app.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Checked, -1)
            Else
                toolStripMnuItem.Image = app.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Unchecked, -1)
            End If
        Catch ex As Exception
        End Try
    End Sub

    '************************************************************************************
    '* Access Connection Open
    '************************************************************************************
    ' User Reasons Connection
    ' DataAdapter für lesen und schreiben
    Friend connUR As OleDb.OleDbConnection
    ''' <summary>
    ''' initDBUR reuses adap for each read-only query, so it ends up holding the ResourceTexte
    ''' adapter. adapUR keeps the UserReasons adapter separate from it.
    ''' </summary>
    Friend adap As OleDb.OleDbDataAdapter
    Friend adapUR As OleDb.OleDbDataAdapter
    Friend dsUR As DataSet
    ''' <summary>
    ''' Filled by initDBUR with the text of each MsgId row, keyed by the MsgId value converted to a
    ''' string.
    ''' </summary>
    Friend colIDUR As Collection
    Friend dsResourceTexte As DataSet

    ''' <summary>
    ''' Loads the user texts database into dsUR (tables MsgId, MsgReason and UserReasons) and into
    ''' dsResourceTexte, then builds colIDUR. writeLanguageTexte reads dsResourceTexte, so this has
    ''' to run before it. Calling this again replaces both DataSets and colIDUR with fresh copies.
    ''' </summary>
    Friend Sub initDBUR()
        Try
            Dim sql As String
            Dim dbFile As String = appPath & "\System\BDA-UserTexte.mdb"
            ' A configured value replaces the default file path. getConnStr accepts it either as a
            ' file path or as a complete provider string.
            If BDAUserTexteConnectionString <> "" Then dbFile = BDAUserTexteConnectionString
            If connUR Is Nothing Then
                ' A new connection is only created here, not opened, because DataAdapter.Fill
                ' opens a closed connection for its query and closes it again. An existing
                ' connection is opened here and stays open.
                connUR = New OleDb.OleDbConnection(getConnStr(dbFile))
            Else
                If Not connUR.State = ConnectionState.Open Then connUR.Open()
            End If
            dsUR = New DataSet()
            sql = "Select * from MsgId"
            Dim tabName As String = "MsgId"
            adap = New OleDb.OleDbDataAdapter(sql, connUR)
            adap.Fill(dsUR, tabName)
            ' MsgReason is a second view of MsgId, limited to ids of 10 and above, and is stored
            ' under its own table name in the same DataSet.
            sql = "Select * from MsgId Where MsgId>=10"
            tabName = "MsgReason"
            adap = New OleDb.OleDbDataAdapter(sql, connUR)
            adap.Fill(dsUR, tabName)
            sql = "Select * from UserReasons Order By ID"
            tabName = "UserReasons"
            adapUR = New OleDb.OleDbDataAdapter(sql, connUR)
            adapUR.Fill(dsUR, tabName)
            dsResourceTexte = New DataSet()
            sql = "Select * from ResourceTexte Order By ID"
            tabName = "ResourceTexte"
            adap = New OleDb.OleDbDataAdapter(sql, connUR)
            adap.Fill(dsResourceTexte, tabName)
            ' A row with a null text or a repeated MsgId makes CStr or Collection.Add throw. The
            ' inner catch skips just that row, so the first occurrence of an id wins.
            colIDUR = New Collection()
            Dim i As Integer
            Try
                For i = 0 To dsUR.Tables("MsgId").Rows.Count - 1
                    Try
                        Dim msgText As String = CStr(dsUR.Tables("MsgId").Rows(i)("Text"))
                        app.resStr(msgText, clsResourceKeys.cellText)
                        colIDUR.Add(msgText, CStr(dsUR.Tables("MsgId").Rows(i)("MsgId")))
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
            Try
                ' This loop passes each reason text to app.resStr; nothing from it is stored in
                ' this module.
                For i = 0 To dsUR.Tables("UserReasons").Rows.Count - 1
                    Try
                        Dim msgText As String = CStr(dsUR.Tables("UserReasons").Rows(i)("MsgText"))
                        app.resStr(msgText, clsResourceKeys.cellText)
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
            app.msgBoxComm(ex, "Error reading user texts database")
        End Try
    End Sub

    ''' <summary>
    ''' Each array has 21 elements, indexes 0 to 20.
    ''' </summary>
    Friend zyklusTaktMachine(20) As Long
    Friend zyklusTaktSettings(20) As Long
    ''' <summary>
    ''' Set by getConnStr each time it runs.
    ''' </summary>
    Friend flagSqlServer As Boolean = False

    ' Daten updaten
    Friend Sub gridUpdate(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal adap As OleDb.OleDbDataAdapter, ByVal ds As DataSet, ByVal tab As String)
        Try
            grid.Update()
            grid.UpdateData()
            adap.Update(ds, tab)
            ' When rows have errors, only the first non-empty error text is shown, together with
            ' the update SQL. The table is then cleared and reloaded from the database, which
            ' throws away every unsaved change in it.
            If ds.Tables(tab).HasErrors Then
                Dim errRows As DataRow() = ds.Tables(tab).GetErrors()
                Dim errRow As DataRow
                Dim errText As String
                For Each errRow In errRows
                    errText = errRow.RowError
                    If errText <> "" Then
                        app.msgBoxComm(errText & vbCrLf & adap.UpdateCommand.CommandText)
                        Exit For
                    End If
                Next
                ds.Tables(tab).Clear()
                adap.FillSchema(ds, SchemaType.Source, tab)
                adap.Fill(ds, tab)
            End If
        Catch ex As Exception
            app.msgBoxComm(ex)
            ' After an exception the table is reloaded without being cleared first, unlike in the
            ' row-error path above.
            adap.FillSchema(ds, SchemaType.Source, tab)
            adap.Fill(ds, tab)
        End Try
    End Sub

    ''' <summary>
    ''' OleDbCommandBuilder derives the update, insert and delete commands from the adapter's
    ''' SELECT. The builder needs the selected table to have a primary key; without one it throws,
    ''' and the message asks for a key. A table name containing a space only triggers a warning
    ''' after the commands are set. The return value is always 0.
    ''' </summary>
    Friend Function addUpdateCommand(ByVal conn As OleDb.OleDbConnection, ByVal adap As OleDb.OleDbDataAdapter, ByVal tab As String) As Integer
        Dim result As Integer = 0
        Try
            Dim cmdBuilder As New OleDb.OleDbCommandBuilder(adap)
            adap.UpdateCommand = cmdBuilder.GetUpdateCommand()
            adap.InsertCommand = cmdBuilder.GetInsertCommand()
            adap.DeleteCommand = cmdBuilder.GetDeleteCommand()
            If tab.Contains(" ") Then app.msgBoxComm("No Space allowed in TableName: " & tab)
        Catch ex As Exception
            app.msgBoxComm(ex, "Please set Primary Key   Table:" & tab)
        End Try
        Return result
    End Function

    ' Deklaration für die Strings aus Ressource in deutsch oder italienisch
    Friend lstr(30) As String
    ''' <summary>
    ''' Unit labels that formatToolTip appends after bar and piece counts; they stay empty until set
    ''' elsewhere.
    ''' </summary>
    Friend sTeile As String = ""
    Friend sBars As String = ""

    ''' <summary>
    ''' Fills lstr with localized texts at indexes 0 to 4 and 10 to 24, leaving the other slots as
    ''' Nothing. formatTime reads lstr(23) and lstr(24) for its day label, so this has to run first
    ''' for that label to appear. A lookup that throws stops the remaining assignments.
    ''' </summary>
    Friend Sub initLstr()
        Try
            lstr(0) = app.resStr("Werkzeuge")
            lstr(1) = app.resStr("% Prozent")
            lstr(2) = app.resStr("Nächste Wartung für Werkzeug")
            lstr(3) = app.resStr("Wartung erforderlich für Werkzeug")
            lstr(4) = app.resStr("Werkzeug")
            lstr(10) = app.resStr("Source-Name not found!")
            lstr(11) = app.resStr("Maintenance done (")
            lstr(12) = app.resStr("Tool changed (")
            lstr(13) = app.resStr("ToolReady values deleted (")
            lstr(14) = app.resStr("Treatment interval value (day's):")
            lstr(15) = app.resStr("Set treatment interval value:")
            lstr(16) = app.resStr("Max counter value:")
            lstr(17) = app.resStr("Set max counter ToolNo:")
            lstr(18) = app.resStr("ToolReady: Set MaxTreatmentCounter value (")
            lstr(19) = app.resStr("Max treatment time value (hours):")
            lstr(20) = app.resStr("Set max treatment time ToolNo:")
            lstr(21) = app.resStr("ToolReady: Set MaxTreatmentTime value (")
            lstr(22) = app.resStr(" hours) !")
            lstr(23) = app.resStr("Day")
            lstr(24) = app.resStr("Days")
        Catch ex As Exception
        End Try
    End Sub

    ' Maschinenübergreifende Statistikdaten anzeigen
    Friend flagUserFaultMsg As Integer       '0: beit totals userReason anzeigen   1: zusätzlich clsARD Faultmeldungen

    ''' <summary>
    ''' Lets the user pick a printer. It returns False with an empty name when the dialog is
    ''' cancelled, and otherwise True with the chosen printer's name.
    ''' </summary>
    Private Function PrinterFind(ByRef PrinterName As String) As Boolean
        PrinterName = ""
        Using dlg As New PrintDialog()
            Dim result As DialogResult = dlg.ShowDialog()
            If result = DialogResult.Cancel Then Return False
            PrinterName = dlg.PrinterSettings.PrinterName
            Return True
        End Using
    End Function

    ' Methode  To Get TrueDB Grid Printing
    Public Sub printGrid(ByVal name As String, ByVal gridMain As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal frm As Object)
        ' dsClone binds the grid to a copy formatted as strings and returns the original data
        ' source, which is kept here so it can be rebound after printing. If the source is not a
        ' DataSet, the CType conversion throws and dsOrg stays Nothing, so the grid is not rebound
        ' at the end.
        Dim dsOrg As DataSet = Nothing
        Try
            dsOrg = CType(dsClone(gridMain, frm), DataSet)
        Catch ex As Exception
        End Try
        Try
            Dim printDoc As New C1.C1Preview.C1PrintDocument()
            Dim gridFont As Font = Nothing
            Dim captionFont As Font = Nothing
            Dim headingFont As Font = Nothing
            Dim styleFont As Font = Nothing
            Dim msgTextFont As Font = Nothing
            Dim splitHeadingStyle As C1.Win.C1TrueDBGrid.Style = Nothing
            Dim splitHeadingFont As Font = Nothing
            Dim splitHeadingTrimming As StringTrimming
            Dim splitHeadingVAlign As C1.Win.C1TrueDBGrid.AlignVertEnum
            Dim splitHeadingWrap As C1.Win.C1TrueDBGrid.TextWrapping
            ' The original fonts and split heading settings are saved before the smaller print
            ' sizes are applied. If the grid has no MsgText column, the last step throws, but the
            ' earlier changes are already made and the restore block below still runs.
            Try
                gridFont = gridMain.Font
                gridMain.Font = New Font("Arial", 9)
                captionFont = gridMain.CaptionStyle.Font
                gridMain.CaptionStyle.Font = New Font("Arial", 10)
                headingFont = gridMain.HeadingStyle.Font
                gridMain.HeadingStyle.Font = New Font("Arial", 10)
                styleFont = gridMain.Style.Font
                gridMain.Style.Font = New Font("Arial", 9)
                splitHeadingStyle = gridMain.Splits(0).HeadingStyle
                splitHeadingFont = gridMain.Splits(0).HeadingStyle.Font
                splitHeadingTrimming = gridMain.Splits(0).HeadingStyle.Trimming
                splitHeadingVAlign = gridMain.Splits(0).HeadingStyle.VerticalAlignment
                splitHeadingWrap = gridMain.Splits(0).HeadingStyle.Wrap
                gridMain.Splits(0).HeadingStyle.Font = New Font("Arial", 6)
                gridMain.Splits(0).HeadingStyle.Trimming = StringTrimming.None
                gridMain.Splits(0).HeadingStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
                gridMain.Splits(0).HeadingStyle.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.NoWrap
                msgTextFont = gridMain.Splits(0).DisplayColumns("MsgText").Style.Font
                gridMain.Splits(0).DisplayColumns("MsgText").Style.Font = New Font("Arial", 5)
            Catch ex As Exception
            End Try
            Dim prnInfo As C1.Win.C1TrueDBGrid.PrintInfo = gridMain.PrintInfo
            Dim headerFont As New Font(prnInfo.PageHeaderStyle.Font.Name, prnInfo.PageHeaderStyle.Font.Size, FontStyle.Italic)
            prnInfo.PageHeaderStyle.Font = headerFont
            prnInfo.PageHeader = gridMain.Caption & " " & name
            prnInfo.RepeatColumnHeaders = True
            prnInfo.PageFooter = "Page: \p"
            prnInfo.UseGridColors = True
            prnInfo.ProgressCaption = prnInfo.PageHeader
            prnInfo.WrapText = C1.Win.C1TrueDBGrid.PrintInfo.WrapTextEnum.NoWrap
            prnInfo.GridLines = C1.Win.C1TrueDBGrid.PrintInfo.GridLinesEnum.None
            prnInfo.PageBreak = C1.Win.C1TrueDBGrid.PrintInfo.PageBreaksEnum.ClipInArea
            prnInfo.FillAreaWidth = C1.Win.C1TrueDBGrid.PrintInfo.FillEmptyEnum.ExtendAll
            prnInfo.VarRowHeight = C1.Win.C1TrueDBGrid.PrintInfo.RowHeightEnum.StretchToFit
            prnInfo.Print()
            prnInfo = Nothing
            Try
                ' Fonts are rebuilt from family and size only. If a saved value is Nothing because
                ' the save step stopped early, this block stops at that point, and the settings
                ' after it keep their print values.
                gridMain.Font = New Font(gridFont.FontFamily, gridFont.Size)
                gridMain.CaptionStyle.Font = New Font(captionFont.FontFamily, captionFont.Size)
                gridMain.HeadingStyle.Font = New Font(headingFont.FontFamily, headingFont.Size)
                gridMain.Style.Font = New Font(styleFont.FontFamily, styleFont.Size)
                gridMain.Splits(0).HeadingStyle = splitHeadingStyle
                gridMain.Splits(0).HeadingStyle.Font = New Font(splitHeadingFont.FontFamily, splitHeadingFont.Size)
                gridMain.Splits(0).HeadingStyle.Trimming = splitHeadingTrimming
                gridMain.Splits(0).HeadingStyle.VerticalAlignment = splitHeadingVAlign
                gridMain.Splits(0).HeadingStyle.Wrap = splitHeadingWrap
                gridMain.Splits(0).DisplayColumns("MsgText").Style.Font = New Font(msgTextFont.FontFamily, msgTextFont.Size)
            Catch ex As Exception
            End Try
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        ' Rebinding the original source makes the grid show its normal data again instead of the
        ' formatted copy.
        If dsOrg IsNot Nothing Then
            Try
                gridMain.DataSource = dsOrg
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' For a grid bound to a DataSet, replaces the source with a copy of its DataMember table in
    ''' which duration, time and date columns are rewritten as display strings, then asks the form
    ''' to refresh. It returns the grid's original DataSource, or Nothing when the grid has none.
    ''' Other source types are returned as they are, and the grid keeps them.
    ''' </summary>
    Public Function dsClone(ByRef grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByRef frm As Object) As Object
        Dim ds As DataSet = Nothing
        Dim tab As DataTable = Nothing
        ' Fixed scratch file under appPath, overwritten on every call.
        Dim xmlFile As String = appPath & "\1.1"
        Dim dataMember As String = ""
        Try
            dsClone = grid.DataSource
            If dsClone Is Nothing Then Exit Function
        Catch ex As Exception
            dsClone = Nothing
            Exit Function
        End Try
        Try
            Select Case grid.DataSource.GetType().Name
                Case "DataSet"
                    ds = CType(grid.DataSource, DataSet)
                    dataMember = grid.DataMember
                    ' The table makes a round trip through the XML file, which yields an
                    ' independent copy in a new DataSet that can be changed without touching the
                    ' bound data.
                    ds.Tables(dataMember).WriteXml(xmlFile)
                    ds = New DataSet()
                    ds.ReadXml(xmlFile)
                    If ds.Tables.Count > 0 Then
                        tab = ds.Tables(0)
                        For Each col As DataColumn In tab.Columns
                            ' Columns are matched by name, ignoring case. DURATION columns get
                            ' formatDuration, MSGTIME columns a short time string, other TIME
                            ' columns formatTime, and MSGDATE columns a short date. A value that
                            ' fails to convert, such as DBNull, is left as it was.
                            If col.ColumnName.ToUpper().Contains("DURATION") Then
                                col.DataType = GetType(String)
                                For Each row As DataRow In tab.Rows
                                    Try
                                        row(col.ColumnName) = formatDuration(CInt(row(col.ColumnName)))
                                    Catch ex As Exception
                                    End Try
                                Next
                            End If
                            If col.ColumnName.ToUpper().Contains("TIME") Then
                                If col.ColumnName.ToUpper().Contains("MSGTIME") Then
                                    col.DataType = GetType(String)
                                    For Each row As DataRow In tab.Rows
                                        Try
                                            row(col.ColumnName) = CDate(row(col.ColumnName)).ToShortTimeString()
                                        Catch ex As Exception
                                        End Try
                                    Next
                                Else
                                    col.DataType = GetType(String)
                                    For Each row As DataRow In tab.Rows
                                        Try
                                            row(col.ColumnName) = formatTime(CInt(row(col.ColumnName)))
                                        Catch ex As Exception
                                        End Try
                                    Next
                                End If
                            End If
                            If col.ColumnName.ToUpper().Contains("MSGDATE") Then
                                col.DataType = GetType(String)
                                For Each row As DataRow In tab.Rows
                                    Try
                                        row(col.ColumnName) = CDate(row(col.ColumnName)).ToShortDateString()
                                    Catch ex As Exception
                                    End Try
                                Next
                            End If
                        Next
                        ' Binding the copy and calling Rebind makes the grid show the formatted
                        ' strings, while the caller keeps the original so it can restore it later.
                        grid.DataSource = ds
                        grid.Rebind()
                    End If
            End Select
        Catch ex As Exception
        End Try
        Try
            ' Late-bound call on the form. It also runs when the source was not a DataSet, in
            ' which case the member name is empty. A form without refreshGrid makes the call fail,
            ' and the failure is ignored.
            frm.refreshGrid(dataMember)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing instead of throwing when the image cannot be found or app is not set.
    ''' </summary>
    Friend Function getFktImage(ByVal imgName As String) As Image
        Dim img As Image = Nothing
        Try
            img = app.getImageDef(imgName, "")
        Catch ex As Exception
        End Try
        Return img
    End Function

    ' Formatfunktionen für grid Dateneinträge
    Friend Function formatMinutes(ByVal sec As Integer) As String
        Dim result As String = ""
        Try
            Dim txt As String
            Dim part As Integer
            Dim sign As String = ""
            ' Negative seconds are shown like positive ones. The output is HTML, so padding uses
            ' &nbsp;.
            If sec < 0 Then sec = 0 - sec
            txt = ""
            ' Hours are split off first. With no hours, the minutes get a "0:" prefix, so 125
            ' seconds becomes "0:02:05"; with only seconds, the text gets a leading colon, so 7
            ' becomes ":07".
            part = sec \ 3600
            If part > 0 Then
                txt = part & ":"
                sec = sec Mod 3600
            End If
            part = sec \ 60
            If part > 0 Then sec = sec Mod 60
            If txt = "" Then
                If part > 0 Then txt = "0:" & Format(part, "00") & ":"
            Else
                txt = txt & Format(part, "00") & ":"
            End If
            If txt = "" Then
                If sec > 0 Then txt = txt & ":" & Format(sec, "00")
            Else
                txt &= Format(sec, "00")
            End If
            txt = sign & txt
            If txt <> "" Then txt = "(" & txt & ")"
            ' The text is right-aligned to 10 characters before the spaces become &nbsp;.
            ' Examples: 3725 gives "(1:02:05)" after one &nbsp;, 45 gives "(:45)" after five, and
            ' 0 gives ten &nbsp; with no parentheses.
            If txt.Length < 10 Then
                txt = "                    ".Substring(0, 10 - txt.Length) & txt
                txt = txt.Replace(" ", "&nbsp;")
            End If
            result = txt
        Catch ex As Exception
            result = ""
        End Try
        Return result
    End Function

    ' Formatfunktionen für grid Dateneinträge
    Friend Function formatDuration(ByVal sec As Integer) As String
        ' Uses the same h:mm:ss layout as formatMinutes, but keeps a leading minus, adds no
        ' parentheses and pads with plain spaces. The padding is 1.5 spaces per character missing
        ' up to 8, and CInt rounds a .5 to the nearest even number. So 3725 gives "1:02:05" after
        ' 2 spaces, 45 gives ":45" after 8, -90 gives "-0:01:30" with none, and 0 gives 12 spaces.
        Dim result As String = "0"
        Try
            Dim txt As String
            Dim part As Integer
            Dim sign As String = ""
            If sec < 0 Then
                sec = 0 - sec
                sign = "-"
            End If
            txt = ""
            part = sec \ 3600
            If part > 0 Then
                txt = part & ":"
                sec = sec Mod 3600
            End If
            part = sec \ 60
            If part > 0 Then sec = sec Mod 60
            If txt = "" Then
                If part > 0 Then txt = "0:" & Format(part, "00") & ":"
            Else
                txt = txt & Format(part, "00") & ":"
            End If
            If txt = "" Then
                If sec > 0 Then txt = txt & ":" & Format(sec, "00")
            Else
                txt &= Format(sec, "00")
            End If
            txt = sign & txt
            If txt.Length < 8 Then txt = "                  ".Substring(0, CInt((8 - txt.Length) * 1.5)) & txt
            result = txt
        Catch ex As Exception
            result = "0"
        End Try
        Return result
    End Function

    ' Formatfunktionen für grid Dateneinträge
    Friend Function formatTime(ByVal sec As Integer) As String
        Dim result As String = "0"
        Try
            Dim txt As String
            Dim part As Integer
            Dim sign As String = ""
            If sec < 0 Then
                sec = 0 - sec
                sign = "-"
            End If
            ' CInt rounds the division, with a .5 going to the nearest even number: 37245 becomes
            ' 3724 and 37255 becomes 3726.
            sec = CInt(sec / 10)
            txt = ""
            ' From 86400 upward after the division, the result is days with one decimal, labelled
            ' with lstr(23) or lstr(24). For example, 1296000 becomes 129600, the fraction steps
            ' give 150, then 50, then 5, and the text is "1,5 " plus lstr(23). This branch drops
            ' the minus sign and adds no padding. The multiplication by 100 overflows for values
            ' above 21474836 after the division, and the catch then returns "0".
            part = sec \ 86400
            If part > 0 Then
                sec = sec * 100
                sec = sec \ 86400
                sec = sec Mod 100
                sec = sec \ 10
                txt = part & "," & sec
                If part > 1 Then
                    txt = txt & " " & lstr(24)
                Else
                    txt = txt & " " & lstr(23)
                End If
            Else
                ' Below one day the layout differs from formatDuration only when there are no
                ' hours, because the minutes get no "0:" prefix. For example, 1250 becomes 125 and
                ' then "2:05", padded with 6 spaces.
                part = sec \ 3600
                If part > 0 Then
                    txt = part & ":"
                    sec = sec Mod 3600
                End If
                part = sec \ 60
                If part > 0 Then sec = sec Mod 60
                If txt = "" Then
                    If part > 0 Then txt = part & ":"
                Else
                    txt = txt & Format(part, "00") & ":"
                End If
                If txt = "" Then
                    If sec > 0 Then txt = txt & ":" & Format(sec, "00")
                Else
                    txt &= Format(sec, "00")
                End If
                txt = sign & txt
                If txt.Length < 8 Then txt = "                  ".Substring(0, CInt((8 - txt.Length) * 1.5)) & txt
            End If
            result = txt
        Catch ex As Exception
            result = "0"
        End Try
        Return result
    End Function

    ' Formatfunktionen für grid Dateneinträge
    Friend Function formatVal(ByVal val As Integer, ByVal anz As Integer) As String
        Dim result As String = ""
        Try
            Dim txt As String = CStr(val)
            ' The number is left-aligned and padded on the right to anz characters with &nbsp;,
            ' e.g. formatVal(7, 3) gives "7&nbsp;&nbsp;". Longer numbers are returned unchanged.
            ' More than 20 padding characters throws and returns "".
            If txt.Length < anz Then
                txt &= "                    ".Substring(0, anz - txt.Length)
                txt = txt.Replace(" ", "&nbsp;")
            End If
            result = txt
        Catch ex As Exception
            result = ""
        End Try
        Return result
    End Function

    '***************************************************************
    '* Methode to format ToolTips in Datafunction
    '* Format die Tooltips
    '***************************************************************
    Friend Function formatToolTip(ByVal ds As DataSet, ByVal pi As Integer) As Object
        Dim toolTip As String = ""
        Dim nextMsgs As String = ""
        Dim totalSec As Integer = 0
        Dim rowIdx As Integer = pi
        formatToolTip = ""
        Try
            Dim tab As DataTable = ds.Tables("ProdStatus")
            Dim row As DataRow = tab.Rows(pi)
            Dim msgDateTime As Date = Date.Parse(CStr(row("MsgDate") & " " & row("MsgTime")))
            Dim startTime As Date = CDate(row("MsgTime").ToString())
            Dim endTime As Date = CDate(row("MsgTime").ToString())
            Dim pieces As Integer = 0
            Dim autoDuration As Integer = 0
            Dim stopDuration As Integer = 0
            Dim faultDuration As Integer = 0
            Dim percent As Integer = 0
            Dim count As Integer = 0
            Dim duration As Integer
            Dim msgText As String = ""
            Try
                ' Scans the rows after pi while their AutomaticDuration is 0. Each one is listed
                ' with its time, its Duration (or its StopDuration when Duration is 0) and its
                ' text. endTime is taken from every scanned row, including the first automatic row
                ' that ends the scan, so it marks where the stop sequence ends. A Total line is
                ' added only when more than one row had a duration.
                rowIdx += 1
                count = 0
                Do While tab.Rows.Count > rowIdx
                    endTime = CDate(tab.Rows(rowIdx)("MsgTime"))
                    If Val(tab.Rows(rowIdx)("AutomaticDuration").ToString()) = 0 Then
                        duration = CInt(Val(tab.Rows(rowIdx)("Duration").ToString()))
                        If nextMsgs <> "" Then nextMsgs &= "<br>"
                        nextMsgs &= endTime.ToShortTimeString()
                        If duration > 0 Then
                            nextMsgs = nextMsgs & " " & formatMinutes(duration)
                            count += 1
                        Else
                            duration = CInt(Val(tab.Rows(rowIdx)("StopDuration").ToString()))
                            If duration > 0 Then
                                nextMsgs = nextMsgs & " " & formatMinutes(duration)
                                count += 1
                            End If
                        End If
                        nextMsgs = nextMsgs & " " & tab.Rows(rowIdx)("MsgText").ToString()
                        totalSec += duration
                    Else
                        Exit Do
                    End If
                    rowIdx += 1
                Loop
                If count > 1 Then nextMsgs = nextMsgs & "<br>Total " & formatMinutes(totalSec)
            Catch ex As Exception
            End Try
            count = 0
            Try
                ' If the MsgDescription column is missing, MsgText alone is used; if MsgText is
                ' missing too, the row's time is used.
                msgText = row("MsgText").ToString() & vbCrLf & row("MsgDescription").ToString()
            Catch ex As Exception
                Try
                    msgText = row("MsgText").ToString()
                Catch ex2 As Exception
                    msgText = msgDateTime.ToLongTimeString()
                End Try
            End Try
            Try
                stopDuration = CInt(Val(row("StopDuration")))
            Catch ex As Exception
            End Try
            Try
                autoDuration = CInt(Val(row("AutomaticDuration")))
            Catch ex As Exception
            End Try
            Try
                faultDuration = CInt(Val(row("FaultDuration")))
            Catch ex As Exception
            End Try
            Try
                pieces = CInt(row("PieceCounter"))
            Catch ex As Exception
                pieces = 0
            End Try
            Try
                If newBDA Then
                    toolTip = ""
                    If pieces > 0 And autoDuration > 0 Then
                        ' Percentage of the expected cycle output: with 30 pieces, zyklusTakt 60
                        ' and autoDuration 3600, 30 * 100 * 60 / 3600 gives 50%.
                        percent = CInt(pieces * 100 * zyklusTakt / autoDuration)
                        toolTip = toolTip & msgDateTime.ToShortTimeString() & " " & formatMinutes(autoDuration) & " " & percent & "% " & pieces & " " & sTeile & " " & msgText
                    Else
                        If autoDuration > 0 Then
                            toolTip = toolTip & msgDateTime.ToShortTimeString() & " " & formatMinutes(autoDuration + stopDuration) & " 0 " & sTeile & " " & msgText
                        Else
                            ' For a row without automatic time, the duration shown falls back from
                            ' StopDuration to Duration, then to StopDuration again, then to
                            ' FaultDuration, taking the first value that is not zero.
                            If stopDuration = 0 Then
                                stopDuration = CInt(Val(row("Duration").ToString()))
                                If stopDuration = 0 Then
                                    stopDuration = CInt(Val(row("StopDuration").ToString()))
                                    If stopDuration = 0 Then stopDuration = CInt(Val(row("FaultDuration").ToString()))
                                End If
                            End If
                            toolTip = toolTip & msgDateTime.ToShortTimeString() & " " & formatMinutes(autoDuration + stopDuration) & " " & msgText
                        End If
                    End If
                    If nextMsgs <> "" Then toolTip = toolTip & "<br>" & nextMsgs
                    toolTip = "<!DOCTYPE html><html><body><h6 style=""color:rgb(128,128,128);"">&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & msgDateTime.ToLongDateString() & "</h6><h5>" & toolTip & "</h5>"
                Else
                    toolTip = msgText
                    ' In the old layout, the row time is the end of a stop followed by an
                    ' automatic run, so both times are moved back by the sum of the two. With
                    ' MsgTime 10:00, a stop of 600 and an automatic run of 1800, the lines read
                    ' 9:20 - 9:30 Stop and 9:30 - 10:00 Autom. startTime moves as well, which
                    ' shifts the message window below. If either duration is 0, only msgText is
                    ' shown.
                    If stopDuration > 0 And autoDuration > 0 Then
                        toolTip = ""
                        msgDateTime = msgDateTime.AddHours(-((autoDuration + stopDuration) / 3600))
                        startTime = startTime.AddHours(-((autoDuration + stopDuration) / 3600))
                        toolTip = toolTip & msgDateTime.ToShortTimeString() & " - " & msgDateTime.AddHours(stopDuration / 3600).ToShortTimeString() & " " & formatMinutes(stopDuration) & " Stop<br>"
                        If pieces > 0 And autoDuration > 0 Then
                            percent = CInt(pieces * 100 * zyklusTakt / autoDuration)
                            toolTip = toolTip & msgDateTime.AddHours(stopDuration / 3600).ToShortTimeString() & " - " & msgDateTime.AddHours((stopDuration + autoDuration) / 3600).ToShortTimeString() & " " & formatMinutes(autoDuration) & " Autom " & percent & "% " & pieces & " " & sTeile
                        Else
                            If autoDuration > 0 Then
                                toolTip = toolTip & msgDateTime.AddHours(stopDuration / 3600).ToShortTimeString() & " - " & msgDateTime.AddHours((stopDuration + autoDuration) / 3600).ToShortTimeString() & " " & formatMinutes(autoDuration) & " Autom 0 " & sTeile
                            Else
                                toolTip = toolTip & msgDateTime.AddHours(stopDuration / 3600).ToShortTimeString() & " - " & msgDateTime.AddHours((stopDuration + autoDuration) / 3600).ToShortTimeString() & " " & formatMinutes(autoDuration) & row("MsgText").ToString()
                            End If
                        End If
                        If nextMsgs <> "" Then toolTip = toolTip & "<br>" & nextMsgs
                    End If
                    toolTip = "<!DOCTYPE html><html><body><h6 style=""color:rgb(128,128,128);"">&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & msgDateTime.ToShortDateString() & "</h6><h5>" & toolTip & "</h5>"
                End If
            Catch ex As Exception
            End Try
            Try
                ' Lists the Meldungen rows of the same date whose time lies between startTime and
                ' endTime, using ToShortTimeString values inside the #y/m/d# date literals of
                ' DataTable.Select. count records how many rows matched, and the next section
                ' depends on it.
                Dim filter As String = "MsgDate=#" & msgDateTime.Year & "/" & msgDateTime.Month & "/" & msgDateTime.Day & "#  And (MsgTime>=#" & startTime.Year & "/" & startTime.Month & "/" & startTime.Day & " " & startTime.ToShortTimeString() & "# And MsgTime<=#" & endTime.Year & "/" & endTime.Month & "/" & endTime.Day & " " & endTime.ToShortTimeString() & "#)"
                Dim msgRows As DataRow() = ds.Tables("Meldungen").Select(filter)
                If msgRows.Count() > 0 Then
                    toolTip &= "<pre>"
                    For Each msgRow As DataRow In msgRows
                        Try
                            msgDateTime = Date.Parse(CStr(msgRow("MsgDate") & " " & msgRow("MsgTime")))
                            toolTip = toolTip & msgDateTime.ToShortTimeString() & " " & formatMinutes(CInt(Val(msgRow("Duration").ToString()))) & "  " & msgRow("Area").ToString() & " " & msgRow("Machine").ToString() & " " & msgRow("MsgText").ToString() & " " & msgRow("MsgDescription").ToString() & "<br>"
                        Catch ex As Exception
                        End Try
                    Next
                    toolTip &= "</pre>"
                    count = msgRows.Count()
                End If
            Catch ex As Exception
            End Try
            Try
                ' Runs only when fewer than 5 messages matched. It adds the messages from the hour
                ' after endTime in a separate colour and stops once count exceeds 10 across both
                ' sections. The previous loop has overwritten msgDateTime, so the date in this
                ' filter, and in the Prod filter below, is the date of the last message listed.
                If count < 5 Then
                    Dim nextStart As Date = endTime.AddSeconds(1)
                    Dim nextEnd As Date = endTime.AddHours(1)
                    Dim filter As String = "MsgDate=#" & msgDateTime.Year & "/" & msgDateTime.Month & "/" & msgDateTime.Day & "#  And (MsgTime>=#" & nextStart.Year & "/" & nextStart.Month & "/" & nextStart.Day & " " & nextStart.ToShortTimeString() & "# And MsgTime<=#" & nextEnd.Year & "/" & nextEnd.Month & "/" & nextEnd.Day & " " & nextEnd.ToShortTimeString() & "#)"
                    Dim msgRows As DataRow() = ds.Tables("Meldungen").Select(filter)
                    If msgRows.Count() > 0 Then
                        toolTip &= "<pre style=""color:rgb(49,66,75);"">"
                        For Each msgRow As DataRow In msgRows
                            Try
                                msgDateTime = Date.Parse(CStr(msgRow("MsgDate") & " " & msgRow("MsgTime")))
                                toolTip = toolTip & msgDateTime.ToShortTimeString() & " " & formatMinutes(CInt(Val(msgRow("Duration").ToString()))) & "  " & msgRow("Area").ToString() & " " & msgRow("Machine").ToString() & " " & msgRow("MsgText").ToString() & " " & msgRow("MsgDescription").ToString() & "<br>"
                            Catch ex As Exception
                            End Try
                            count += 1
                            If count > 10 Then
                                Exit For
                            End If
                        Next
                        toolTip &= "</pre>"
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                Dim prodStart As Date = startTime.AddSeconds(0)
                Dim prodEnd As Date = startTime.AddHours(1)
                Dim hourly As Boolean = False
                ' If the Prod table has a Stunde column, the window starts at the full hour of
                ' startTime and lasts two hours, so 9:20:15 gives 9:00 to 11:00. Otherwise the
                ' window is startTime plus one hour.
                If ds.Tables("Prod").Columns.Contains("Stunde") Then
                    prodStart = prodStart.AddMinutes(0 - startTime.Minute)
                    prodStart = prodStart.AddSeconds(0 - startTime.Second)
                    prodEnd = prodStart.AddHours(2)
                    hourly = True
                End If
                Dim filter As String = "MsgDate=#" & msgDateTime.Year & "/" & msgDateTime.Month & "/" & msgDateTime.Day & "#  And (MsgTime>=#" & prodStart.Year & "/" & prodStart.Month & "/" & prodStart.Day & " " & prodStart.ToShortTimeString() & "# And MsgTime<=#" & prodEnd.Year & "/" & prodEnd.Month & "/" & prodEnd.Day & " " & prodEnd.ToShortTimeString() & "#)"
                Dim prodRows As DataRow() = ds.Tables("Prod").Select(filter)
                If prodRows.Count() > 0 Then
                    toolTip &= "<pre style=""color:blue;"">"
                    For Each prodRow As DataRow In prodRows
                        Try
                            Dim prodPieces As Integer = 0
                            Dim prodBars As Integer = 0
                            Try
                                prodBars = CInt(prodRow("Bars").ToString())
                            Catch ex As Exception
                                prodBars = 0
                            End Try
                            Try
                                prodPieces = CInt(prodRow("Pieces").ToString())
                            Catch ex As Exception
                                prodPieces = 0
                            End Try
                            Try
                                autoDuration = CInt(prodRow("AutomaticDuration").ToString())
                            Catch ex As Exception
                                autoDuration = 0
                            End Try
                            Try
                                stopDuration = CInt(prodRow("StopDuration").ToString())
                            Catch ex As Exception
                                stopDuration = 0
                            End Try
                            Try
                                faultDuration = CInt(prodRow("FaultDuration").ToString())
                            Catch ex As Exception
                                faultDuration = 0
                            End Try
                            ' Automatic time is capped at one hour per production row for display.
                            ' prodBars And (prodPieces > 0) is non-zero only when prodPieces is
                            ' positive and prodBars is non-zero, so only such rows are listed. The
                            ' list stops once count, carried over from the message sections,
                            ' exceeds 20.
                            If autoDuration > 3600 Then autoDuration = 3600
                            msgDateTime = Date.Parse(CStr(prodRow("MsgDate") & " " & prodRow("MsgTime")))
                            If prodBars And prodPieces > 0 Then toolTip = toolTip & msgDateTime.ToShortTimeString() & " " & formatMinutes(CInt(Val(autoDuration))) & "  " & formatVal(prodBars, 2) & " " & sBars & "  " & formatVal(prodPieces, 3) & " " & sTeile & "<br>"
                        Catch ex As Exception
                        End Try
                        count += 1
                        If count > 20 Then
                            Exit For
                        End If
                    Next
                    toolTip &= "</pre>"
                End If
            Catch ex As Exception
            End Try
            toolTip &= "</body></html>"
        Catch ex As Exception
            toolTip = ""
        End Try
        formatToolTip = toolTip
    End Function

    ''' <summary>
    ''' Picks black or white text for the given background using the luminance weights 0.299, 0.587
    ''' and 0.114. Lum is inverted luminance, so a light colour such as yellow (255,255,0) gives Lum
    ''' 0.11 and black, while navy (0,0,128) gives Lum 0.94 and white. The alpha of the input is
    ''' ignored.
    ''' </summary>
    Friend Function ContrastColor(ByVal Col As Color) As Color
        Try
            Dim colorValue As Short = 0
            Dim Lum As Double = 1.0 - ((0.299 * Col.R) + (0.587 * Col.G) + (0.114 * Col.B)) / 255

            If Lum < 0.5 Then
                colorValue = 0
            Else
                colorValue = 255
            End If
            Return Color.FromArgb(colorValue, colorValue, colorValue)
        Catch ex As Exception

        End Try
    End Function

    ' Write ressource-data to PLC-Request Datablock
    Friend Sub writeLanguageTexte()
        Try
            ' Without a PLC connection object, nothing is written.
            If cADS Is Nothing Then Exit Sub
        Catch ex As Exception
        End Try
        Dim id As Integer
        Dim msgText As String
        Try
            ' Needs dsResourceTexte from initDBUR. Each row's text is localized through app.resStr
            ' and written to the PLC array element MsgTexte[ID] under plcVarConf. Any failure,
            ' including a DataSet that was never loaded, stops the remaining writes without a
            ' message.
            For Each row As Object In dsResourceTexte.Tables("ResourceTexte").Rows
                id = CInt(row.Item("ID"))
                msgText = CStr(row.Item("MsgText"))
                msgText = app.resStr(msgText, clsResourceKeys.cellText)
                cADS.WriteToPLC(plcVarConf & ".MsgTexte[" & id & "]", msgText, False)
            Next
        Catch ex As Exception
        End Try
    End Sub

End Module
